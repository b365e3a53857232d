namespace SeldaRio.Logging
{
    using System;
    using System.Diagnostics;

    /// <summary>
    /// DOES: Provides the basis for logging information to the console
    /// INPUT: NA
    /// OUTPUT: NA
    /// ERROR: NA
    /// USE:
    /// </summary>
    public class ColoredConsoleTraceListener : System.Diagnostics.TraceListener
    {
        #region Private members

        //Object for Console Locking
        object ConsoleLock;

        /// <summary>
        /// indicates the minimum logging level for the Console trace listener to write a entry to
        /// the log.
        /// </summary>
        private LogManager.LoggingLevel _LogLevel;
        #endregion
        #region Proprties

        /// <summary>
        /// Set/Return the minimum logging level for the trace listener.
        /// </summary>
        public LogManager.LoggingLevel LogLevel
        {
            get { return _LogLevel; }
            set { _LogLevel = value; }
        }

        #endregion

        #region Constructor
        
        /// <summary>
        /// Initializes the ColoredConsoloTraceListener Class
        /// </summary>
        public ColoredConsoleTraceListener()
        {
            this.LogLevel = LogManager.LoggingLevel.Debug;
            ConsoleLock = new Object();
        }
        #endregion

        #region Method
        
        /// <summary>
        /// Over right method of Write.
        /// </summary>
        /// <param name="message"></param>
        /// <remarks></remarks>
        public override void Write(string message)
        {
            Format(message);
        }
        /// <summary>
        /// OverRidden method for WriteLine.
        /// </summary>
        /// <param name="message"></param>
        public override void WriteLine(string message)
        {
            Format(message + Environment.NewLine);
        }
        /// <summary>
        /// Format the Log Message.
        /// </summary>
        /// <param name="message"></param>
        private void Format(string message)
        {
            // Every message reaching this listener is parsed as a tab-separated entry from
            // LogMessage.ToString. Trace text with fewer than seven fields throws
            // IndexOutOfRangeException here.
            LogMessage L = new LogMessage(message);
            if (L.LoggingLevel >= this.LogLevel)
            {
                // Saving, recolouring, writing and restoring must run as one unit, or two threads
                // could swap each other's colours. Only writes through this instance are
                // serialized.
                lock (ConsoleLock)
                {
                    ConsoleColor cc = Console.BackgroundColor;
                    ConsoleColor cf = Console.ForegroundColor;

                    // Info has no case, so it prints in the console's current colours.
                    switch (L.LoggingLevel)
                    {
                        case LogManager.LoggingLevel.Debug:
                            Console.ForegroundColor = ConsoleColor.Cyan;
                            break;
                        case LogManager.LoggingLevel.Warning:
                            Console.ForegroundColor = ConsoleColor.Yellow;
                            break;
                        case LogManager.LoggingLevel.Error:
                            Console.ForegroundColor = ConsoleColor.Red;
                            break;
                        case LogManager.LoggingLevel.Critical:
                            Console.ForegroundColor = ConsoleColor.Yellow;
                            Console.BackgroundColor = ConsoleColor.Red;
                            break;
                    }
                    // No newline is added here, so the line break comes from the entry's trailing
                    // NewLine. Only the time of day is shown: 14:05:09 gives "14:05:09: text". A
                    // time that failed to parse shows as 00:00:00.
                    Console.Write(L.Time.TimeOfDay.ToString() + ": " + L.Message);


                    Console.BackgroundColor = cc;
                    Console.ForegroundColor = cf;
                }
            }
        }
        #endregion
    }
}
