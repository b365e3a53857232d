/*
 * Moves SQL Server databases into and out of a backup archive through temporary .bak files in the
 * temp folder. The static BackupDatabases and RestoreDatabases serve both this single-connection
 * element and BatchXpertDatabaseBackup. Each database passes through its own temp file, which is
 * deleted in a finally block. The entry name <database>.bak is what links a backup file back to
 * its connection on restore.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using System.IO.Compression;
using SeldaRio.BatchXpert.Backup.Core;
using SeldaRio.SQL;
using SeldaRio.Logging;

namespace SeldaRio.BatchXpert.Backup.BackupElements
{
    /// <summary>
    /// One SQL Server database (the Initial Catalog of the connection string), kept in the archive as the
    /// server's backup file "&lt;database&gt;.bak".
    /// </summary>
    public class CustomSqlBackup : BackupBase
    {
        private static readonly Logger Log = new Logger("Backup");

        public CustomSqlBackup() : base("SQL Database")
        {
            ConnectionString = "";
        }

        public string ConnectionString { get; set; }

        internal override void Backup(ZipArchive archive)
        {
            BackupDatabases(this, archive, new[] { ConnectionString });
        }

        internal override void RestoreToDirectory(ZipArchive archive, string directory)
        {
            foreach (var entry in GetEntries(archive))
            {
                ExtractEntry(entry.Value, Path.Combine(directory, entry.Key));
            }
        }

        internal override void RestoreToOriginalLocation(ZipArchive archive, RestoreAction action)
        {
            // The RestoreAction has no effect: the database is restored from the archive
            // regardless.
            RestoreDatabases(this, archive, new[] { ConnectionString });
        }

        /// <summary>Backs up each database that exists on its server; a missing one is left out.</summary>
        internal static void BackupDatabases(BackupBase element, ZipArchive archive, IEnumerable<string> connectionStrings)
        {
            foreach (string connectionString in connectionStrings)
            {
                string connection = Clean(connectionString);
                // The Initial Catalog names the archive entry and is the key RestoreDatabases
                // later matches on.
                string database = new SqlConnectionStringBuilder(connection).InitialCatalog;
                if (!SQLTools.DatabaseExists(connection))
                {
                    Log.Warning("The database '{0}' does not exist and is left out of the backup", database);
                    continue;
                }
                // A GUID in format N (32 hex digits, no dashes) gives each temporary file a name
                // that does not collide with another run.
                string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".bak");
                try
                {
                    SQLTools.BackupDatabaseToFile(connection, file);
                    // The entry takes the database name, not the temp name, e.g. BDE.bak under
                    // ArchiveFolder.
                    element.AddFile(archive, database + ".bak", file);
                }
                finally
                {
                    // This runs even when the backup or the archive write throws, so the temp file
                    // is removed. The exception still reaches the caller and ends the loop.
                    if (File.Exists(file)) File.Delete(file);
                }
            }
        }

        /// <summary>Restores each database of the archive that one of the connection strings names.</summary>
        internal static void RestoreDatabases(BackupBase element, ZipArchive archive, IEnumerable<string> connectionStrings)
        {
            // Keys ignore case, so an entry bde.bak still finds the BDE connection. If two
            // connection strings name the same database, the later one wins.
            var connections = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (string connectionString in connectionStrings)
            {
                string connection = Clean(connectionString);
                connections[new SqlConnectionStringBuilder(connection).InitialCatalog] = connection;
            }
            foreach (var entry in element.GetEntries(archive))
            {
                string connection;
                // Entry 'BDE.bak' gives the key 'BDE'. An entry whose name matches no connection
                // is logged and skipped.
                if (!connections.TryGetValue(Path.GetFileNameWithoutExtension(entry.Key), out connection))
                {
                    Log.Warning("No connection for the database backup '{0}'", entry.Key);
                    continue;
                }
                string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".bak");
                try
                {
                    // The entry must be on disk before SQLTools can restore from the file.
                    ExtractEntry(entry.Value, file);
                    SQLTools.RestoreDatabaseFromFile(connection, file);
                }
                finally
                {
                    if (File.Exists(file)) File.Delete(file);
                }
            }
        }

        /// <summary>The suite's settings may hold OLE DB connection strings, which SqlClient does not take.</summary>
        private static string Clean(string connectionString)
        {
            // Only this exact text is removed, with its semicolon; any other spelling of a
            // provider stays in the string.
            return connectionString.Replace("Provider=SQLOLEDB.1;", "");
        }
    }
}
