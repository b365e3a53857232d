using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace SeldaRio.Forms
{
    /// <summary>
    /// A BindingNavigator whose add and delete buttons show an error instead of letting it end the program
    /// (e.g. a new row that breaks a constraint of the bound table).
    /// </summary>
    public class AdvancedBindingNavigator : BindingNavigator
    {
        public AdvancedBindingNavigator() : base(true) { }

        public AdvancedBindingNavigator(IContainer container) : base(container) { }

        public class ErrorHandledToolStripButton : ToolStripButton
        {
            protected override void OnClick(EventArgs e)
            {
                try
                {
                    base.OnClick(e);
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
        }
    }
}
