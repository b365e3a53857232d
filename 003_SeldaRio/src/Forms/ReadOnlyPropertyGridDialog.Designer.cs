using System.ComponentModel;
using System.Windows.Forms;

namespace SeldaRio.Forms
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public class ReadOnlyPropertyGridDialog : Form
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
            var resources = new ComponentResourceManager(typeof(ReadOnlyPropertyGridDialog));
            this.PropertyGrid = new ReadOnlyPropertyGrid();
            this.SuspendLayout();

            // PropertyGrid
            resources.ApplyResources(this.PropertyGrid, "PropertyGrid");
            this.PropertyGrid.Name = "PropertyGrid";
            this.PropertyGrid.ReadOnly = true;

            // this
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.PropertyGrid);
            this.Name = "ReadOnlyPropertyGridDialog";
            this.TopMost = true;
            this.ResumeLayout(false);
        }

        internal virtual ReadOnlyPropertyGrid PropertyGrid
        {
            get
            {
                return _PropertyGrid;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _PropertyGrid = value;
            }
        }

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        [System.Runtime.CompilerServices.AccessedThroughProperty("PropertyGrid")]
        private ReadOnlyPropertyGrid _PropertyGrid;

        public ReadOnlyPropertyGridDialog()
        {
            InitializeComponent();
        }

        public ReadOnlyPropertyGridDialog(object Obj) : this()
        {
            this.PropertyGrid.SelectedObject = Obj;
            if (Obj != null)
            {
                this.Text = this.Text + ": " + Obj.ToString();
            }
        }
    }
}
