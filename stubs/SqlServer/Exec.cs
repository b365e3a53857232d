// SQL Server stand-in: runs one T-SQL statement. Database statements (USE, CREATE/DROP/ALTER DATABASE,
// BACKUP/RESTORE, attach/detach, DBCC CHECKDB and SHRINKDATABASE), variables (DECLARE, SET, SELECT @v =), stored procedures (kept in the
// table __procedures of their database and run statement by statement), triggers (as SQLite row triggers),
// table-valued functions (their SELECT put in place of the call) and everything else through SQLite.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using Mono.Data.Sqlite;

namespace SqlServerStandIn
{
    class ProcArg { public string Name; public object Value; public bool Output; }

    /// <summary>An error that has already gone to the client (inside a procedure).</summary>
    class AlreadyReported : Exception { }

    partial class Session
    {
        const int CmdSelect = 0xC1, CmdInsert = 0xC3, CmdDelete = 0xC4, CmdUpdate = 0xC5;

        static void Done(ExecContext ctx, int curCmd = 0, long? count = null) =>
            ctx.W.Done(ctx.InProc ? (byte)0xFF : (byte)0xFD, 0x01 | (count.HasValue ? 0x10 : 0), curCmd, count ?? 0);

        static string Word(List<Tok> s, int i) => i < s.Count ? s[i].Text.ToUpperInvariant() : "";

        void Statement(List<Tok> s, ExecContext ctx)
        {
            string k = s[0].Kind == TokKind.Word ? s[0].Text.ToUpperInvariant() : "", k2 = Word(s, 1);
            switch (k)
            {
                // GO is taken as a no-op here, while SQL Server itself does not accept GO, which
                // is a batch separator for client tools.
                case "GO": case "END": return;
                case "BEGIN":
                    // Only a flag is set, so a nested BEGIN TRAN does not count up and @@TRANCOUNT
                    // reports 1 at most, where SQL Server counts each level.
                    if (k2 == "TRAN" || k2 == "TRANSACTION") { InTransaction = true; Done(ctx); }
                    return;
                case "COMMIT": case "ROLLBACK":
                    EndTransaction(k == "COMMIT"); Done(ctx); return;
                case "USE":
                    {
                        var old = Db.Name;
                        SwitchTo(Catalog.Get(s[1].Text));
                        ctx.W.EnvChange(1, Db.Name, old); Done(ctx); return;
                    }
                case "SET":
                    if (s[1].Kind == TokKind.Param && s.Count > 2 && s[2].Is("=")) ctx.Vars[s[1].Text] = Evaluate(s.Skip(3).ToList(), ctx);
                    Done(ctx); return;
                case "DECLARE": Declare(s, ctx); Done(ctx); return;
                case "DBCC" when k2 == "CHECKDB": CheckDb(s, ctx); Done(ctx); return;
                case "DBCC" when k2 == "SHRINKDATABASE": ShrinkDb(s); Done(ctx); return;
                // Only CHECKDB and SHRINKDATABASE are carried out, and any other DBCC command,
                // which SQL Server would run, gives error 2526 here.
                case "DBCC": throw new SqlError(2526, $"Incorrect DBCC statement: DBCC {k2} is not known to this SQL Server stand-in.");
                // These statements have no effect here: PRINT sends no message to the client, as
                // SQL Server's would, and permissions are neither stored nor checked.
                case "PRINT": case "CHECKPOINT": case "GRANT": case "DENY": case "REVOKE": Done(ctx); return;
                case "RETURN": ctx.Return = s.Count > 1 ? Convert.ToInt32(Evaluate(s.Skip(1).ToList(), ctx)) : 0; return;
                case "CREATE": case "ALTER": case "DROP": Ddl(s, ctx); return;
                case "EXEC": case "EXECUTE": ExecStatement(s, ctx); return;
                case "BACKUP": case "RESTORE":
                    if (k2 == "DATABASE")
                    {
                        int at = 2, fileAt = s.FindIndex(t => t.Is("DISK")) + 2;
                        string db = Convert.ToString(Literal(s, ref at, ctx)), file = Convert.ToString(Literal(s, ref fileAt, ctx));
                        if (k == "BACKUP") Catalog.Backup(db, file); else Catalog.Restore(db, file, this);
                    }
                    Done(ctx); return;
                case "ELSE": return;
                case "TRUNCATE":
                    Sqlite(new[] { new Tok(TokKind.Word, "DELETE"), new Tok(TokKind.Word, "FROM") }.Concat(s.Skip(2)).ToList(), ctx, 0); return;
                case "SELECT":
                    if (s.Count > 2 && s[1].Kind == TokKind.Param && s[2].Is("=")) { SelectAssign(s, ctx); Done(ctx); return; }
                    Sqlite(s, ctx, CmdSelect); return;
                case "INSERT": Sqlite(s, ctx, CmdInsert); return;
                case "UPDATE": Sqlite(s, ctx, CmdUpdate); return;
                case "DELETE": Sqlite(s, ctx, CmdDelete); return;
                default: Sqlite(s, ctx, 0); return;
            }
        }

        // ---------------------------------------------------------------- SQLite

