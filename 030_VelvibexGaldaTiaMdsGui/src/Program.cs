/*
 * Starts the settings form inside two global exception handlers that log the exception, write a
 * minidump and tell the user. The UI-thread handler lets the application go on, while the domain
 * handler reports the IsTerminating flag and announces termination. Both handlers are detached
 * after Application.Run returns.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace Velvibex.GaldaTia.Mds.Gui
{
    /// <summary>
    /// Values match the dbghelp minidump type flags and can be combined; only MiniDumpNormal is
    /// used here.
    /// </summary>
    internal enum MiniDumpType
    {
        MiniDumpNormal = 0,
        MiniDumpWithDataSegs = 1,
        MiniDumpWithFullMemory = 2,
        MiniDumpWithHandleData = 4,
        MiniDumpFilterMemory = 8,
        MiniDumpScanMemory = 0x10,
        MiniDumpWithUnloadedModules = 0x20,
        MiniDumpWithIndirectlyReferencedMemory = 0x40,
        MiniDumpFilterModulePaths = 0x80,
        MiniDumpWithProcessThreadData = 0x100,
        MiniDumpWithPrivateReadWriteMemory = 0x200,
        MiniDumpWithoutOptionalData = 0x400,
        MiniDumpWithFullMemoryInfo = 0x800,
        MiniDumpWithThreadInfo = 0x1000,
        MiniDumpWithCodeSegs = 0x2000
    }

    internal static class Program
    {
        [DllImport("dbghelp.dll", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.Winapi)]
        private static extern bool MiniDumpWriteDump(IntPtr hProcess, int ProcessId, IntPtr hFile, int DumpType, IntPtr ExceptionParam, IntPtr UserStreamParam, IntPtr CallackParam);

        [STAThread]
        static void Main()
        {
            AppDomain.CurrentDomain.UnhandledException += new UnhandledExceptionEventHandler(CurrentDomain_UnhandledException);
            // Relative paths resolve against this directory from here on.
            Environment.CurrentDirectory = Path.GetPathRoot(Path.GetTempPath());
            // ThreadException has to be attached before Application.Run to catch exceptions raised
            // on the UI thread.
            Application.ThreadException += new System.Threading.ThreadExceptionEventHandler(Application_ThreadException);
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new MainForm());
            Application.ThreadException -= new System.Threading.ThreadExceptionEventHandler(Application_ThreadException);
            AppDomain.CurrentDomain.UnhandledException -= new UnhandledExceptionEventHandler(CurrentDomain_UnhandledException);
        }

        /// <summary>
        /// Exceptions on the UI thread are logged as non-terminating, and the message loop goes on
        /// afterwards.
        /// </summary>
        static void Application_ThreadException(object sender, System.Threading.ThreadExceptionEventArgs e)
        {
            Velvibex.GaldaTia.Ms.Common.Tools.LogException(DateTime.Now, "GpMdsD", false, e.Exception);
            WriteDump();
            MessageBox.Show("An unhandled exception has occured and therefore the application is in an unknown state. " +
                "A dump file has been created in the module directory. " +
                "It is recommended to restart the application.");
        }

        static void CurrentDomain_UnhandledException(object sender, UnhandledExceptionEventArgs e)
        {
            // IsTerminating from the runtime is passed to the log, and the message warns that the
            // process will end.
            Velvibex.GaldaTia.Ms.Common.Tools.LogException(DateTime.Now, "GpMdsD", e.IsTerminating, e.ExceptionObject);
            WriteDump();
            MessageBox.Show("An unhandled exception has occured and therefore the application is in an unknown state. " +
                "A dump file has been created in the module directory. " +
                "The application will now be terminated.");
        }

        static void WriteDump()
        {
            // FileMode.Create overwrites the dump in the startup folder on each call, so only the
            // latest dump is kept.
            using (FileStream fs = new FileStream(Path.Combine(Application.StartupPath, "GpMdsDDump.dmp"), FileMode.Create))
            {
                using (Process proc = Process.GetCurrentProcess())
                {
                    // The three trailing zero pointers pass no exception, user stream or callback
                    // data to the dump.
                    MiniDumpWriteDump(proc.Handle, proc.Id, fs.SafeFileHandle.DangerousGetHandle(), (int)MiniDumpType.MiniDumpNormal, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero);
                }
            }
        }
    }
}
