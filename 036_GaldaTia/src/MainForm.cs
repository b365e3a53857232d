using System;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using Velvibex.GaldaTia.GpClientIntf;

namespace GaldaTia
{
    /// <summary>
    /// Status window of the module: Reporting writes the queue length and the last sent message into the two
    /// labels from its message thread.
    /// </summary>
    public class MainForm : Form
    {
        internal Label labelMessageCount = new Label { Location = new Point(12, 12), AutoSize = true, Text = "0" };
        internal Label labelLastMessage = new Label { Location = new Point(12, 40), AutoSize = true, Text = "" };
        private readonly ApplicationIntf gp = new ApplicationIntf();
        private Reporting reporting;
        private Thread messageThread;

        public MainForm()
        {
            Text = "GpSqlMsgArrayR";
            ClientSize = new Size(420, 70);
            Controls.Add(labelMessageCount);
            Controls.Add(labelLastMessage);
            try
            {
                reporting = new Reporting(gp, this);
            }
            catch (Exception ex)
            {
                // Reporting has logged the error through the runtime already.
                labelLastMessage.Text = ex.Message;
                return;
            }
            reporting.AskForGpVariables(reporting.GetConfigRows(gp.ConfigPath + reporting.configFile));
            // A foreground thread: after the window closes it finishes the loop, buffers what is unsent and frees
            // the connections before the program ends.
            messageThread = new Thread(() => { reporting.ProcessMessageQueue(); reporting.FreeResources(); });
            messageThread.Start();
        }

        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            if (reporting != null) reporting.isMessageThreadRunning = false;
            base.OnFormClosed(e);
        }
    }
}
