using System.IO;
using System.Security.AccessControl;
using System.Security.Principal;

namespace SeldaRio.BatchXpert.Filesystem
{
    /// <summary>
    /// The access rights of a project folder. The SCADA runtime and the SQL Server service open the project's files
    /// (visu project, database files) under their own accounts, so the folder must give the local Users group full
    /// control, inherited by every folder and file below it. Windows access control lists only: elsewhere the
    /// framework throws PlatformNotSupportedException.
    /// </summary>
    public static class FilesystemTools
    {
        private static readonly SecurityIdentifier Users = new SecurityIdentifier(WellKnownSidType.BuiltinUsersSid, null);
        private const InheritanceFlags Inherited = InheritanceFlags.ContainerInherit | InheritanceFlags.ObjectInherit;

        public static bool GaldaTiaFileAccessesAreFixed(DirectoryInfo directory)
        {
            foreach (FileSystemAccessRule rule in directory.GetAccessControl().GetAccessRules(true, true, typeof(SecurityIdentifier)))
            {
                if (rule.IdentityReference.Equals(Users) && rule.AccessControlType == AccessControlType.Allow &&
                    (rule.FileSystemRights & FileSystemRights.FullControl) == FileSystemRights.FullControl && (rule.InheritanceFlags & Inherited) == Inherited)
                    return true;
            }
            return false;
        }

        /// <summary>gives the Users group full control of the folder and of everything below it (needs administrator rights)</summary>
        public static void FixGaldaTiaFileAccesses(DirectoryInfo directory)
        {
            DirectorySecurity security = directory.GetAccessControl();
            security.AddAccessRule(new FileSystemAccessRule(Users, FileSystemRights.FullControl, Inherited, PropagationFlags.None, AccessControlType.Allow));
            directory.SetAccessControl(security);
        }
    }
}
