using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace SeldaRio.Forms
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public class UnhandledExceptionDialog : Form
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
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
            var resources = new ComponentResourceManager(typeof(UnhandledExceptionDialog));
            this.SplitContainer1 = new SplitContainer();
            this.Panel1 = new Panel();
            this.labelMessage = new TextBox();
            this.Panel2 = new Panel();
            this.PictureBox1 = new PictureBox();
            this.Panel3 = new Panel();
            this.ButtonRestart = new Button();
            this.ButtonOK = new Button();
            this.ButtonDetail = new Button();
            this.SplitContainer1.Panel1.SuspendLayout();
            this.SplitContainer1.SuspendLayout();
            this.Panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)this.PictureBox1).BeginInit();
            this.Panel3.SuspendLayout();
            this.SuspendLayout();

            // SplitContainer1
            resources.ApplyResources(this.SplitContainer1, "SplitContainer1");
            this.SplitContainer1.FixedPanel = FixedPanel.Panel1;
            this.SplitContainer1.Name = "SplitContainer1";
            resources.ApplyResources(this.SplitContainer1.Panel1, "SplitContainer1.Panel1");
            this.SplitContainer1.Panel1.Controls.Add(this.Panel1);
            this.SplitContainer1.Panel1.Controls.Add(this.Panel3);
            resources.ApplyResources(this.SplitContainer1.Panel2, "SplitContainer1.Panel2");

            // Panel1
            resources.ApplyResources(this.Panel1, "Panel1");
            this.Panel1.Controls.Add(this.labelMessage);
            this.Panel1.Controls.Add(this.Panel2);
            this.Panel1.Controls.Add(this.PictureBox1);
            this.Panel1.Name = "Panel1";

            // labelMessage
            resources.ApplyResources(this.labelMessage, "labelMessage");
            this.labelMessage.BorderStyle = BorderStyle.None;
            this.labelMessage.Name = "labelMessage";
            this.labelMessage.ReadOnly = true;

            // Panel2
            resources.ApplyResources(this.Panel2, "Panel2");
            this.Panel2.Name = "Panel2";

            // PictureBox1
            resources.ApplyResources(this.PictureBox1, "PictureBox1");
            this.PictureBox1.Name = "PictureBox1";
            this.PictureBox1.TabStop = false;

            // Panel3
            resources.ApplyResources(this.Panel3, "Panel3");
            this.Panel3.Controls.Add(this.ButtonRestart);
            this.Panel3.Controls.Add(this.ButtonOK);
            this.Panel3.Controls.Add(this.ButtonDetail);
            this.Panel3.Name = "Panel3";

            // ButtonRestart
            resources.ApplyResources(this.ButtonRestart, "ButtonRestart");
            this.ButtonRestart.Name = "ButtonRestart";
            this.ButtonRestart.UseVisualStyleBackColor = true;

            // ButtonOK
            resources.ApplyResources(this.ButtonOK, "ButtonOK");
            this.ButtonOK.Name = "ButtonOK";
            this.ButtonOK.UseVisualStyleBackColor = true;

            // ButtonDetail
            resources.ApplyResources(this.ButtonDetail, "ButtonDetail");
            this.ButtonDetail.Name = "ButtonDetail";
            this.ButtonDetail.UseVisualStyleBackColor = true;

            // this
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ControlBox = false;
            this.Controls.Add(this.SplitContainer1);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "UnhandledExceptionDialog";
            this.ShowInTaskbar = false;
            this.TopMost = true;

            this.SplitContainer1.Panel1.ResumeLayout(false);
            this.SplitContainer1.ResumeLayout(false);
            this.Panel1.ResumeLayout(false);
            this.Panel1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)this.PictureBox1).EndInit();
            this.Panel3.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        internal virtual SplitContainer SplitContainer1
        {
            get
            {
                return _SplitContainer1;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _SplitContainer1 = value;
            }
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

        internal virtual Button ButtonDetail
        {
            get
            {
                return _ButtonDetail;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value2 = new EventHandler(ButtonDetail_Click);
                if (_ButtonDetail != null)
                {
                    _ButtonDetail.Click -= value2;
                }

                _ButtonDetail = value;
                if (_ButtonDetail != null)
                {
                    _ButtonDetail.Click += value2;
                }
            }
        }
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        [System.Runtime.CompilerServices.AccessedThroughProperty("SplitContainer1")]
        private SplitContainer _SplitContainer1;
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        [System.Runtime.CompilerServices.AccessedThroughProperty("PictureBox1")]
        private PictureBox _PictureBox1;
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        [System.Runtime.CompilerServices.AccessedThroughProperty("ButtonDetail")]
        private Button _ButtonDetail;

        internal virtual Button ButtonOK
        {
            get
            {
                return _ButtonOK;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value2 = new EventHandler(ButtonOK_Click);
                if (_ButtonOK != null)
                {
                    _ButtonOK.Click -= value2;
                }

                _ButtonOK = value;
                if (_ButtonOK != null)
                {
                    _ButtonOK.Click += value2;
                }
            }
        }
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        [System.Runtime.CompilerServices.AccessedThroughProperty("ButtonOK")]
        private Button _ButtonOK;

        internal virtual TextBox labelMessage
        {
            get
            {
                return _labelMessage;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value2 = new EventHandler(labelMessage_SizeChanged);
                EventHandler value3 = new EventHandler(labelMessage_TextChanged);
                if (_labelMessage != null)
                {
                    _labelMessage.SizeChanged -= value2;
                    _labelMessage.TextChanged -= value3;
                }

                _labelMessage = value;
                if (_labelMessage != null)
                {
                    _labelMessage.SizeChanged += value2;
                    _labelMessage.TextChanged += value3;
                }
            }
        }
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        [System.Runtime.CompilerServices.AccessedThroughProperty("labelMessage")]
        private TextBox _labelMessage;

        internal virtual Panel Panel3
        {
            get
            {
                return _Panel3;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Panel3 = value;
            }
        }
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        [System.Runtime.CompilerServices.AccessedThroughProperty("Panel3")]
        private Panel _Panel3;
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        [System.Runtime.CompilerServices.AccessedThroughProperty("Panel1")]
        private Panel _Panel1;
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        [System.Runtime.CompilerServices.AccessedThroughProperty("Panel2")]
        private Panel _Panel2;

        internal virtual Panel Panel1
        {
            get
            {
                return _Panel1;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Panel1 = value;
            }
        }

        internal virtual Panel Panel2
        {
            get
            {
                return _Panel2;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _Panel2 = value;
            }
        }

        internal virtual Button ButtonRestart
        {
            get
            {
                return _ButtonRestart;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value2 = new EventHandler(ButtonRestart_Click);
                if (_ButtonRestart != null)
                {
                    _ButtonRestart.Click -= value2;
                }

                _ButtonRestart = value;
                if (_ButtonRestart != null)
                {
                    _ButtonRestart.Click += value2;
                }
            }
        }
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        [System.Runtime.CompilerServices.AccessedThroughProperty("ButtonRestart")]
        private Button _ButtonRestart;
        ///<summary>Module specific variable to remember the exception to show</summary>
        private Exception _ex;

        public Exception Exception
        {
            get
            {
                return _ex;
            }
        }

        private bool _isExpanded;

        public UnhandledExceptionDialog()
        {
            _isExpanded = false;
            InitializeComponent();
            if (My.MyProject.Application.Info.Title != "")
            {
                Name = My.MyProject.Application.Info.Title;
            }
            else
            {
                Name = System.IO.Path.GetFileNameWithoutExtension(My.MyProject.Application.Info.AssemblyName);
            }
        }

        public UnhandledExceptionDialog(Exception ex, string Message) : this()
        {
            Init(ex, Message);
        }

        //<summary>Constructor</summary>
        //<param name="ex">Exception</param>
        public UnhandledExceptionDialog(Exception ex) : this(ex, null)
        {
        }

        public UnhandledExceptionDialog(string Message) : this(null, Message)
        {
        }

        public UnhandledExceptionDialog(object exobj) : this(exobj as Exception)
        {
        }

        //<summary>Pick up and show the exception error message</summary>
        private void Init(Exception ex, string Message)
        {
            _ex = ex;
            if (Message is object && !string.Equals(Message, string.Empty))
            {
                labelMessage.Text = Message;
            }

            var minLab1Height = SplitContainer1.SplitterDistance;
            Height = checked(minLab1Height + 38);
            //Use the OK button to close
            ButtonOK.Select();
            try
            {
                if (_ex is null)
                {
                    ButtonDetail.Visible = false;
                    Text = System.IO.Path.GetFileNameWithoutExtension(My.MyProject.Application.Info.AssemblyName);
                }
                else
                {
                    Text = System.IO.Path.GetFileNameWithoutExtension(My.MyProject.Application.Info.AssemblyName) + ": " + _ex.GetType().Name;
                }
                
            }
            catch (Exception exc)
            {
                Text = exc.Message;
            }
        }

        private void ButtonDetail_Click(object sender, EventArgs e)
        {
            if (_isExpanded)
                return;

            _isExpanded = true;
            this.Height = 500;

            var pg = new PropertyGrid();
            pg.Name = "PropertyGrid";
            this.SplitContainer1.Panel2.Controls.Add(pg);
            pg.Dock = DockStyle.Fill;

            //Allow resize
            this.FormBorderStyle = FormBorderStyle.Sizable;

            pg.SelectedObject = _ex;
            this.SplitContainer1.BorderStyle = BorderStyle.Fixed3D;
            this.ButtonDetail.Visible = false;
        }

        private void ButtonOK_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private bool TextFitinTextBox(string textToFit, TextBox textBox)
        {
            var font = textBox.Font; var rect = textBox.ClientRectangle;
            StringFormat frt;
            int chrCnt, my;
            using (var g = textBox.CreateGraphics())
            {
                frt = new StringFormat(StringFormatFlags.NoWrap);
                frt.LineAlignment = StringAlignment.Center;        // like TextBox, V_Center
                frt.Alignment = StringAlignment.Near;               // like TextBox, Left
                frt.Trimming = StringTrimming.EllipsisCharacter;   // shows ellipsis when text too long

                g.MeasureString(textToFit, font, rect.Size, frt, out chrCnt, out my);
            }

            return chrCnt < textToFit.Length;
        }

        private void labelMessage_SizeChanged(object sender, EventArgs e)
        {
            if (TextFitinTextBox(labelMessage.Text, labelMessage))
            {
                labelMessage.ScrollBars = ScrollBars.Vertical;
            }
            else
            {
                labelMessage.ScrollBars = ScrollBars.None;
            }
        }

        private void labelMessage_TextChanged(object sender, EventArgs e)
        {
            if (TextFitinTextBox(labelMessage.Text, labelMessage))
            {
                labelMessage.ScrollBars = ScrollBars.Vertical;
            }
            else
            {
                labelMessage.ScrollBars = ScrollBars.None;
            }
        }

        private void ButtonRestart_Click(object sender, EventArgs e)
        {
            Application.Restart();
        }
    }
}
