/*
 * Base class for work run by NotifyingBackgroundWorker. Subclasses implement OnDoWork and report
 * progress through Progress and ProgressTotal, whose setters raise change events. Cancellation
 * pairs a flag with a manual-reset wait handle. DoWork resets the handle for the duration of
 * OnDoWork and sets it again on exit, even when OnDoWork throws, which lets EndCancel block until
 * a running OnDoWork returns. Canceling is the only signal OnDoWork gets, so it has to read that
 * flag to stop early.
 */
using System;

namespace SeldaRio.Threading
{
    [Obsolete("Will be superseded by .Net internal functions like TPL and Async/Await")]
    public abstract class NotifyingBackgroundWorkerTask :
        NotifyingBackgroundWorker.IBackgroundRunable,
        NotifyingBackgroundWorker.ICancelable,
        NotifyingBackgroundWorker.IProgressReportable
    {
        protected NotifyingBackgroundWorkerTask()
            : base()
        {
            _progress = 0;
            // Progress starts on a default 0-of-100 scale until a subclass changes the total.
            _progressTotal = 100;
            // Created signaled, so EndCancel returns at once before any run has started.
            _CancelHandle = new System.Threading.EventWaitHandle(true, System.Threading.EventResetMode.ManualReset);
            _Canceling = false;
        }

        #region "IProgressReportable"
        public event EventHandler ProgressChanged;
        public event EventHandler ProgressTotalChanged;
        private int _progress;
        private int _progressTotal;

        public int Progress
        {
            get
            {
                return _progress;
            }
            set
            {
                _progress = value;
                EventHandler handler = ProgressChanged;
                if (handler != null) handler(this, EventArgs.Empty);
            }
        }
        public int ProgressTotal
        {
            get
            {
                return _progressTotal;
            }
            set
            {
                _progressTotal = value;
                EventHandler handler = ProgressTotalChanged;
                if (handler != null) handler(this, EventArgs.Empty);
            }
        }
        #endregion

        #region "ICanselable"
        private System.Threading.EventWaitHandle _CancelHandle;
        private bool _Canceling;

        public bool Canceling
        {
            get
            {
                return _Canceling;
            }
        }

        public void BeginCancel()
        {
            // Only raises the flag: the handle is reset by DoWork while work runs, so a later
            // EndCancel blocks until that work returns and returns at once when none runs.
            _Canceling = true;
        }

        public void Cancel()
        {
            BeginCancel();
            EndCancel();
        }

        public void EndCancel()
        {
            // Waits until the handle is set, which happens at the end of a running DoWork. Calling
            // it from inside OnDoWork would wait on its own run, because the handle stays reset
            // until that call returns.
            _CancelHandle.WaitOne();
        }

        #endregion

        #region "IBackgroundRunable"
        public void DoWork(System.ComponentModel.DoWorkEventArgs e)
        {
            // Clears any earlier cancel request so a new run starts fresh and holds EndCancel while
            // it runs, then signals again on exit to release waiters.
            _Canceling = false;
            // Runs after the flag is cleared, so a cancel request from an earlier run cannot reach
            // this one.
            _CancelHandle.Reset();
            try
            {
                OnDoWork(e);
            }
            finally
            {
                // Clearing the flag before Set means any waiter released by EndCancel reads
                // Canceling as false.
                _Canceling = false;
                _CancelHandle.Set();
            }
        }

        public abstract void OnDoWork(System.ComponentModel.DoWorkEventArgs e);
        #endregion

        /// <summary>
        /// Lets subclasses update progress with the same effect as the Progress setter.
        /// </summary>
        protected void SetProgress(int Value)
        {
            _progress = Value;
            EventHandler handler = ProgressChanged;
            if (handler != null) handler(this, EventArgs.Empty);
        }
        protected void SetProgressTotal(int Value)
        {
            _progressTotal = Value;
            EventHandler handler = ProgressChanged;
            if (handler != null) handler(this, EventArgs.Empty);
        }
    }
}
