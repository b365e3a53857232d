using SeldaRio.BatchXpert.Backup.Core;

namespace SeldaRio.BatchXpert.Backup
{
    /// <summary>
    /// Who made a project backup, where, when and with what program.
    /// </summary>
    public class ProjectBackupMetadata : BackupMetadata
    {
        public string CreatingApplicationName { get; set; }

        public string CreatingApplicationVersion { get; set; }

        public string Machine { get; set; }

        public string User { get; set; }

        public string WindowsVersion { get; set; }
    }
}
