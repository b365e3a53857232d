// SQL Server stand-in: one client connection. Handles PRELOGIN, LOGIN7, SQL batches, RPC calls
// (sp_executesql, stored procedures by name), transaction requests and the reset flag; runs each
// statement on the SQLite file of the current database.
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Text;
using Mono.Data.Sqlite;

namespace SqlServerStandIn
{
    /// <summary>Variables, output and procedure state of one running batch or procedure.</summary>
    class ExecContext
    {
        public Dictionary<string, object> Vars = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        public TdsWriter W;
        public bool InProc;
        public int? Return;
    }

    partial class Session
    {
        [ThreadStatic] public static Session Current;
        static int _nextSpid = 51;

        public int Spid;
        public string HostName = "", AppName = "", LoginName = "", HostProcess = "";
        public DateTime LoginTime = DateTime.Now;
        public DatabaseEntry Db;
        public bool InTransaction;   // a transaction was begun by the client
        string _initialDb = "master";

        /// <summary>This session's SQLite connection to one database, the databases attached to it, and whether
        /// it takes part in the client's transaction.</summary>
        class DbConnection
        {
            public SqliteConnection Conn;
            public readonly HashSet<string> Attached = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            public bool InTransaction;
        }

        readonly Dictionary<DatabaseEntry, DbConnection> _open = new Dictionary<DatabaseEntry, DbConnection>();
        DbConnection _cur;
        SqliteConnection _conn => _cur.Conn;
        HashSet<string> _attached => _cur.Attached;
        readonly TcpClient _client;
        TdsStream _tds;

        public Session(TcpClient client) { _client = client; }

        public static SqliteConnection OpenFile(string path)
        {
            var c = new SqliteConnection("Data Source=" + (path ?? ":memory:") + ";Version=3;");
            c.Open();
            using (var cmd = new SqliteCommand("PRAGMA foreign_keys = ON; PRAGMA busy_timeout = 10000;", c)) cmd.ExecuteNonQuery();
            return c;
        }

        public bool Uses(DatabaseEntry db) => Db == db || _open.ContainsKey(db) || _open.Values.Any(c => c.Attached.Contains(db.Name));
        public void Kill() { try { _client.Close(); } catch { } }

        /// <summary>Lets go of a database that is detached, dropped or restored.</summary>
        public void Release(DatabaseEntry db)
        {
            if (Db == db) SwitchTo(Catalog.Get("master"));
            if (_open.TryGetValue(db, out var own)) { own.Conn.Dispose(); _open.Remove(db); }
            foreach (var c in _open.Values.Where(c => c.Attached.Remove(db.Name)))
                using (var cmd = new SqliteCommand("DETACH DATABASE [" + db.Name + "]", c.Conn)) cmd.ExecuteNonQuery();
        }

        /// <summary>USE: each database keeps its own SQLite connection, so a transaction may span several databases.</summary>
        void SwitchTo(DatabaseEntry db)
        {
            CheckAccess(db);
            if (!_open.TryGetValue(db, out var c)) _open[db] = c = new DbConnection { Conn = OpenFile(db.Path) };
            _cur = c;
            Db = db;
            if (!InTransaction)
                foreach (var other in _open.Where(o => o.Value != c).ToList()) { other.Value.Conn.Dispose(); _open.Remove(other.Key); }
        }

        void CheckAccess(DatabaseEntry db)
        {
            if (db.SingleUser != null && db.SingleUser != this)
                throw new SqlError(924, $"Database '{db.Name}' is already open and can only have one user at a time.", 14);
            if (db.State == 4)
                throw new SqlError(926, $"Database '{db.Name}' cannot be opened. It has been marked SUSPECT by recovery. See the SQL Server errorlog for more information.", 14);
        }

        /// <summary>SQLite's transaction on a database starts with the first statement there after the client's BEGIN.</summary>
        void EnsureTransaction()
        {
            if (InTransaction && !_cur.InTransaction) { Exec("BEGIN"); _cur.InTransaction = true; }
        }

        void EndTransaction(bool commit)
        {
            InTransaction = false;
            // Each SQLite connection commits on its own, so a transaction spanning several
            // databases is not atomic across them, as it would be inside one SQL Server instance.
            foreach (var c in _open.Values.Where(c => c.InTransaction))
            {
                c.InTransaction = false;
                using (var cmd = new SqliteCommand(commit ? "COMMIT" : "ROLLBACK", c.Conn)) cmd.ExecuteNonQuery();
            }
        }

        void Exec(string sql) { using (var c = new SqliteCommand(sql, _conn)) c.ExecuteNonQuery(); }

