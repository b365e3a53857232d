using System;
using System.Linq;
using System.Runtime.InteropServices;
using System.Management;
using System.Security.Principal;
using System.Diagnostics;
using Microsoft.VisualBasic.CompilerServices;

namespace SeldaRio.Tools
{
    /// <summary>
    /// Process Management Helper functions
    /// </summary>
    /// <remarks></remarks>
    public class ProcessTools
    {
        public ProcessTools()
        {}

        /// <summary>
        /// Holds the owner details of one process; all fields stay null or zero when the process is
        /// not found.
        /// </summary>
        [StructLayoutAttribute(LayoutKind.Sequential)]
        public struct ProcessUserInfo
        {
            public string processname;
            public int processID;
            public string user;
            public string domain;
            public string SID;
        }

        /// <summary>
        /// Get user info for a running program or service
        /// </summary>
        /// <param name="PID">the Process ID</param>
        /// <returns></returns>
        /// <remarks>Source: http://stackoverflow.com/questions/216955/c-sharp-windows-service-get-user</remarks>
        public static ProcessUserInfo GetProcessUserInfoByPID(int PID)
        {

            ProcessUserInfo ret = new ProcessUserInfo();
            ret.processID = PID;

            // PID is an int, so the query text can only contain digits.
            ObjectQuery sq = new ObjectQuery("Select * from Win32_Process Where ProcessID = '" + PID + "'");
            ManagementObjectSearcher searcher = new ManagementObjectSearcher(sq);

            if ((searcher.Get().Count == 0))
            {
                // Returns a fresh struct, so processID is 0 here rather than the PID asked for.
                return new ProcessUserInfo();
            } else
            {
                foreach ( ManagementObject managementObject in searcher.Get())
                {
                    string[] o = new string[2];
                    // GetOwner fills the passed array with user then domain.
                    managementObject.InvokeMethod("GetOwner", o);

                    ret.processname = Conversions.ToString(managementObject["Name"]);
                    ret.user = o[0];
                    ret.domain = o[1];

                    string[] sid = new string[1];
                    managementObject.InvokeMethod("GetOwnerSid", sid);
                    ret.SID = sid[0];

                }
                return ret;
            }

        }

        /// <summary>
        /// Futureproofed security access mechanism
        /// </summary>
        /// <remarks></remarks>
        internal static class NativeMethods
        {
            // Fields
            public const int TOKEN_DUPLICATE = 2;
            public const int TOKEN_IMPERSONATE = 4;
            public const int TOKEN_QUERY = 8;

            // Methods

            [DllImport("advapi32", SetLastError=true)]
            public static extern int OpenProcessToken(IntPtr ProcessHandle, int DesiredAccess, ref IntPtr TokenHandle);
            [DllImport("kernel32", SetLastError=true)]
            public static extern bool CloseHandle(IntPtr handle);
        }

        /// <summary>
        /// Gets a security token of a process
        /// </summary>
        /// <param name="ProcessPid"></param>
        /// <returns></returns>
        /// <remarks>Source: http://stackoverflow.com/questions/216955/c-sharp-windows-service-get-user</remarks>
        public static WindowsIdentity GetUserTokenOfProcess(int ProcessPid)
        {
            IntPtr hToken = IntPtr.Zero;
            
            //OpenProcessToken runs very fast and does not appear to require support for cancellation
            //this is presumable because it works on a process id
            if ((NativeMethods.OpenProcessToken(Process.GetProcessById(ProcessPid).Handle,
            (NativeMethods.TOKEN_DUPLICATE | (NativeMethods.TOKEN_IMPERSONATE | NativeMethods.TOKEN_QUERY)), ref hToken) != 0))
            {
                WindowsIdentity identity = new WindowsIdentity(hToken);
                // The identity duplicates the token, so the handle can be closed right after
                // construction.
                NativeMethods.CloseHandle(hToken);
                return identity;
            }
            else
            {
                // The error code comes from the OpenProcessToken call, since SetLastError is set
                // on its import.
                throw new Exception(string.Format("OpenProcess Failed {0}, privilege not held", Marshal.GetLastWin32Error()));
            }

        }

        /// <summary>
        /// Returns an access token for the PID of a running process.
        /// </summary>
        /// <param name="ProcessName">The name of the process</param>
        /// <returns>An access token</returns>
        /// <remarks>Not future proofed! Should not be used with multiple running process in different security contexts, that have the same name.</remarks>
        public static WindowsIdentity GetUserTokenOfProcess(string ProcessName)
        {
            // Takes the first process with the name and throws IndexOutOfRangeException if none
            // runs; among several, which one wins is not controlled.
            return GetUserTokenOfProcess(Process.GetProcessesByName(ProcessName)[0].Id);
        }
    }
}
