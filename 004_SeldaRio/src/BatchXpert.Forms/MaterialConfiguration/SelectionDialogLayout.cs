using System.Drawing;
using System.Windows.Forms;

namespace SeldaRio.BatchXpert.Forms.MaterialConfiguration
{
    /// <summary>
    /// The common frame of the material selection dialogs: the choice control filling the window above an OK and a
    /// Cancel button (Enter and Escape answer them, a double click on the choice is OK).
    /// </summary>
    internal static class SelectionDialogLayout
    {
        public static void Arrange(Form dialog, Control choice, string title)
        {
            var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Size = new Size(80, 26), Anchor = AnchorStyles.Top | AnchorStyles.Right, Location = new Point(212, 7) };
            var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Size = new Size(80, 26), Anchor = AnchorStyles.Top | AnchorStyles.Right, Location = new Point(298, 7) };
            var buttons = new Panel { Size = new Size(384, 40), Dock = DockStyle.Bottom };
            buttons.Controls.AddRange(new Control[] { ok, cancel });
            choice.Dock = DockStyle.Fill;
            choice.DoubleClick += (s, e) => { dialog.DialogResult = DialogResult.OK; };
            dialog.Text = title;
            dialog.ClientSize = new Size(384, 420);
            dialog.Controls.Add(choice);
            dialog.Controls.Add(buttons);
            dialog.AcceptButton = ok;
            dialog.CancelButton = cancel;
            dialog.MinimizeBox = false;
            dialog.MaximizeBox = false;
            dialog.ShowInTaskbar = false;
            dialog.StartPosition = FormStartPosition.CenterParent;
            dialog.DialogResult = DialogResult.Cancel;
        }

        /// <summary>"TEXT_0", "TEXT_1" or "TEXT_2": the text column of the material database's language.</summary>
        public static string TextField(SeldaRio.BatchXpert.DataBase.MaterialConfig MaterialConfig)
        {
            return "TEXT_" + (int)MaterialConfig.LanguageID;
        }
    }
}
