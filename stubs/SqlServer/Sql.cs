// SQL Server stand-in: splits T-SQL batches into statements and translates the T-SQL forms the suite sends
// into SQLite (names, TOP n, N'..', date functions, ISNULL, SCOPE_IDENTITY, @@ values, CREATE TABLE details).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;

namespace SqlServerStandIn
{
    enum TokKind { Word, Ident, String, Number, Param, Sym }

    class Tok
    {
        public TokKind Kind;
        public string Text;   // Word/Sym/Number/Param: as written; Ident: the name without brackets; String: the content
        public Tok(TokKind k, string t) { Kind = k; Text = t; }
        public bool Is(string word) => (Kind == TokKind.Word || Kind == TokKind.Sym) && string.Equals(Text, word, StringComparison.OrdinalIgnoreCase);
        public bool IsName => Kind == TokKind.Word || Kind == TokKind.Ident;
        public string Sql()
        {
            switch (Kind)
            {
                case TokKind.Ident: return "[" + Text + "]";
                case TokKind.String: return "'" + Text.Replace("'", "''") + "'";
                default: return Text;
            }
        }
        public override string ToString() => Sql();
    }

    static class Sql
    {
        /// <summary>
        /// Dates keep millisecond precision, while SQL Server's datetime2 holds up to 100
        /// nanoseconds, so finer fractions are lost on storage.
        /// </summary>
        public const string DateFormat = "yyyy-MM-dd HH:mm:ss.fff";
        public static string FormatDate(DateTime d) => d.ToString(DateFormat, CultureInfo.InvariantCulture);
        public static DateTime ParseDate(string s) => DateTime.Parse(s, CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces);
        public static bool LooksLikeDate(string s) => s.Length >= 19 && s.Length <= 23 && s[4] == '-' && s[7] == '-' && s[10] == ' ' && s[13] == ':' && DateTime.TryParseExact(s.Substring(0, 19), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture, DateTimeStyles.None, out _);
        public static string ToText(object v) => v is DateTime d ? FormatDate(d) : Convert.ToString(v, CultureInfo.InvariantCulture);

        /// <summary>Value as stored in SQLite: dates as sortable text, GUIDs as text, decimals as double.</summary>
        public static object ToSqlite(object v)
        {
            switch (v)
            {
                case null: return DBNull.Value;
                case DateTime d: return FormatDate(d);
                case bool b: return b ? 1 : 0;
                // GUIDs compare and sort as upper-case text, not in SQL Server's uniqueidentifier
                // byte order.
                case Guid g: return g.ToString().ToUpperInvariant();
                // Decimal and money values become double, so they lose the exact precision SQL
                // Server keeps.
                case decimal m: return (double)m;
                case TimeSpan t: return t.ToString();
                default: return v;
            }
        }

        public static List<Tok> Tokenize(string s)
        {
            var r = new List<Tok>();
            int i = 0;
            while (i < s.Length)
            {
                char c = s[i];
                if (char.IsWhiteSpace(c)) { i++; continue; }
                if (c == '-' && i + 1 < s.Length && s[i + 1] == '-') { while (i < s.Length && s[i] != '\n') i++; continue; }
                if (c == '/' && i + 1 < s.Length && s[i + 1] == '*') { int e = s.IndexOf("*/", i + 2); i = e < 0 ? s.Length : e + 2; continue; }
                if (c == '\'' || ((c == 'N' || c == 'n') && i + 1 < s.Length && s[i + 1] == '\''))
                {
                    if (c != '\'') i++;
                    var sb = new StringBuilder(); i++;
                    while (i < s.Length)
                    {
                        if (s[i] == '\'') { if (i + 1 < s.Length && s[i + 1] == '\'') { sb.Append('\''); i += 2; continue; } i++; break; }
                        sb.Append(s[i++]);
                    }
                    r.Add(new Tok(TokKind.String, sb.ToString())); continue;
                }
                if (c == '[' || c == '"')
                {
                    char close = c == '[' ? ']' : '"';
                    var sb = new StringBuilder(); i++;
                    while (i < s.Length)
                    {
                        if (s[i] == close) { if (i + 1 < s.Length && s[i + 1] == close) { sb.Append(close); i += 2; continue; } i++; break; }
                        sb.Append(s[i++]);
                    }
                    r.Add(new Tok(TokKind.Ident, sb.ToString())); continue;
                }
                if (char.IsDigit(c) || (c == '.' && i + 1 < s.Length && char.IsDigit(s[i + 1])))
                {
                    int st = i;
                    while (i < s.Length && (char.IsLetterOrDigit(s[i]) || s[i] == '.')) i++;
                    r.Add(new Tok(TokKind.Number, s.Substring(st, i - st))); continue;
                }
                if (c == '@' || c == '#' || char.IsLetter(c) || c == '_')
                {
                    int st = i; i++;
                    while (i < s.Length && (char.IsLetterOrDigit(s[i]) || s[i] == '_' || s[i] == '@' || s[i] == '#' || s[i] == '$')) i++;
                    var w = s.Substring(st, i - st);
                    r.Add(new Tok(c == '@' ? TokKind.Param : TokKind.Word, w)); continue;
                }
                string two = i + 1 < s.Length ? s.Substring(i, 2) : "";
                if (two == "<=" || two == ">=" || two == "<>" || two == "!=" || two == "||") { r.Add(new Tok(TokKind.Sym, two)); i += 2; continue; }
                r.Add(new Tok(TokKind.Sym, c.ToString())); i++;
            }
            return r;
        }