        public void Run()
        {
            Current = this;
            lock (Catalog.Lock) { Spid = _nextSpid++; Catalog.Sessions.Add(this); }
            try
            {
                _tds = new TdsStream(_client.GetStream());
                TdsMessage m;
                while ((m = _tds.Read()) != null)
                {
                    var w = new TdsWriter();
                    try
                    {
                        if (m.ResetConnection) Reset(w);
                        switch (m.Type)
                        {
                            case TdsConst.PreLogin: _tds.Write(TdsConst.Reply, PreLoginReply()); continue;
                            case TdsConst.Login7: if (!Login(m.Data, w)) { _tds.Write(TdsConst.Reply, w.ToArray()); return; } break;
                            case TdsConst.SqlBatch: Batch(m.Data, w); break;
                            case TdsConst.Rpc: Rpc(m.Data, w); break;
                            case TdsConst.TransactionManager: Transaction(m.Data, w); break;
                            case TdsConst.Attention: w.Done(0xFD, 0x20, 0, 0); break;
                            // Other request types, such as bulk load, get error 50000 here, while
                            // SQL Server handles them.
                            default: w.Error(50000, 16, "unsupported request", Environment.MachineName, null); w.Done(0xFD, 0x02, 0, 0); break;
                        }
                    }
                    catch (Exception e) when (!(e is IOException || e is SocketException || e is ObjectDisposedException))
                    {
                        // a request this server cannot read (e.g. a parameter type it does not know) fails alone
                        w = new TdsWriter();
                        w.Error(50000, 16, e.Message, Environment.MachineName, null);
                        w.Done(0xFD, 0x02, 0, 0);
                    }
                    _tds.Write(TdsConst.Reply, w.ToArray());
                }
            }
            catch (IOException) { }
            catch (ObjectDisposedException) { }
            catch (SocketException) { }
            finally
            {
                lock (Catalog.Lock)
                {
                    Catalog.Sessions.Remove(this);
                    foreach (var d in Catalog.Databases.Where(d => d.SingleUser == this)) d.SingleUser = null;
                }
                foreach (var c in _open.Values) c.Conn.Dispose();
                _client.Close();
            }
        }

        static byte[] PreLoginReply()
        {
            // VERSION, ENCRYPTION (2 = not supported), INSTOPT, THREADID, MARS, terminator
            var w = new TdsWriter();
            int off = 5 * 5 + 1;
            void Opt(int token, int len) { w.Byte(token); w.Byte(off >> 8); w.Byte(off); w.Byte(len >> 8); w.Byte(len); off += len; }
            Opt(0, 6); Opt(1, 1); Opt(2, 1); Opt(3, 0); Opt(4, 1);
            w.Byte(0xFF);
            w.Bytes(new byte[] { 13, 0, 0x06, 0x40, 0, 0 });
            w.Byte(2); w.Byte(0); w.Byte(0);
            return w.ToArray();
        }

        bool Login(byte[] d, TdsWriter w)
        {
            int packetSize = BitConverter.ToInt32(d, 8);
            HostProcess = BitConverter.ToInt32(d, 16).ToString(CultureInfo.InvariantCulture);
            bool featureExt = (d[27] & 0x10) != 0;
            string Field(int at) { int o = BitConverter.ToUInt16(d, at), n = BitConverter.ToUInt16(d, at + 2); return Encoding.Unicode.GetString(d, o, n * 2); }
            // The LOGIN7 password field is never read, so any login name and password are
            // accepted, whereas SQL Server checks them and fails with error 18456.
            HostName = Field(36); LoginName = Field(40); AppName = Field(48);
            var dbName = Field(68);
            if (dbName.Length == 0) dbName = "master";
            var db = Catalog.Find(dbName);
            try
            {
                if (db == null) throw new SqlError(4060, $"Cannot open database \"{dbName}\" requested by the login. The login failed.", 11);
                SwitchTo(db);
            }
            catch (SqlError e)
            {
                w.Error(e.Number, e.Class, e.Message, Environment.MachineName, null);
                w.Error(18456, 14, $"Login failed for user '{LoginName}'.", Environment.MachineName, null);
                w.Done(0xFD, 0x02, 0, 0);
                return false;
            }
            _initialDb = db.Name;
            w.EnvChange(1, db.Name, "master");
            w.EnvChangeBinary(7, TdsConst.Collation, new byte[0]);
            // The language is fixed at us_english whatever the login asks for, whereas SQL Server
            // applies a requested language.
            w.EnvChange(2, "us_english", "");
            w.LoginAck();
            if (packetSize >= 512 && packetSize <= 32767) { _tds.PacketSize = packetSize; w.EnvChange(4, packetSize.ToString(CultureInfo.InvariantCulture), "4096"); }
            if (featureExt) { w.Byte(0xAE); w.Byte(0xFF); }
            w.Done(0xFD, 0, 0, 0);
            return true;
        }

