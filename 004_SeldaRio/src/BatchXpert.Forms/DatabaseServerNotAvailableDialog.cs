using System.Drawing;
using System.Windows.Forms;

namespace SeldaRio.BatchXpert.Forms
{
    /// <summary>
    /// Tells that the SQL Server named by the data source of the connection does not answer.
    /// </summary>
    public class DatabaseServerNotAvailableDialog : Form
    {
        private readonly Label labelMessage = new Label { Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleLeft, Padding = new Padding(12) };
        private readonly Button buttonClose = new Button { Text = "OK", AutoSize = true, DialogResult = DialogResult.OK };

        public DatabaseServerNotAvailableDialog(string dataSource)
        {
            Text = "Database server not available";
            Size = new Size(460, 180);
            StartPosition = FormStartPosition.CenterScreen;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MinimizeBox = false;
            MaximizeBox = false;
            TopMost = true;
            labelMessage.Text = string.Format("The SQL Server '{0}' does not answer. Check that the server is running and can be reached from this computer.", dataSource);
            var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
            buttons.Controls.Add(buttonClose);
            Controls.Add(labelMessage);
            Controls.Add(buttons);
            AcceptButton = buttonClose;
            CancelButton = buttonClose;
        }
    }
}
