/*
 * Runs the status window on an STA thread with visual styles; the product name is GpSqlMsgArrayR.
 */
using System;
using System.Reflection;
using System.Windows.Forms;

[assembly: AssemblyProduct("GpSqlMsgArrayR")]

namespace GaldaTia
{
    static class Program
    {
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.Run(new MainForm());
        }
    }
}
