namespace SeldaRio.BatchXpert.Reporting.Dialogs
{
    using global::System;
    using global::System.Diagnostics;
    using global::System.Runtime.CompilerServices;
    using global::System.Windows.Forms;
    using global::Microsoft.VisualBasic.CompilerServices;
    using global::System.Collections;
    using global::System.Collections.Generic;
    
    [DesignerGenerated()]
    public partial class RecipePrintTemplatesDialog : Form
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

        private ToolStrip _ToolStrip1;
        private ToolStripButton _ToolStripButtonEdit;
        private ToolStripButton _ToolStripButtonDefault;
        private global::SeldaRio.Localization.LocalizedText _TemplateOverwriteMessage;
        private global::SeldaRio.Localization.LocalizedText _NoTemplatesText;
        private global::SeldaRio.Localization.LocalizedText _NewTemplateNameMessage;
        private global::SeldaRio.Localization.LocalizedText _DeleteTemplateWarningMessage;
        private Panel _Panel1;
        private ListView _ListViewTemplatesRecipe;
        private ColumnHeader _ColumnHeader1;

        #region "Windows Form Designer generated code "
        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(RecipePrintTemplatesDialog));
            this.ToolStrip1 = new System.Windows.Forms.ToolStrip();
            this.ToolStripButtonEdit = new System.Windows.Forms.ToolStripButton();
            this.ToolStripButtonDefault = new System.Windows.Forms.ToolStripButton();
            this.TemplateOverwriteMessage = new global::SeldaRio.Localization.LocalizedText();
            this.NoTemplatesText = new global::SeldaRio.Localization.LocalizedText();
            this.NewTemplateNameMessage = new global::SeldaRio.Localization.LocalizedText();
            this.DeleteTemplateWarningMessage = new global::SeldaRio.Localization.LocalizedText();
            this.Panel1 = new System.Windows.Forms.Panel();
            this.ListViewTemplatesRecipe = new System.Windows.Forms.ListView();
            this.ColumnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.ToolStrip1.SuspendLayout();
            this.Panel1.SuspendLayout();
            this.SuspendLayout();
            //
            //ToolStrip1
            //
            this.ToolStrip1.GripStyle = ToolStripGripStyle.Hidden;
            this.ToolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {this.ToolStripButtonEdit, this.ToolStripButtonDefault});
            resources.ApplyResources(this.ToolStrip1, "ToolStrip1");
            this.ToolStrip1.Name = "ToolStrip1";
            this.ToolStrip1.RenderMode = ToolStripRenderMode.System;
            //
            //ToolStripButtonEdit
            //
            this.ToolStripButtonEdit.DisplayStyle = ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.ToolStripButtonEdit, "ToolStripButtonEdit");
            this.ToolStripButtonEdit.Name = "ToolStripButtonEdit";
            //
            //ToolStripButtonDefault
            //
            this.ToolStripButtonDefault.DisplayStyle = ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.ToolStripButtonDefault, "ToolStripButtonDefault");
            this.ToolStripButtonDefault.Name = "ToolStripButtonDefault";
            //
            //TemplateOverwriteMessage
            //
            resources.ApplyResources(this.TemplateOverwriteMessage, "TemplateOverwriteMessage");
            //
            //NoTemplatesText
            //
            resources.ApplyResources(this.NoTemplatesText, "NoTemplatesText");
            //
            //NewTemplateNameMessage
            //
            resources.ApplyResources(this.NewTemplateNameMessage, "NewTemplateNameMessage");
            //
            //DeleteTemplateWarningMessage
            //
            resources.ApplyResources(this.DeleteTemplateWarningMessage, "DeleteTemplateWarningMessage");
            //
            //Panel1
            //
            this.Panel1.Controls.Add(this.ListViewTemplatesRecipe);
            resources.ApplyResources(this.Panel1, "Panel1");
            this.Panel1.Name = "Panel1";
            //
            //ListViewTemplatesRecipe
            //
            this.ListViewTemplatesRecipe.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {this.ColumnHeader1});
            resources.ApplyResources(this.ListViewTemplatesRecipe, "ListViewTemplatesRecipe");
            this.ListViewTemplatesRecipe.Name = "ListViewTemplatesRecipe";
            this.ListViewTemplatesRecipe.UseCompatibleStateImageBehavior = false;
            this.ListViewTemplatesRecipe.View = System.Windows.Forms.View.Details;
            //
            //ColumnHeader1
            //
            resources.ApplyResources(this.ColumnHeader1, "ColumnHeader1");
            //
            //PrintTemplatesDialog
            //
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.Panel1);
            this.Controls.Add(this.ToolStrip1);
            this.Name = "PrintTemplatesDialog";
            this.ToolStrip1.ResumeLayout(false);
            this.ToolStrip1.PerformLayout();
            this.Panel1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        internal virtual ToolStrip ToolStrip1
        {
            get
            {
                return _ToolStrip1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStrip1 = value;
            }
        }

        internal virtual ToolStripButton ToolStripButtonEdit
        {
            get
            {
                return _ToolStripButtonEdit;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = ToolStripButtonEdit_Click;
                if (_ToolStripButtonEdit != null)
                {
                    _ToolStripButtonEdit.Click -= eventHandler;
                }

                _ToolStripButtonEdit = value;
                if (_ToolStripButtonEdit != null)
                {
                    _ToolStripButtonEdit.Click += eventHandler;
                }
            }
        }

        internal virtual ToolStripButton ToolStripButtonDefault
        {
            get
            {
                return _ToolStripButtonDefault;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler eventHandler = ToolStripButtonDefault_Click;
                if (_ToolStripButtonDefault != null)
                {
                    _ToolStripButtonDefault.Click -= eventHandler;
                }

                _ToolStripButtonDefault = value;
                if (_ToolStripButtonDefault != null)
                {
                    _ToolStripButtonDefault.Click += eventHandler;
                }
            }
        }

        internal virtual global::SeldaRio.Localization.LocalizedText TemplateOverwriteMessage
        {
            get
            {
                return _TemplateOverwriteMessage;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _TemplateOverwriteMessage = value;
            }
        }

        internal virtual global::SeldaRio.Localization.LocalizedText NoTemplatesText
        {
            get
            {
                return _NoTemplatesText;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _NoTemplatesText = value;
            }
        }

        internal virtual global::SeldaRio.Localization.LocalizedText NewTemplateNameMessage
        {
            get
            {
                return _NewTemplateNameMessage;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _NewTemplateNameMessage = value;
            }
        }

        internal virtual global::SeldaRio.Localization.LocalizedText DeleteTemplateWarningMessage
        {
            get
            {
                return _DeleteTemplateWarningMessage;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _DeleteTemplateWarningMessage = value;
            }
        }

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

        internal virtual ListView ListViewTemplatesRecipe
        {
            get
            {
                return _ListViewTemplatesRecipe;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ListViewTemplatesRecipe = value;
            }
        }

        internal virtual ColumnHeader ColumnHeader1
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
#endregion
    }
}