        SqliteCommand Command(List<Tok> s, ExecContext ctx)
        {
            // T-SQL's variable names ignore case, SQLite's do not: @Id and @ID become one
            s = ExpandFunctions(s, 0).Select(t => t.Kind == TokKind.Param ? new Tok(TokKind.Param, t.Text.ToUpperInvariant()) : t).ToList();
            var text = Sql.Translate(s, ResolveDb, FillSys, GlobalVar);
            EnsureTransaction();
            var cmd = new SqliteCommand(text, _conn);
            foreach (var name in s.Where(t => t.Kind == TokKind.Param && !t.Text.StartsWith("@@")).Select(t => t.Text).Distinct(StringComparer.OrdinalIgnoreCase))
                cmd.Parameters.Add(new SqliteParameter(name, Sql.ToSqlite(ctx.Vars.TryGetValue(name, out var v) ? v : null)));
            return cmd;
        }

        void Sqlite(List<Tok> s, ExecContext ctx, int curCmd)
        {
            using (var cmd = Command(s, ctx))
            using (var rd = cmd.ExecuteReader())
            {
                if (rd.FieldCount > 0) { WriteResult(rd, ctx); return; }
                if (curCmd == CmdInsert || curCmd == CmdUpdate || curCmd == CmdDelete) { NoteUserUpdate(s); Done(ctx, curCmd, rd.RecordsAffected); }
                else Done(ctx, curCmd);
            }
        }

        /// <summary>INSERT [INTO] / UPDATE / DELETE [FROM] [db.][dbo.]table: the time of the change, for the table's row in
        /// sys.dm_db_index_usage_stats (kept per database until the server stops or the database is restored).</summary>
        void NoteUserUpdate(List<Tok> s)
        {
            int i = s.Count > 1 && (s[1].Is("INTO") || s[1].Is("FROM")) ? 2 : 1, st = i;
            if (i >= s.Count || !s[i].IsName) return;
            while (i + 2 < s.Count && s[i + 1].Is(".") && (s[i + 2].IsName || s[i + 2].Is("."))) i += s[i + 2].IsName ? 2 : 1;
            var names = s.GetRange(st, i - st + 1).Where(t => t.IsName).Select(t => t.Text).ToList();
            var db = i - st >= 3 ? Catalog.Find(names[0]) ?? Db : Db;
            lock (Catalog.Lock) db.LastUserUpdate[names[names.Count - 1]] = DateTime.Now;
        }

        static List<object[]> ReadRows(SqliteDataReader rd, out string[] decls)
        {
            int n = rd.FieldCount;
            decls = new string[n];
            var rows = new List<object[]>();
            while (rd.Read())
            {
                var row = new object[n];
                for (int i = 0; i < n; i++)
                {
                    if (rows.Count == 0) decls[i] = rd.GetDataTypeName(i);
                    try { row[i] = rd.IsDBNull(i) ? null : rd.GetValue(i); } catch (Exception) { row[i] = null; }
                }
                rows.Add(row);
            }
            if (rows.Count == 0) for (int i = 0; i < n; i++) try { decls[i] = rd.GetDataTypeName(i); } catch (Exception) { }
            return rows;
        }

        void WriteResult(SqliteDataReader rd, ExecContext ctx)
        {
            int n = rd.FieldCount;
            var names = Enumerable.Range(0, n).Select(i => rd.GetName(i)).ToArray();
            var rows = ReadRows(rd, out var decls);
            var cols = new List<TdsColumn>();
            for (int i = 0; i < n; i++)
            {
                var values = rows.Select(r => r[i]).ToList();
                var c = Columns.ForDecl(decls[i]) ?? Columns.ForValues(values);
                Columns.Widen(c, values);
                // Only names holding a parenthesis are blanked, so an unaliased expression such as
                // a+b keeps its text as its name, while SQL Server gives every unaliased
                // expression an empty name.
                c.Name = names[i].Contains("(") ? "" : names[i];
                cols.Add(c);
            }
            ctx.W.ColMetadata(cols);
            foreach (var row in rows)
            {
                ctx.W.Byte(0xD1);
                for (int i = 0; i < n; i++) ctx.W.Value(cols[i], row[i]);
            }
            Done(ctx, CmdSelect, rows.Count);
        }

        object Evaluate(List<Tok> expr, ExecContext ctx)
        {
            var s = new List<Tok> { new Tok(TokKind.Word, "SELECT") };
            s.AddRange(expr);
            using (var cmd = Command(s, ctx))
            using (var rd = cmd.ExecuteReader())
            {
                var rows = ReadRows(rd, out _);
                return rows.Count == 0 ? null : rows[0][0];
            }
        }

        void Declare(List<Tok> s, ExecContext ctx)
        {
            for (int i = 1; i < s.Count; i++)
            {
                if (s[i].Kind != TokKind.Param) continue;
                string name = s[i].Text; int depth = 0; i++;
                while (i < s.Count && !(depth == 0 && (s[i].Is(",") || s[i].Is("=")))) { if (s[i].Is("(")) depth++; if (s[i].Is(")")) depth--; i++; }
                object value = null;
                if (i < s.Count && s[i].Is("="))
                {
                    int st = ++i;
                    while (i < s.Count && !(depth == 0 && s[i].Is(","))) { if (s[i].Is("(")) depth++; if (s[i].Is(")")) depth--; i++; }
                    value = Evaluate(s.GetRange(st, i - st), ctx);
                }
                ctx.Vars[name] = value;
            }
        }

