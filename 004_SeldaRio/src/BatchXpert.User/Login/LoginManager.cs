using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using SeldaRio.BatchXpert.User.Administration;

namespace SeldaRio.BatchXpert.User.Login
{
    /// <summary>A logged-in user: its name and the rights of all its roles.</summary>
    public class LoggedInUser
    {
        public LoggedInUser(string UserName, List<string> Rights)
        {
            this.UserName = UserName;
            this.Rights = Rights;
        }

        public string UserName { get; private set; }
        public List<string> Rights { get; private set; }
    }

    /// <summary>
    /// The user logged in to this program (one per process): login against the user database, logout, and the rights
    /// check that the program makes before each edit.
    /// </summary>
    public class LoginManager
    {
        private static LoginManager _Instance;
        public static LoginManager Instance
        {
            get
            {
                if (_Instance == null)
                    _Instance = new LoginManager();
                return _Instance;
            }
        }

        private LoggedInUser _CurrentUser;

        /// <summary>the logged-in user, null when nobody is logged in</summary>
        public LoggedInUser CurrentUser
        {
            get { return _CurrentUser; }
            private set
            {
                _CurrentUser = value;
                CurrentUserChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public event EventHandler CurrentUserChanged;

        /// <summary>the connection string of the user database; null takes the BatchXpert settings' UserConfigConnection</summary>
        public string ConnectionString { get; set; }

        internal UserConfig CreateUserConfig()
        {
            return ConnectionString == null ? new UserConfig() : new UserConfig(ConnectionString);
        }

        /// <summary>Logs the user in when the password matches the stored hash; otherwise the current user stays.</summary>
        public bool Login(string UserName, string Password)
        {
            UserConfig config = CreateUserConfig();
            config.Load();
            DataRow user = config.FindUser(UserName);
            if (user == null || !UserConfig.VerifyPassword(user, Password))
                return false;
            CurrentUser = new LoggedInUser((string)user["USER_NAME"], config.GetRights(user));
            return true;
        }

        /// <summary>Asks for user name and password until the login succeeds or the user cancels.</summary>
        public bool DoLogin()
        {
            using (var dlg = new LoginDialog())
            {
                while (dlg.ShowDialog() == DialogResult.OK)
                {
                    if (Login(dlg.UserName, dlg.Password))
                        return true;
                    MessageBox.Show("Unknown user name or wrong password.", "Login", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    dlg.ClearPassword();
                }
            }
            return false;
        }

        public void DoLogout()
        {
            CurrentUser = null;
        }

        public bool CurrentUserHasRight(string Right)
        {
            return CurrentUser != null && CurrentUser.Rights.Contains(Right);
        }

        /// <summary>
        /// Whether the current user has the right; asks for a login first when nobody is logged in, and tells the user
        /// when the right is missing.
        /// </summary>
        public bool CheckUserRightWithDialog(string Right)
        {
            if (CurrentUser == null && !DoLogin())
                return false;
            if (CurrentUserHasRight(Right))
                return true;
            MessageBox.Show(string.Format("The user '{0}' does not have the right '{1}'.", CurrentUser.UserName, Right), "Access denied",
                MessageBoxButtons.OK, MessageBoxIcon.Warning);
            return false;
        }

        /// <summary>Replaces the current user's password when OldPassword is its present one.</summary>
        public bool ChangePassword(string OldPassword, string NewPassword)
        {
            if (CurrentUser == null)
                return false;
            UserConfig config = CreateUserConfig();
            config.Load();
            DataRow user = config.FindUser(CurrentUser.UserName);
            if (user == null || !UserConfig.VerifyPassword(user, OldPassword))
                return false;
            UserConfig.SetPassword(user, NewPassword);
            config.Save();
            return true;
        }
    }

    /// <summary>Asks for user name and password.</summary>
    internal class LoginDialog : Form
    {
        private readonly TextBox _UserName = new TextBox { Left = 110, Top = 12, Width = 170 };
        private readonly TextBox _Password = new TextBox { Left = 110, Top = 42, Width = 170, UseSystemPasswordChar = true };

        public LoginDialog()
        {
            Text = "Login";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = MaximizeBox = ShowInTaskbar = false;
            ClientSize = new Size(295, 110);
            var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Left = 124, Top = 75 };
            var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Left = 205, Top = 75 };
            Controls.AddRange(new Control[] {
                new Label { Text = "User name", Left = 12, Top = 15, AutoSize = true }, _UserName,
                new Label { Text = "Password", Left = 12, Top = 45, AutoSize = true }, _Password, ok, cancel });
            AcceptButton = ok;
            CancelButton = cancel;
        }

        public string UserName { get { return _UserName.Text; } }
        public string Password { get { return _Password.Text; } }

        public void ClearPassword()
        {
            _Password.Text = "";
        }
    }
}
