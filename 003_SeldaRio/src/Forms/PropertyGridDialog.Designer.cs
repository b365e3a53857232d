using System.Runtime.CompilerServices;
using Microsoft.VisualBasic.CompilerServices;
namespace SeldaRio.Forms
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public class PropertyGridDialog : System.Windows.Forms.Form
    {
        private System.ComponentModel.IContainer components;

        private System.Windows.Forms.PropertyGrid _PropertyGrid;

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PropertyGridDialog));
            this.PropertyGrid = new System.Windows.Forms.PropertyGrid();
            this.SuspendLayout();
            // 
            // PropertyGrid
            // 
            resources.ApplyResources(this.PropertyGrid, "PropertyGrid");
            this.PropertyGrid.Name = "PropertyGrid";
            // 
            // PropertyGridDialog
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.PropertyGrid);
            this.Name = "PropertyGridDialog";
            this.TopMost = true;
            this.ResumeLayout(false);

        }

        internal virtual System.Windows.Forms.PropertyGrid PropertyGrid
        {
            get
            {
                return _PropertyGrid;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _PropertyGrid = value;
            }
        }

        public PropertyGridDialog() : base()
        {
            InitializeComponent();
        }

        public PropertyGridDialog(object Obj) : this()
        {
            PropertyGrid.SelectedObject = Obj;
            if (Obj is object)
                Text += ": " + Obj.ToString();
        }
    }
}