        static readonly HashSet<string> StatementStarts = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        { "USE", "INSERT", "UPDATE", "DELETE", "CREATE", "DROP", "ALTER", "DECLARE", "EXEC", "EXECUTE", "BACKUP", "RESTORE", "PRINT", "RETURN", "SELECT", "SET", "GO", "TRUNCATE", "DBCC", "GRANT", "CHECKPOINT", "COMMIT", "ROLLBACK", "IF" };

        /// <summary>Splits a batch into statements at ';', GO and where a new statement keyword starts at depth 0.
        /// A CREATE PROCEDURE/FUNCTION/TRIGGER takes the rest of the batch.</summary>
        public static List<List<Tok>> Split(List<Tok> toks)
        {
            var all = new List<List<Tok>>();
            var cur = new List<Tok>();
            int depth = 0, caseDepth = 0;
            for (int i = 0; i < toks.Count; i++)
            {
                var t = toks[i];
                if (cur.Count >= 2 && cur[0].Is("CREATE") || cur.Count >= 2 && cur[0].Is("ALTER") && !cur[1].Is("TABLE") && !cur[1].Is("DATABASE"))
                {
                    string kind = cur[1].Text.ToUpperInvariant();
                    if (kind == "PROCEDURE" || kind == "PROC" || kind == "FUNCTION" || kind == "TRIGGER")
                    {
                        if (t.Is("GO")) { all.Add(cur); cur = new List<Tok>(); continue; }
                        cur.Add(t); continue;
                    }
                }
                if (t.Is("CASE")) caseDepth++;
                if (t.Is("END") && depth == 0)
                {
                    if (caseDepth > 0) caseDepth--;
                    else { if (cur.Count > 0) all.Add(cur); all.Add(new List<Tok> { t }); cur = new List<Tok>(); continue; }
                }
                if ((t.Is("BEGIN") || t.Is("ELSE") && caseDepth == 0) && depth == 0 && !(i + 1 < toks.Count && (toks[i + 1].Is("TRAN") || toks[i + 1].Is("TRANSACTION"))))
                {
                    if (cur.Count > 0) all.Add(cur);
                    all.Add(new List<Tok> { t }); cur = new List<Tok>(); continue;
                }
                if (t.Is("(")) depth++;
                if (t.Is(")")) depth--;
                if (t.Is(";") && depth == 0) { if (cur.Count > 0) all.Add(cur); cur = new List<Tok>(); continue; }
                if (depth == 0 && cur.Count > 0 && t.Kind == TokKind.Word && StatementStarts.Contains(t.Text) && StartsStatement(cur, t))
                {
                    all.Add(cur); cur = new List<Tok>();
                    // GO is a client-side separator that SQL Server itself rejects as a syntax
                    // error; this splitter treats it as a statement break.
                    if (t.Is("GO")) continue;
                }
                cur.Add(t);
            }
            if (cur.Count > 0 && !(cur.Count == 1 && cur[0].Is("GO"))) all.Add(cur);
            return all;
        }

