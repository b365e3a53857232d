using System.Drawing;
using System.Windows.Forms;
using SeldaRio.BatchXpert.DataBase;

namespace SeldaRio.BatchXpert.Forms
{
    /// <summary>
    /// Warns that the batch configuration database has an older schema version than the programs require.
    /// </summary>
    public class DatabaseVersionCompatibilityWarningDialog : Form
    {
        private readonly Label labelMessage = new Label { Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleLeft, Padding = new Padding(12) };
        private readonly Button buttonClose = new Button { Text = "OK", AutoSize = true, DialogResult = DialogResult.OK };

        public DatabaseVersionCompatibilityWarningDialog(BatchConfig database)
        {
            Text = "Database version";
            Size = new Size(460, 180);
            StartPosition = FormStartPosition.CenterScreen;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MinimizeBox = false;
            MaximizeBox = false;
            TopMost = true;
            labelMessage.Text = string.Format("The database '{0}' has version {1}, but version {2} is required. Update the database before working with the project.",
                database.InitialCatalog, database.GetVersion(), database.RequiredVersion);
            var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
            buttons.Controls.Add(buttonClose);
            Controls.Add(labelMessage);
            Controls.Add(buttons);
            AcceptButton = buttonClose;
            CancelButton = buttonClose;
        }
    }
}
