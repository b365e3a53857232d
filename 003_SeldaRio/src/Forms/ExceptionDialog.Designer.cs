using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
namespace SeldaRio.Forms
{
    [DesignerGenerated()]
    public partial class ExceptionDialog : Form
    {
        // Form 重写 Dispose，以清理组件列表。
        [DebuggerNonUserCode()]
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

        // Form1 需要：
        private System.ComponentModel.IContainer components;

        // 注意:  以下过程是 Windows 窗体设计器所必需的
        // 可以使用 Windows 窗体设计器修改该过程。
        // 不要使用代码编辑器修改该过程。
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            var resources = new ComponentResourceManager(typeof(ExceptionDialog));
            SplitContainer1 = new SplitContainer();
            Panel1 = new Panel();
            labelMessage = new TextBox();
            Panel2 = new Panel();
            PictureBox1 = new PictureBox();
            Panel3 = new Panel();
            ButtonOK = new Button();
            ButtonDetail = new Button();
            SplitContainer1.Panel1.SuspendLayout();
            SplitContainer1.SuspendLayout();
            Panel1.SuspendLayout();
            (((ISupportInitialize)PictureBox1)).BeginInit();
            Panel3.SuspendLayout();
            SuspendLayout();
            // 
            // SplitContainer1
            // 
            resources.ApplyResources(SplitContainer1, "SplitContainer1");
            SplitContainer1.FixedPanel = FixedPanel.Panel1;
            SplitContainer1.Name = "SplitContainer1";
            // 
            // SplitContainer1.Panel1
            // 
            SplitContainer1.Panel1.Controls.Add(Panel1);
            SplitContainer1.Panel1.Controls.Add(Panel3);
            // 
            // Panel1
            // 
            Panel1.Controls.Add(labelMessage);
            Panel1.Controls.Add(Panel2);
            Panel1.Controls.Add(PictureBox1);
            resources.ApplyResources(Panel1, "Panel1");
            Panel1.Name = "Panel1";
            // 
            // labelMessage
            // 
            labelMessage.BorderStyle = BorderStyle.None;
            resources.ApplyResources(labelMessage, "labelMessage");
            labelMessage.Name = "labelMessage";
            labelMessage.ReadOnly = true;
            // 
            // Panel2
            // 
            resources.ApplyResources(Panel2, "Panel2");
            Panel2.Name = "Panel2";
            // 
            // PictureBox1
            // 
            resources.ApplyResources(PictureBox1, "PictureBox1");
            PictureBox1.Name = "PictureBox1";
            PictureBox1.TabStop = false;
            // 
            // Panel3
            // 
            Panel3.Controls.Add(ButtonOK);
            Panel3.Controls.Add(ButtonDetail);
            resources.ApplyResources(Panel3, "Panel3");
            Panel3.Name = "Panel3";
            // 
            // ButtonOK
            // 
            resources.ApplyResources(ButtonOK, "ButtonOK");
            ButtonOK.Name = "ButtonOK";
            ButtonOK.UseVisualStyleBackColor = true;
            // 
            // ButtonDetail
            // 
            resources.ApplyResources(ButtonDetail, "ButtonDetail");
            ButtonDetail.Name = "ButtonDetail";
            ButtonDetail.UseVisualStyleBackColor = true;
            // 
            // ExceptionDialog
            // 
            resources.ApplyResources(this, "$this");
            AutoScaleMode = AutoScaleMode.Font;
            ControlBox = false;
            Controls.Add(SplitContainer1);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "ExceptionDialog";
            ShowInTaskbar = false;
            TopMost = true;
            SplitContainer1.Panel1.ResumeLayout(false);
            SplitContainer1.ResumeLayout(false);
            Panel1.ResumeLayout(false);
            Panel1.PerformLayout();
            (((ISupportInitialize)PictureBox1)).EndInit();
            Panel3.ResumeLayout(false);
            ResumeLayout(false);
        }

        private SplitContainer _SplitContainer1;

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

        private PictureBox _PictureBox1;

        internal virtual PictureBox PictureBox1
        {
            get
            {
                return _PictureBox1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _PictureBox1 = value;
            }
        }

        private Button _ButtonDetail;

        internal virtual Button ButtonDetail
        {
            get
            {
                return _ButtonDetail;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_Click = ButtonDetail_Click;
                if (_ButtonDetail is object)
                {
                    _ButtonDetail.Click -= value_Click;
                }

                _ButtonDetail = value;
                if (_ButtonDetail is object)
                {
                    _ButtonDetail.Click += value_Click;
                }
            }
        }

        private Button _ButtonOK;

        internal virtual Button ButtonOK
        {
            get
            {
                return _ButtonOK;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_Click = ButtonOK_Click;
                if (_ButtonOK is object)
                {
                    _ButtonOK.Click -= value_Click;
                }

                _ButtonOK = value;
                if (_ButtonOK is object)
                {
                    _ButtonOK.Click += value_Click;
                }
            }
        }

        private TextBox _labelMessage;

        internal virtual TextBox labelMessage
        {
            get
            {
                return _labelMessage;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_SizeChanged = labelMessage_SizeChanged;
                EventHandler value_TextChanged = labelMessage_TextChanged;
                if (_labelMessage is object)
                {
                    _labelMessage.SizeChanged -= value_SizeChanged;
                    _labelMessage.TextChanged -= value_TextChanged;
                }

                _labelMessage = value;
                if (_labelMessage is object)
                {
                    _labelMessage.SizeChanged += value_SizeChanged;
                    _labelMessage.TextChanged += value_TextChanged;
                }
            }
        }

        private Panel _Panel3;

        internal virtual Panel Panel3
        {
            get
            {
                return _Panel3;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Panel3 = value;
            }
        }

        private Panel _Panel1;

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

        private Panel _Panel2;

        internal virtual Panel Panel2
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
    }
}