        void Reset(TdsWriter w)
        {
            // A reset here only rolls back, returns to the login database and acknowledges; SQL
            // Server's connection reset also drops temporary tables and restores SET options.
            try { EndTransaction(false); } catch { }
            if (!Db.Name.Equals(_initialDb, StringComparison.OrdinalIgnoreCase)) SwitchTo(Catalog.Get(_initialDb));
            w.EnvChangeBinary(18, new byte[0], new byte[0]);
        }

        static int SkipAllHeaders(byte[] d) => d.Length >= 4 ? BitConverter.ToInt32(d, 0) : 0;

        void Batch(byte[] d, TdsWriter w)
        {
            int start = SkipAllHeaders(d);
            var text = Encoding.Unicode.GetString(d, start, d.Length - start);
            var ctx = new ExecContext { W = w };
            Run(text, ctx);
            FinishDone(w, 0xFD);
        }

        /// <summary>Clears DONE_MORE on the last DONE so that the client knows the reply ends there.</summary>
        static void FinishDone(TdsWriter w, byte token)
        {
            if (w.LastDone < 0) w.Done(token, 0, 0, 0);
            else w.ClearMore();
        }

        /// <summary>Runs a batch; stops at the first error, which goes to the client as an ERROR token.</summary>
        public bool Run(string text, ExecContext ctx)
        {
            try
            {
                // The first error ends the whole batch, unlike SQL Server, where statement-level
                // errors such as a constraint violation end only that statement and the batch goes
                // on.
                RunStatements(Sql.Split(Sql.Tokenize(text)), ctx);
                return true;
            }
            catch (AlreadyReported) { return false; }
            catch (Exception e)
            {
                var err = Translate(e);
                ctx.W.Error(err.Number, err.Class, err.Message, Environment.MachineName, null);
                ctx.W.Done(ctx.InProc ? (byte)0xFF : (byte)0xFD, 0x02 | 0x01, 0, 0);
                return false;
            }
        }

        /// <summary>Runs statements in order; IF [ELSE] runs or skips the statement or BEGIN ... END block after it.</summary>
        void RunStatements(List<List<Tok>> sts, ExecContext ctx)
        {
            for (int i = 0; i < sts.Count && !ctx.Return.HasValue; i++)
            {
                if (!sts[i][0].Is("IF")) { Statement(sts[i], ctx); continue; }
                var cond = new List<Tok> { new Tok(TokKind.Word, "CASE"), new Tok(TokKind.Word, "WHEN") };
                cond.AddRange(sts[i].Skip(1));
                cond.AddRange(Sql.Tokenize("THEN 1 ELSE 0 END"));
                bool yes = Convert.ToInt64(Evaluate(cond, ctx) ?? 0L) == 1;
                int bodyEnd = BlockEnd(sts, i + 1);
                bool hasElse = bodyEnd + 1 < sts.Count && sts[bodyEnd + 1][0].Is("ELSE");
                int elseEnd = hasElse ? BlockEnd(sts, bodyEnd + 2) : bodyEnd;
                if (yes) RunStatements(sts.GetRange(i + 1, bodyEnd - i), ctx);
                else if (hasElse) RunStatements(sts.GetRange(bodyEnd + 2, elseEnd - bodyEnd - 1), ctx);
                i = elseEnd;
            }
        }

        /// <summary>The index of the last statement of the statement or block that starts at start.</summary>
        static int BlockEnd(List<List<Tok>> sts, int start)
        {
            if (start >= sts.Count) throw new SqlError(102, "Incorrect syntax near the end of the batch.", 15);
            if (sts[start][0].Is("IF"))
            {
                int body = BlockEnd(sts, start + 1);
                return body + 1 < sts.Count && sts[body + 1][0].Is("ELSE") ? BlockEnd(sts, body + 2) : body;
            }
            if (!(sts[start].Count == 1 && sts[start][0].Is("BEGIN"))) return start;
            int depth = 0;
            for (int j = start; j < sts.Count; j++)
            {
                if (sts[j].Count == 1 && sts[j][0].Is("BEGIN")) depth++;
                if (sts[j][0].Is("END") && --depth == 0) return j;
            }
            throw new SqlError(102, "Incorrect syntax: BEGIN without END.", 15);
        }