        /// <summary>SELECT @a = x, @b = y FROM ...: the values of the last row go to the variables.</summary>
        void SelectAssign(List<Tok> s, ExecContext ctx)
        {
            var vars = new List<string>();
            var q = new List<Tok> { s[0] };
            int depth = 0;
            for (int i = 1; i < s.Count; i++)
            {
                if (depth == 0 && s[i].Kind == TokKind.Param && i + 1 < s.Count && s[i + 1].Is("=") && (s[i - 1].Is(",") || i == 1)) { vars.Add(s[i].Text); i++; continue; }
                if (s[i].Is("(")) depth++; if (s[i].Is(")")) depth--;
                q.Add(s[i]);
            }
            using (var cmd = Command(q, ctx))
            using (var rd = cmd.ExecuteReader())
            {
                var rows = ReadRows(rd, out _);
                if (rows.Count > 0) for (int i = 0; i < vars.Count; i++) ctx.Vars[vars[i]] = rows[rows.Count - 1][i];
            }
        }

        // ---------------------------------------------------------------- names and catalog views

        string ResolveDb(string name)
        {
            if (name.Equals(Db.Name, StringComparison.OrdinalIgnoreCase)) return null;
            var db = Catalog.Get(name);
            if (db.Path == null) return null;
            if (!_attached.Contains(db.Name))
            {
                CheckAccess(db);
                using (var c = new SqliteCommand("ATTACH DATABASE @f AS [" + db.Name + "]", _conn)) { c.Parameters.Add(new SqliteParameter("@f", db.Path)); c.ExecuteNonQuery(); }
                _attached.Add(db.Name);
            }
            return db.Name;
        }

        public string GlobalVar(string name)
        {
            switch (name)
            {
                case "@@VERSION": return "Microsoft SQL Server 2016 (RTM) - 13.0.1600.0 (X64) Express Edition (64-bit) (SQLite stand-in)";
                case "@@SERVERNAME": return Environment.MachineName;
                case "@@SPID": return Spid.ToString(CultureInfo.InvariantCulture);
                case "@@TRANCOUNT": return InTransaction ? "1" : "0";
                case "@@LANGUAGE": return "us_english";
                // @@ERROR always reads 0 here, where SQL Server gives the error number of the last
                // statement.
                case "@@ERROR": return "0";
                // Other global variables that SQL Server has, such as @@ROWCOUNT and @@IDENTITY,
                // raise error 137 here.
                default: throw new SqlError(137, $"Must declare the scalar variable \"{name}\".");
            }
        }

