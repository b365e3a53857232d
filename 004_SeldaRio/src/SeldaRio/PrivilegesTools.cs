/*
 * Declares data shapes for privilege handling: a named list of privileges, bit flags for a
 * privilege's attributes, a three-value state, a two-value adjustment result, and internal structs
 * that pair a two-part identifier with attributes. There are no methods; the structs only carry
 * fields.
 */
using System;

namespace SeldaRio
{
    public enum Privilege
    {
        AssignPrimaryToken,
        Audit,
        Backup,
        ChangeNotify,
        CreateGlobal,
        CreatePageFile,
        CreatePermanent,
        CreateSymbolicLink,
        CreateToken,
        Debug,
        EnableDelegation,
        Impersonate,
        IncreaseBasePriority,
        IncreaseQuota,
        IncreaseWorkingSet,
        LoadDriver,
        LockMemory,
        MachineAccount,
        ManageVolume,
        ProfileSingleProcess,
        Relabel,
        RemoteShutdown,
        Restore,
        Security,
        Shutdown,
        SyncAgent,
        SystemEnvironment,
        SystemProfile,
        SystemTime,
        TakeOwnership,
        TrustedComputerBase,
        TimeZone,
        TrustedCredentialManagerAccess,
        Undock,
        UnsolicitedInput
    }

    /// <summary>
    /// Values combine bitwise: Disabled is 0, meaning no bit set, so Enabled | EnabledByDefault
    /// gives 3, and UsedForAccess is the sign bit, so any combination including it is negative.
    /// </summary>
    [Flags]
    public enum PrivilegeAttributes : int
    {
        Disabled = 0,
        EnabledByDefault = 1,
        Enabled = 2,
        Removed = 4,
        UsedForAccess = int.MinValue
    }

    public enum PrivilegeState : int
    {
        Disabled,
        Enabled,
        Removed
    }

    /// <summary>
    /// Holds a count beside exactly one inline LuidAndAttributes entry.
    /// </summary>
    internal struct TokenPrivilege
    {
        internal int PrivilegeCount;
        internal LuidAndAttributes Privilege;
    }


    public enum AdjustPrivilegeResult : int
    {
        None,
        PrivilegeModified
    }

    /// <summary>
    /// A 64-bit identifier split into two 32-bit halves, low half declared first.
    /// </summary>
    internal struct Luid
    {
        internal int LowPart;
        internal int HighPart;
    }

    internal struct LuidAndAttributes
    {
        internal Luid Luid;
        internal PrivilegeAttributes Attributes;
    }
}
