using VB = Microsoft.VisualBasic;
using SeldaRio.Forms;
using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
namespace SeldaRio.Threading
{
    public partial class NotifyingBackgroudWorkerDialog
    {
        public NotifyingBackgroudWorkerDialog() : base()
        {
            _NoWorker = false;
            InitializeComponent();
        }

        /// <summary>
        /// With NoWorker true, no NotifyingBackgroundWorker is created. The only code that closes
        /// the form is the WorkCompleted handler, so nothing in this class closes it.
        /// </summary>
        public NotifyingBackgroudWorkerDialog(bool NoWorker) : base()
        {
            _NoWorker = false;
            InitializeComponent();
            _NoWorker = NoWorker; // Don't move this line up
        }

        /// <summary>
        /// _Cancel and _Progress refer to the same object as _Work when it implements those
        /// interfaces. Otherwise they are null.
        /// </summary>
        private NotifyingBackgroundWorker.IBackgroundRunable _Work;
        private NotifyingBackgroundWorker.ICancelable _Cancel;
        private NotifyingBackgroundWorker.IProgressReportable _Progress;


        private bool _NoWorker;
        private NotifyingBackgroundWorker _Worker;

        /// <summary>
        /// Shows the form and opens to closes when the work is done.
        /// </summary>
        /// <param name="Work">The backround work to do</param>
        /// <param name="Message">The message to be displayed on the Dialog</param>
        /// <param name="Argument">The arguments to pass to the working method, read with the BackgroundWorker's DoWorkEventArgs.Argument property</param>
        public void Show(NotifyingBackgroundWorker.IBackgroundRunable Work, string Message, object Argument = null)
        {
            try
            {
                InitForm(Work);
                InitWorker(Argument);
                this.Text = Message;
                this.LabelMessage.Text = Message;
                Show();
            }
            catch (Exception ex)
            {
                ErrorHandler(ex);
            }
        }

        /// <summary>
        /// Shows the form as dialog and opens to closes when the work is done.
        /// </summary>
        /// <param name="Work">The backround work to do</param>
        /// <param name="Message">The message to be displayed on the Dialog</param>
        /// <param name="Argument">The arguments to pass to the working method, read with the BackgroundWorker's DoWorkEventArgs.Argument property</param>
        public void ShowDialog(NotifyingBackgroundWorker.IBackgroundRunable Work, string Message, object Argument = null)
        {
            try
            {
                InitForm(Work);
                InitWorker(Argument);
                this.Text = Message;
                this.LabelMessage.Text = Message;
                ShowDialog();
            }
            catch (Exception ex)
            {
                ErrorHandler(ex);
            }
        }

        /// <summary>
        /// Shows the form and opens to closes when the work is done.
        /// </summary>
        /// <param name="Work">The backround work to do</param>
        /// <param name="Argument">The arguments to pass to the working method, read with the BackgroundWorker's DoWorkEventArgs.Argument property</param>
        public void Show(NotifyingBackgroundWorker.IBackgroundRunable Work, object Argument = null)
        {
            try
            {
                InitForm(Work);
                InitWorker(Argument);
                Show();
            }
            catch (Exception ex)
            {
                ErrorHandler(ex);
            }
        }

        /// <summary>
        /// Shows the form as dialog and opens to closes when the work is done.
        /// </summary>
        /// <param name="Work">The backround work to do</param>
        /// <param name="Argument">The arguments to pass to the working method, read with the BackgroundWorker's DoWorkEventArgs.Argument property</param>
        public void ShowDialog(NotifyingBackgroundWorker.IBackgroundRunable Work, object Argument = null)
        {
            try
            {
                InitForm(Work);
                InitWorker(Argument);
                ShowDialog();
            }
            catch (Exception ex)
            {
                ErrorHandler(ex);
            }
        }


        private void ErrorHandler(Exception ex)
        {
            ExceptionDialog Dialog = new ExceptionDialog(ex);
            Dialog.ShowDialog();
        }

        private void ErrorHandler(Exception ex, string Message)
        {
            ExceptionDialog Dialog = new ExceptionDialog(ex, Message);
            Dialog.ShowDialog();
        }

