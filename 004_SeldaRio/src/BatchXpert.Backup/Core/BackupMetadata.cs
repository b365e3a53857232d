using System;
using System.Xml.Serialization;

namespace SeldaRio.BatchXpert.Backup.Core
{
    /// <summary>
    /// The name and description of a backup or of one of its elements. The name is the one the restore
    /// selection uses (-items=a;b).
    /// </summary>
    [XmlInclude(typeof(ProjectBackupMetadata))]
    public class BackupMetadata
    {
        public string Name { get; set; }

        public string Comment { get; set; }

        public DateTime DateCreated { get; set; }

        public override string ToString()
        {
            return Name;
        }
    }
}