        void FillSys(string view)
        {
            view = view.ToLowerInvariant();
            string cols; List<object[]> rows;
            lock (Catalog.Lock)
                switch (view)
                {
                    case "databases":
                    case "sysdatabases":
                        cols = "name, database_id, dbid, state, state_desc, user_access, user_access_desc, compatibility_level, create_date, crdate, filename, recovery_model_desc, collation_name";
                        // compatibility_level, recovery_model_desc and collation_name are the same
                        // fixed values for every database, where SQL Server reports each
                        // database's own settings.
                        rows = Catalog.Databases.Select(d => new object[] { d.Name, d.Id, d.Id, d.State, d.StateDesc, d.SingleUser != null ? 1 : 0, d.SingleUser != null ? "SINGLE_USER" : "MULTI_USER", 130,
                            Sql.FormatDate(d.Created), Sql.FormatDate(d.Created), d.Path, "SIMPLE", "SQL_Latin1_General_CP1_CI_AS" }).ToList();
                        break;
                    case "sysprocesses":
                        cols = "spid, dbid, program_name, hostname, hostprocess, loginame, open_tran, status, cmd, login_time, last_batch";
                        rows = Catalog.Sessions.Select(x => new object[] { x.Spid, x.Db?.Id ?? 1, x.AppName, x.HostName, x.HostProcess, x.LoginName, x.InTransaction ? 1 : 0,
                            x == this ? "runnable" : "sleeping", x == this ? "SELECT" : "AWAITING COMMAND", Sql.FormatDate(x.LoginTime), Sql.FormatDate(x.LoginTime) }).ToList();
                        break;
                    case "master_files":
                    case "database_files":
                        cols = "database_id, file_id, name, physical_name, type, type_desc, size";
                        rows = Catalog.Databases.Where(d => d.Path != null && (view == "master_files" || d == Db))
                            .Select(d => new object[] { d.Id, 1, d.Name, d.Path, 0, "ROWS", System.IO.File.Exists(d.Path) ? new System.IO.FileInfo(d.Path).Length / 8192 : 0 }).ToList();
                        break;
                    case "dm_db_index_usage_stats":
                        // the current database's tables changed since the server started or the database was restored
                        cols = "database_id, object_id, index_id, last_user_update, last_user_seek, last_user_scan";
                        // index_id is always 0 and seeks and scans are never recorded, unlike SQL
                        // Server's view, which tracks them.
                        rows = Db.LastUserUpdate.Select(u => new object[] { Db.Id, ObjectId(u.Key), 0, Sql.FormatDate(u.Value), null, null }).Where(r => !(r[1] is DBNull)).ToList();
                        break;
                    case "sysobjects":
                        cols = "name, id, xtype";
                        rows = new List<object[]>();
                        // Only SQLite tables are listed, so views do not appear here, as they
                        // would in SQL Server with xtype V.
                        using (var c = new SqliteCommand("SELECT name, rowid FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite%' AND name <> '__procedures'", _conn))
                        using (var rd = c.ExecuteReader()) while (rd.Read()) rows.Add(new object[] { rd.GetString(0), rd.GetInt64(1), "U" });
                        if (HasProcedureTable())
                            using (var c = new SqliteCommand("SELECT name, 1000000 + rowid, kind FROM __procedures", _conn))
                            using (var rd = c.ExecuteReader()) while (rd.Read()) rows.Add(new object[] { rd.GetString(0), rd.GetInt64(1), rd.GetString(2) });
                        break;
                    case "tables":
                    case "objects":
                    case "procedures":
                        // schema_id is fixed at 1, and create_date and modify_date stay null,
                        // while SQL Server fills them.
                        cols = "name, object_id, type, type_desc, schema_id, create_date, modify_date";
                        rows = new List<object[]>();
                        if (view != "procedures")
                            using (var c = new SqliteCommand("SELECT name, rowid FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite%' AND name <> '__procedures'", _conn))
                            using (var rd = c.ExecuteReader()) while (rd.Read()) rows.Add(new object[] { rd.GetString(0), rd.GetInt64(1), "U", "USER_TABLE", 1, null, null });
                        // Everything in __procedures, including functions and triggers, shows up
                        // in sys.procedures here, and any kind other than P is described as
                        // SQL_SCALAR_FUNCTION. SQL Server lists only procedures in sys.procedures
                        // and describes table-valued functions and triggers by their own types.
                        if (view != "tables" && HasProcedureTable())
                            using (var c = new SqliteCommand("SELECT name, rowid, kind FROM __procedures", _conn))
                            using (var rd = c.ExecuteReader()) while (rd.Read()) rows.Add(new object[] { rd.GetString(0), 1000000 + rd.GetInt64(1), rd.GetString(2), rd.GetString(2) == "P" ? "SQL_STORED_PROCEDURE" : "SQL_SCALAR_FUNCTION", 1, null, null });
                        break;
                    default:
                        throw new SqlError(208, $"Invalid object name 'sys.{view}'.");
                }
            Exec($"DROP TABLE IF EXISTS temp.[sys_{view}]; CREATE TEMP TABLE [sys_{view}] ({string.Join(", ", cols.Split(',').Select(c => c.Trim() + (c.Contains("name") || c.Contains("desc") || c.Contains("status") || c.Contains("cmd") || c.Contains("xtype") ? " nvarchar(256) COLLATE NOCASE" : c.Contains("date") || c.Contains("time") || c.Contains("last_batch") ? " datetime" : c.Contains("filename") ? " nvarchar(260)" : " int")))})");
            foreach (var r in rows)
                using (var c = new SqliteCommand($"INSERT INTO temp.[sys_{view}] VALUES ({string.Join(",", r.Select((_, i) => "@p" + i))})", _conn))
                {
                    for (int i = 0; i < r.Length; i++) c.Parameters.Add(new SqliteParameter("@p" + i, r[i] ?? DBNull.Value));
                    c.ExecuteNonQuery();
                }
        }

        public object ObjectId(string name)
        {
            using (var c = new SqliteCommand("SELECT rowid FROM sqlite_master WHERE name = @n COLLATE NOCASE", _conn))
            {
                c.Parameters.Add(new SqliteParameter("@n", name));
                var r = c.ExecuteScalar();
                if (r != null) return r;
            }
            if (!HasProcedureTable()) return DBNull.Value;
            using (var c = new SqliteCommand("SELECT 1000000 + rowid FROM __procedures WHERE name = @n", _conn))
            {
                c.Parameters.Add(new SqliteParameter("@n", name));
                return c.ExecuteScalar() ?? DBNull.Value;
            }
        }

        bool HasProcedureTable()
        {
            using (var c = new SqliteCommand("SELECT count(*) FROM sqlite_master WHERE name = '__procedures'", _conn)) return Convert.ToInt64(c.ExecuteScalar()) > 0;
        }

