// SQL Server stand-in: the server's list of databases (name, id, SQLite file), kept in catalog.txt in the
// data folder, with create/drop/attach/detach, backup/restore as file copies, single-user mode, the state of each
// database (a file that fails SQLite's check on load is SUSPECT), DBCC CHECKDB's check and repair, each table's
// last change (for sys.dm_db_index_usage_stats) and the open sessions (for sys.sysprocesses).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Mono.Data.Sqlite;

namespace SqlServerStandIn
{
    class DatabaseEntry
    {
        public int Id;
        public string Name;
        public string Path;          // the SQLite file
        public Session SingleUser;   // the session that holds it in SINGLE_USER mode
        public DateTime Created;
        public int State;            // 0 ONLINE, 4 SUSPECT, 5 EMERGENCY
        public string StateDesc => State == 4 ? "SUSPECT" : State == 5 ? "EMERGENCY" : "ONLINE";
        /// <summary>per table, the time of the last INSERT/UPDATE/DELETE since the server started or the database was restored</summary>
        public readonly Dictionary<string, DateTime> LastUserUpdate = new Dictionary<string, DateTime>(StringComparer.OrdinalIgnoreCase);
    }

    /// <summary>A SQL error with its SQL Server number.</summary>
    class SqlError : Exception
    {
        public int Number, Class;
        public SqlError(int number, string message, int cls = 16) : base(message) { Number = number; Class = cls; }
    }

    static class Catalog
    {
        public static string DataFolder;
        public static readonly object Lock = new object();
        public static readonly List<DatabaseEntry> Databases = new List<DatabaseEntry>();
        public static readonly List<Session> Sessions = new List<Session>();
        static readonly string[] SystemDbs = { "master", "tempdb", "model", "msdb" };

        static string CatalogFile => Path.Combine(DataFolder, "catalog.txt");

        public static void Load(string folder)
        {
            DataFolder = Path.GetFullPath(folder);
            Directory.CreateDirectory(DataFolder);
            for (int i = 0; i < SystemDbs.Length; i++) Databases.Add(new DatabaseEntry { Id = i + 1, Name = SystemDbs[i], Path = null, Created = DateTime.Now });
            if (File.Exists(CatalogFile))
                foreach (var line in File.ReadAllLines(CatalogFile).Where(l => l.Trim().Length > 0))
                {
                    var p = line.Split('\t');
                    bool exists = File.Exists(p[2]);
                    Databases.Add(new DatabaseEntry { Id = int.Parse(p[0]), Name = p[1], Path = p[2], Created = exists ? File.GetCreationTime(p[2]) : DateTime.Now,
                        State = exists && Check(p[2], "quick_check").Count > 0 ? 4 : 0 });
                }
        }

        static void Save() => File.WriteAllLines(CatalogFile, Databases.Where(d => d.Path != null).Select(d => d.Id + "\t" + d.Name + "\t" + d.Path));

        public static DatabaseEntry Find(string name)
        {
            lock (Lock) return Databases.FirstOrDefault(d => d.Name.Equals(name, StringComparison.OrdinalIgnoreCase));
        }

        public static DatabaseEntry Get(string name) => Find(name) ?? throw new SqlError(911, $"Database '{name}' does not exist. Make sure that the name is entered correctly.");

        public static string LocalPath(string path) => path.Replace('\\', '/');

