/*
 * Wraps a native process handle in a SafeHandle so the runtime closes it through CloseHandle; zero
 * and minus one count as invalid, and only an owned handle gets released.
 */
using System;
using Microsoft.Win32.SafeHandles;
using System.Security.Permissions;
using System.Runtime.InteropServices;
using System.Runtime.ConstrainedExecution;
using System.Security;
using System.ComponentModel;

namespace SeldaRio
{
    internal sealed class ProcessHandle : SafeHandleZeroOrMinusOneIsInvalid
    {
        internal ProcessHandle(IntPtr processHandle, bool ownsHandle)
            : base(ownsHandle)
        {
            handle = processHandle;
        }

        [ReliabilityContract(Consistency.WillNotCorruptState, Cer.MayFail)]
        protected override bool ReleaseHandle()
        {
            if (!Tools.ProcessTools.NativeMethods.CloseHandle(handle))
                throw new Win32Exception(Marshal.GetLastWin32Error());
            return true;
        }
    }
}
