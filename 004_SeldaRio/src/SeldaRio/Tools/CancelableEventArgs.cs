using System;

namespace SeldaRio.Tools
{
    /// <summary>
    /// Custom event arguments with support for cancelation inside Event handlers
    /// </summary>
    /// <remarks></remarks>
    public class CancelableEventArgs : EventArgs
    {
        /// <summary>
        /// Handlers set this to true to ask the raiser to stop; the raiser must read it after the
        /// event returns.
        /// </summary>
        private bool _Cancel;
        public bool Cancel {
            get { return _Cancel; }
            set { _Cancel = value; }
        }

        /// <summary>
        /// Creates the arguments with the cancelation preset.
        /// </summary>
        /// <param name="cancel">the default cancelation value</param>
        /// <remarks></remarks>
        public CancelableEventArgs(bool cancel) {
            _Cancel = cancel;
        }

        /// <summary>
        /// Creates new CancelableEventArgs with a default cancelation value of false
        /// </summary>
        /// <remarks></remarks>
        public CancelableEventArgs() {
            _Cancel = false;

        }
    }

    /// <summary>
    /// Exception Throwing support for Event handling
    /// </summary>
    /// <remarks></remarks>
    public class ExceptionThrownEventArgs : EventArgs
    {
        private Exception _Exception;
        public Exception Exception{
            get { return _Exception; }
        }

        private bool _handled;
        /// <summary>
        /// Handlers set this to signal the exception was dealt with; it starts false.
        /// </summary>
        public bool handled {
            get { return _handled; }
            set { _handled = value; }
        }

        /// <summary>
        /// Creates new Event Arguments for exception handling
        /// </summary>
        /// <param name="ex">The exception that will be passed to the Event handler</param>
        /// <remarks></remarks>
        public ExceptionThrownEventArgs(Exception ex) {
            _Exception = ex;

        }

    }

}