        /// <summary>DBCC CHECKDB [('name'[, REPAIR_REBUILD|REPAIR_ALLOW_DATA_LOSS])] [WITH NO_INFOMSGS]: SQLite's integrity check,
        /// its findings as messages; a repair needs SINGLE_USER and brings the database ONLINE once the check is clean.</summary>
        void CheckDb(List<Tok> s, ExecContext ctx)
        {
            var db = s.Count > 3 && s[2].Is("(") ? Catalog.Get(s[3].Text) : Db;
            string repair = s.Count > 5 && s[4].Is(",") ? s[5].Text.ToUpperInvariant() : null;
            bool infoMsgs = !s.Any(t => t.Is("NO_INFOMSGS"));
            void Message(string text) => ctx.W.Error(0, 10, text, Environment.MachineName, null);
            if (db.Path == null) return;
            if (db.State == 4) throw new SqlError(926, $"Database '{db.Name}' cannot be opened. It has been marked SUSPECT by recovery. See the SQL Server errorlog for more information.", 14);
            if (repair != null && db.SingleUser != this) throw new SqlError(7919, "Repair statement not processed. Database needs to be in single user mode.");
            if (repair != null) Catalog.Repair(db, repair == "REPAIR_ALLOW_DATA_LOSS", this);
            var found = Catalog.Check(db.Path);
            foreach (var f in found) Message(f);
            // Allocation errors are always reported as 0, because only SQLite's integrity check is
            // counted.
            if (found.Count > 0 || infoMsgs) Message($"CHECKDB found 0 allocation errors and {found.Count} consistency errors in database '{db.Name}'.");
            if (found.Count > 0) Message($"repair_allow_data_loss is the minimum repair level for the errors found by DBCC CHECKDB ({db.Name}).");
            else if (repair != null) db.State = 0;
        }

        /// <summary>DBCC SHRINKDATABASE ({0 | 'name'}[, ...]): the database's SQLite file rewritten without its free pages (VACUUM).</summary>
        void ShrinkDb(List<Tok> s)
        {
            // The other arguments, such as the target percentage, are ignored, and VACUUM always
            // removes all free pages.
            var db = s.Count > 3 && s[2].Is("(") && s[3].Text != "0" ? Catalog.Get(s[3].Text) : Db;
            if (db.Path == null) return;
            CheckAccess(db);
            using (var c = OpenFile(db.Path)) using (var cmd = new SqliteCommand("VACUUM", c)) cmd.ExecuteNonQuery();
        }

        // ---------------------------------------------------------------- DDL

        void Ddl(List<Tok> s, ExecContext ctx)
        {
            string k = Word(s, 0), what = Word(s, 1);
            if (what == "OR" && Word(s, 2) == "ALTER") { what = Word(s, 3); k = "ALTER"; s = s.Skip(2).ToList(); s[0] = new Tok(TokKind.Word, "ALTER"); }
            switch (what)
            {
                case "DATABASE": Database(k, s); Done(ctx); return;
                case "PROCEDURE": case "PROC": case "FUNCTION":
                    Procedure(k, s); Done(ctx); return;
                // Security DDL is accepted without effect, so no user, login, role or schema is
                // created or checked.
                case "USER": case "LOGIN": case "ROLE": case "SCHEMA": Done(ctx); return;
                case "TRIGGER": Trigger(k, s); Done(ctx); return;
                default: Sqlite(s, ctx, 0); return;
            }
        }

        void Database(string k, List<Tok> s)
        {
            int at = 2;
            if (k == "DROP" && Word(s, 2) == "IF") at = 4;
            string name = s[at].Text;
            switch (k)
            {
                case "CREATE":
                    {
                        var fileAt = s.FindIndex(t => t.Is("FILENAME"));
                        string file = fileAt > 0 ? s[fileAt + 2].Text : null;
                        if (s.Any(t => t.Is("ATTACH") || t.Is("ATTACH_REBUILD_LOG"))) Catalog.Attach(name, file);
                        else Catalog.Create(name, file);
                        return;
                    }
                case "DROP":
                    for (int i = at; i < s.Count; i += 2)
                        if (!(at == 4 && Catalog.Find(s[i].Text) == null)) Catalog.Remove(s[i].Text, this, true);
                    return;
                // ALTER DATABASE options other than the user modes and EMERGENCY, such as SET
                // RECOVERY or SET OFFLINE, are accepted for an existing database and ignored.
                default:
                    Catalog.Get(name);
                    if (s.Any(t => t.Is("SINGLE_USER"))) Catalog.SetUserMode(name, this, true, s.Any(t => t.Is("IMMEDIATE")));
                    else if (s.Any(t => t.Is("MULTI_USER"))) Catalog.SetUserMode(name, this, false, false);
                    else if (s.Any(t => t.Is("EMERGENCY"))) Catalog.Get(name).State = 5;
                    return;
            }
        }

        void EnsureProcedureTable() => Exec("CREATE TABLE IF NOT EXISTS __procedures (name TEXT PRIMARY KEY COLLATE NOCASE, kind TEXT, definition TEXT)");

        static string ObjectName(List<Tok> s, ref int i)
        {
            string name = s[i].Text;
            while (i + 2 < s.Count && s[i + 1].Is(".") && s[i + 2].IsName) { i += 2; name = s[i].Text; }
            i++;
            return name;
        }