        private void InitForm(NotifyingBackgroundWorker.IBackgroundRunable Work)
        {
            _Work = Work;
            // The as casts give null when the work lacks these capabilities. That null hides the
            // cancel button or the progress bar, and it turns SetProgress and SetProgressTotal
            // into no-ops.
            _Cancel = Work as NotifyingBackgroundWorker.ICancelable;
            _Progress = Work as NotifyingBackgroundWorker.IProgressReportable;

            if (_Cancel != null)
            {
                ButtonCancel.Visible = true;
            }
            else
            {
                ButtonCancel.Visible = false;
            }
            if (_Progress != null)
            {
                ProgressBar.Visible = true;
                // Maximum is set before Value. A starting Progress above ProgressTotal makes the
                // Value setter throw, and the calling Show or ShowDialog hands that exception to
                // ErrorHandler.
                ProgressBar.Maximum = _Progress.ProgressTotal;
                ProgressBar.Value = _Progress.Progress;

                // These handlers stay attached to the work object; this class never removes them.
                _Progress.ProgressChanged += OnWorkProgressChanged;
                _Progress.ProgressTotalChanged += OnWorkProgressTotalChanged;
            }
            else
            {
                ProgressBar.Visible = false;
            }
        }

        private void InitWorker(object Argument)
        {
            if (_NoWorker == false)
            {
                // A new worker is created for each Show or ShowDialog call, and the form
                // subscribes to its WorkCompleted event.
                _Worker = new NotifyingBackgroundWorker();
                _Worker.WorkCompleted += Worker_WorkCompleted;

                if (Argument == null)
                {
                    _Worker.DoWork(_Work);
                }
                else
                {
                    _Worker.DoWork(_Work, Argument);
                }
            }
        }

        private void SetProgress()
        {
            if (_Progress == null)
            {
                return;
            }

            if (this.InvokeRequired == true)
            {
                // The progress value is read again on the UI thread, so the bar shows the value
                // current at that moment, not the value at the time the event was raised.
                this.Invoke(new MethodInvoker(SetProgress));
                return;
            }

            // If the work reports past its total, the maximum is raised to match. For example,
            // with a total of 50 and progress of 60, Maximum becomes 60 and setting Value does not
            // throw.
            if (_Progress.Progress > ProgressBar.Maximum)
                ProgressBar.Maximum = _Progress.Progress;

            ProgressBar.Value = _Progress.Progress;
        }

        private void SetProgressTotal()
        {
            if (_Progress == null)
            {
                return;
            }

            if (this.InvokeRequired == true)
            {
                this.Invoke(new MethodInvoker(SetProgressTotal));
                return;
            }

            // A total below the current value pulls the bar's value down to the new maximum. A
            // negative total makes the setter throw.
            ProgressBar.Maximum = _Progress.ProgressTotal;

        }


        /// <summary>
        /// BeginCancel only asks the work to stop. The form stays open until WorkCompleted fires.
        /// </summary>
        private void ButtonCancel_Click(object sender, EventArgs e)
        {
            if (_Cancel != null)
            {
                _Cancel.BeginCancel();
            }
        }

        private void OnCloseForm()
        {
            if (this.InvokeRequired == true)
            {
                this.Invoke(new MethodInvoker(OnCloseForm));
                return;
            }

            this.Close();
        }


        #region EventHandler

        private void OnWorkProgressChanged(object sender, EventArgs e)
        {
            SetProgress();
        }

        private void OnWorkProgressTotalChanged(object sender, EventArgs e)
        {
            SetProgressTotal();
        }

        /// <summary>
        /// The form closes on every outcome. An error raised by the work is shown before closing.
        /// </summary>
        private void Worker_WorkCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            if (e.Error != null)
            {
                if (this.InvokeRequired == true)
                    this.Invoke(new Action<Exception>(ErrorHandler), e.Error);
                else
                    ErrorHandler(e.Error);
            }
            OnCloseForm();
        }

        #endregion
    }
}
