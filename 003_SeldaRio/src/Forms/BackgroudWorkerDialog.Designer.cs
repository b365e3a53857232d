using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace SeldaRio.Forms
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public class BackgroudWorkerDialog : Form
    {
        private IContainer components;

        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            var resources = new ComponentResourceManager(typeof(BackgroudWorkerDialog));
            this.PictureBox1 = new PictureBox();
            this.ButtonCancel = new Button();
            this.ProgressBar = new ProgressBar();
            this.LabelMessage = new Label();
            ((System.ComponentModel.ISupportInitialize)this.PictureBox1).BeginInit();
            this.SuspendLayout();
            // 
            // PictureBox1
            // 
            resources.ApplyResources(this.PictureBox1, "PictureBox1");
            this.PictureBox1.Name = "PictureBox1";
            this.PictureBox1.TabStop = false;
            // 
            // ButtonCancel
            // 
            resources.ApplyResources(this.ButtonCancel, "ButtonCancel");
            this.ButtonCancel.Name = "ButtonCancel";
            this.ButtonCancel.UseVisualStyleBackColor = true;
            // 
            // ProgressBar
            // 
            resources.ApplyResources(this.ProgressBar, "ProgressBar");
            this.ProgressBar.Name = "ProgressBar";
            // 
            // LabelMessage
            // 
            resources.ApplyResources(this.LabelMessage, "LabelMessage");
            this.LabelMessage.Name = "LabelMessage";
            // 
            // NotifyingBackgroudWorkerDialog
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ControlBox = false;
            this.Controls.Add(this.ProgressBar);
            this.Controls.Add(this.ButtonCancel);
            this.Controls.Add(this.PictureBox1);
            this.Controls.Add(this.LabelMessage);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "NotifyingBackgroudWorkerDialog";
            this.ShowInTaskbar = false;
            ((System.ComponentModel.ISupportInitialize)this.PictureBox1).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        internal virtual PictureBox PictureBox1
        {
            get
            {
                return _PictureBox1;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _PictureBox1 = value;
            }
        }

        internal virtual Button ButtonCancel
        {
            get
            {
                return _ButtonCancel;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(ButtonCancel_Click);
                if (_ButtonCancel != null)
                {
                    _ButtonCancel.Click -= handler;
                }

                _ButtonCancel = value;
                if (_ButtonCancel != null)
                {
                    _ButtonCancel.Click += handler;
                }
            }
        }
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        [System.Runtime.CompilerServices.AccessedThroughProperty("PictureBox1")]
        private PictureBox _PictureBox1;
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        [System.Runtime.CompilerServices.AccessedThroughProperty("ButtonCancel")]
        private Button _ButtonCancel;
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        [System.Runtime.CompilerServices.AccessedThroughProperty("ProgressBar")]
        private ProgressBar _ProgressBar;

        internal virtual ProgressBar ProgressBar
        {
            get
            {
                return _ProgressBar;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _ProgressBar = value;
            }
        }

        internal virtual Label LabelMessage
        {
            get
            {
                return _LabelMessage;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _LabelMessage = value;
            }
        }
        private BackgroundWorker _Worker;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private EventHandler CancelEvent;
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        [System.Runtime.CompilerServices.AccessedThroughProperty("LabelMessage")]
        private Label _LabelMessage;

        public event EventHandler Cancel
        {
            add
            {
                EventHandler CancelEventHandler = CancelEvent;
                EventHandler CancelEventHandler2;
                do
                {
                    CancelEventHandler2 = CancelEventHandler;
                    var value2 = (EventHandler)Delegate.Combine((Delegate)CancelEventHandler2, (Delegate)value);
                    CancelEventHandler = System.Threading.Interlocked.CompareExchange(ref CancelEvent, value2, CancelEventHandler2);
                } while (CancelEventHandler != CancelEventHandler2);
            }

            remove
            {
                EventHandler CancelEventHandler = CancelEvent;
                EventHandler CancelEventHandler2;
                do
                {
                    CancelEventHandler2 = CancelEventHandler;
                    var value2 = (EventHandler)Delegate.Remove((Delegate)CancelEventHandler2, (Delegate)value);
                    CancelEventHandler = System.Threading.Interlocked.CompareExchange(ref CancelEvent, value2, CancelEventHandler2);
                } while (CancelEventHandler != CancelEventHandler2);
            }
        }

        public bool AutoCloseOnComplete
        {
            get
            {
                return _AutoCloseOnComplete;
            }

            set
            {
                _AutoCloseOnComplete = value;
            }
        }
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private bool _AutoCloseOnComplete;

        public BackgroudWorkerDialog()
        {
            AutoCloseOnComplete = true;

            // This call is required by the designer.
            this.InitializeComponent();
        }

        public BackgroudWorkerDialog(BackgroundWorker Worker) : this()
        {
            try
            {
                InitForm(Worker);
            }
            catch (Exception ex)
            {
                ErrorHandler(ex);
            }
        }

        public BackgroudWorkerDialog(BackgroundWorker Worker, string Message) : this()
        {
            try
            {
                InitForm(Worker);
                Text = Message;
                this.LabelMessage.Text = Message;
            }
            catch (Exception ex)
            {
                ErrorHandler(ex);
            }
        }

        private void ErrorHandler(Exception ex)
        {
            var dialog = new ExceptionDialog(ex);
            dialog.ShowDialog();
        }
        private void ErrorHandler(Exception ex, string Message)
        {
            var dialog = new ExceptionDialog(ex, Message);
            dialog.ShowDialog();
        }

        private void InitForm(BackgroundWorker Worker)
        {
            _Worker = Worker;
            if (_Worker == null) return;

            _Worker.RunWorkerCompleted += Worker_WorkCompleted;

            if (_Worker.WorkerSupportsCancellation)
            {
                this.ButtonCancel.Visible = true;
            }
            else
            {
                this.ButtonCancel.Visible = false;
            }

            if (_Worker.WorkerReportsProgress)
            {
                this.ProgressBar.Visible = true;
                this.ProgressBar.Maximum = 100;
                this.ProgressBar.Value = 0;

                _Worker.ProgressChanged += OnWorkProgressChanged;
            }
            else
            {
                this.ProgressBar.Visible = false;
            }
        }

        private delegate void SingleInteger(int @int);
        private void SetProgress(int progress)
        {
            if (!_Worker.WorkerReportsProgress) return;

            if (InvokeRequired)
            {
                Invoke(new SingleInteger(SetProgress), progress);
                return;
            }

            if (progress > this.ProgressBar.Maximum)
            {
                this.ProgressBar.Maximum = progress;
            }
            this.ProgressBar.Value = progress;
        }

        private void ButtonCancel_Click(object sender, EventArgs e)
        {
            _Worker.CancelAsync();
            CancelEvent?.Invoke(this, EventArgs.Empty);
        }

        private void OnCloseForm()
        {
            if (InvokeRequired)
            {
                Invoke(new MethodInvoker(OnCloseForm));
                return;
            }
            this.Close();
        }

        private void OnWorkProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            SetProgress(e.ProgressPercentage);
        }

        private void Worker_WorkCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            if (AutoCloseOnComplete)
            {
                OnCloseForm();
            }
        }
    }
}
