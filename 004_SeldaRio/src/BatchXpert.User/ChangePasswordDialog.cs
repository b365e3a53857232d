/*
 * Modal dialog that takes the old password and the new one typed twice. It checks the two new
 * entries itself, then hands old and new to LoginManager.ChangePassword. It closes with
 * DialogResult.OK only when that call reports success; on either failure it shows a warning and
 * stays open.
 */
using System.Drawing;
using System.Windows.Forms;
using SeldaRio.BatchXpert.User.Login;

namespace SeldaRio.BatchXpert.User
{
    /// <summary>Changes the password of the logged-in user: old password, new password twice.</summary>
    public class ChangePasswordDialog : Form
    {
        /// <summary>
        /// ChangePassword hands the stored-password check and the saving to this object; its
        /// ChangePassword returns false when nobody is logged in as well as when the old password
        /// is wrong.
        /// </summary>
        private readonly LoginManager _LoginManager;
        private readonly TextBox _Old = new TextBox { Left = 140, Top = 12, Width = 160, UseSystemPasswordChar = true };
        private readonly TextBox _New = new TextBox { Left = 140, Top = 42, Width = 160, UseSystemPasswordChar = true };
        private readonly TextBox _Repeat = new TextBox { Left = 140, Top = 72, Width = 160, UseSystemPasswordChar = true };

        public ChangePasswordDialog(LoginManager LoginManager)
        {
            _LoginManager = LoginManager;
            Text = "Change password";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = MaximizeBox = ShowInTaskbar = false;
            ClientSize = new Size(315, 140);
            var ok = new Button { Text = "OK", Left = 144, Top = 105 };
            var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Left = 225, Top = 105 };
            // OK has no DialogResult of its own, so pressing it never closes the form directly;
            // only a successful ChangePassword sets DialogResult and so ends ShowDialog.
            ok.Click += (s, e) => ChangePassword();
            Controls.AddRange(new Control[] {
                new Label { Text = "Old password", Left = 12, Top = 15, AutoSize = true }, _Old,
                new Label { Text = "New password", Left = 12, Top = 45, AutoSize = true }, _New,
                new Label { Text = "Repeat new password", Left = 12, Top = 75, AutoSize = true }, _Repeat, ok, cancel });
            AcceptButton = ok;
            CancelButton = cancel;
        }

        private void ChangePassword()
        {
            // The local checks run first, so LoginManager, which loads and may save the user
            // database, is reached only with a non-empty new password typed the same way twice.
            if (_New.Text.Length == 0 || _New.Text != _Repeat.Text)
                MessageBox.Show("The new password is empty or its repetition differs.", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            else if (!_LoginManager.ChangePassword(_Old.Text, _New.Text))
                MessageBox.Show("The old password is wrong.", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            else
            {
                // Setting DialogResult on a modal form closes it and makes ShowDialog return OK.
                DialogResult = DialogResult.OK;
                return;
            }
        }
    }
}
