/*
 * Routes unhandled exceptions from the WinForms message loop and from the whole AppDomain to one
 * process-wide treatment: log them as critical, break into an attached debugger, show
 * UnhandledExceptionDialog unless NoExceptionDialogs is set, and end the process.
 * SetUpDefaultErrorDialogs installs both handlers and must be called before the failures it should
 * catch. Shared static flags govern subscription and dialog suppression.
 */
using System;
using System.Windows.Forms;
using SeldaRio.Forms;
using SeldaRio.Logging;

namespace SeldaRio.Logging
{
    public class LoggingForms
    {
        /// <summary>
        /// Guards the subscriptions so that repeated setup calls attach each handler only once.
        /// </summary>
        static bool InitialSetupDone = false;
        private static bool ExReports;

        static LoggingForms()
        {
            NoExceptionDialogs = false;
        }

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private static bool _NoExceptionDialogs;
        /// <summary>
        /// Set to true to Suppress output of Exceptions
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        /// <remarks></remarks>
        public static bool NoExceptionDialogs
        {
            get
            {
                return _NoExceptionDialogs;
            }
            set
            {
                _NoExceptionDialogs = value;
            }
        }

        /// <summary>
        /// Adds Handlers for Unhandled Exceptions in Winforms and the base AppDomain
        /// </summary>
        public static  void SetUpDefaultErrorDialogs(bool ExceptionReports = false)
        {
            // ExReports is overwritten on every call, even after the handlers are already
            // attached.
            ExReports = ExceptionReports;
            if (InitialSetupDone) return;
            InitialSetupDone = true;
            // Application.ThreadException covers exceptions thrown on the UI thread's message
            // loop; AppDomain.UnhandledException covers those from other threads.
            Application.ThreadException += ThreadException;
            AppDomain.CurrentDomain.UnhandledException += UnhandledExceptionOccured;
        }

        private static void UnhandledExceptionOccured(object sender, UnhandledExceptionEventArgs e)
        {
            LogManager.DefLogger.Critical( e.ExceptionObject);
            // With a debugger attached, execution stops here first, before any dialog is created.
            if (System.Diagnostics.Debugger.IsAttached)
            {
                System.Diagnostics.Debugger.Break();
            }
            var fd = new UnhandledExceptionDialog(e.ExceptionObject);
            try
            {
                if (!NoExceptionDialogs)
                    fd.ShowDialog();
            }
            catch (Exception ex)
            {
                if (!NoExceptionDialogs)
                    fd.ShowDialog();
            }
            finally
            {
                // Exit runs in finally, so the process always terminates with code -1 after this
                // handler, whether the dialog was shown, suppressed or threw.
                Environment.Exit(-1);
            }
        }

        /// <summary>
        /// This handles the Unhandled Exception in a WinForms App not threaded.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        /// <returns></returns>
        /// <remarks></remarks>
        private static void ThreadException(object sender, System.Threading.ThreadExceptionEventArgs e)
        {
            LogManager.DefLogger.Critical(  e.Exception);
            if (System.Diagnostics.Debugger.IsAttached)
            {
                System.Diagnostics.Debugger.Break();
            }
            var fd = new UnhandledExceptionDialog(e.Exception);
           
            try
            {
                if(!NoExceptionDialogs)
                    fd.ShowDialog();
            }catch(Exception ex)
            {
                if (!NoExceptionDialogs)
                    fd.ShowDialog();
            }
            finally{
                // Like the AppDomain handler, this ends the process with code -1 rather than
                // letting the message loop continue after the exception.
                Environment.Exit(-1);
            }

        }
    }
}
