using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace SeldaRio.Forms
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class WebDownload : Form
    {

        // Form overrides dispose to clean up the component list.
        [DebuggerNonUserCode()]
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

        // Required by the Windows Form Designer
        private System.ComponentModel.IContainer components;

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(WebDownload));
            Panel1 = new System.Windows.Forms.Panel();
            ProgressBar = new System.Windows.Forms.ProgressBar();
            ButtonAbort = new System.Windows.Forms.Button();
            SplitContainer1 = new System.Windows.Forms.SplitContainer();
            TextBoxError = new System.Windows.Forms.TextBox();
            LabelTime = new System.Windows.Forms.Label();
            LabelSpeed = new System.Windows.Forms.Label();
            LabelETA = new System.Windows.Forms.Label();
            LabelBytes = new System.Windows.Forms.Label();
            PictureBoxFailure = new System.Windows.Forms.PictureBox();
            PictureBoxDone = new System.Windows.Forms.PictureBox();
            PictureBoxLoading = new System.Windows.Forms.PictureBox();
            Panel1.SuspendLayout();
            SplitContainer1.Panel1.SuspendLayout();
            SplitContainer1.Panel2.SuspendLayout();
            SplitContainer1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)PictureBoxFailure).BeginInit();
            ((System.ComponentModel.ISupportInitialize)PictureBoxDone).BeginInit();
            ((System.ComponentModel.ISupportInitialize)PictureBoxLoading).BeginInit();
            SuspendLayout();
            // 
            // Panel1
            // 
            Panel1.Controls.Add(ProgressBar);
            Panel1.Controls.Add(ButtonAbort);
            Panel1.Dock = DockStyle.Top;
            Panel1.Location = new System.Drawing.Point(0, 0);
            Panel1.Name = "Panel1";
            Panel1.Size = new System.Drawing.Size(428, 34);
            Panel1.TabIndex = 2;
            // 
            // ProgressBar
            // 
            ProgressBar.Dock = DockStyle.Fill;
            ProgressBar.Location = new System.Drawing.Point(0, 0);
            ProgressBar.Name = "ProgressBar";
            ProgressBar.Size = new System.Drawing.Size(384, 34);
            ProgressBar.TabIndex = 2;
            // 
            // ButtonAbort
            // 
            ButtonAbort.Dock = DockStyle.Right;
            ButtonAbort.Image = (System.Drawing.Image)resources.GetObject("ButtonAbort.Image");
            ButtonAbort.Location = new System.Drawing.Point(384, 0);
            ButtonAbort.Name = "ButtonAbort";
            ButtonAbort.Size = new System.Drawing.Size(44, 34);
            ButtonAbort.TabIndex = 3;
            ButtonAbort.UseVisualStyleBackColor = true;
            // 
            // SplitContainer1
            // 
            SplitContainer1.Dock = DockStyle.Fill;
            SplitContainer1.Location = new System.Drawing.Point(0, 34);
            SplitContainer1.Name = "SplitContainer1";
            // 
            // SplitContainer1.Panel1
            // 
            SplitContainer1.Panel1.Controls.Add(TextBoxError);
            SplitContainer1.Panel1.Controls.Add(LabelTime);
            SplitContainer1.Panel1.Controls.Add(LabelSpeed);
            SplitContainer1.Panel1.Controls.Add(LabelETA);
            SplitContainer1.Panel1.Controls.Add(LabelBytes);
            // 
            // SplitContainer1.Panel2
            // 
            SplitContainer1.Panel2.Controls.Add(PictureBoxFailure);
            SplitContainer1.Panel2.Controls.Add(PictureBoxDone);
            SplitContainer1.Panel2.Controls.Add(PictureBoxLoading);
            SplitContainer1.Size = new System.Drawing.Size(428, 44);
            SplitContainer1.SplitterDistance = 380;
            SplitContainer1.TabIndex = 5;
            // 
            // TextBoxError
            // 
            TextBoxError.BackColor = System.Drawing.SystemColors.Control;
            TextBoxError.Dock = DockStyle.Fill;
            TextBoxError.ForeColor = System.Drawing.Color.Red;
            TextBoxError.Location = new System.Drawing.Point(0, 0);
            TextBoxError.Multiline = true;
            TextBoxError.Name = "TextBoxError";
            TextBoxError.Size = new System.Drawing.Size(380, 44);
            TextBoxError.TabIndex = 4;
            TextBoxError.Visible = false;
            // 
            // LabelTime
            // 
            LabelTime.AutoSize = true;
            LabelTime.Location = new System.Drawing.Point(187, 3);
            LabelTime.Name = "LabelTime";
            LabelTime.Size = new System.Drawing.Size(68, 13);
            LabelTime.TabIndex = 3;
            LabelTime.Text = "00:00:00 min";
            // 
            // LabelSpeed
            // 
            LabelSpeed.AutoSize = true;
            LabelSpeed.Location = new System.Drawing.Point(3, 22);
            LabelSpeed.Name = "LabelSpeed";
            LabelSpeed.Size = new System.Drawing.Size(39, 13);
            LabelSpeed.TabIndex = 2;
            LabelSpeed.Text = "Label1";
            // 
            // LabelETA
            // 
            LabelETA.AutoSize = true;
            LabelETA.Location = new System.Drawing.Point(187, 22);
            LabelETA.Name = "LabelETA";
            LabelETA.Size = new System.Drawing.Size(68, 13);
            LabelETA.TabIndex = 1;
            LabelETA.Text = "00:00:00 min";
            // 
            // LabelBytes
            // 
            LabelBytes.AutoSize = true;
            LabelBytes.Location = new System.Drawing.Point(3, 3);
            LabelBytes.Name = "LabelBytes";
            LabelBytes.Size = new System.Drawing.Size(39, 13);
            LabelBytes.TabIndex = 0;
            LabelBytes.Text = "Label1";
            // 
            // PictureBoxFailure
            // 
            PictureBoxFailure.Dock = DockStyle.Fill;
            PictureBoxFailure.Image = (System.Drawing.Image)resources.GetObject("PictureBoxFailure.Image");
            PictureBoxFailure.Location = new System.Drawing.Point(0, 0);
            PictureBoxFailure.Name = "PictureBoxFailure";
            PictureBoxFailure.Size = new System.Drawing.Size(44, 44);
            PictureBoxFailure.SizeMode = PictureBoxSizeMode.StretchImage;
            PictureBoxFailure.TabIndex = 2;
            PictureBoxFailure.TabStop = false;
            // 
            // PictureBoxDone
            // 
            PictureBoxDone.Dock = DockStyle.Fill;
            PictureBoxDone.Image = (System.Drawing.Image)resources.GetObject("PictureBoxDone.Image");
            PictureBoxDone.Location = new System.Drawing.Point(0, 0);
            PictureBoxDone.Name = "PictureBoxDone";
            PictureBoxDone.Size = new System.Drawing.Size(44, 44);
            PictureBoxDone.SizeMode = PictureBoxSizeMode.StretchImage;
            PictureBoxDone.TabIndex = 1;
            PictureBoxDone.TabStop = false;
            // 
            // PictureBoxLoading
            // 
            PictureBoxLoading.Dock = DockStyle.Fill;
            PictureBoxLoading.Image = (System.Drawing.Image)resources.GetObject("PictureBoxLoading.Image");
            PictureBoxLoading.Location = new System.Drawing.Point(0, 0);
            PictureBoxLoading.Name = "PictureBoxLoading";
            PictureBoxLoading.Size = new System.Drawing.Size(44, 44);
            PictureBoxLoading.SizeMode = PictureBoxSizeMode.StretchImage;
            PictureBoxLoading.TabIndex = 0;
            PictureBoxLoading.TabStop = false;
            // 
            // WebDownload
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            ClientSize = new System.Drawing.Size(428, 78);
            ControlBox = false;
            Controls.Add(SplitContainer1);
            Controls.Add(Panel1);
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "WebDownload";
            Text = "WebDownload";
            Panel1.ResumeLayout(false);
            SplitContainer1.Panel1.ResumeLayout(false);
            SplitContainer1.Panel1.PerformLayout();
            SplitContainer1.Panel2.ResumeLayout(false);
            SplitContainer1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)PictureBoxFailure).EndInit();
            ((System.ComponentModel.ISupportInitialize)PictureBoxDone).EndInit();
            ((System.ComponentModel.ISupportInitialize)PictureBoxLoading).EndInit();
            ResumeLayout(false);
        }

        internal virtual ProgressBar ProgressBar
        {
            get
            {
                return _ProgressBar;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ProgressBar = value;
            }
        }

        private ProgressBar _ProgressBar;
        internal virtual Button ButtonAbort
        {
            get
            {
                return _ButtonAbort;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value1 = ButtonAbort_Click;
                if (_ButtonAbort != null)
                {
                    _ButtonAbort.Click -= value1;
                }

                _ButtonAbort = value;
                if (_ButtonAbort != null)
                {
                    _ButtonAbort.Click += value1;
                }
            }
        }

        private Button _ButtonAbort;
        internal virtual Panel Panel1
        {
            get
            {
                return _Panel1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Panel1 = value;
            }
        }

        private Panel _Panel1;
        internal virtual SplitContainer SplitContainer1
        {
            get
            {
                return _SplitContainer1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _SplitContainer1 = value;
            }
        }

        private SplitContainer _SplitContainer1;
        internal virtual PictureBox PictureBoxLoading
        {
            get
            {
                return _PictureBoxLoading;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _PictureBoxLoading = value;
            }
        }

        private PictureBox _PictureBoxLoading;
        internal virtual PictureBox PictureBoxDone
        {
            get
            {
                return _PictureBoxDone;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _PictureBoxDone = value;
            }
        }

        private PictureBox _PictureBoxDone;
        internal virtual Label LabelBytes
        {
            get
            {
                return _LabelBytes;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _LabelBytes = value;
            }
        }

        private Label _LabelBytes;
        internal virtual PictureBox PictureBoxFailure
        {
            get
            {
                return _PictureBoxFailure;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _PictureBoxFailure = value;
            }
        }

        private PictureBox _PictureBoxFailure;
        internal virtual Label LabelETA
        {
            get
            {
                return _LabelETA;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _LabelETA = value;
            }
        }

        private Label _LabelETA;
        internal virtual Label LabelSpeed
        {
            get
            {
                return _LabelSpeed;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _LabelSpeed = value;
            }
        }

        private Label _LabelSpeed;
        internal virtual Label LabelTime
        {
            get
            {
                return _LabelTime;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _LabelTime = value;
            }
        }

        private Label _LabelTime;
        internal virtual TextBox TextBoxError
        {
            get
            {
                return _TextBoxError;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _TextBoxError = value;
            }
        }

        private TextBox _TextBoxError;
    }
}
