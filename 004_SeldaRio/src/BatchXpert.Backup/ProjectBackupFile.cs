/*
 * Reads and writes a project backup in two forms: a stand-alone XML configuration and a .bxbak
 * archive whose Backup.xml holds the same XML beside the elements' data. Load opens the archive,
 * deserializes Backup.xml, sets Filename to the file actually opened and has each element check
 * whether the archive holds its data. OnBackupWritten stamps the metadata with program, time,
 * machine, user and OS, then adds Backup.xml to the archive. Both writers go through AsPlainFile
 * so template subclasses are serialized as the plain type.
 */
using System;
using System.IO;
using System.IO.Compression;
using System.Reflection;
using System.Xml.Serialization;
using SeldaRio.BatchXpert.Environment;

namespace SeldaRio.BatchXpert.Backup
{
    /// <summary>
    /// A project backup: the configuration of what to back up (saved on its own as an XML file) and the
    /// archive made from it, which holds the same XML as Backup.xml beside the elements' data.
    /// </summary>
    [XmlRoot("ProjectBackup")]
    public class ProjectBackupFile : ZipArchiveBackup
    {
        /// <summary>
        /// This is an entry at the archive's root, outside every element's folder.
        /// </summary>
        private const string ManifestName = "Backup.xml";

        public ProjectBackupFile()
        {
            Metadata = new ProjectBackupMetadata { Name = "Project Backup" };
            FileVersion = new ProjectBackupVersion();
            Filename = BxInstallation.GetBatchXpertDataBaseBackupPath() + "Backup.bxbak";
        }

        public ProjectBackupVersion FileVersion { get; set; }

        [XmlIgnore]
        public ProjectBackupMetadata ProjectBackupMetadata
        {
            get
            {
                // Metadata may hold a plain BackupMetadata, e.g. set in code or read from a file
                // without the extended fields. It is replaced by a ProjectBackupMetadata that
                // copies Name, Comment and DateCreated. DateCreated falls back to
                // default(DateTime) when Metadata is null.
                if (!(Metadata is ProjectBackupMetadata))
                {
                    Metadata = new ProjectBackupMetadata { Name = Metadata?.Name, Comment = Metadata?.Comment, DateCreated = Metadata?.DateCreated ?? default(DateTime) };
                }
                return (ProjectBackupMetadata)Metadata;
            }
        }

        /// <summary>Reads a backup archive; its elements tell by CanRestore whether it holds their data.</summary>
        public static ProjectBackupFile Load(string fileName)
        {
            using (ZipArchive archive = ZipFile.OpenRead(fileName))
            {
                ZipArchiveEntry manifest = archive.GetEntry(ManifestName);
                // An archive without Backup.xml is rejected before anything else is read.
                if (manifest == null) throw new InvalidDataException("'" + fileName + "' is no project backup: it holds no " + ManifestName);
                ProjectBackupFile backup;
                using (Stream stream = manifest.Open())
                {
                    backup = (ProjectBackupFile)Serializer.Deserialize(stream);
                }
                // The deserialized Filename is the one saved at creation; it is replaced by the
                // path actually opened.
                backup.Filename = fileName;
                // This must run while the archive is still open, because CanRestore is computed
                // from its entries.
                foreach (var element in backup.BackupElements) element.UpdateCanRestore(archive);
                return backup;
            }
        }

        public static ProjectBackupFile Load(FileInfo file)
        {
            return Load(file.FullName);
        }

        public static ProjectBackupFile LoadXmlConfig(string fileName)
        {
            using (Stream stream = File.OpenRead(fileName))
            {
                return (ProjectBackupFile)Serializer.Deserialize(stream);
            }
        }

        public void SaveXmlConfig(string fileName)
        {
            using (Stream stream = File.Create(fileName))
            {
                Serializer.Serialize(stream, AsPlainFile());
            }
        }

        protected override void OnBackupWritten(ZipArchive archive)
        {
            // GetEntryAssembly is null when no managed executable started the process; the name
            // and version then come from this library.
            Assembly program = Assembly.GetEntryAssembly() ?? Assembly.GetExecutingAssembly();
            ProjectBackupMetadata metadata = ProjectBackupMetadata;
            metadata.CreatingApplicationName = program.GetName().Name;
            metadata.CreatingApplicationVersion = program.GetName().Version.ToString();
            // This is local time, not UTC.
            metadata.DateCreated = DateTime.Now;
            metadata.Machine = System.Environment.MachineName;
            metadata.User = System.Environment.UserName;
            metadata.WindowsVersion = System.Environment.OSVersion.VersionString;
            // A fresh version object stamps the archive with CurrentVersion, even if this backup
            // was loaded from an older file.
            FileVersion = new ProjectBackupVersion();
            using (Stream stream = archive.CreateEntry(ManifestName).Open())
            {
                Serializer.Serialize(stream, AsPlainFile());
            }
        }

        private static XmlSerializer Serializer
        {
            // A new serializer is built on each access. The XmlRoot attribute makes the root
            // element ProjectBackup.
            get { return new XmlSerializer(typeof(ProjectBackupFile)); }
        }

        /// <summary>
        /// A template is written as a plain project backup, so that reading it back does not add the
        /// template's elements a second time.
        /// </summary>
        private ProjectBackupFile AsPlainFile()
        {
            // A subclass gets a new ProjectBackupFile that shares the same Metadata, FileVersion
            // and BackupElements objects rather than copies of them.
            if (GetType() == typeof(ProjectBackupFile)) return this;
            return new ProjectBackupFile { Metadata = Metadata, FileVersion = FileVersion, Filename = Filename, BackupElements = BackupElements };
        }
    }
}