        static bool StartsStatement(List<Tok> cur, Tok t)
        {
            var prev = cur[cur.Count - 1];
            string first = cur[0].Text.ToUpperInvariant();
            if (prev.Is("ON") || prev.Is("(") || prev.Is("UNION") || prev.Is("ALL") || prev.Is("EXCEPT") || prev.Is("INTERSECT") || prev.Is("AS") && first != "CREATE") return false;
            if (t.Is("SELECT") && (first == "INSERT" && !cur.Any(x => x.Is("VALUES")) || first == "CREATE" && cur.Any(x => x.Is("VIEW")))) return false;
            if (t.Is("SET") && (first == "UPDATE" || first == "ALTER")) return false;
            if ((first == "GRANT" || first == "DENY" || first == "REVOKE") && !t.Is("GO")) return false;
            if (t.Is("IF") && (first == "DROP" || first == "CREATE" || first == "ALTER")) return false;
            if (first == "WITH" && !t.Is("GO")) return false;
            return true;
        }

        public static string Join(IEnumerable<Tok> toks) => string.Join(" ", toks.Select(t => t.Sql()));

        static readonly HashSet<string> SqlTypes = new HashSet<string> { "int", "bigint", "smallint", "tinyint", "bit", "float", "real", "decimal", "numeric", "money",
            "smallmoney", "datetime", "datetime2", "smalldatetime", "date", "time", "uniqueidentifier", "char", "nchar", "varchar", "nvarchar", "text", "ntext",
            "binary", "varbinary", "image", "xml", "sysname", "timestamp" };

        static readonly string[] TextTypes = { "char", "nchar", "varchar", "nvarchar", "text", "ntext", "sysname" };