        void Procedure(string k, List<Tok> s)
        {
            int i = 2;
            if (k == "DROP" && Word(s, 2) == "IF") i = 4;
            string name = ObjectName(s, ref i);
            EnsureTransaction();
            EnsureProcedureTable();
            // Dropping a procedure that does not exist removes no row and raises nothing, while
            // SQL Server raises an error unless IF EXISTS is given.
            if (k == "DROP") { Exec("DELETE FROM __procedures WHERE name = '" + name.Replace("'", "''") + "'"); return; }
            if (k == "CREATE" && ProcedureDefinition(name) != null) throw new SqlError(2714, $"There is already an object named '{name}' in the database.");
            // INSERT OR REPLACE lets ALTER store a procedure that did not exist, where SQL
            // Server's ALTER PROCEDURE fails on an unknown name.
            using (var c = new SqliteCommand("INSERT OR REPLACE INTO __procedures (name, kind, definition) VALUES (@n, @k, @d)", _conn))
            {
                c.Parameters.Add(new SqliteParameter("@n", name));
                c.Parameters.Add(new SqliteParameter("@k", Word(s, 1) == "FUNCTION" ? "FN" : "P"));
                c.Parameters.Add(new SqliteParameter("@d", Sql.Join(s)));
                c.ExecuteNonQuery();
            }
        }

        /// <summary>CREATE TRIGGER name ON table AFTER|FOR INSERT, UPDATE, DELETE AS statements: one SQLite row trigger
        /// per event, whose statements read T-SQL's inserted and deleted tables from the row's NEW and OLD values.</summary>
        void Trigger(string k, List<Tok> s)
        {
            int i = 2;
            if (k == "DROP" && Word(s, 2) == "IF") i = 4;
            string name = ObjectName(s, ref i);
            EnsureTransaction();
            EnsureProcedureTable();
            foreach (var e in new[] { "insert", "update", "delete" }) Exec($"DROP TRIGGER IF EXISTS [{name}__{e}]");
            Exec("DELETE FROM __procedures WHERE name = '" + name.Replace("'", "''") + "'");
            if (k == "DROP") return;
            i++;
            string table = ObjectName(s, ref i);
            var events = new List<string>();
            for (; i < s.Count && !s[i].Is("AS"); i++) if (s[i].Is("INSERT") || s[i].Is("UPDATE") || s[i].Is("DELETE")) events.Add(s[i].Text.ToUpperInvariant());
            var columns = new List<string>();
            using (var c = new SqliteCommand($"PRAGMA table_info([{table}])", _conn))
            using (var rd = c.ExecuteReader()) while (rd.Read()) columns.Add(rd.GetString(1));
            if (columns.Count == 0) throw new SqlError(8197, $"The object '{table}' does not exist or is invalid for this operation.");
            // SET statements in the body are dropped, so options such as SET NOCOUNT ON inside a
            // trigger have no effect.
            var body = Sql.Split(s.Skip(i + 1).ToList()).Where(st => !(st[0].Is("BEGIN") || st[0].Is("END") || st[0].Is("SET"))).ToList();
            foreach (var e in events)
            {
                // Every trigger becomes an AFTER row trigger, and INSTEAD OF is not recognised.
                // SQL Server fires a trigger once per statement with all affected rows in inserted
                // and deleted, while here it fires once per row, so a trigger that aggregates over
                // inserted sees one row at a time.
                var text = new StringBuilder($"CREATE TRIGGER [{name}__{e.ToLowerInvariant()}] AFTER {e} ON [{table}] FOR EACH ROW BEGIN ");
                foreach (var st in body) text.Append(Sql.Translate(RowSources(st, columns, e != "DELETE", e != "INSERT"), ResolveDb, FillSys, GlobalVar)).Append("; ");
                Exec(text.Append("END").ToString());
            }
            using (var c = new SqliteCommand("INSERT INTO __procedures (name, kind, definition) VALUES (@n, 'TR', @d)", _conn))
            {
                c.Parameters.Add(new SqliteParameter("@n", name));
                c.Parameters.Add(new SqliteParameter("@d", Sql.Join(s)));
                c.ExecuteNonQuery();
            }
        }

        /// <summary>FROM/JOIN inserted or deleted: the row's NEW or OLD values, or no row where the event has none.</summary>
        static List<Tok> RowSources(List<Tok> st, List<string> columns, bool hasNew, bool hasOld)
        {
            var o = new List<Tok>();
            for (int i = 0; i < st.Count; i++)
            {
                bool isNew = st[i].IsName && st[i].Text.Equals("inserted", StringComparison.OrdinalIgnoreCase), isOld = st[i].IsName && st[i].Text.Equals("deleted", StringComparison.OrdinalIgnoreCase);
                if ((isNew || isOld) && i > 0 && (st[i - 1].Is("FROM") || st[i - 1].Is("JOIN")))
                {
                    bool has = isNew ? hasNew : hasOld;
                    // inserted and deleted are replaced only right after FROM or JOIN, and
                    // anywhere else the names pass through unchanged.
                    o.AddRange(Sql.Tokenize("(SELECT " + string.Join(", ", columns.Select(c => (has ? (isNew ? "NEW" : "OLD") + ".[" + c + "]" : "NULL") + " AS [" + c + "]")) + (has ? ")" : " WHERE 0)")));
                    continue;
                }
                o.Add(st[i]);
            }
            return o;
        }

