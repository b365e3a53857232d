namespace SeldaRio.Logging
{
    using System;
    using System.Diagnostics;
    using System.IO;
    using System.Reflection;

    /// <summary>
    /// Central settings of the logging: the levels, the threshold below which Logger drops entries, the default
    /// logger and the default trace listeners (coloured console and a log file per program).
    /// </summary>
    public static class LogManager
    {
        /// <summary>
        /// Levels in rising importance; an entry is written when its level is at or above LoggingThreshold.
        /// </summary>
        public enum LoggingLevel
        {
            Debug,
            Info,
            Warning,
            Error,
            Critical
        }

        private static ColoredConsoleTraceListener _ConsoleListener;
        private static TextWriterTraceListener _FileListener;

        public static LoggingLevel LoggingThreshold { get; set; } = LoggingLevel.Info;

        public static Logger DefLogger { get; } = new Logger("Default");

        /// <summary>
        /// Sets up the default listeners with the log file in the installation's log folder.
        /// </summary>
        public static void SetUpDefaultListeners()
        {
            SetUpDefaultListeners(BatchXpert.Environment.BxInstallation.GetLogfilePath());
        }

        /// <summary>
        /// Adds the coloured console listener and a listener writing to "&lt;program&gt;.log" in logDirectory.
        /// A second call replaces the listeners of the first.
        /// </summary>
        public static void SetUpDefaultListeners(string logDirectory)
        {
            if (_ConsoleListener != null) Trace.Listeners.Remove(_ConsoleListener);
            if (_FileListener != null)
            {
                Trace.Listeners.Remove(_FileListener);
                _FileListener.Close();
            }
            _ConsoleListener = new ColoredConsoleTraceListener();
            Trace.Listeners.Add(_ConsoleListener);

            Directory.CreateDirectory(logDirectory);
            Assembly entry = Assembly.GetEntryAssembly();
            string program = entry != null ? entry.GetName().Name : AppDomain.CurrentDomain.FriendlyName;
            _FileListener = new TextWriterTraceListener(Path.Combine(logDirectory, program + ".log"));
            Trace.Listeners.Add(_FileListener);
            Trace.AutoFlush = true;
        }
    }
}
