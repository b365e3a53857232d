// SQL Server stand-in: picks the TDS type of a result column from its declared SQL type, or from the
// values when SQLite knows none (expressions, MAX(...), catalog views).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;

namespace SqlServerStandIn
{
    static class Columns
    {
        /// <summary>The column for a declared type; null when the declaration says nothing (SQLite's own names).</summary>
        public static TdsColumn ForDecl(string decl)
        {
            if (string.IsNullOrEmpty(decl)) return null;
            string d = decl.Trim().ToLowerInvariant(), b = d.Split('(', ' ')[0];
            switch (b)
            {
                case "integer": case "text": case "blob": case "numeric": return null;
                case "real": return new TdsColumn { Type = TdsConst.FLTN, Size = 4 };
                case "int": return new TdsColumn { Type = TdsConst.INTN, Size = 4 };
                case "bigint": return new TdsColumn { Type = TdsConst.INTN, Size = 8 };
                case "smallint": return new TdsColumn { Type = TdsConst.INTN, Size = 2 };
                case "tinyint": return new TdsColumn { Type = TdsConst.INTN, Size = 1 };
                case "bit": return new TdsColumn { Type = TdsConst.BITN, Size = 1 };
                case "float": case "double": return new TdsColumn { Type = TdsConst.FLTN, Size = 8 };
                // money and smallmoney go out as decimal(19,4) here, while SQL Server sends them
                // as its own money types.
                case "money": case "smallmoney": return new TdsColumn { Type = TdsConst.DECIMALN, Precision = 19, Scale = 4 };
                case "decimal": case "dec":
                    ParseDecl(d, out var p, out var s);
                    return new TdsColumn { Type = TdsConst.DECIMALN, Precision = (byte)p, Scale = (byte)s };
                // date and datetime2 are sent as the old datetime type, while SQL Server sends
                // them as their own date and datetime2 types to clients that support those types.
                case "datetime": case "smalldatetime": case "date": case "datetime2": return new TdsColumn { Type = TdsConst.DATETIMN, Size = 8 };
                case "uniqueidentifier": return new TdsColumn { Type = TdsConst.GUID, Size = 16 };
                // char and varchar go out as nvarchar here, and xml and ntext as nvarchar(max),
                // while SQL Server keeps its non-Unicode, xml and ntext types apart.
                case "char": case "nchar": case "varchar": case "nvarchar": case "sysname": case "xml": case "ntext":
                    return new TdsColumn { Type = TdsConst.NVARCHAR, Size = b == "ntext" || b == "xml" || d.Contains("max") || Size(d) > 4000 ? 0xFFFF : 8000 };
                case "binary": case "varbinary": case "image": case "timestamp": case "rowversion":
                    return new TdsColumn { Type = TdsConst.BIGVARBINARY, Size = b == "image" || d.Contains("max") || Size(d) > 8000 ? 0xFFFF : 8000 };
            }
            return null;
        }

        static int Size(string d) => ParseDecl(d, out var p, out _) ? p : 0;

        public static bool ParseDecl(string d, out int precision, out int scale)
        {
            precision = 18; scale = 0;
            int o = d.IndexOf('('), c = d.IndexOf(')');
            if (o < 0 || c < o) return false;
            var parts = d.Substring(o + 1, c - o - 1).Split(',');
            if (!int.TryParse(parts[0].Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, out precision)) { precision = 18; return false; }
            if (parts.Length > 1) int.TryParse(parts[1].Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, out scale);
            return true;
        }

        /// <summary>The column for values of unknown declared type.</summary>
        public static TdsColumn ForValues(IEnumerable<object> values)
        {
            var v = values.Where(x => x != null && !(x is DBNull)).ToList();
            if (v.Count == 0) return new TdsColumn { Type = TdsConst.INTN, Size = 4 };
            var f = v[0];
            if (f is bool) return new TdsColumn { Type = TdsConst.BITN, Size = 1 };
            if (f is long || f is int || f is short || f is byte)
                return v.All(x => x is long || x is int || x is short || x is byte) && v.All(x => Convert.ToInt64(x) >= int.MinValue && Convert.ToInt64(x) <= int.MaxValue)
                    ? new TdsColumn { Type = TdsConst.INTN, Size = 4 } : v.All(x => !(x is string)) && v.All(x => x is long || x is int || x is short || x is byte) ? new TdsColumn { Type = TdsConst.INTN, Size = 8 } : new TdsColumn { Type = TdsConst.FLTN, Size = 8 };
            if (f is double || f is float || f is decimal) return v.All(x => !(x is string) && !(x is byte[])) ? new TdsColumn { Type = TdsConst.FLTN, Size = 8 } : new TdsColumn { Type = TdsConst.NVARCHAR, Size = 8000 };
            if (f is DateTime || v.All(x => x is string s && Sql.LooksLikeDate(s))) return new TdsColumn { Type = TdsConst.DATETIMN, Size = 8 };
            if (f is Guid) return new TdsColumn { Type = TdsConst.GUID, Size = 16 };
            if (f is byte[]) return new TdsColumn { Type = TdsConst.BIGVARBINARY, Size = 8000 };
            return new TdsColumn { Type = TdsConst.NVARCHAR, Size = 8000 };
        }

        /// <summary>A (max) column where a value does not fit 8000 bytes.</summary>
        public static void Widen(TdsColumn c, IEnumerable<object> values)
        {
            if (c.Type == TdsConst.NVARCHAR && c.Size != 0xFFFF && values.Any(x => x != null && Sql.ToText(x).Length > 4000)) c.Size = 0xFFFF;
            if (c.Type == TdsConst.BIGVARBINARY && c.Size != 0xFFFF && values.Any(x => x is byte[] b && b.Length > 8000)) c.Size = 0xFFFF;
        }
    }
}
