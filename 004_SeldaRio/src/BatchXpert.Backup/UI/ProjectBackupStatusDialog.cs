/*
 * Follows a ZipArchiveBackup by polling it every 100 ms on the Windows Forms timer, which ticks on
 * the UI thread, copying its Status and Progress into the label and the bar. The end of a job is
 * detected by comparing JobsEnded with JobsReported. A job that ended before the dialog opened is
 * therefore still seen on the first tick.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SeldaRio.BatchXpert.Backup.UI
{
    /// <summary>
    /// Shows how far the backup or restore of an archive is, and closes when that job has ended. The job runs
    /// on another thread, started before or after the dialog opens.
    /// </summary>
    public class ProjectBackupStatusDialog : Form
    {
        private readonly Label _Status = new Label { Dock = DockStyle.Top, Height = 40, TextAlign = ContentAlignment.MiddleLeft };
        private readonly ProgressBar _Progress = new ProgressBar { Dock = DockStyle.Top, Height = 24 };
        private readonly Timer _Timer = new Timer { Interval = 100 };
        private ZipArchiveBackup _Backup;

        public ProjectBackupStatusDialog()
        {
            Text = "Backup";
            ClientSize = new Size(420, 84);
            Padding = new Padding(10);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ControlBox = false;
            StartPosition = FormStartPosition.CenterScreen;
            Controls.Add(_Progress);
            // Both controls dock to the top, and the one added last is placed highest, so the
            // label sits above the bar.
            Controls.Add(_Status);
            _Timer.Tick += (sender, e) => Poll();
        }

        public DialogResult ShowDialog(ZipArchiveBackup backup)
        {
            Watch(backup);
            return ShowDialog();
        }

        public void Show(ZipArchiveBackup backup)
        {
            Watch(backup);
            Show();
        }

        private void Watch(ZipArchiveBackup backup)
        {
            _Backup = backup;
            Text = backup.Metadata.Name;
            _Timer.Start();
        }

        private void Poll()
        {
            _Status.Text = _Backup.Status;
            // ProgressBar throws on a value outside Minimum..Maximum (0..100 by default), so the
            // value is clamped: 120 shows as 100 and -5 as 0.
            _Progress.Value = Math.Max(0, Math.Min(100, _Backup.Progress));
            if (_Backup.JobsEnded > _Backup.JobsReported)
            {
                // This marks the end as seen, so a later dialog on the same backup waits for the
                // next job to end instead of closing at once.
                _Backup.JobsReported = _Backup.JobsEnded;
                _Timer.Stop();
                Close();
            }
        }

        protected override void Dispose(bool disposing)
        {
            // The timer is not in Controls, so base.Dispose does not release it.
            if (disposing) _Timer.Dispose();
            base.Dispose(disposing);
        }
    }
}
