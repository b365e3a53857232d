using VB = Microsoft.VisualBasic;
using SeldaRio.Forms;
using System;
using System.ComponentModel;
using System.Windows.Forms;
namespace SeldaRio.Threading
{
    public partial class BackgroudWorkerDialog
    {
        public BackgroudWorkerDialog() : base()
        {
            InitializeComponent();
        }

        private BackgroundWorker _Work;

        /// <summary>
        /// Shows the form and opens to closes when the work is done.
        /// </summary>
        /// <param name="Work">The backround work to do</param>
        /// <param name="Message">The message to be displayed on the Dialog</param>
        /// <param name="Argument">The arguments to pass to the working method, read with the BackgroundWorker's DoWorkEventArgs.Argument property</param>
        public void Show(BackgroundWorker Work, string Message, object Argument = null)
        {
            try
            {
                // Handlers are attached before the worker starts, so early progress and completion
                // reach this form.
                InitForm(Work);
                RunWorker(Argument);
                this.Text = Message;
                this.LabelMessage.Text = Message;
                Show();
            }
            catch (Exception ex)
            {
                // Every failure is shown in an ExceptionDialog and not passed to the caller. This
                // includes RunWorkerAsync throwing InvalidOperationException when the worker is
                // already busy.
                ErrorHandler(ex);
            }
        }

        /// <summary>
        /// Shows the form as dialog and opens to closes when the work is done.
        /// </summary>
        /// <param name="Work">The backround work to do</param>
        /// <param name="Message">The message to be displayed on the Dialog</param>
        /// <param name="Argument">The arguments to pass to the working method, read with the BackgroundWorker's DoWorkEventArgs.Argument property</param>
        public void ShowDialog(BackgroundWorker Work, string Message, object Argument = null)
        {
            try
            {
                InitForm(Work);
                RunWorker(Argument);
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
        public void Show(BackgroundWorker Work, object Argument = null)
        {
            try
            {
                InitForm(Work);
                RunWorker(Argument);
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
        public void ShowDialog(BackgroundWorker Work, object Argument = null)
        {
            try
            {
                InitForm(Work);
                RunWorker(Argument);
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

        /// <summary>
        /// The cancel button and the progress bar are shown only when the worker supports them. The
        /// handlers are added to the worker on every call, and this class never removes them.
        /// </summary>
        private void InitForm(BackgroundWorker Work)
        {
            _Work = Work;
            if (_Work.WorkerSupportsCancellation == true)
            {
                ButtonCancel.Visible = true;
            }
            else
            {
                ButtonCancel.Visible = false;
            }

            if (_Work.WorkerReportsProgress == true)
            {
                ProgressBar.Visible = true;
                // A maximum of 100 matches the 0 to 100 scale of ProgressPercentage.
                ProgressBar.Maximum = 100;
                ProgressBar.Value = 0;

                _Work.ProgressChanged += OnWorkProgressChanged;
            }
            else
            {
                ProgressBar.Visible = false;
            }

            // The form closes on every outcome: success, error or cancellation. The result and
            // error in the completion arguments are not read here.
            _Work.RunWorkerCompleted += Worker_WorkCompleted;
        }


        private void RunWorker(object Argument)
        {
            _Work.RunWorkerAsync(Argument);
        }


        private void SetProgress(float Progress)
        {
            if (this.InvokeRequired == true)
            {
                // Invoke blocks the calling thread until the UI thread has updated the bar.
                this.Invoke(new Action<float>(SetProgress), Progress);
                return;
            }

            // Seting the value higher then the Maximum will throw an error.
            if (Progress > ProgressBar.Maximum)
            {
                // The maximum grows instead of the call throwing. For example, a report of 130
                // sets both Maximum and Value to 130. The maximum never shrinks back.
                ProgressBar.Maximum = checked((int)Math.Round(Progress));
            }

            ProgressBar.Value = checked((int)Math.Round(Progress));

        }


        /// <summary>
        /// CancelAsync only sets CancellationPending. The work must check that flag, and the form
        /// closes only when the completion event fires.
        /// </summary>
        private void ButtonCancel_Click(object sender, EventArgs e)
        {
            if (_Work.WorkerSupportsCancellation == true)
            {
                _Work.CancelAsync();
            }
        }

        /// <summary>
        /// Close must run on the thread that owns the form, so calls from the worker thread are
        /// marshalled with Invoke.
        /// </summary>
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

        private void OnWorkProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            SetProgress(e.ProgressPercentage);
        }


        private void Worker_WorkCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            OnCloseForm();
        }

        #endregion
    }
}
