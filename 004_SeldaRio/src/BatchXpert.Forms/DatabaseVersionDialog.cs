/*
 * Lists a database's version history from the table named by a subclass. The protected ShowDialog
 * fills a header from GetVersion and a row for each record of the table, read in date order, and
 * then shows the form modally. If the table does not exist, only the header is shown.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Drawing;
using System.Windows.Forms;
using SeldaRio.BatchXpert.DataBase;

namespace SeldaRio.BatchXpert.Forms
{
    /// <summary>
    /// Shows a database's schema version and the history of its version table (each version with the date it was
    /// installed). The version dialogs of BDE, BatchConfig and MaterialConfig name their table.
    /// </summary>
    public class DatabaseVersionDialog : Form
    {
        private readonly string versionTable;
        private readonly Label labelVersion = new Label { Dock = DockStyle.Top, Height = 28, TextAlign = ContentAlignment.MiddleLeft, Font = new Font(SystemFonts.DefaultFont, FontStyle.Bold) };
        private readonly ListView listVersions = new ListView { Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true };
        private readonly Button buttonClose = new Button { Text = "Close", AutoSize = true, DialogResult = DialogResult.OK };

        /// <summary>
        /// The constructor is protected, so only subclasses that name a title and a version table
        /// can create the dialog.
        /// </summary>
        protected DatabaseVersionDialog(string title, string versionTable)
        {
            this.versionTable = versionTable;
            Text = title;
            Size = new Size(420, 340);
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = false;
            MaximizeBox = false;
            listVersions.Columns.Add("Version", 150);
            listVersions.Columns.Add("Installed", 220);
            var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
            buttons.Controls.Add(buttonClose);
            Controls.Add(listVersions);
            Controls.Add(labelVersion);
            Controls.Add(buttons);
            AcceptButton = buttonClose;
            CancelButton = buttonClose;
        }

        protected DialogResult ShowDialog(DatabaseConnectionBase database)
        {
            labelVersion.Text = "Version " + database.GetVersion() + " (" + database.InitialCatalog + ")";
            listVersions.Items.Clear();
            // A new connection is opened from the database's connection string for each call and
            // closed when the call ends.
            using (var connection = new SqlConnection(database.ConnectionString))
            using (var command = new SqlCommand("SELECT VERSION, DATE FROM " + versionTable + " ORDER BY DATE", connection))
            {
                connection.Open();
                try
                {
                    using (SqlDataReader reader = command.ExecuteReader())
                        while (reader.Read())
                            listVersions.Items.Add(new ListViewItem(new[] { Convert.ToString(reader[0]), reader.IsDBNull(1) ? "" : Convert.ToDateTime(reader[1]).ToString("G") }));
                }
                catch (SqlException ex) when (ex.Number == 208)
                {
                    // a database from before its version table: the version alone
                }
            }
            // Shows the dialog only after the rows are filled.
            return ShowDialog();
        }
    }
}
