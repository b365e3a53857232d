namespace SeldaRio.Logging
{
    using System;
    using System.Linq;
    using System.Text;
    using System.Diagnostics;
    using System.Threading;
    using Microsoft.VisualBasic;

    /// <summary>
    /// DOES: This class acts as the primary class for logging.
    ///       It also indentifies the caller function from where the log file is written
    /// INPUT: NA
    /// OUTPUT: NA
    /// ERROR: NA
    /// USE: Use the apis to log the messages.
    /// </summary>
    [CLSCompliant(true)]
    public class Logger
    {
        #region Members
        /// <summary>
        /// Represents the category of the logger
        /// </summary>
        private string _Category = "";

        /// <summary>
        /// Represents the date format of the LogFile.
        /// </summary>
        private const string DateFormat = "dd-MM-yyyy HH:mm:ss";

        /// <summary>
        /// Indicates the caller name stack depth. This is decided by the counting the 
        /// general calling stack
        /// </summary>
        private int _CallerMethodNameDepth;
        #endregion

        #region Properties
        /// <summary>
        /// Returns the logger category
        /// </summary>
        private string Category
        {
            get { return _Category; }
        }

        /// <summary>
        /// Holds/Returns the depth of the calling stack required to determine the 
        /// calling method. 
        /// </summary>
        public int CallerMethodNameDepth
        {
            get { return _CallerMethodNameDepth; }
            set { _CallerMethodNameDepth = value; }
        }
        #endregion

        #region Constructor
        /// <summary>
        /// Initialises the Logger class with category.
        /// </summary>
        /// <param name="category"></param>
        public Logger(string category)
        {
            // The category is passed to Trace.Write as its category argument. LogMessage.ToString
            // does not write it into the entry text.
            _Category = category;

            //Initialise the default setting fot the stack depth
            CallerMethodNameDepth = 3;
        }
        #endregion

        #region Write
        /// <summary>
        /// Primary method to write the Log text.
        /// </summary>
        /// <param name="message"></param>
        private void Write(string message, string category, LogManager.LoggingLevel LoggingLevel)
        {
            // Filtering happens before any entry is built, so an entry below
            // LogManager.LoggingThreshold costs only this comparison.
            if (IsAboveThreshold(LoggingLevel))
            {
                LogMessage L = new LogMessage();
                L.Category = category;
                L.Time = DateAndTime.Now;
                L.LoggingLevel = LoggingLevel;
                L.ProcessID = Process.GetCurrentProcess().Id;
                // A thread with no name gives an id such as "7: ", because a null Name
                // concatenates as empty.
                L.ThreadID = Thread.CurrentThread.ManagedThreadId + ": " + Thread.CurrentThread.Name;
                L.CallerName = GetCallerName();
                L.Message = message;

                // The entry ends with Environment.NewLine because the console listener writes it
                // without adding one. Trace.Write hands the text to every registered listener, and
                // each listener applies its own level filter.
                Trace.Write(L.ToString() + Environment.NewLine, category);
            }
        }

        /// <summary>
        /// Write function which is capable of writing the an object to the Log.
        /// if this is an instance of the Exception class, the message is written to the log.
        /// Uses ToString function to write the text in the log
        /// </summary>
        /// <param name="obj"></param>
        /// <param name="category"></param>
        /// <param name="LoggingLevel"></param>
        private void Write(object obj, string category, LogManager.LoggingLevel LoggingLevel)
        {
            // This check repeats the one in Write(string), so that a filtered entry never calls
            // the object's ToString.
            if (IsAboveThreshold(LoggingLevel))
            {
                StringBuilder L = new StringBuilder();
                // For an exception, the short Message comes first, then a tab, then the full
                // ToString with type and stack trace.
                if (obj is Exception)
                {
                    Exception E = (Exception)obj;
                    L.Append(E.Message);
                    L.Append("\t");
                    L.Append(E.ToString());
                }
                else
                {
                    // A null obj is not an Exception, so it reaches this line and throws
                    // NullReferenceException.
                    L.Append(obj.ToString());
                }

                Write(L.ToString() + Environment.NewLine, category, LoggingLevel);
            }
        }
        #endregion

        #region Verbose Methods

        #region Info
        /// <summary>
        /// Method helps to Info log.
        /// </summary>
        /// <param name="message"></param>
        public void Info(string message)
        {
            Write(message, Category, LogManager.LoggingLevel.Info);
        }

        /// <summary>
        /// Debug the Object to the Info level onto the log file
        /// </summary>
        /// <param name="obj"></param>
        public void Info(object obj)
        {
            Write(obj, Category, LogManager.LoggingLevel.Info);
        }

        /// <summary>
        /// Info log with the specified parameters
        /// </summary>
        /// <param name="message"></param>
        /// <param name="args"></param>
        public void Info(string message, params object[] args)
        {
            // string.Format runs before the threshold check, so its cost is always paid. A format
            // string with more placeholders than args throws FormatException even when Info is
            // filtered out. The other formatting overloads behave the same.
            Write(string.Format(message, args), Category, LogManager.LoggingLevel.Info);
        }
        #endregion

        #region Debug
        /// <summary>
        /// Method helps to Debug log.
        /// </summary>
        /// <param name="message"></param>
        public void Debug(string message)
        {
            Write(message, Category, LogManager.LoggingLevel.Debug);
        }

        /// <summary>
        /// Debug the Object to the Debug level onto the log file
        /// </summary>
        /// <param name="obj"></param>
        public void Debug(object obj)
        {
            Write(obj, Category, LogManager.LoggingLevel.Debug);
        }

        /// <summary>
        /// Debugs with string formating the log.
        /// </summary>
        /// <param name="message"></param>
        /// <param name="args"></param>
        public void Debug(string message, params object[] args)
        {
            Write(string.Format(message, args), Category, LogManager.LoggingLevel.Debug);
        }
        #endregion

        #region Warning
        /// <summary>
        /// Method helps to Warning log.
        /// </summary>
        /// <param name="message"></param>
        public void Warning(string message)
        {
            Write(message, Category, LogManager.LoggingLevel.Warning);
        }

        /// <summary>
        /// Warning the Object to the Warning level onto the log file
        /// </summary>
        /// <param name="obj"></param>
        public void Warning(object obj)
        {
            Write(obj, Category, LogManager.LoggingLevel.Warning);
        }

        /// <summary>
        /// Warning with string formating the log.
        /// </summary>
        /// <param name="message"></param>
        /// <param name="args"></param>
        public void Warning(string message, params object[] args)
        {
            Write(string.Format(message, args), Category, LogManager.LoggingLevel.Warning);
        }
        #endregion

        #region Error
        /// <summary>
        /// Method helps to Error log.
        /// </summary>
        /// <param name="message"></param>
        public void Error(string message)
        {
            Write(message, Category, LogManager.LoggingLevel.Error);
        }

        /// <summary>
        /// Error the Object to the Error level onto the log file
        /// </summary>
        /// <param name="obj"></param>
        public void Error(object obj)
        {
            Write(obj, Category, LogManager.LoggingLevel.Error);
        }

        /// <summary>
        /// Eror with string formatting.
        /// </summary>
        /// <param name="message"></param>
        /// <param name="args"></param>
        public void Error(string message, params object[] args)
        {
            Write(string.Format(message, args), Category, LogManager.LoggingLevel.Error);
        }
        #endregion

        #region Critical
        /// <summary>
        /// Method helps to Critical log.
        /// </summary>
        /// <param name="message"></param>
        public void Critical(string message)
        {
            Write(message, Category, LogManager.LoggingLevel.Critical);
        }

        /// <summary>
        /// Critical the Object to the Critical level onto the log file
        /// </summary>
        /// <param name="obj"></param>
        public void Critical(object obj)
        {
            Write(obj, Category, LogManager.LoggingLevel.Critical);
        }

        /// <summary>
        /// Critical with string formatting.
        /// </summary>
        /// <param name="message"></param>
        /// <param name="args"></param>
        public void Critical(string message, params object[] args)
        {
            Write(string.Format(message, args), Category, LogManager.LoggingLevel.Critical);
        }
        #endregion

        #endregion

        #region Internal Methods

        /// <summary>
        /// Returns the caller name depending upon the caller name stack depth.
        /// </summary>
        /// <returns></returns>
        private string GetCallerName()
        {
            return "";
        }

        /// <summary>
        /// Determnies if the LoggingLevel is above the threshold.
        /// </summary>
        /// <param name="loggingLevel"></param>
        /// <returns></returns>
        private bool IsAboveThreshold(LogManager.LoggingLevel loggingLevel)
        {
            // The comparison is inclusive, so an entry whose level equals the threshold is
            // written. The threshold is read on every call, so changing it affects the next entry.
            return loggingLevel >= (LogManager.LoggingThreshold);
        }

        #endregion
    }
}