        /// <summary>CREATE DATABASE: a new SQLite file, in the data folder or at the FILENAME given.</summary>
        public static void Create(string name, string file)
        {
            lock (Lock)
            {
                if (Find(name) != null) throw new SqlError(1801, $"Database '{name}' already exists. Choose a different database name.");
                file = file != null ? LocalPath(file) : Path.Combine(DataFolder, name + ".mdf");
                if (File.Exists(file)) throw new SqlError(5170, $"Cannot create file '{file}' because it already exists.");
                Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(file)));
                Add(name, file);
                using (var c = Session.OpenFile(file)) { }
            }
        }

        /// <summary>CREATE DATABASE ... FOR ATTACH / sp_attach_db: registers an existing file.</summary>
        public static void Attach(string name, string file)
        {
            lock (Lock)
            {
                if (Find(name) != null) throw new SqlError(1801, $"Database '{name}' already exists. Choose a different database name.");
                file = LocalPath(file);
                if (!File.Exists(file) || !IsSqliteFile(file)) throw new SqlError(5120, $"Unable to open the physical file \"{file}\". Operating system error 2: \"2(The system cannot find the file specified.)\".");
                Add(name, file);
            }
        }

        static bool IsSqliteFile(string file)
        {
            var head = new byte[16];
            using (var f = File.OpenRead(file)) if (f.Read(head, 0, 16) < 16) return f.Length == 0;
            return System.Text.Encoding.ASCII.GetString(head).StartsWith("SQLite format 3");
        }

        static void Add(string name, string file)
        {
            int id = Math.Max(5, Databases.Max(d => d.Id) + 1);
            Databases.Add(new DatabaseEntry { Id = id, Name = name, Path = Path.GetFullPath(file), Created = DateTime.Now });
            Save();
        }

        /// <summary>Detach (keep the file) or drop (delete it). Refused while another session uses it.</summary>
        public static void Remove(string name, Session by, bool deleteFile)
        {
            lock (Lock)
            {
                var db = Get(name);
                if (db.Path == null) throw new SqlError(3708, $"Cannot drop the database '{name}' because it is a system database.");
                if (db.SingleUser != null && db.SingleUser != by)
                    throw new SqlError(5064, $"Changes to the state or options of database '{db.Name}' cannot be made at this time. The database is in single-user mode, and a user is currently connected to it.");
                if (Sessions.Any(s => s != by && s.Uses(db)))
                    throw new SqlError(deleteFile ? 3702 : 3703, $"Cannot {(deleteFile ? "drop" : "detach")} database \"{db.Name}\" because it is currently in use.");
                by.Release(db);
                Databases.Remove(db);
                Save();
                if (deleteFile) File.Delete(db.Path);
            }
        }

        /// <summary>ALTER DATABASE x SET SINGLE_USER / MULTI_USER; WITH ROLLBACK IMMEDIATE closes the other sessions.</summary>
        public static void SetUserMode(string name, Session by, bool single, bool rollbackImmediate)
        {
            List<Session> others;
            lock (Lock)
            {
                var db = Get(name);
                if (db.SingleUser != null && db.SingleUser != by)
                    throw new SqlError(5064, $"Changes to the state or options of database '{db.Name}' cannot be made at this time. The database is in single-user mode, and a user is currently connected to it.");
                others = Sessions.Where(s => s != by && s.Uses(db)).ToList();
                if (single && others.Count > 0 && !rollbackImmediate)
                    throw new SqlError(5064, $"Changes to the state or options of database '{db.Name}' cannot be made at this time. The database is in single-user mode, and a user is currently connected to it.");
                db.SingleUser = single ? by : null;
            }
            if (single) foreach (var s in others) s.Kill();
        }

        /// <summary>SQLite's check of a database file: what it finds wrong (nothing when the file is sound).</summary>
        public static List<string> Check(string file, string pragma = "integrity_check")
        {
            var found = new List<string>();
            try
            {
                using (var c = new SqliteConnection("Data Source=" + file + ";Version=3;FailIfMissing=True;"))
                {
                    c.Open();
                    using (var cmd = new SqliteCommand("PRAGMA " + pragma, c))
                    using (var rd = cmd.ExecuteReader())
                        while (rd.Read()) if (rd.GetString(0) != "ok") found.Add(rd.GetString(0));
                }
            }
            catch (Exception e) { found.Add(e.Message.Split('\n').Last().Trim()); }
            return found;
        }

        /// <summary>DBCC CHECKDB's repair: copies, table by table, the rows that can still be read into a fresh file with the
        /// same schema, which takes the old one's place; REPAIR_REBUILD keeps the old file when a row would be lost.</summary>
        public static void Repair(DatabaseEntry db, bool allowDataLoss, Session by)
        {
            lock (Lock)
            {
                by.Release(db);
                string fresh = db.Path + ".repair";
                bool lost = false;
                File.Delete(fresh);
                using (var c = new SqliteConnection("Data Source=" + fresh + ";Version=3;"))
                {
                    c.Open();
                    void Exec(string sql, object value = null)
                    {
                        using (var cmd = new SqliteCommand(sql, c))
                        {
                            cmd.Parameters.Add(new SqliteParameter("@p", value));
                            cmd.ExecuteNonQuery();
                        }
                    }
                    List<object[]> Read(string sql)
                    {
                        var rows = new List<object[]>();
                        try
                        {
                            using (var cmd = new SqliteCommand(sql, c))
                            using (var rd = cmd.ExecuteReader())
                                while (rd.Read()) rows.Add(Enumerable.Range(0, rd.FieldCount).Select(rd.GetValue).ToArray());
                        }
                        catch (SqliteException) { lost = true; }   // the rest cannot be read
                        return rows;
                    }
                    // no transaction: a statement that meets a damaged page would spoil it
                    Exec("PRAGMA journal_mode = OFF; PRAGMA synchronous = OFF; ATTACH DATABASE @p AS old", db.Path);
                    var schema = Read("SELECT type, name, sql FROM old.sqlite_master WHERE sql IS NOT NULL AND name NOT LIKE 'sqlite%'");
                    foreach (var t in schema.Where(t => (string)t[0] == "table"))
                    {
                        Exec((string)t[2]);
                        foreach (var row in Read($"SELECT rowid FROM old.[{t[1]}]"))
                            try { Exec($"INSERT INTO main.[{t[1]}] SELECT * FROM old.[{t[1]}] WHERE rowid = @p", row[0]); } catch (SqliteException) { lost = true; }
                    }
                    foreach (var t in schema.Where(t => (string)t[0] != "table"))
                        try { Exec((string)t[2]); } catch (SqliteException) { lost = true; }
                    Exec("DETACH DATABASE old");
                }
                if (lost && !allowDataLoss) { File.Delete(fresh); return; }
                File.Delete(db.Path);
                File.Move(fresh, db.Path);
            }
        }

        public static void Backup(string name, string file)
        {
            var db = Get(name);
            if (db.Path == null) throw new SqlError(3013, "BACKUP DATABASE is terminating abnormally.");
            file = LocalPath(file);
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(file)));
            File.Copy(db.Path, file, true);
        }

        /// <summary>RESTORE DATABASE: the backup file becomes the database's file (a new one when it does not exist).</summary>
        public static void Restore(string name, string file, Session by)
        {
            file = LocalPath(file);
            if (!File.Exists(file)) throw new SqlError(3201, $"Cannot open backup device '{file}'. Operating system error 2(The system cannot find the file specified.).");
            lock (Lock)
            {
                var db = Find(name);
                if (db == null) { Create(name, null); db = Find(name); }
                if (Sessions.Any(s => s != by && s.Uses(db)))
                    throw new SqlError(3101, $"Exclusive access could not be obtained because the database is in use.");
                by.Release(db);
                File.Copy(file, db.Path, true);
                db.LastUserUpdate.Clear();
            }
        }
    }
}