        /// <summary>Translates one statement to SQLite. resolveDb maps a database name of a three-part name to the
        /// SQLite schema that holds it (null: the current database); sysTable is called for each sys.X view used.</summary>
        public static string Translate(List<Tok> s, Func<string, string> resolveDb, Action<string> sysTable, Func<string, string> globalVar)
        {
            var o = new List<Tok>();
            string limit = null;
            bool createTable = s.Count > 1 && (s[0].Is("CREATE") || s[0].Is("ALTER")) && s[1].Is("TABLE");
            for (int i = 0; i < s.Count; i++)
            {
                var t = s[i];
                // [int], [nvarchar](50): a bracketed type name after a column name is a type
                if (createTable && t.Kind == TokKind.Ident && i > 0 && s[i - 1].IsName && SqlTypes.Contains(t.Text.ToLowerInvariant())) t = new Tok(TokKind.Word, t.Text);
                Tok Next(int k) => i + k < s.Count ? s[i + k] : new Tok(TokKind.Sym, "");
                // three-part names: db.dbo.X, db..X
                if (t.IsName && Next(1).Is(".") && (Next(2).IsName && Next(3).Is(".") && Next(4).IsName || Next(2).Is(".") && Next(3).IsName))
                {
                    if (t.Text.Equals("dbo", StringComparison.OrdinalIgnoreCase)) { i++; continue; }
                    bool dotdot = Next(2).Is(".");
                    var obj = dotdot ? Next(3) : Next(4);
                    var schema = dotdot ? "dbo" : Next(2).Text;
                    i += dotdot ? 3 : 4;
                    if (schema.Equals("sys", StringComparison.OrdinalIgnoreCase) || t.Text.Equals("master", StringComparison.OrdinalIgnoreCase) && obj.Text.StartsWith("sys", StringComparison.OrdinalIgnoreCase)) { sysTable(obj.Text); o.Add(new Tok(TokKind.Ident, "sys_" + obj.Text.ToLowerInvariant())); continue; }
                    var db = resolveDb(t.Text);
                    if (db != null) { o.Add(new Tok(TokKind.Ident, db)); o.Add(new Tok(TokKind.Sym, ".")); }
                    o.Add(obj);
                    continue;
                }
                // the old catalog view sysobjects, named without a schema
                if (t.IsName && t.Text.Equals("sysobjects", StringComparison.OrdinalIgnoreCase) && i > 0 && (s[i - 1].Is("FROM") || s[i - 1].Is("JOIN"))) { sysTable(t.Text); o.Add(new Tok(TokKind.Ident, "sys_sysobjects")); continue; }
                if (t.IsName && Next(1).Is(".") && Next(2).IsName)
                {
                    if (t.Text.Equals("dbo", StringComparison.OrdinalIgnoreCase)) { i++; continue; }
                    if (t.Text.Equals("sys", StringComparison.OrdinalIgnoreCase)) { sysTable(Next(2).Text); o.Add(new Tok(TokKind.Ident, "sys_" + Next(2).Text.ToLowerInvariant())); i += 2; continue; }
                }
                if (t.Kind == TokKind.Word)
                {
                    string u = t.Text.ToUpperInvariant();
                    if ((u == "DATEADD" || u == "DATEDIFF" || u == "DATEPART" || u == "DATENAME") && Next(1).Is("(") && Next(2).Kind == TokKind.Word)
                    {
                        o.Add(t); o.Add(Next(1)); o.Add(new Tok(TokKind.String, Next(2).Text.ToLowerInvariant())); i += 2; continue;
                    }
                    if (u == "ISNULL" && Next(1).Is("(")) { o.Add(new Tok(TokKind.Word, "IFNULL")); continue; }
                    if (u == "CONVERT" && Next(1).Is("(") && Next(2).IsName)
                    {
                        o.Add(t); o.Add(Next(1)); o.Add(new Tok(TokKind.String, Next(2).Text.ToLowerInvariant())); i += 2;
                        if (Next(1).Is("(")) { while (!s[i].Is(")")) i++; }
                        continue;
                    }
                    if (u == "COLLATE" && Next(1).IsName)
                    {
                        // SQLite's NOCASE folds only ASCII letters, and other collation properties
                        // such as accent sensitivity are dropped.
                        o.Add(t); o.Add(new Tok(TokKind.Word, Next(1).Text.IndexOf("_CS_", StringComparison.OrdinalIgnoreCase) >= 0 ? "BINARY" : "NOCASE")); i++; continue;
                    }
                    // SQLite's LENGTH counts trailing spaces, which SQL Server's LEN leaves out.
                    if (u == "LEN" && Next(1).Is("(")) { o.Add(new Tok(TokKind.Word, "LENGTH")); continue; }
                    // last_insert_rowid is per connection rather than per scope, and gives 0
                    // instead of NULL when the connection has inserted nothing.
                    if (u == "SCOPE_IDENTITY" && Next(1).Is("(")) { o.Add(new Tok(TokKind.Word, "last_insert_rowid")); continue; }
                    if (u == "TOP" && i > 0 && (s[i - 1].Is("SELECT") || s[i - 1].Is("DISTINCT")))
                    {
                        if (Next(1).Is("(")) { limit = Next(2).Sql(); i += 3; }
                        else { limit = Next(1).Sql(); i += 1; }
                        // TOP n PERCENT keeps n as a row count here, while SQL Server returns that
                        // percentage of rows.
                        if (Next(1).Is("PERCENT")) i++;
                        continue;
                    }
                    if (u == "WITH" && Next(1).Is("(") && (Next(2).Is("NOLOCK") || Next(2).Is("ROWLOCK") || Next(2).Is("UPDLOCK") || Next(2).Is("PAD_INDEX") || Next(2).Is("STATISTICS_NORECOMPUTE") || Next(2).Is("IGNORE_DUP_KEY") || Next(2).Is("FILLFACTOR")))
                    {
                        int d = 0; i++;
                        do { if (s[i].Is("(")) d++; else if (s[i].Is(")")) d--; i++; } while (i < s.Count && d > 0);
                        i--; continue;
                    }
                    if (createTable || s[0].Is("CREATE") || s[0].Is("ALTER"))
                    {
                        if (u == "CLUSTERED" || u == "NONCLUSTERED") continue;
                        if ((u == "ON" || u == "TEXTIMAGE_ON") && (Next(1).Is("PRIMARY") || Next(1).Kind == TokKind.Ident && Next(1).Text.Equals("PRIMARY", StringComparison.OrdinalIgnoreCase)) && !Next(2).Is("KEY")) { i++; continue; }
                        if (u == "IDENTITY")
                        {
                            // Seed and increment are skipped, so IDENTITY(100, 5) numbers from 1
                            // by 1, and the column becomes the primary key even where SQL Server's
                            // would not be.
                            if (Next(1).Is("(")) { while (!s[i].Is(")")) i++; }
                            // the column becomes SQLite's INTEGER PRIMARY KEY AUTOINCREMENT
                            int typeAt = o.Count - 1;
                            while (typeAt > 0 && !(o[typeAt].IsName && (o[typeAt - 1].Is(",") || o[typeAt - 1].Is("(")))) typeAt--;
                            o.RemoveRange(typeAt + 1, o.Count - typeAt - 1);
                            o.Add(new Tok(TokKind.Word, "INTEGER PRIMARY KEY AUTOINCREMENT"));
                            while (i + 1 < s.Count && !s[i + 1].Is(",") && !s[i + 1].Is(")") && !s[i + 1].Is("CONSTRAINT")) i++;
                            continue;
                        }
                    }
                    if (createTable && TextTypes.Contains(t.Text.ToLowerInvariant()) && i > 0 && s[i - 1].IsName && !s[i - 1].Is("TABLE"))
                    {
                        o.Add(t);
                        // SQLite does not enforce declared lengths, so a value longer than
                        // nvarchar(50) is stored whole, where SQL Server raises a truncation
                        // error.
                        if (Next(1).Is("(")) { o.Add(Next(1)); o.Add(Next(2).Is("max") ? new Tok(TokKind.Number, "2147483647") : Next(2)); o.Add(Next(3)); i += 3; }
                        o.Add(new Tok(TokKind.Word, "COLLATE NOCASE"));
                        continue;
                    }
                    if (createTable && (u == "VARBINARY" || u == "VARCHAR" || u == "NVARCHAR") && Next(1).Is("(") && Next(2).Is("max"))
                    {
                        o.Add(t); o.Add(Next(1)); o.Add(new Tok(TokKind.Number, "2147483647")); o.Add(Next(3)); i += 3; continue;
                    }
                    if (u == "PRIMARY" && createTable && Next(1).Is("KEY") && CreateTableHasAutoIncrementPk(s, o)) { i++; while (i + 1 < s.Count && !s[i].Is(")")) i++; if (o.Count > 0 && o[o.Count - 1].Is("CONSTRAINT")) { o.RemoveAt(o.Count - 1); } else if (o.Count > 1 && o[o.Count - 2].Is("CONSTRAINT")) o.RemoveRange(o.Count - 2, 2); if (o.Count > 0 && o[o.Count - 1].Is(",")) o.RemoveAt(o.Count - 1); continue; }
                }
                // 'text' + x: T-SQL's string concatenation
                if (t.Is("+") && (Next(1).Kind == TokKind.String || i > 0 && s[i - 1].Kind == TokKind.String)) { o.Add(new Tok(TokKind.Sym, "||")); continue; }
                if (t.Kind == TokKind.Param && t.Text.StartsWith("@@"))
                {
                    string u = t.Text.ToUpperInvariant();
                    if (u == "@@IDENTITY") { o.Add(new Tok(TokKind.Word, "last_insert_rowid()")); continue; }
                    // changes() counts rows of the last INSERT, UPDATE or DELETE, while SQL
                    // Server's @@ROWCOUNT also reflects a SELECT's row count.
                    if (u == "@@ROWCOUNT") { o.Add(new Tok(TokKind.Word, "changes()")); continue; }
                    var g = globalVar(u);
                    o.Add(g.All(char.IsDigit) ? new Tok(TokKind.Number, g) : new Tok(TokKind.String, g));
                    continue;
                }
                o.Add(t);
            }
            var text = Join(o);
            if (limit != null) text += " LIMIT " + limit;
            return text;
        }

        // a table-level PRIMARY KEY is dropped when IDENTITY already made a column SQLite's autoincrement key
        static bool CreateTableHasAutoIncrementPk(List<Tok> s, List<Tok> o) => o.Any(x => x.Text == "INTEGER PRIMARY KEY AUTOINCREMENT");
    }
}
