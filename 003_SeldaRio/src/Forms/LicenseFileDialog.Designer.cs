using System.Runtime.CompilerServices;
using Microsoft.VisualBasic.CompilerServices;
namespace SeldaRio.Forms
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    internal class LicenseFileDialog : System.Windows.Forms.Form
    {
        private System.ComponentModel.IContainer components;

        private System.Windows.Forms.GroupBox _GroupBox1;
        private System.Windows.Forms.TextBox _TextBoxSerialNumber;
        private System.Windows.Forms.GroupBox _GroupBox2;
        private System.Windows.Forms.GroupBox _GroupBox3;
        private System.Windows.Forms.OpenFileDialog _OpenFileDialogMain;
        private System.Windows.Forms.TextBox _TextBoxLicenseFilePath;
        private System.Windows.Forms.Label _Label1;
        private System.Windows.Forms.PictureBox _PicBoxUnlocked;
        private System.Windows.Forms.PictureBox _PicBoxLocked;
        private System.Windows.Forms.TabControl _TabControlLicenseData;
        private System.Windows.Forms.TabPage _TabPageGeneral;
        private System.Windows.Forms.TabPage _TabPageDetail;
        private System.Windows.Forms.PropertyGrid _PropertyGridLicenseDetail;
        private System.Windows.Forms.Label _Label5;
        private System.Windows.Forms.TextBox _TextBoxLicenseHolder;
        private System.Windows.Forms.Label _Label2;
        private System.Windows.Forms.TextBox _TextBoxLicenseType;
        private System.Windows.Forms.Label _LabelLicenseState;
        private System.Windows.Forms.Label _Label3;
        private System.Windows.Forms.TextBox _TextBoxComment;
        private System.Windows.Forms.TextBox _TextBoxInfo;
        private SeldaRio.Localization.LocalizedText _LicenseValidMessage;
        private SeldaRio.Localization.LocalizedText _LicenseInvalidMessage;
        private SeldaRio.Localization.LocalizedText _NoLicenseFileMessage;

        public LicenseFileDialog()
        {
            InitializeComponent();
        }

        [global::System.Diagnostics.DebuggerNonUserCode()]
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

        [global::System.Diagnostics.DebuggerStepThrough()]

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LicenseFileDialog));
            this.GroupBox1 = new System.Windows.Forms.GroupBox();
            this.TextBoxSerialNumber = new System.Windows.Forms.TextBox();
            this.GroupBox2 = new System.Windows.Forms.GroupBox();
            this.TabControlLicenseData = new System.Windows.Forms.TabControl();
            this.TabPageGeneral = new System.Windows.Forms.TabPage();
            this.Label3 = new System.Windows.Forms.Label();
            this.TextBoxComment = new System.Windows.Forms.TextBox();
            this.TextBoxInfo = new System.Windows.Forms.TextBox();
            this.TextBoxLicenseType = new System.Windows.Forms.TextBox();
            this.Label5 = new System.Windows.Forms.Label();
            this.TextBoxLicenseHolder = new System.Windows.Forms.TextBox();
            this.Label2 = new System.Windows.Forms.Label();
            this.TextBoxLicenseFilePath = new System.Windows.Forms.TextBox();
            this.Label1 = new System.Windows.Forms.Label();
            this.TabPageDetail = new System.Windows.Forms.TabPage();
            this.PropertyGridLicenseDetail = new System.Windows.Forms.PropertyGrid();
            this.GroupBox3 = new System.Windows.Forms.GroupBox();
            this.LabelLicenseState = new System.Windows.Forms.Label();
            this.PicBoxUnlocked = new System.Windows.Forms.PictureBox();
            this.PicBoxLocked = new System.Windows.Forms.PictureBox();
            this.OpenFileDialogMain = new System.Windows.Forms.OpenFileDialog();
            this.LicenseValidMessage = new SeldaRio.Localization.LocalizedText();
            this.LicenseInvalidMessage = new SeldaRio.Localization.LocalizedText();
            this.NoLicenseFileMessage = new SeldaRio.Localization.LocalizedText();
            this.GroupBox1.SuspendLayout();
            this.GroupBox2.SuspendLayout();
            this.TabControlLicenseData.SuspendLayout();
            this.TabPageGeneral.SuspendLayout();
            this.TabPageDetail.SuspendLayout();
            this.GroupBox3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.PicBoxUnlocked)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PicBoxLocked)).BeginInit();
            this.SuspendLayout();
            // 
            // GroupBox1
            // 
            this.GroupBox1.Controls.Add(this.TextBoxSerialNumber);
            resources.ApplyResources(this.GroupBox1, "GroupBox1");
            this.GroupBox1.Name = "GroupBox1";
            this.GroupBox1.TabStop = false;
            // 
            // TextBoxSerialNumber
            // 
            resources.ApplyResources(this.TextBoxSerialNumber, "TextBoxSerialNumber");
            this.TextBoxSerialNumber.Name = "TextBoxSerialNumber";
            this.TextBoxSerialNumber.ReadOnly = true;
            // 
            // GroupBox2
            // 
            this.GroupBox2.Controls.Add(this.TabControlLicenseData);
            resources.ApplyResources(this.GroupBox2, "GroupBox2");
            this.GroupBox2.Name = "GroupBox2";
            this.GroupBox2.TabStop = false;
            // 
            // TabControlLicenseData
            // 
            this.TabControlLicenseData.Controls.Add(this.TabPageGeneral);
            this.TabControlLicenseData.Controls.Add(this.TabPageDetail);
            resources.ApplyResources(this.TabControlLicenseData, "TabControlLicenseData");
            this.TabControlLicenseData.Name = "TabControlLicenseData";
            this.TabControlLicenseData.SelectedIndex = 0;
            // 
            // TabPageGeneral
            // 
            this.TabPageGeneral.Controls.Add(this.Label3);
            this.TabPageGeneral.Controls.Add(this.TextBoxComment);
            this.TabPageGeneral.Controls.Add(this.TextBoxInfo);
            this.TabPageGeneral.Controls.Add(this.TextBoxLicenseType);
            this.TabPageGeneral.Controls.Add(this.Label5);
            this.TabPageGeneral.Controls.Add(this.TextBoxLicenseHolder);
            this.TabPageGeneral.Controls.Add(this.Label2);
            this.TabPageGeneral.Controls.Add(this.TextBoxLicenseFilePath);
            this.TabPageGeneral.Controls.Add(this.Label1);
            resources.ApplyResources(this.TabPageGeneral, "TabPageGeneral");
            this.TabPageGeneral.Name = "TabPageGeneral";
            this.TabPageGeneral.UseVisualStyleBackColor = true;
            // 
            // Label3
            // 
            resources.ApplyResources(this.Label3, "Label3");
            this.Label3.Name = "Label3";
            // 
            // TextBoxComment
            // 
            resources.ApplyResources(this.TextBoxComment, "TextBoxComment");
            this.TextBoxComment.Name = "TextBoxComment";
            this.TextBoxComment.ReadOnly = true;
            // 
            // TextBoxInfo
            // 
            resources.ApplyResources(this.TextBoxInfo, "TextBoxInfo");
            this.TextBoxInfo.Name = "TextBoxInfo";
            this.TextBoxInfo.ReadOnly = true;
            // 
            // TextBoxLicenseType
            // 
            resources.ApplyResources(this.TextBoxLicenseType, "TextBoxLicenseType");
            this.TextBoxLicenseType.Name = "TextBoxLicenseType";
            this.TextBoxLicenseType.ReadOnly = true;
            // 
            // Label5
            // 
            resources.ApplyResources(this.Label5, "Label5");
            this.Label5.Name = "Label5";
            // 
            // TextBoxLicenseHolder
            // 
            resources.ApplyResources(this.TextBoxLicenseHolder, "TextBoxLicenseHolder");
            this.TextBoxLicenseHolder.Name = "TextBoxLicenseHolder";
            this.TextBoxLicenseHolder.ReadOnly = true;
            // 
            // Label2
            // 
            resources.ApplyResources(this.Label2, "Label2");
            this.Label2.Name = "Label2";
            // 
            // TextBoxLicenseFilePath
            // 
            resources.ApplyResources(this.TextBoxLicenseFilePath, "TextBoxLicenseFilePath");
            this.TextBoxLicenseFilePath.Name = "TextBoxLicenseFilePath";
            this.TextBoxLicenseFilePath.ReadOnly = true;
            // 
            // Label1
            // 
            resources.ApplyResources(this.Label1, "Label1");
            this.Label1.Name = "Label1";
            // 
            // TabPageDetail
            // 
            this.TabPageDetail.Controls.Add(this.PropertyGridLicenseDetail);
            resources.ApplyResources(this.TabPageDetail, "TabPageDetail");
            this.TabPageDetail.Name = "TabPageDetail";
            this.TabPageDetail.UseVisualStyleBackColor = true;
            // 
            // PropertyGridLicenseDetail
            // 
            resources.ApplyResources(this.PropertyGridLicenseDetail, "PropertyGridLicenseDetail");
            this.PropertyGridLicenseDetail.Name = "PropertyGridLicenseDetail";
            this.PropertyGridLicenseDetail.PropertySort = System.Windows.Forms.PropertySort.Alphabetical;
            this.PropertyGridLicenseDetail.ToolbarVisible = false;
            // 
            // GroupBox3
            // 
            this.GroupBox3.Controls.Add(this.LabelLicenseState);
            this.GroupBox3.Controls.Add(this.PicBoxUnlocked);
            this.GroupBox3.Controls.Add(this.PicBoxLocked);
            resources.ApplyResources(this.GroupBox3, "GroupBox3");
            this.GroupBox3.Name = "GroupBox3";
            this.GroupBox3.TabStop = false;
            // 
            // LabelLicenseState
            // 
            this.LabelLicenseState.AutoEllipsis = true;
            resources.ApplyResources(this.LabelLicenseState, "LabelLicenseState");
            this.LabelLicenseState.Name = "LabelLicenseState";
            // 
            // PicBoxUnlocked
            // 
            resources.ApplyResources(this.PicBoxUnlocked, "PicBoxUnlocked");
            this.PicBoxUnlocked.Name = "PicBoxUnlocked";
            this.PicBoxUnlocked.TabStop = false;
            // 
            // PicBoxLocked
            // 
            resources.ApplyResources(this.PicBoxLocked, "PicBoxLocked");
            this.PicBoxLocked.Name = "PicBoxLocked";
            this.PicBoxLocked.TabStop = false;
            // 
            // OpenFileDialogMain
            // 
            this.OpenFileDialogMain.DefaultExt = "lic";
            this.OpenFileDialogMain.FileName = "OpenFileDialog1";
            resources.ApplyResources(this.OpenFileDialogMain, "OpenFileDialogMain");
            // 
            // LicenseValidMessage
            // 
            resources.ApplyResources(this.LicenseValidMessage, "LicenseValidMessage");
            // 
            // LicenseInvalidMessage
            // 
            resources.ApplyResources(this.LicenseInvalidMessage, "LicenseInvalidMessage");
            // 
            // NoLicenseFileMessage
            // 
            resources.ApplyResources(this.NoLicenseFileMessage, "NoLicenseFileMessage");
            // 
            // LicenseFileDialog
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.GroupBox3);
            this.Controls.Add(this.GroupBox2);
            this.Controls.Add(this.GroupBox1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "LicenseFileDialog";
            this.GroupBox1.ResumeLayout(false);
            this.GroupBox1.PerformLayout();
            this.GroupBox2.ResumeLayout(false);
            this.TabControlLicenseData.ResumeLayout(false);
            this.TabPageGeneral.ResumeLayout(false);
            this.TabPageGeneral.PerformLayout();
            this.TabPageDetail.ResumeLayout(false);
            this.GroupBox3.ResumeLayout(false);
            this.GroupBox3.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.PicBoxUnlocked)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PicBoxLocked)).EndInit();
            this.ResumeLayout(false);

        }

        internal virtual System.Windows.Forms.GroupBox GroupBox1
        {
            get
            {
                return _GroupBox1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _GroupBox1 = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox TextBoxSerialNumber
        {
            get
            {
                return _TextBoxSerialNumber;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _TextBoxSerialNumber = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox GroupBox2
        {
            get
            {
                return _GroupBox2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _GroupBox2 = value;
            }
        }

        internal virtual System.Windows.Forms.GroupBox GroupBox3
        {
            get
            {
                return _GroupBox3;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _GroupBox3 = value;
            }
        }

        internal virtual System.Windows.Forms.OpenFileDialog OpenFileDialogMain
        {
            get
            {
                return _OpenFileDialogMain;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _OpenFileDialogMain = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox TextBoxLicenseFilePath
        {
            get
            {
                return _TextBoxLicenseFilePath;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _TextBoxLicenseFilePath = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label1
        {
            get
            {
                return _Label1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Label1 = value;
            }
        }

        internal virtual System.Windows.Forms.PictureBox PicBoxUnlocked
        {
            get
            {
                return _PicBoxUnlocked;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _PicBoxUnlocked = value;
            }
        }

        internal virtual System.Windows.Forms.PictureBox PicBoxLocked
        {
            get
            {
                return _PicBoxLocked;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _PicBoxLocked = value;
            }
        }

        internal virtual System.Windows.Forms.TabControl TabControlLicenseData
        {
            get
            {
                return _TabControlLicenseData;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _TabControlLicenseData = value;
            }
        }

        internal virtual System.Windows.Forms.TabPage TabPageGeneral
        {
            get
            {
                return _TabPageGeneral;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _TabPageGeneral = value;
            }
        }

        internal virtual System.Windows.Forms.TabPage TabPageDetail
        {
            get
            {
                return _TabPageDetail;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _TabPageDetail = value;
            }
        }

        internal virtual System.Windows.Forms.PropertyGrid PropertyGridLicenseDetail
        {
            get
            {
                return _PropertyGridLicenseDetail;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _PropertyGridLicenseDetail = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label5
        {
            get
            {
                return _Label5;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Label5 = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox TextBoxLicenseHolder
        {
            get
            {
                return _TextBoxLicenseHolder;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _TextBoxLicenseHolder = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label2
        {
            get
            {
                return _Label2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Label2 = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox TextBoxLicenseType
        {
            get
            {
                return _TextBoxLicenseType;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _TextBoxLicenseType = value;
            }
        }

        internal virtual System.Windows.Forms.Label LabelLicenseState
        {
            get
            {
                return _LabelLicenseState;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _LabelLicenseState = value;
            }
        }

        internal virtual System.Windows.Forms.Label Label3
        {
            get
            {
                return _Label3;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Label3 = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox TextBoxComment
        {
            get
            {
                return _TextBoxComment;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _TextBoxComment = value;
            }
        }

        internal virtual System.Windows.Forms.TextBox TextBoxInfo
        {
            get
            {
                return _TextBoxInfo;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _TextBoxInfo = value;
            }
        }

        internal virtual SeldaRio.Localization.LocalizedText LicenseValidMessage
        {
            get
            {
                return _LicenseValidMessage;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _LicenseValidMessage = value;
            }
        }

        internal virtual SeldaRio.Localization.LocalizedText LicenseInvalidMessage
        {
            get
            {
                return _LicenseInvalidMessage;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _LicenseInvalidMessage = value;
            }
        }

        internal virtual SeldaRio.Localization.LocalizedText NoLicenseFileMessage
        {
            get
            {
                return _NoLicenseFileMessage;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _NoLicenseFileMessage = value;
            }
        }
    }
}
