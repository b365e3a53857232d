/*
 * Backs up and restores the suite's three databases by handing the connection strings from
 * GeneralBatchXpertSettings to CustomSqlBackup's shared static helpers. Each database lands in
 * this element's archive folder as <database>.bak. Restoring to a directory only extracts those
 * .bak files. Restoring to the original place hands them back to the servers.
 */
using System.IO;
using System.IO.Compression;
using SeldaRio.BatchXpert.Backup.Core;
using SeldaRio.BatchXpert.Configuration;

namespace SeldaRio.BatchXpert.Backup.BackupElements
{
    /// <summary>
    /// The suite's databases (BDE, BatchConfig, Material) on the connections of this installation's
    /// BatchXpert.config, read when the backup or restore runs.
    /// </summary>
    public class BatchXpertDatabaseBackup : BackupBase
    {
        public BatchXpertDatabaseBackup() : base("DB")
        {
        }

        private static string[] Connections
        {
            get
            {
                GeneralBatchXpertSettings settings = GeneralBatchXpertSettings.Instance;
                return new[] { settings.BdeConnection, settings.BatchConfigConnection, settings.MaterialConnection };
            }
        }

        internal override void Backup(ZipArchive archive)
        {
            CustomSqlBackup.BackupDatabases(this, archive, Connections);
        }

        internal override void RestoreToDirectory(ZipArchive archive, string directory)
        {
            foreach (var entry in GetEntries(archive))
            {
                // entry.Key is the file name below the element's folder, e.g. BDE.bak, so the
                // directory receives one .bak per database.
                ExtractEntry(entry.Value, Path.Combine(directory, entry.Key));
            }
        }

        /// <summary>
        /// The RestoreAction is not used here.
        /// </summary>
        internal override void RestoreToOriginalLocation(ZipArchive archive, RestoreAction action)
        {
            CustomSqlBackup.RestoreDatabases(this, archive, Connections);
        }
    }
}
