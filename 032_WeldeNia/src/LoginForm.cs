/*
 * Two small dialogs built in code, each with a fixed border and a two-column table that the form
 * grows or shrinks to fit. LoginForm collects a user name and a masked password; EnterNumberForm
 * shows a caller-set caption beside a number box. The input controls are public fields, so a
 * caller fills or reads them around ShowDialog, and the OK and Cancel buttons close the dialog by
 * setting its DialogResult.
 */
using System.Drawing;
using System.Windows.Forms;

namespace WeldeNia
{
    /// <summary>Asks for user name and password (LoginHelper.Login checks them against BC_USERS).</summary>
    public class LoginForm : Form
    {
        public TextBox tbUserName = new TextBox { Width = 180 };
        public TextBox tbPassword = new TextBox { Width = 180, UseSystemPasswordChar = true };

        public LoginForm()
        {
            // Titles and captions come from LanguageHelper, except the OK text, which is fixed.
            Text = LanguageHelper.GetLocalizedText("Login");
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = false;
            StartPosition = FormStartPosition.CenterScreen;
            AutoSize = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;
            var ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
            var cancel = new Button { Text = LanguageHelper.GetLocalizedText("Cancel"), DialogResult = DialogResult.Cancel };
            // With two columns, controls fill the table row by row: each label lands left of its
            // box and OK left of Cancel.
            var table = new TableLayoutPanel { ColumnCount = 2, AutoSize = true, Padding = new Padding(8) };
            table.Controls.Add(new Label { Text = LanguageHelper.GetLocalizedText("User"), AutoSize = true, Anchor = AnchorStyles.Left });
            table.Controls.Add(tbUserName);
            table.Controls.Add(new Label { Text = LanguageHelper.GetLocalizedText("Password"), AutoSize = true, Anchor = AnchorStyles.Left });
            table.Controls.Add(tbPassword);
            table.Controls.Add(ok);
            table.Controls.Add(cancel);
            Controls.Add(table);
            // Enter and Escape then close the form with the same results as clicking OK or Cancel.
            AcceptButton = ok;
            CancelButton = cancel;
        }
    }

    /// <summary>Asks for a number (e.g. the number of a copied recipe).</summary>
    public class EnterNumberForm : Form
    {
        public Label laValueDesc = new Label { AutoSize = true };
        /// <summary>
        /// Minimum is left at the default zero, so the number ranges from 0 to int.MaxValue.
        /// </summary>
        public NumericUpDown udNumber = new NumericUpDown { Maximum = int.MaxValue, Width = 120 };

        public EnterNumberForm()
        {
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = false;
            // Centered on the owning form, whereas the login form is centered on the screen.
            StartPosition = FormStartPosition.CenterParent;
            AutoSize = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;
            var ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
            var cancel = new Button { Text = LanguageHelper.GetLocalizedText("Cancel"), DialogResult = DialogResult.Cancel };
            var table = new TableLayoutPanel { ColumnCount = 2, AutoSize = true, Padding = new Padding(8) };
            table.Controls.Add(laValueDesc);
            table.Controls.Add(udNumber);
            table.Controls.Add(ok);
            table.Controls.Add(cancel);
            Controls.Add(table);
            AcceptButton = ok;
            CancelButton = cancel;
        }
    }
}
