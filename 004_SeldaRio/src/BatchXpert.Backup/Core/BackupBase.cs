using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Xml.Serialization;
using SeldaRio.BatchXpert.Backup.BackupElements;

namespace SeldaRio.BatchXpert.Backup.Core
{
    /// <summary>
    /// One part of a project backup. An element keeps its data in the archive under its own folder
    /// (ArchiveFolder) and writes it back to a chosen directory or to the place it was taken from.
    /// </summary>
    [XmlInclude(typeof(CustomDirectoryBackup))]
    [XmlInclude(typeof(CustomSqlBackup))]
    [XmlInclude(typeof(BatchXpertDatabaseBackup))]
    public abstract class BackupBase
    {
        /// <summary>
        /// How a restore to the original place treats what is there. Databases are always replaced by the
        /// backed-up one.
        /// </summary>
        public enum RestoreAction
        {
            /// <summary>every backed-up file is written over the one there; other files stay</summary>
            Overwrite,
            /// <summary>only the files that are missing are written; the ones there stay as they are</summary>
            Restore,
            /// <summary>the original folder is emptied first, so it ends as it was when backed up</summary>
            ReplaceExisting
        }

        protected BackupBase(string name)
        {
            Metadata = new BackupMetadata { Name = name };
        }

        [TypeConverter(typeof(ExpandableObjectConverter))]
        public BackupMetadata Metadata { get; set; }

        /// <summary>
        /// Whether the archive this element was loaded from holds data of it (a database that did not exist
        /// at backup time leaves none).
        /// </summary>
        [XmlIgnore]
        [ReadOnly(true)]
        public bool CanRestore { get; internal set; }

        /// <summary>The folder of the archive that holds this element's data.</summary>
        [Browsable(false)]
        [XmlAttribute]
        public string ArchiveFolder { get; set; }

        internal virtual void Backup(ZipArchive archive)
        {
            throw new NotSupportedException(GetType().Name + " can not be part of a backup");
        }

        internal virtual void RestoreToDirectory(ZipArchive archive, string directory)
        {
            throw new NotSupportedException(GetType().Name + " can not be restored");
        }

        internal virtual void RestoreToOriginalLocation(ZipArchive archive, RestoreAction action)
        {
            throw new NotSupportedException(GetType().Name + " can not be restored");
        }

        /// <summary>The archive's files of this element, each with its path below the element's folder.</summary>
        protected internal IEnumerable<KeyValuePair<string, ZipArchiveEntry>> GetEntries(ZipArchive archive)
        {
            string prefix = ArchiveFolder + "/";
            return archive.Entries.Where(e => e.FullName.StartsWith(prefix, StringComparison.Ordinal) && e.FullName.Length > prefix.Length && !e.FullName.EndsWith("/"))
                .Select(e => new KeyValuePair<string, ZipArchiveEntry>(e.FullName.Substring(prefix.Length), e));
        }

        protected internal void AddFile(ZipArchive archive, string relativePath, string file)
        {
            archive.CreateEntryFromFile(file, ArchiveFolder + "/" + relativePath.Replace('\\', '/'), CompressionLevel.Optimal);
        }

        protected internal static void ExtractEntry(ZipArchiveEntry entry, string file)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(file));
            entry.ExtractToFile(file, true);
        }

        internal void UpdateCanRestore(ZipArchive archive)
        {
            CanRestore = GetEntries(archive).Any();
        }

        public override string ToString()
        {
            return Metadata != null ? Metadata.Name : GetType().Name;
        }
    }
}
