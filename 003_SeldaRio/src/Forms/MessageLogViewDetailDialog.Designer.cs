using System;
using System.Drawing;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic.CompilerServices;
namespace SeldaRio.Forms
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class MessageLogViewDetailDialog : System.Windows.Forms.Form
    {

        // Form overrides dispose to clean up the component list.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components is object)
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
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(MessageLogViewDetailDialog));
            ButtonOK = new System.Windows.Forms.Button();
            TabControl1 = new System.Windows.Forms.TabControl();
            TabPage1 = new System.Windows.Forms.TabPage();
            TextBoxMessage = new System.Windows.Forms.TextBox();
            Panel2 = new System.Windows.Forms.Panel();
            PictureBoxDebug = new System.Windows.Forms.PictureBox();
            PictureBoxSuccess = new System.Windows.Forms.PictureBox();
            PictureBoxInfo = new System.Windows.Forms.PictureBox();
            PictureBoxWarning = new System.Windows.Forms.PictureBox();
            PictureBoxError = new System.Windows.Forms.PictureBox();
            LabelEventType = new System.Windows.Forms.Label();
            TabPage2 = new System.Windows.Forms.TabPage();
            ListViewDetails = new System.Windows.Forms.ListView();
            ColumnHeader1 = new System.Windows.Forms.ColumnHeader();
            ColumnHeader2 = new System.Windows.Forms.ColumnHeader();
            Panel1 = new System.Windows.Forms.Panel();
            TabControl1.SuspendLayout();
            TabPage1.SuspendLayout();
            Panel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)PictureBoxDebug).BeginInit();
            ((System.ComponentModel.ISupportInitialize)PictureBoxSuccess).BeginInit();
            ((System.ComponentModel.ISupportInitialize)PictureBoxInfo).BeginInit();
            ((System.ComponentModel.ISupportInitialize)PictureBoxWarning).BeginInit();
            ((System.ComponentModel.ISupportInitialize)PictureBoxError).BeginInit();
            TabPage2.SuspendLayout();
            Panel1.SuspendLayout();
            SuspendLayout();
            // 
            // ButtonOK
            // 
            resources.ApplyResources(ButtonOK, "ButtonOK");
            ButtonOK.Name = "ButtonOK";
            ButtonOK.UseVisualStyleBackColor = true;
            // 
            // TabControl1
            // 
            TabControl1.Controls.Add(TabPage1);
            TabControl1.Controls.Add(TabPage2);
            resources.ApplyResources(TabControl1, "TabControl1");
            TabControl1.Name = "TabControl1";
            TabControl1.SelectedIndex = 0;
            // 
            // TabPage1
            // 
            TabPage1.Controls.Add(TextBoxMessage);
            TabPage1.Controls.Add(Panel2);
            resources.ApplyResources(TabPage1, "TabPage1");
            TabPage1.Name = "TabPage1";
            TabPage1.UseVisualStyleBackColor = true;
            // 
            // TextBoxMessage
            // 
            TextBoxMessage.BackColor = Color.White;
            TextBoxMessage.BorderStyle = System.Windows.Forms.BorderStyle.None;
            resources.ApplyResources(TextBoxMessage, "TextBoxMessage");
            TextBoxMessage.Name = "TextBoxMessage";
            TextBoxMessage.ReadOnly = true;
            // 
            // Panel2
            // 
            Panel2.Controls.Add(PictureBoxWarning);
            Panel2.Controls.Add(PictureBoxDebug);
            Panel2.Controls.Add(PictureBoxSuccess);
            Panel2.Controls.Add(PictureBoxInfo);
            Panel2.Controls.Add(PictureBoxError);
            Panel2.Controls.Add(LabelEventType);
            resources.ApplyResources(Panel2, "Panel2");
            Panel2.Name = "Panel2";
            // 
            // PictureBoxDebug
            // 
            resources.ApplyResources(PictureBoxDebug, "PictureBoxDebug");
            PictureBoxDebug.Name = "PictureBoxDebug";
            PictureBoxDebug.TabStop = false;
            // 
            // PictureBoxSuccess
            // 
            resources.ApplyResources(PictureBoxSuccess, "PictureBoxSuccess");
            PictureBoxSuccess.Name = "PictureBoxSuccess";
            PictureBoxSuccess.TabStop = false;
            // 
            // PictureBoxInfo
            // 
            resources.ApplyResources(PictureBoxInfo, "PictureBoxInfo");
            PictureBoxInfo.Name = "PictureBoxInfo";
            PictureBoxInfo.TabStop = false;
            // 
            // PictureBoxWarning
            // 
            resources.ApplyResources(PictureBoxWarning, "PictureBoxWarning");
            PictureBoxWarning.Name = "PictureBoxWarning";
            PictureBoxWarning.TabStop = false;
            // 
            // PictureBoxError
            // 
            resources.ApplyResources(PictureBoxError, "PictureBoxError");
            PictureBoxError.Name = "PictureBoxError";
            PictureBoxError.TabStop = false;
            // 
            // LabelEventType
            // 
            resources.ApplyResources(LabelEventType, "LabelEventType");
            LabelEventType.Name = "LabelEventType";
            // 
            // TabPage2
            // 
            TabPage2.Controls.Add(ListViewDetails);
            resources.ApplyResources(TabPage2, "TabPage2");
            TabPage2.Name = "TabPage2";
            TabPage2.UseVisualStyleBackColor = true;
            // 
            // ListViewDetails
            // 
            ListViewDetails.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] { ColumnHeader1, ColumnHeader2 });
            resources.ApplyResources(ListViewDetails, "ListViewDetails");
            ListViewDetails.FullRowSelect = true;
            ListViewDetails.Name = "ListViewDetails";
            ListViewDetails.UseCompatibleStateImageBehavior = false;
            ListViewDetails.View = System.Windows.Forms.View.Details;
            // 
            // ColumnHeader1
            // 
            resources.ApplyResources(ColumnHeader1, "ColumnHeader1");
            // 
            // ColumnHeader2
            // 
            resources.ApplyResources(ColumnHeader2, "ColumnHeader2");
            // 
            // Panel1
            // 
            Panel1.Controls.Add(ButtonOK);
            resources.ApplyResources(Panel1, "Panel1");
            Panel1.Name = "Panel1";
            // 
            // MessageLogViewDetailDialog
            // 
            resources.ApplyResources(this, "$this");
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            ControlBox = false;
            Controls.Add(TabControl1);
            Controls.Add(Panel1);
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "MessageLogViewDetailDialog";
            ShowIcon = false;
            ShowInTaskbar = false;
            TopMost = true;
            TabControl1.ResumeLayout(false);
            TabPage1.ResumeLayout(false);
            TabPage1.PerformLayout();
            Panel2.ResumeLayout(false);
            Panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)PictureBoxDebug).EndInit();
            ((System.ComponentModel.ISupportInitialize)PictureBoxSuccess).EndInit();
            ((System.ComponentModel.ISupportInitialize)PictureBoxInfo).EndInit();
            ((System.ComponentModel.ISupportInitialize)PictureBoxWarning).EndInit();
            ((System.ComponentModel.ISupportInitialize)PictureBoxError).EndInit();
            TabPage2.ResumeLayout(false);
            Panel1.ResumeLayout(false);
            ResumeLayout(false);
        }

        private System.Windows.Forms.Button _ButtonOK;

        internal virtual System.Windows.Forms.Button ButtonOK
        {
            get
            {
                return _ButtonOK;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value1 = new EventHandler(ButtonOK_Click);
                if (_ButtonOK != null)
                {
                    _ButtonOK.Click -= value1;
                }

                _ButtonOK = value;
                if (_ButtonOK != null)
                {
                    _ButtonOK.Click += value1;
                }
            }
        }

        private System.Windows.Forms.TabControl _TabControl1;

        internal virtual System.Windows.Forms.TabControl TabControl1
        {
            get
            {
                return _TabControl1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _TabControl1 = value;
            }
        }

        private System.Windows.Forms.TabPage _TabPage1;

        internal virtual System.Windows.Forms.TabPage TabPage1
        {
            get
            {
                return _TabPage1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _TabPage1 = value;
            }
        }

        private System.Windows.Forms.TextBox _TextBoxMessage;

        internal virtual System.Windows.Forms.TextBox TextBoxMessage
        {
            get
            {
                return _TextBoxMessage;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _TextBoxMessage = value;
            }
        }

        private System.Windows.Forms.Label _LabelEventType;

        internal virtual System.Windows.Forms.Label LabelEventType
        {
            get
            {
                return _LabelEventType;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _LabelEventType = value;
            }
        }

        private System.Windows.Forms.PictureBox _PictureBoxDebug;

        internal virtual System.Windows.Forms.PictureBox PictureBoxDebug
        {
            get
            {
                return _PictureBoxDebug;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _PictureBoxDebug = value;
            }
        }

        private System.Windows.Forms.TabPage _TabPage2;

        internal virtual System.Windows.Forms.TabPage TabPage2
        {
            get
            {
                return _TabPage2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _TabPage2 = value;
            }
        }

        private System.Windows.Forms.ListView _ListViewDetails;

        internal virtual System.Windows.Forms.ListView ListViewDetails
        {
            get
            {
                return _ListViewDetails;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value1 = new EventHandler(ListViewDetails_DoubleClick);
                if (_ListViewDetails != null)
                {
                    _ListViewDetails.DoubleClick -= value1;
                }

                _ListViewDetails = value;
                if (_ListViewDetails != null)
                {
                    _ListViewDetails.DoubleClick += value1;
                }
            }
        }

        private System.Windows.Forms.ColumnHeader _ColumnHeader1;

        internal virtual System.Windows.Forms.ColumnHeader ColumnHeader1
        {
            get
            {
                return _ColumnHeader1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ColumnHeader1 = value;
            }
        }

        private System.Windows.Forms.ColumnHeader _ColumnHeader2;

        internal virtual System.Windows.Forms.ColumnHeader ColumnHeader2
        {
            get
            {
                return _ColumnHeader2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ColumnHeader2 = value;
            }
        }

        private System.Windows.Forms.PictureBox _PictureBoxError;

        internal virtual System.Windows.Forms.PictureBox PictureBoxError
        {
            get
            {
                return _PictureBoxError;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _PictureBoxError = value;
            }
        }

        private System.Windows.Forms.PictureBox _PictureBoxInfo;

        internal virtual System.Windows.Forms.PictureBox PictureBoxInfo
        {
            get
            {
                return _PictureBoxInfo;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _PictureBoxInfo = value;
            }
        }

        private System.Windows.Forms.PictureBox _PictureBoxWarning;

        internal virtual System.Windows.Forms.PictureBox PictureBoxWarning
        {
            get
            {
                return _PictureBoxWarning;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _PictureBoxWarning = value;
            }
        }

        private System.Windows.Forms.PictureBox _PictureBoxSuccess;

        internal virtual System.Windows.Forms.PictureBox PictureBoxSuccess
        {
            get
            {
                return _PictureBoxSuccess;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _PictureBoxSuccess = value;
            }
        }

        private System.Windows.Forms.Panel _Panel2;

        internal virtual System.Windows.Forms.Panel Panel2
        {
            get
            {
                return _Panel2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Panel2 = value;
            }
        }

        private System.Windows.Forms.Panel _Panel1;

        internal virtual System.Windows.Forms.Panel Panel1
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
    }
}
