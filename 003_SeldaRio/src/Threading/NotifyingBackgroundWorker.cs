/*
 * Runs one unit of work on a BackgroundWorker and, when ShowDialog is set, shows a progress dialog
 * only if the work is still running after a 200 ms timer tick. DoWork stores the work and starts
 * the worker. Onworker_DoWork runs the work on the pool thread and keeps any exception in _error.
 * Onworker_RunWorkerCompleted stops the timer, closes the dialog and raises WorkCompleted with the
 * result, the kept error and the cancel flag. The delegate overloads wrap plain methods in small
 * adapters so all work goes through IBackgroundRunable, and the cancel methods reach the work only
 * if it implements ICancelable.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace SeldaRio.Threading
{
    [Obsolete("Will be superseded by .Net internal functions like TPL and Async/Await")]
    public class NotifyingBackgroundWorker : NotifyingBackgroundWorker.ICancelable, IDisposable
    {
        #region "Public"
        public event EventHandler<RunWorkerCompletedEventArgs> WorkCompleted;

        private bool _ShowDialog;
        public bool ShowDialog
        {
            get { return _ShowDialog; }
            set { _ShowDialog = value; }
        }

        public bool isBusy
        {
            get
            {
                return _worker.IsBusy;
            }
        }

        /// <summary>
        /// _work must be set before RunWorkerAsync because Onworker_DoWork reads it on the worker
        /// thread. The WinForms timer ticks through the calling thread's message loop, so the
        /// delayed dialog needs that thread to pump messages.
        /// </summary>
        public void DoWork(IBackgroundRunable Work)
        {
            _work = Work;
            _worker.RunWorkerAsync();
            if (_ShowDialog) _DelayWindow.Start();
        }

        public void DoWork(IBackgroundRunable Work, object Argument)
        {
            _work = Work;
            _worker.RunWorkerAsync(Argument);
            if (_ShowDialog) _DelayWindow.Start();
        }

        public void DoWork(MethodInvoker Work)
        {
            DoWork(new HelpTask(Work));
        }

        public void DoWork(DoWorkDelegate Work)
        {
            DoWork(new HelpTask2(Work));
        }

        public void DoWork(DoWorkDelegate Work, object Argument)
        {
            DoWork(new HelpTask2(Work), Argument);
        }

        #endregion

        #region "Private"
        private BackgroundWorker _worker;
        private System.Windows.Forms.Timer _DelayWindow;

        private IBackgroundRunable _work;
        private NotifyingBackgroudWorkerDialog _form;
        private Exception _error;

        /// <summary>
        /// Exceptions are caught here instead of being left to BackgroundWorker, so they travel
        /// through _error rather than e.Error. _error is cleared first so a previous run's failure
        /// does not leak into this one.
        /// </summary>
        private void Onworker_DoWork(object sender, DoWorkEventArgs e)
        {
            _error = null;
            try
            {
                _work.DoWork(e);
            }
            catch (Exception ex)
            {
                _error = ex;
            }
        }

        private void Onworker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            CloseForm();
            EventHandler<RunWorkerCompletedEventArgs> handler = WorkCompleted;
            // Result is passed only when not cancelled, because reading
            // RunWorkerCompletedEventArgs.Result after cancellation throws. e.Error is always null
            // here since Onworker_DoWork swallows exceptions.
            if (handler != null)
                handler(this, new RunWorkerCompletedEventArgs(e.Cancelled ? null : e.Result, _error, e.Cancelled));
        }

        private void CloseForm()
        {
            // The timer stops first, so work that finishes within 200 ms never shows the dialog. A
            // pending tick also cannot open the dialog after completion.
            _DelayWindow.Stop();
            if (_form == null) return;
            if (_form.InvokeRequired)
            {
                // Re-enters on the form's thread so Close runs where the form was created.
                _form.Invoke(new MethodInvoker(CloseForm));
            }
            else
            {
                if (_form.Visible) _form.Close();
            }
        }

        private void ShowForm()
        {
            // The dialog is created lazily on first display and then reused for later runs.
            if (_form == null) _form = new NotifyingBackgroudWorkerDialog(true);

            if (_form.InvokeRequired)
            {
                _form.Invoke(new MethodInvoker(ShowForm));
            }
            else
            {
                _form.Show(_work, null);
            }
        }

        private void ShowDialogForm()
        {
            if (_form == null) _form = new NotifyingBackgroudWorkerDialog(true);

            if (_form.InvokeRequired)
            {
                _form.Invoke(new MethodInvoker(ShowDialogForm));
            }
            else
            {
                _form.ShowDialog(_work, null);
            }
        }

        private void _DelayWindow_Tick(object sender, EventArgs e)
        {
            // Stopping before showing keeps the timer from ticking again. The modal ShowDialogForm
            // call does not return until CloseForm closes the form at completion.
            _DelayWindow.Stop();
            ShowDialogForm();
        }
        #endregion

        public NotifyingBackgroundWorker()
        {
            // The 200 ms interval is the delay before the dialog appears.
            _DelayWindow = new System.Windows.Forms.Timer() { Interval = 200 };
            _DelayWindow.Tick += _DelayWindow_Tick;
            _worker = new BackgroundWorker();
            _worker.DoWork += Onworker_DoWork;
            _worker.RunWorkerCompleted += Onworker_RunWorkerCompleted;
            _ShowDialog = false;
        }

        /// <summary>
        /// Adapter for a MethodInvoker, which ignores the DoWorkEventArgs, so that work can neither
        /// read the argument nor set a result.
        /// </summary>
        private class HelpTask : IBackgroundRunable
        {
            private MethodInvoker _work;

            public HelpTask(MethodInvoker Work)
            {
                _work = Work;
            }

            public void DoWork(DoWorkEventArgs e)
            {
                _work.Invoke();
            }
        }

        /// <summary>
        /// Adapter that passes the DoWorkEventArgs through, so the delegate can read e.Argument and
        /// set e.Result.
        /// </summary>
        private class HelpTask2 : IBackgroundRunable
        {
            private DoWorkDelegate _work;

            public HelpTask2(DoWorkDelegate Work)
            {
                _work = Work;
            }

            public void DoWork(DoWorkEventArgs e)
            {
                _work.Invoke(e);
            }
        }

        public delegate void DoWorkDelegate(DoWorkEventArgs e);

        public interface IBackgroundRunable
        {
            void DoWork(DoWorkEventArgs e);
        }

        public interface ICancelable
        {
            void BeginCancel();
            void EndCancel();
            void Cancel();
        }

        public interface IProgressReportable
        {
            int Progress { get; set; }
            int ProgressTotal { get; set; }

            event EventHandler ProgressChanged;
            event EventHandler ProgressTotalChanged;
        }

        public void BeginCancel()
        {
            // Work wrapped in HelpTask or HelpTask2 does not implement ICancelable, so for
            // delegate work all three cancel methods do nothing.
            ICancelable cancelable = _work as ICancelable;
            if (cancelable != null) cancelable.BeginCancel();
        }

        public void Cancel()
        {
            ICancelable cancelable = _work as ICancelable;
            if (cancelable != null) cancelable.Cancel();
        }

        public void EndCancel()
        {
            ICancelable cancelable = _work as ICancelable;
            if (cancelable != null) cancelable.EndCancel();
        }

        #region "IDisposable Support"
        private bool disposedValue; // To detect redundant calls

        // IDisposable
        protected virtual void Dispose(bool disposing)
        {
            // Only the lazily created dialog is disposed. The flag keeps a second Dispose call
            // from disposing it again.
            if (!this.disposedValue)
            {
                if (disposing)
                {
                    if (_form != null) _form.Dispose();
                }
            }
            this.disposedValue = true;
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        #endregion
    }
}
