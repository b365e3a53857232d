using System.Drawing;
using System.Windows.Forms;

namespace SeldaRio.BatchXpert.Forms
{
    /// <summary>
    /// Tells that the server answers but the project's database is not there (not attached or not installed), so
    /// the programs of the suite cannot work with it.
    /// </summary>
    public class DatabaseNotAvailableDialog : Form
    {
        private readonly Label labelMessage = new Label { Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleLeft, Padding = new Padding(12) };
        private readonly Button buttonClose = new Button { Text = "OK", AutoSize = true, DialogResult = DialogResult.OK };

        public DatabaseNotAvailableDialog()
        {
            Text = "Database not available";
            Size = new Size(460, 180);
            StartPosition = FormStartPosition.CenterScreen;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MinimizeBox = false;
            MaximizeBox = false;
            TopMost = true;
            labelMessage.Text = "The SQL Server does not hold the database of the project. Check that the project is started and its databases are attached.";
            var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
            buttons.Controls.Add(buttonClose);
            Controls.Add(labelMessage);
            Controls.Add(buttons);
            AcceptButton = buttonClose;
            CancelButton = buttonClose;
        }
    }
}