        /// <summary>A call of a table-valued function (CREATE FUNCTION ... RETURNS TABLE AS RETURN (SELECT ...)) becomes
        /// the function's SELECT as a subquery, each of its parameters replaced by the argument of the call.</summary>
        List<Tok> ExpandFunctions(List<Tok> s, int depth)
        {
            if (depth > 16 || !s.Any(t => t.Is("FROM")) || !HasProcedureTable()) return s;
            var o = new List<Tok>();
            for (int i = 0; i < s.Count; i++)
            {
                var def = i > 0 && s[i].IsName && i + 1 < s.Count && s[i + 1].Is("(") ? TableFunction(s[i].Text) : null;
                if (def == null) { o.Add(s[i]); continue; }
                if (o.Count >= 2 && o[o.Count - 1].Is(".") && o[o.Count - 2].IsName) o.RemoveRange(o.Count - 2, 2);
                var args = new List<List<Tok>> { new List<Tok>() };
                int d = 0;
                for (i += 2; i < s.Count; i++)
                {
                    if (s[i].Is(")") && d-- == 0) break;
                    if (s[i].Is("(")) d++;
                    if (s[i].Is(",") && d == 0) args.Add(new List<Tok>());
                    else args[args.Count - 1].Add(s[i]);
                }
                var f = Sql.Tokenize(def);
                int returns = f.FindIndex(t => t.Is("RETURNS"));
                var pars = f.Take(returns).Where(t => t.Kind == TokKind.Param).Select(t => t.Text).ToList();
                var body = f.Skip(f.FindIndex(returns, t => t.Is("RETURN")) + 1).ToList();
                if (body.Count > 1 && body[0].Is("(") && ClosingParen(body, 0) == body.Count - 1) body = body.GetRange(1, body.Count - 2);
                o.Add(new Tok(TokKind.Sym, "("));
                foreach (var t in ExpandFunctions(body, depth + 1))
                {
                    int p = t.Kind == TokKind.Param ? pars.FindIndex(x => x.Equals(t.Text, StringComparison.OrdinalIgnoreCase)) : -1;
                    if (p < 0 || p >= args.Count) { o.Add(t); continue; }
                    o.Add(new Tok(TokKind.Sym, "(")); o.AddRange(args[p]); o.Add(new Tok(TokKind.Sym, ")"));
                }
                o.Add(new Tok(TokKind.Sym, ")"));
            }
            return o;
        }

        static int ClosingParen(List<Tok> s, int open)
        {
            for (int i = open, d = 0; i < s.Count; i++)
                if (s[i].Is("(")) d++;
                else if (s[i].Is(")") && --d == 0) return i;
            return -1;
        }

        string TableFunction(string name)
        {
            using (var c = new SqliteCommand("SELECT definition FROM __procedures WHERE name = @n AND kind = 'FN'", _conn))
            {
                c.Parameters.Add(new SqliteParameter("@n", name));
                var def = c.ExecuteScalar() as string;
                return def != null && Sql.Tokenize(def).SkipWhile(t => !t.Is("RETURNS")).Skip(1).FirstOrDefault()?.Is("TABLE") == true ? def : null;
            }
        }

        string ProcedureDefinition(string name)
        {
            if (!HasProcedureTable()) return null;
            using (var c = new SqliteCommand("SELECT definition FROM __procedures WHERE name = @n AND kind = 'P'", _conn))
            {
                c.Parameters.Add(new SqliteParameter("@n", name));
                return c.ExecuteScalar() as string;
            }
        }

        // ---------------------------------------------------------------- procedures

        static object Literal(List<Tok> s, ref int i, ExecContext ctx)
        {
            var t = s[i];
            if (t.Is("-") && i + 1 < s.Count) { i++; return -Convert.ToDecimal(Literal(s, ref i, ctx), CultureInfo.InvariantCulture); }
            switch (t.Kind)
            {
                case TokKind.String: return t.Text;
                case TokKind.Number: return t.Text.Contains(".") ? (object)decimal.Parse(t.Text, CultureInfo.InvariantCulture) : long.Parse(t.Text, CultureInfo.InvariantCulture);
                case TokKind.Param: return ctx.Vars.TryGetValue(t.Text, out var v) ? v : null;
                default: return t.Is("NULL") ? null : t.Text;
            }
        }

        /// <summary>EXEC [@r =] name arg, @p = arg, @q = @v OUTPUT; EXEC ('text').</summary>
        void ExecStatement(List<Tok> s, ExecContext ctx)
        {
            int i = 1;
            // Only a single string token is run, while SQL Server also accepts variables and
            // concatenated strings in EXEC (...).
            if (s[1].Is("(")) { if (!Run(s[2].Text, ctx)) throw new AlreadyReported(); return; }
            string retVar = null;
            if (s[1].Kind == TokKind.Param && s[2].Is("=")) { retVar = s[1].Text; i = 3; }
            int nameStart = i;
            ObjectName(s, ref i);
            string fullName = Sql.Join(s.GetRange(nameStart, i - nameStart));
            var args = new List<ProcArg>(); var outVars = new List<string>();
            while (i < s.Count)
            {
                var a = new ProcArg();
                if (s[i].Kind == TokKind.Param && i + 1 < s.Count && s[i + 1].Is("=")) { a.Name = s[i].Text; i += 2; }
                string source = s[i].Kind == TokKind.Param ? s[i].Text : null;
                a.Value = Literal(s, ref i, ctx); i++;
                if (i < s.Count && (s[i].Is("OUTPUT") || s[i].Is("OUT"))) { a.Output = true; i++; }
                args.Add(a); outVars.Add(a.Output ? source : null);
                if (i < s.Count && s[i].Is(",")) i++;
            }
            var inner = new ExecContext { W = ctx.W, InProc = ctx.InProc };
            int ret = CallProcedure(fullName, args, inner);
            for (int k = 0; k < args.Count; k++) if (outVars[k] != null) ctx.Vars[outVars[k]] = args[k].Value;
            if (retVar != null) ctx.Vars[retVar] = ret;
            Done(ctx);
        }

