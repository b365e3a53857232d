using System;
using Microsoft.VisualBasic;
using System.Drawing;
using System.Diagnostics;
using System.Windows.Forms;
using System.Runtime.CompilerServices;

namespace SeldaRio.Forms
{
    [Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class CultureSelectionButton : UserControl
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CultureSelectionButton));
            this.ButtonChangeCulture = new Button();
            this.ImageListCultures = new ImageList();
            this.SuspendLayout();
            //
            //ButtonChangeCulture
            //
            this.ButtonChangeCulture.Dock = DockStyle.Fill;
            this.ButtonChangeCulture.Location = new Point(0, 0);
            this.ButtonChangeCulture.Name = "ButtonChangeCulture";
            this.ButtonChangeCulture.Size = new Size(44, 41);
            this.ButtonChangeCulture.TabIndex = 0;
            this.ButtonChangeCulture.UseVisualStyleBackColor = true;
            //
            //ImageListCultures
            //
            this.ImageListCultures.ImageStream = (ImageListStreamer)resources.GetObject("ImageListCultures.ImageStream");
            this.ImageListCultures.TransparentColor = Color.Transparent;
            this.ImageListCultures.Images.SetKeyName(0, "iv");
            this.ImageListCultures.Images.SetKeyName(1, "en");
            this.ImageListCultures.Images.SetKeyName(2, "de");
            this.ImageListCultures.Images.SetKeyName(3, "es");
            this.ImageListCultures.Images.SetKeyName(4, "pt");
            this.ImageListCultures.Images.SetKeyName(5, "fr");
            //
            //CultureSelectionButton
            //
            this.AutoScaleDimensions = new SizeF(6.0f, 13.0f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.ButtonChangeCulture);
            this.Name = "CultureSelectionButton";
            this.Size = new Size(44, 41);
            this.ResumeLayout(false);
        }

        internal virtual Button ButtonChangeCulture
        {
            get
            {
                return _ButtonChangeCulture;
            }

			[MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler evHandler = this.ButtonChangeCulture_Click;
                var withBlock = _ButtonChangeCulture;
                // Remove event handler 
                if (withBlock != null)
                    withBlock.Click -= evHandler;
                _ButtonChangeCulture = value;
                // Add event handler 
                withBlock = _ButtonChangeCulture;
                if (withBlock != null)
                    withBlock.Click += evHandler;
            }
        }

        internal virtual ImageList ImageListCultures
        {
            get
            {
                return _ImageListCultures;
            }

			[MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ImageListCultures = value;
            }
        }

		// Required by the Windows Form Designer
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        [AccessedThroughProperty("ButtonChangeCulture")]
        private Button _ButtonChangeCulture;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        [AccessedThroughProperty("ImageListCultures")]
        private ImageList _ImageListCultures;
	}
}
