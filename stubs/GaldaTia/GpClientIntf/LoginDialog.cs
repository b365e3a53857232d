// Stand-in for the SCADA runtime's client API: the login dialog (user name and password) of ShowLoginDialog.
using System.Drawing;
using System.Windows.Forms;

namespace Velvibex.GaldaTia.GpClientIntf
{
    internal class LoginDialog : Form
    {
        private readonly TextBox user = new TextBox { Location = new Point(100, 12), Width = 160 };
        private readonly TextBox password = new TextBox { Location = new Point(100, 42), Width = 160, UseSystemPasswordChar = true };

        internal LoginDialog()
        {
            Text = "Login";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MinimizeBox = MaximizeBox = false;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(280, 112);
            var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(104, 76) };
            var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(188, 76) };
            Controls.AddRange(new Control[] {
                new Label { Text = "User:", Location = new Point(12, 15), AutoSize = true }, user,
                new Label { Text = "Password:", Location = new Point(12, 45), AutoSize = true }, password, ok, cancel });
            AcceptButton = ok;
            CancelButton = cancel;
        }

        internal string UserName { get { return user.Text; } }
        internal string Password { get { return password.Text; } }
    }
}
