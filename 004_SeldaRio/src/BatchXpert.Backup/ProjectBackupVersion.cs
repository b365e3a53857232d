using System;
using System.Xml.Serialization;

namespace SeldaRio.BatchXpert.Backup
{
    /// <summary>
    /// The format version of a backup file. Files after 1.1.0.0 carry the ProjectBackupMetadata.
    /// </summary>
    public class ProjectBackupVersion
    {
        public static readonly Version CurrentVersion = new Version(1, 2, 0, 0);

        public ProjectBackupVersion()
        {
            FileVersion = CurrentVersion;
        }

        [XmlIgnore]
        public Version FileVersion { get; set; }

        [XmlAttribute("Version")]
        public string FileVersionText
        {
            get { return FileVersion.ToString(); }
            // Text that is not a valid version makes the Version constructor throw.
            set { FileVersion = new Version(value); }
        }

        public override string ToString()
        {
            return FileVersion.ToString();
        }
    }
}
