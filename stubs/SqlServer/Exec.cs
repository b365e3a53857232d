// SQL Server stand-in: runs one T-SQL statement. Database statements (USE, CREATE/DROP/ALTER DATABASE,
// BACKUP/RESTORE, attach/detach), variables (DECLARE, SET, SELECT @v =), stored procedures (kept in the
// table __procedures of their database and run statement by statement) and everything else through SQLite.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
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
                case "GO": case "END": return;
                case "BEGIN":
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
                case "PRINT": case "DBCC": case "CHECKPOINT": case "GRANT": case "DENY": case "REVOKE": Done(ctx); return;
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
                if (curCmd == CmdInsert || curCmd == CmdUpdate || curCmd == CmdDelete) Done(ctx, curCmd, rd.RecordsAffected);
                else Done(ctx, curCmd);
            }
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
                if (db.SingleUser != null && db.SingleUser != this) throw new SqlError(924, $"Database '{db.Name}' is already open and can only have one user at a time.", 14);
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
                case "@@ERROR": return "0";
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
                        rows = Catalog.Databases.Select(d => new object[] { d.Name, d.Id, d.Id, 0, "ONLINE", d.SingleUser != null ? 1 : 0, d.SingleUser != null ? "SINGLE_USER" : "MULTI_USER", 130,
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
                        cols = "database_id, object_id, index_id, last_user_update, last_user_seek, last_user_scan";
                        rows = new List<object[]>();
                        break;
                    case "tables":
                    case "objects":
                    case "procedures":
                        cols = "name, object_id, type, type_desc, schema_id, create_date, modify_date";
                        rows = new List<object[]>();
                        if (view != "procedures")
                            using (var c = new SqliteCommand("SELECT name, rowid FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite%' AND name <> '__procedures'", _conn))
                            using (var rd = c.ExecuteReader()) while (rd.Read()) rows.Add(new object[] { rd.GetString(0), rd.GetInt64(1), "U", "USER_TABLE", 1, null, null });
                        if (view != "tables" && HasProcedureTable())
                            using (var c = new SqliteCommand("SELECT name, rowid, kind FROM __procedures", _conn))
                            using (var rd = c.ExecuteReader()) while (rd.Read()) rows.Add(new object[] { rd.GetString(0), 1000000 + rd.GetInt64(1), rd.GetString(2), rd.GetString(2) == "P" ? "SQL_STORED_PROCEDURE" : "SQL_SCALAR_FUNCTION", 1, null, null });
                        break;
                    default:
                        throw new SqlError(208, $"Invalid object name 'sys.{view}'.");
                }
            Exec($"DROP TABLE IF EXISTS temp.[sys_{view}]; CREATE TEMP TABLE [sys_{view}] ({string.Join(", ", cols.Split(',').Select(c => c.Trim() + (c.Contains("name") || c.Contains("desc") || c.Contains("status") || c.Contains("cmd") ? " nvarchar(256) COLLATE NOCASE" : c.Contains("date") || c.Contains("time") || c.Contains("last_batch") ? " datetime" : c.Contains("filename") ? " nvarchar(260)" : " int")))})");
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
                case "USER": case "LOGIN": case "ROLE": case "SCHEMA": Done(ctx); return;
                case "TRIGGER": throw new SqlError(50000, "triggers are not supported by this server");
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
                default:
                    Catalog.Get(name);
                    if (s.Any(t => t.Is("SINGLE_USER"))) Catalog.SetUserMode(name, this, true, s.Any(t => t.Is("IMMEDIATE")));
                    else if (s.Any(t => t.Is("MULTI_USER"))) Catalog.SetUserMode(name, this, false, false);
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
            if (k == "DROP") { Exec("DELETE FROM __procedures WHERE name = '" + name.Replace("'", "''") + "'"); return; }
            if (k == "CREATE" && ProcedureDefinition(name) != null) throw new SqlError(2714, $"There is already an object named '{name}' in the database.");
            using (var c = new SqliteCommand("INSERT OR REPLACE INTO __procedures (name, kind, definition) VALUES (@n, @k, @d)", _conn))
            {
                c.Parameters.Add(new SqliteParameter("@n", name));
                c.Parameters.Add(new SqliteParameter("@k", Word(s, 1) == "FUNCTION" ? "FN" : "P"));
                c.Parameters.Add(new SqliteParameter("@d", Sql.Join(s)));
                c.ExecuteNonQuery();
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
                    foreach (var a in args.Skip(2)) ctx.Vars[a.Name] = a.Value;
                    if (!Run(Convert.ToString(Arg(0, "@stmt")), ctx)) throw new AlreadyReported();
                    return 0;
                case "sp_attach_db": Catalog.Attach(Convert.ToString(Arg(0, "@dbname")), Convert.ToString(Arg(1, "@filename1"))); return 0;
                case "sp_detach_db": Catalog.Remove(Convert.ToString(Arg(0, "@dbname")), this, false); return 0;
                case "sp_resetstatus": case "sp_addrolemember": case "sp_addlogin": case "sp_grantlogin": case "sp_grantdbaccess":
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
                if (Db != previous && !_txOpen && Catalog.Find(previous.Name) != null) SwitchTo(previous);
            }
        }
    }
}
