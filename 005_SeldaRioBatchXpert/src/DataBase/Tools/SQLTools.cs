using System;
using System.Data;
using System.Data.SqlClient;
using System.Globalization;
using System.IO;

namespace SeldaRio.SQL
{
    /// <summary>
    /// Administration of the suite's SQL Server databases: create, drop, attach, detach, back up, restore, shrink, and
    /// the state, size, permissions and compatibility level of a database. A connection string names the database by
    /// its Initial Catalog; the statements about a database run on the server's master database.
    /// </summary>
    public static class SQLTools
    {
        /// <summary>
        /// The state of a database as sys.databases reports it.
        /// </summary>
        public enum DatabaseState
        {
            Intact,
            Restoring,
            Recovering,
            RecoveryPending,
            Suspect,
            Emergency,
            Offline,
            NotExisting
        }

        private static string DatabaseName(string ConnectionString)
        {
            return new SqlConnectionStringBuilder(ConnectionString).InitialCatalog;
        }

        private static string MasterConnectionString(string ConnectionString)
        {
            return new SqlConnectionStringBuilder(ConnectionString) { InitialCatalog = "master", Pooling = false }.ToString();
        }

        /// <summary>a database name as a bracketed identifier, for the statements that take no parameter for it</summary>
        private static string Quoted(string Name)
        {
            return "[" + Name.Replace("]", "]]") + "]";
        }

        private static object Execute(string ConnectionString, string Sql, bool Scalar, params object[] Parameters)
        {
            using (var con = new SqlConnection(ConnectionString))
            using (var cmd = new SqlCommand(Sql, con))
            {
                cmd.CommandTimeout = 0;
                for (int i = 0; i < Parameters.Length; i += 2)
                    cmd.Parameters.AddWithValue((string)Parameters[i], Parameters[i + 1]);
                con.Open();
                if (Scalar)
                    return cmd.ExecuteScalar();
                cmd.ExecuteNonQuery();
                return null;
            }
        }

        public static bool DatabaseExists(string ConnectionString)
        {
            object count = Execute(MasterConnectionString(ConnectionString), "SELECT COUNT(*) FROM sys.databases WHERE name = @name", true,
                "@name", DatabaseName(ConnectionString));
            return Convert.ToInt32(count) > 0;
        }

        public static DatabaseState GetDatabaseState(string ConnectionString)
        {
            object state = Execute(MasterConnectionString(ConnectionString), "SELECT state_desc FROM sys.databases WHERE name = @name", true,
                "@name", DatabaseName(ConnectionString));
            if (state == null || state is DBNull)
                return DatabaseState.NotExisting;
            switch (Convert.ToString(state).ToUpperInvariant())
            {
                case "ONLINE": return DatabaseState.Intact;
                case "RESTORING": return DatabaseState.Restoring;
                case "RECOVERING": return DatabaseState.Recovering;
                case "RECOVERY_PENDING": return DatabaseState.RecoveryPending;
                case "SUSPECT": return DatabaseState.Suspect;
                case "EMERGENCY": return DatabaseState.Emergency;
                default: return DatabaseState.Offline;
            }
        }

        /// <summary>the version of the SQL Server, e.g. 15.0.2000.5</summary>
        public static Version GetVersionFromServer(string ConnectionString)
        {
            object version = Execute(MasterConnectionString(ConnectionString), "SELECT CAST(SERVERPROPERTY('ProductVersion') AS nvarchar(128))", true);
            return new Version(Convert.ToString(version));
        }

        public static void CreateDatabase(string ConnectionString)
        {
            Execute(MasterConnectionString(ConnectionString), "CREATE DATABASE " + Quoted(DatabaseName(ConnectionString)), false);
        }

        public static void DropDatabase(SqlConnection Connection)
        {
            Execute(MasterConnectionString(Connection.ConnectionString), "DROP DATABASE " + Quoted(DatabaseName(Connection.ConnectionString)), false);
        }

        public static void AttachDatabase(string ConnectionString, FileInfo MdfFile, FileInfo LdfFile)
        {
            Execute(MasterConnectionString(ConnectionString), "EXEC sp_attach_db @dbname = @name, @filename1 = @mdf, @filename2 = @ldf", false,
                "@name", DatabaseName(ConnectionString), "@mdf", MdfFile.FullName, "@ldf", LdfFile.FullName);
        }

        public static void DetachDatabase(string ConnectionString)
        {
            Execute(MasterConnectionString(ConnectionString), "EXEC sp_detach_db @dbname = @name", false, "@name", DatabaseName(ConnectionString));
        }

        /// <summary>ends a single user mode that an interrupted maintenance left behind</summary>
        public static void SetDatabaseToMultiUserMode(string ConnectionString)
        {
            Execute(MasterConnectionString(ConnectionString), "ALTER DATABASE " + Quoted(DatabaseName(ConnectionString)) + " SET MULTI_USER", false);
        }

        /// <summary>lets every user of the server read and write the database's tables and run its procedures</summary>
        public static void SetStandardUserPermission(string ConnectionString)
        {
            Execute(ConnectionString, "GRANT SELECT, INSERT, UPDATE, DELETE, EXECUTE TO public", false);
        }

        public static void ShrinkDatabase(string ConnectionString)
        {
            Execute(ConnectionString, "DBCC SHRINKDATABASE (0)", false);
        }

        public static void BackupDatabaseToFile(string ConnectionString, string FileName)
        {
            Execute(MasterConnectionString(ConnectionString), "BACKUP DATABASE @name TO DISK = @file WITH INIT", false,
                "@name", DatabaseName(ConnectionString), "@file", FileName);
        }

        public static void RestoreDatabaseFromFile(string ConnectionString, string FileName)
        {
            Execute(MasterConnectionString(ConnectionString), "RESTORE DATABASE @name FROM DISK = @file WITH REPLACE", false,
                "@name", DatabaseName(ConnectionString), "@file", FileName);
        }

        /// <summary>the size of the database's files, e.g. "12.50 MB"</summary>
        public static string GetDatabaseSize(string ConnectionString)
        {
            object pages = Execute(ConnectionString, "SELECT SUM(CAST(size AS bigint)) FROM sys.database_files", true);
            double megaBytes = Convert.ToDouble(pages) * 8 / 1024;
            return megaBytes.ToString("0.00", CultureInfo.InvariantCulture) + " MB";
        }

        /// <summary>sets the database's compatibility level to the one of the server it is on (e.g. 150 on version 15)</summary>
        public static void SetCompatibiltyModeToCurrent(SqlConnection Connection)
        {
            int level = GetVersionFromServer(Connection.ConnectionString).Major * 10;
            Execute(MasterConnectionString(Connection.ConnectionString), "ALTER DATABASE " + Quoted(DatabaseName(Connection.ConnectionString)) +
                " SET COMPATIBILITY_LEVEL = " + level.ToString(CultureInfo.InvariantCulture), false);
        }
    }
}
