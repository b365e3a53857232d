using System;
using System.Diagnostics;
using System.Runtime.InteropServices;

namespace Velvibex.GaldaTia.Mds
{
    internal static class ProcessExtensions
    {
        [DllImport("user32.dll")]
        static extern bool SetForegroundWindow(IntPtr hWnd);

        /// <summary>Brings the process' main window to the front (where the desktop lets a program do that).</summary>
        internal static void BringToFront(this Process process)
        {
            process.Refresh();
            if (process.HasExited || process.MainWindowHandle == IntPtr.Zero)
                return;
            try
            {
                SetForegroundWindow(process.MainWindowHandle);
            }
            catch (DllNotFoundException) { }
            catch (EntryPointNotFoundException) { }
        }
    }
}