        static SqlError Translate(Exception e)
        {
            if (e is SqlError s) return s;
            var m = e.Message.Split('\n').Last().Trim();
            if (m.StartsWith("no such table: ")) return new SqlError(208, $"Invalid object name '{m.Substring(15)}'.");
            if (m.StartsWith("no such column: ")) return new SqlError(207, $"Invalid column name '{m.Substring(16)}'.");
            int n = m.Contains("no such table") ? 208 : m.Contains("no such column") ? 207 : m.Contains("UNIQUE constraint") ? 2627
                : m.Contains("FOREIGN KEY constraint") ? 547 : m.Contains("NOT NULL constraint") ? 515 : m.Contains("syntax error") ? 102 : 50000;
            return new SqlError(n, m);
        }

        void Transaction(byte[] d, TdsWriter w)
        {
            var r = new TdsReader(d, SkipAllHeaders(d));
            int request = r.UShort();
            var descriptor = BitConverter.GetBytes((long)Spid);
            try
            {
                // Only begin, commit and rollback requests take effect; a save-transaction request
                // falls to the default and fails, whereas SQL Server supports it.
                switch (request)
                {
                    case 5: InTransaction = true; w.EnvChangeBinary(8, descriptor, new byte[0]); break;
                    case 7: EndTransaction(true); w.EnvChangeBinary(9, new byte[0], descriptor); break;
                    case 8: EndTransaction(false); w.EnvChangeBinary(10, new byte[0], descriptor); break;
                    case 0: break;
                    default: throw new SqlError(50000, "distributed transactions are not supported");
                }
                w.Done(0xFD, 0, 0, 0);
            }
            catch (Exception e)
            {
                var err = Translate(e);
                w.Error(err.Number, err.Class, err.Message, Environment.MachineName, null);
                w.Done(0xFD, 0x02, 0, 0);
            }
        }

        class RpcParam { public string Name; public bool Output; public object Value; public string Type; }

        void Rpc(byte[] d, TdsWriter w)
        {
            var r = new TdsReader(d, SkipAllHeaders(d));
            while (!r.AtEnd)
            {
                int nameLen = r.UShort();
                // Only the well-known procedure id 10 (sp_executesql) is recognised; SQL Server
                // also serves others by id, such as sp_prepare and sp_execute, which become
                // sp_unknown here.
                string proc = nameLen == 0xFFFF ? (r.UShort() == 10 ? "sp_executesql" : "sp_unknown") : r.UStr(nameLen);
                r.UShort();
                var ps = new List<RpcParam>();
                while (!r.AtEnd && d[r.Pos] != 0x80 && d[r.Pos] != 0xFF)
                {
                    var p = new RpcParam { Name = r.BVarChar() };
                    p.Output = (r.Byte() & 0x01) != 0;
                    p.Value = r.TypedValue(out p.Type);
                    ps.Add(p);
                }
                CallRpc(proc, ps, w);
                if (!r.AtEnd) r.Byte();
            }
            w.ClearMore();
        }

        void CallRpc(string proc, List<RpcParam> ps, TdsWriter w)
        {
            var ctx = new ExecContext { W = w, InProc = true };
            bool ok;
            List<RpcParam> outs;
            if (proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
            {
                // The declaration string in the second argument is skipped: values bind by name as
                // sent, without the type checks SQL Server makes against those declarations.
                foreach (var p in ps.Skip(2)) ctx.Vars[p.Name] = p.Value;
                ok = ps.Count == 0 || Run(Convert.ToString(ps[0].Value), ctx);
                outs = ps.Skip(2).Where(p => p.Output).ToList();
            }
            else
            {
                var args = ps.Select(p => new ProcArg { Name = p.Name.Length > 0 ? p.Name : null, Value = p.Value, Output = p.Output }).ToList();
                try { ctx.Return = CallProcedure(proc, args, ctx); ok = true; }
                catch (AlreadyReported) { ok = false; }
                catch (Exception e)
                {
                    var err = Translate(e);
                    w.Error(err.Number, err.Class, err.Message, Environment.MachineName, proc);
                    ok = false;
                }
                for (int i = 0; i < ps.Count; i++) if (ps[i].Output) ctx.Vars[ps[i].Name] = args[i].Value;
                outs = ps.Where(p => p.Output).ToList();
            }
            w.ReturnStatus(ctx.Return ?? (ok ? 0 : -6));
            foreach (var p in outs)
            {
                object v = ctx.Vars.TryGetValue(p.Name, out var x) ? x : null;
                var col = Columns.ForDecl(p.Type) ?? Columns.ForValues(new[] { v });
                w.Byte(0xAC); w.UShort(ps.IndexOf(p)); w.BVarChar(p.Name); w.Byte(1); w.Int(0); w.UShort(0x0001);
                w.TypeInfo(col);
                w.Value(col, v);
            }
            w.Done(0xFE, ok ? 0x01 : 0x03, 0, 0);
        }
    }
}
