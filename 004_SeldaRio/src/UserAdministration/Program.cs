using System;
using System.Windows.Forms;
using SeldaRio.BatchXpert.Environment;
using SeldaRio.BatchXpert.User.Administration;

namespace BatchXpert_User_Administration
{
    /// <summary>
    /// Start of the program: the user administration dialog on the user database of BatchXpert.config.
    /// </summary>
    internal static class Program
    {
        [STAThread]
        public static void Main()
        {
            BxApplicationBase.Init();
            Application.EnableVisualStyles();
            // shown as a dialog: its OK and Cancel end it through DialogResult
            new UserAdministationDialog(new UserConfig()).ShowDialog();
        }
    }
}
