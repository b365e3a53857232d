namespace SeldaRio.Logging
{
    using System;
    using System.Globalization;
    using System.Linq;
    using System.Text;

    /// <summary>
    /// DOES: This class encapsulates the log message.
    /// INPUT: NA
    /// OUTPUT: NA
    /// ERROR: NA
    /// USE: Use the member variables to fill in the message to be placed in log.
    /// </summary>
    public class LogMessage
    {
        #region Members

        /// <summary>
        /// This indicates the category for the logs.
        /// It usually contains the name of the assembly in which the method resides.
        /// </summary>
        string _Category;

        /// <summary>
        /// This indicates the date and time at which the log was generated
        /// </summary>
        DateTime _Time;

        /// <summary>
        /// This indicates the logging level which was used to log the information
        /// </summary>
        LogManager.LoggingLevel _LoggingLevel;

        /// <summary>
        /// This indicates the processId from which the logging was generated.
        /// </summary>
        int _ProcessID;

        /// <summary>
        /// This indicates the threadId from which the logging was generated.
        /// </summary>
        string _ThreadID;

        /// <summary>
        /// This indicates the caller functions name from which the method was invoked.
        /// </summary>
        string _CallerName;

        /// <summary>
        /// This indicates the logging message.
        /// </summary>
        string _Message;
        /// <summary>
        /// Represents the formatting of the Date and Time
        /// </summary>
        const string DateFormat = "dd-MM-yyyy HH:mm:ss";
        #endregion

        #region Properties

        /// <summary>
        /// This indicates the category for the logs.
        /// It usually contains the name of the assembly in which the method resides.
        /// </summary>
        public string Category
        {
            get { return _Category; }
            set { _Category = value; }
        }

        /// <summary>
        /// This indicates the date and time at which the log was generated
        /// </summary>
        public DateTime Time
        {
            get { return _Time; }
            set { _Time = value; }
        }

        /// <summary>
        /// This indicates the logging level which was used to log the information
        /// </summary>
        public LogManager.LoggingLevel LoggingLevel
        {
            get { return _LoggingLevel; }
            set { _LoggingLevel = value; }
        }

        /// <summary>
        /// This indicates the processId from which the logging was generated.
        /// </summary>
        public int ProcessID
        {
            get { return _ProcessID; }
            set { _ProcessID = value; }
        }

        /// <summary>
        /// This indicates the threadId from which the logging was generated.
        /// </summary>
        public string ThreadID
        {
            get { return _ThreadID; }
            set { _ThreadID = value; }
        }

        /// <summary>
        /// This indicates the caller functions name from which the method was invoked.
        /// </summary>
        public string CallerName
        {
            get { return _CallerName; }
            set { _CallerName = value; }
        }

        /// <summary>
        /// This indicates the logging message.
        /// </summary>
        public string Message
        {
            get { return _Message; }
            set { _Message = value; }
        }
        #endregion

        #region Constructor
        /// <summary>
        /// Default Constructor
        /// </summary>
        public LogMessage() { }

        /// <summary>
        /// Paressing the Log String.
        /// </summary>
        /// <param name="LogText"></param>
        public LogMessage(string LogText)
        {
            Parse(LogText);
        }
        #endregion

        #region Method
        /// <summary>
        /// Revert the LogText to string
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            StringBuilder B = new StringBuilder();
            // The leading tab leaves field 0 for whatever comes before it. A TraceListener that
            // does not override Write(string, string) prefixes "category: ", which then lands in
            // field 0 and is read back as Category instead of shifting the other fields.
            B.Append("\t");
            // This uses the same DateFormat as Parse, at whole-second precision. Changing one
            // without the other makes every parsed time fall back to DateTime.MinValue.
            B.Append(System.DateTime.Now.ToString(DateFormat));
            B.Append("\t");
            // The enum name is written here and Parse matches it case-insensitively. Renaming a
            // level breaks the round trip, and the entry then reads back as Info.
            B.Append(LoggingLevel.ToString());
            B.Append("\t");
            B.Append(ProcessID);
            B.Append("\t");
            B.Append(ThreadID);
            B.Append("\t");
            B.Append(CallerName);
            B.Append("\t");
            B.Append(Message);

            return B.ToString();
        }

        /// <summary>
        /// Parses and initialises the variable, to set the variables for the 
        /// Log information.
        /// </summary>
        /// <param name="logtext"></param>
        public void Parse(string logtext)
        {
            // The field layout is 0 category, 1 time, 2 level, 3 process id, 4 thread id, 5
            // caller, 6 message. Fewer than seven fields throws IndexOutOfRangeException. A tab
            // inside the message pushes the rest into fields 7 and beyond, which are not read, so
            // an exception entry keeps only its short Message.
            string[] Parts = logtext.Split ('\t');

            Category = Parts[0];
            DateTime parsedTime;
            // A failed parse returns false rather than throwing, and it leaves parsedTime as
            // DateTime.MinValue.
            DateTime.TryParseExact(Parts[1], DateFormat, CultureInfo.CurrentCulture, DateTimeStyles.None, out parsedTime);
            Time = parsedTime;

            // A non-numeric process id throws FormatException.
            ProcessID = Convert.ToInt32(Parts[3]);
            ThreadID = Parts[4];
            CallerName = Parts[5];
            Message = Parts[6];

            // Unrecognised level names fall back to Info.
            switch (Parts[2].ToLower ()) 
            { 
                case "debug": LoggingLevel = LogManager.LoggingLevel.Debug; break;
                case "info": LoggingLevel = LogManager.LoggingLevel.Info; break;
                case "warning": LoggingLevel = LogManager.LoggingLevel.Warning; break;
                case "error": LoggingLevel = LogManager.LoggingLevel.Error; break;
                case "critical": LoggingLevel = LogManager.LoggingLevel.Critical; break;
                default: LoggingLevel = LogManager.LoggingLevel.Info; break;
            }
        }
        #endregion
    }

}
