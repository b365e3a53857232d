using System.Drawing;
using System.Windows.Forms;

namespace SeldaRio.BatchXpert.Forms
{
    /// <summary>
    /// A modal notice with a running progress bar shown while a long operation works on another thread; that
    /// operation closes it. The user cannot close it.
    /// </summary>
    public class PleaseWaitDialog : Form
    {
        private readonly Label labelMessage = new Label { Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleCenter };
        private readonly ProgressBar progressBar = new ProgressBar { Dock = DockStyle.Bottom, Style = ProgressBarStyle.Marquee, Height = 18 };

        public PleaseWaitDialog()
        {
            Text = "Please wait";
            Size = new Size(460, 160);
            StartPosition = FormStartPosition.CenterParent;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            ControlBox = false;
            ShowInTaskbar = false;
            Controls.Add(labelMessage);
            Controls.Add(progressBar);
        }

        public DialogResult ShowDialog(string message)
        {
            labelMessage.Text = message;
            return ShowDialog();
        }
    }
}
