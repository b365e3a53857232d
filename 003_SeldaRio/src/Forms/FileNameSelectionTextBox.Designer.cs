using System;
using Microsoft.VisualBasic;
using System.Drawing;
using System.Diagnostics;
using System.Windows.Forms;
using System.Runtime.CompilerServices;

namespace SeldaRio.Forms
{
    [Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class FileNameSelectionTextBox : UserControl
    {
		// UserControl overrides dispose to clean up the component list.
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
        private System.ComponentModel.IContainer components;

		// NOTE: The following procedure is required by the Component Designer
		// It can be modified using the Component Designer.  
		// Do not modify it using the code editor.
		[DebuggerStepThrough()]
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FileNameSelectionTextBox));
            this.TextBoxFileName = new TextBox();
            this.ButtonBrowseFilename = new Button();
            this.SuspendLayout();
            //
            //TextBoxFileName
            //
            this.TextBoxFileName.BackColor = Color.Salmon;
            this.TextBoxFileName.Dock = DockStyle.Fill;
            this.TextBoxFileName.Location = new Point(0, 0);
            this.TextBoxFileName.Multiline = true;
            this.TextBoxFileName.Name = "TextBoxFileName";
            this.TextBoxFileName.Size = new Size(371, 30);
            this.TextBoxFileName.TabIndex = 0;
            //
            //ButtonBrowseFilename
            //
            this.ButtonBrowseFilename.Dock = DockStyle.Right;
            this.ButtonBrowseFilename.Image = (Image)resources.GetObject("ButtonBrowseFilename.Image");
            this.ButtonBrowseFilename.Location = new Point(371, 0);
            this.ButtonBrowseFilename.Name = "ButtonBrowseFilename";
            this.ButtonBrowseFilename.Size = new Size(81, 30);
            this.ButtonBrowseFilename.TabIndex = 1;
            this.ButtonBrowseFilename.Text = "Browse";
            this.ButtonBrowseFilename.TextImageRelation = TextImageRelation.ImageBeforeText;
            this.ButtonBrowseFilename.UseVisualStyleBackColor = true;
            //
            //FileNameSelectionTextBox
            //
            this.AutoScaleDimensions = new SizeF(6.0f, 13.0f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            this.Controls.Add(this.TextBoxFileName);
            this.Controls.Add(this.ButtonBrowseFilename);
            this.Name = "FileNameSelectionTextBox";
            this.Size = new Size(452, 30);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        internal virtual TextBox TextBoxFileName
        {
            get
            {
                return _TextBoxFileName;
            }

			[MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler evHandler = this.TextBoxFileName_TextChanged;
                var withBlock = _TextBoxFileName;
                // Remove event handler 
                if (withBlock != null)
                    withBlock.TextChanged -= evHandler;
                _TextBoxFileName = value;
                // Add event handler 
                withBlock = _TextBoxFileName;
                if (withBlock != null)
                    withBlock.TextChanged += evHandler;
            }
        }

        internal virtual Button ButtonBrowseFilename
        {
            get
            {
                return _ButtonBrowseFilename;
            }

			[MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler evHandler = this.ButtonBrowseFilename_Click;
                var withBlock = _ButtonBrowseFilename;
                // Remove event handler 
                if (withBlock != null)
                    withBlock.Click -= evHandler;
                _ButtonBrowseFilename = value;
                // Add event handler 
                withBlock = _ButtonBrowseFilename;
                if (withBlock != null)
                    withBlock.Click += evHandler;
            }
        }
		// Required by the Windows Form Designer
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        [AccessedThroughProperty("TextBoxFileName")]
        private TextBox _TextBoxFileName;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        [AccessedThroughProperty("ButtonBrowseFilename")]
        private Button _ButtonBrowseFilename;
	}
}
