using System;
using System.Diagnostics;
using System.Security.Principal;

namespace SeldaRio.Security
{
    /// <summary>
    /// Answers whether the process runs with administrator rights (on Windows: member of the administrators
    /// role; elsewhere: the root user) and restarts the program with those rights where the system offers it.
    /// </summary>
    public static class UAC
    {
        public static bool IsElevatedProcess()
        {
            WindowsIdentity identity = WindowsIdentity.GetCurrent();
            if (System.Environment.OSVersion.Platform == PlatformID.Win32NT)
            {
                return new WindowsPrincipal(identity).IsInRole(WindowsBuiltInRole.Administrator);
            }
            // On Unix the identity's token is the user id.
            return identity.Token == IntPtr.Zero;
        }

        /// <summary>
        /// Starts the running program again with administrator rights and ends this process. Does nothing when
        /// the process already has them.
        /// </summary>
        public static void ElevateCurrentProcess()
        {
            if (IsElevatedProcess())
            {
                return;
            }
            if (System.Environment.OSVersion.Platform != PlatformID.Win32NT)
            {
                throw new InvalidOperationException("This system offers no elevation of a running program; start it as the root user.");
            }
            string[] args = System.Environment.GetCommandLineArgs();
            ProcessStartInfo info = new ProcessStartInfo(Process.GetCurrentProcess().MainModule.FileName,
                string.Join(" ", Array.ConvertAll(args, a => "\"" + a + "\""), 1, args.Length - 1));
            info.UseShellExecute = true;
            info.Verb = "runas";
            Process.Start(info);
            System.Environment.Exit(0);
        }
    }
}