        /// <summary>Runs a stored procedure (or a system procedure the suite calls); returns its return value.</summary>
        int CallProcedure(string fullName, List<ProcArg> args, ExecContext ctx)
        {
            var parts = Sql.Tokenize(fullName).Where(t => t.IsName).Select(t => t.Text).ToList();
            string name = parts.Last(), dbName = parts.Count >= 3 ? parts[0] : null;
            object Arg(int n, string argName) => (args.FirstOrDefault(a => string.Equals(a.Name, argName, StringComparison.OrdinalIgnoreCase)) ?? (n < args.Count && args[n].Name == null ? args[n] : null))?.Value;
            switch (name.ToLowerInvariant())
            {
                case "sp_executesql":
                    // The parameter definition string (the second argument) is not read, so
                    // declared types are neither checked nor applied as SQL Server would.
                    foreach (var a in args.Skip(2)) ctx.Vars[a.Name] = a.Value;
                    if (!Run(Convert.ToString(Arg(0, "@stmt")), ctx)) throw new AlreadyReported();
                    return 0;
                case "sp_attach_db": Catalog.Attach(Convert.ToString(Arg(0, "@dbname")), Convert.ToString(Arg(1, "@filename1"))); return 0;
                case "sp_detach_db": Catalog.Remove(Convert.ToString(Arg(0, "@dbname")), this, false); return 0;
                case "sp_resetstatus":
                    {
                        // turns off the suspect flag; the database stays SUSPECT until it is recovered or repaired
                        var db = Catalog.Get(Convert.ToString(Arg(0, "@DBName")));
                        ctx.W.Error(0, 10, db.State == 4 ? $"The suspect flag on the database \"{db.Name}\" is reset. Warning: You must recover this database prior to access."
                            : $"The suspect flag on the database \"{db.Name}\" is already reset.", Environment.MachineName, null);
                        return 0;
                    }
                // Security and configuration procedures return 0 without doing anything.
                case "sp_addrolemember": case "sp_addlogin": case "sp_grantlogin": case "sp_grantdbaccess":
                case "sp_adduser": case "sp_change_users_login": case "sp_dboption": case "sp_configure": case "sp_addsrvrolemember":
                    return 0;
            }
            var previous = Db;
            if (dbName != null && !dbName.Equals(Db.Name, StringComparison.OrdinalIgnoreCase)) SwitchTo(Catalog.Get(dbName));
            try
            {
                var def = ProcedureDefinition(name) ?? throw new SqlError(2812, $"Could not find stored procedure '{name}'.");
                var s = Sql.Tokenize(def);
                int i = 2;
                ObjectName(s, ref i);
                var inner = new ExecContext { W = ctx.W, InProc = true };
                var declared = new List<(string Name, bool Output)>();
                if (i < s.Count && s[i].Is("(")) i++;
                while (i < s.Count && !s[i].Is("AS"))
                {
                    if (s[i].Kind != TokKind.Param) { i++; continue; }
                    string p = s[i].Text; bool output = false; object def0 = null; int depth = 0; i++;
                    while (i < s.Count && !(depth == 0 && (s[i].Is(",") || s[i].Is("AS") || s[i].Is(")") && depth == 0)))
                    {
                        if (s[i].Is("=")) { i++; def0 = Literal(s, ref i, inner); }
                        else if (s[i].Is("OUTPUT") || s[i].Is("OUT")) output = true;
                        else if (s[i].Is("(")) depth++;
                        else if (s[i].Is(")")) depth--;
                        i++;
                    }
                    if (i < s.Count && s[i].Is(")")) i++;
                    int pos = declared.Count;
                    var given = args.FirstOrDefault(a => a.Name != null && a.Name.Equals(p, StringComparison.OrdinalIgnoreCase)) ?? (pos < args.Count && args[pos].Name == null ? args[pos] : null);
                    inner.Vars[p] = given != null ? given.Value : def0;
                    declared.Add((p, output));
                }
                var body = Sql.Join(s.Skip(i + 1));
                if (!Run(body, inner)) throw new AlreadyReported();
                foreach (var a in args.Where(a => a.Output))
                {
                    var d = a.Name != null ? declared.FirstOrDefault(x => x.Name.Equals(a.Name, StringComparison.OrdinalIgnoreCase)).Name : declared.Count > args.IndexOf(a) ? declared[args.IndexOf(a)].Name : null;
                    if (d != null) a.Value = inner.Vars[d];
                }
                return inner.Return ?? 0;
            }
            finally
            {
                if (Db != previous && Catalog.Find(previous.Name) != null) SwitchTo(previous);
            }
        }
    }
}
