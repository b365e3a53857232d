// SQL Server stand-in: the T-SQL functions the suite's SQL calls, registered as SQLite functions
// (GETDATE, DATEADD, DATEDIFF, DATEPART, YEAR/MONTH/DAY, NEWID, DB_NAME, DB_ID, SERVERPROPERTY, DATABASEPROPERTYEX,
// OBJECT_ID, SCHEMA_ID, CONVERT, CHARINDEX, CONCAT, HAS_DBACCESS, HOST_NAME, APP_NAME, SUSER_SNAME). Dates are kept as 'yyyy-MM-dd HH:mm:ss.fff' text.
using System;
using System.Globalization;
using System.Linq;
using Mono.Data.Sqlite;

namespace SqlServerStandIn
{
    static class Functions
    {
        public static void Register()
        {
            foreach (var t in typeof(Functions).GetNestedTypes().Where(t => t.IsSubclassOf(typeof(SqliteFunction))))
                SqliteFunction.RegisterFunction(t);
        }

        static DateTime Date(object v) => v is DateTime d ? d : Sql.ParseDate(Convert.ToString(v, CultureInfo.InvariantCulture));

        static string Part(object p)
        {
            switch (Convert.ToString(p).ToLowerInvariant())
            {
                case "yy": case "yyyy": case "year": return "year";
                case "qq": case "q": case "quarter": return "quarter";
                case "mm": case "m": case "month": return "month";
                case "dy": case "y": case "dayofyear": return "dayofyear";
                case "dd": case "d": case "day": return "day";
                case "wk": case "ww": case "week": return "week";
                case "dw": case "weekday": return "weekday";
                case "hh": case "hour": return "hour";
                case "mi": case "n": case "minute": return "minute";
                case "ss": case "s": case "second": return "second";
                case "ms": case "millisecond": return "millisecond";
            }
            throw new ArgumentException("unknown date part " + p);
        }

        [SqliteFunction(Name = "GETDATE", Arguments = 0, FuncType = FunctionType.Scalar)]
        public class GetDate : SqliteFunction { public override object Invoke(object[] a) => Sql.FormatDate(DateTime.Now); }

        [SqliteFunction(Name = "GETUTCDATE", Arguments = 0, FuncType = FunctionType.Scalar)]
        public class GetUtcDate : SqliteFunction { public override object Invoke(object[] a) => Sql.FormatDate(DateTime.UtcNow); }

        [SqliteFunction(Name = "DATEADD", Arguments = 3, FuncType = FunctionType.Scalar)]
        public class DateAdd : SqliteFunction
        {
            public override object Invoke(object[] a)
            {
                if (a[1] is DBNull || a[2] is DBNull) return DBNull.Value;
                var d = Date(a[2]); double n = Convert.ToDouble(a[1], CultureInfo.InvariantCulture); int i = (int)n;
                switch (Part(a[0]))
                {
                    case "year": d = d.AddYears(i); break;
                    case "quarter": d = d.AddMonths(3 * i); break;
                    case "month": d = d.AddMonths(i); break;
                    case "week": d = d.AddDays(7 * i); break;
                    case "hour": d = d.AddHours(i); break;
                    case "minute": d = d.AddMinutes(i); break;
                    case "second": d = d.AddSeconds(i); break;
                    case "millisecond": d = d.AddMilliseconds(i); break;
                    default: d = d.AddDays(i); break;
                }
                return Sql.FormatDate(d);
            }
        }

        [SqliteFunction(Name = "DATEDIFF", Arguments = 3, FuncType = FunctionType.Scalar)]
        public class DateDiff : SqliteFunction
        {
            /// <summary>
            /// DATEDIFF results come back as long, so no error arises where SQL Server, whose
            /// result is int, raises an overflow error.
            /// </summary>
            public override object Invoke(object[] a)
            {
                if (a[1] is DBNull || a[2] is DBNull) return DBNull.Value;
                DateTime x = Date(a[1]), y = Date(a[2]);
                switch (Part(a[0]))
                {
                    case "year": return (long)(y.Year - x.Year);
                    case "quarter": return (long)((y.Year * 4 + (y.Month - 1) / 3) - (x.Year * 4 + (x.Month - 1) / 3));
                    case "month": return (long)(y.Year * 12 + y.Month - x.Year * 12 - x.Month);
                    case "week": return (long)Math.Floor((y.Date.AddDays(-(int)y.DayOfWeek) - x.Date.AddDays(-(int)x.DayOfWeek)).TotalDays / 7);
                    case "hour": return (long)((y.Date - x.Date).TotalHours + y.Hour - x.Hour);
                    case "minute": return (long)((y.Date - x.Date).TotalMinutes + y.Hour * 60 + y.Minute - x.Hour * 60 - x.Minute);
                    case "second": return (long)Math.Floor((y - x).TotalSeconds + (x.Millisecond / 1000.0) - (y.Millisecond / 1000.0));
                    case "millisecond": return (long)(y - x).TotalMilliseconds;
                    default: return (long)(y.Date - x.Date).TotalDays;
                }
            }
        }

        [SqliteFunction(Name = "DATEPART", Arguments = 2, FuncType = FunctionType.Scalar)]
        public class DatePart : SqliteFunction
        {
            public override object Invoke(object[] a)
            {
                if (a[1] is DBNull) return DBNull.Value;
                var d = Date(a[1]);
                // Week and weekday always treat Sunday as the first day, unlike SQL Server, where
                // SET DATEFIRST shifts both.
                switch (Part(a[0]))
                {
                    case "year": return (long)d.Year;
                    case "quarter": return (long)((d.Month - 1) / 3 + 1);
                    case "month": return (long)d.Month;
                    case "dayofyear": return (long)d.DayOfYear;
                    case "week": return (long)CultureInfo.InvariantCulture.Calendar.GetWeekOfYear(d, CalendarWeekRule.FirstDay, DayOfWeek.Sunday);
                    case "weekday": return (long)d.DayOfWeek + 1;
                    case "hour": return (long)d.Hour;
                    case "minute": return (long)d.Minute;
                    case "second": return (long)d.Second;
                    case "millisecond": return (long)d.Millisecond;
                    default: return (long)d.Day;
                }
            }
        }

        [SqliteFunction(Name = "YEAR", Arguments = 1, FuncType = FunctionType.Scalar)]
        public class Year : SqliteFunction { public override object Invoke(object[] a) => a[0] is DBNull ? (object)DBNull.Value : (long)Date(a[0]).Year; }

        [SqliteFunction(Name = "MONTH", Arguments = 1, FuncType = FunctionType.Scalar)]
        public class Month : SqliteFunction { public override object Invoke(object[] a) => a[0] is DBNull ? (object)DBNull.Value : (long)Date(a[0]).Month; }

        [SqliteFunction(Name = "DAY", Arguments = 1, FuncType = FunctionType.Scalar)]
        public class Day : SqliteFunction { public override object Invoke(object[] a) => a[0] is DBNull ? (object)DBNull.Value : (long)Date(a[0]).Day; }

        [SqliteFunction(Name = "NEWID", Arguments = 0, FuncType = FunctionType.Scalar)]
        public class NewId : SqliteFunction { public override object Invoke(object[] a) => Guid.NewGuid().ToString().ToUpperInvariant(); }

        [SqliteFunction(Name = "DB_NAME", Arguments = -1, FuncType = FunctionType.Scalar)]
        public class DbName : SqliteFunction
        {
            public override object Invoke(object[] a)
            {
                if (a.Length == 0 || a[0] is DBNull) return Session.Current.Db.Name;
                int id = Convert.ToInt32(a[0]);
                lock (Catalog.Lock) return (object)Catalog.Databases.FirstOrDefault(d => d.Id == id)?.Name ?? DBNull.Value;
            }
        }

        [SqliteFunction(Name = "DB_ID", Arguments = -1, FuncType = FunctionType.Scalar)]
        public class DbId : SqliteFunction
        {
            public override object Invoke(object[] a)
            {
                if (a.Length == 0 || a[0] is DBNull) return (long)Session.Current.Db.Id;
                var d = Catalog.Find(Convert.ToString(a[0]));
                return d == null ? (object)DBNull.Value : (long)d.Id;
            }
        }

        [SqliteFunction(Name = "SERVERPROPERTY", Arguments = 1, FuncType = FunctionType.Scalar)]
        public class ServerProperty : SqliteFunction
        {
            public override object Invoke(object[] a)
            {
                // These properties give fixed values rather than describing a running instance,
                // and both machinename and servername give the machine name.
                switch (Convert.ToString(a[0]).ToLowerInvariant())
                {
                    case "productversion": return "13.0.1600.0";
                    case "productlevel": return "RTM";
                    case "edition": return "Express Edition (64-bit)";
                    case "engineedition": return 4L;
                    case "machinename": case "servername": return Environment.MachineName;
                    case "collation": return "SQL_Latin1_General_CP1_CI_AS";
                    case "issingleuser": case "isclustered": case "isfulltextinstalled": case "isintegratedsecurityonly": return 0L;
                    default: return DBNull.Value;
                }
            }
        }

        [SqliteFunction(Name = "DATABASEPROPERTYEX", Arguments = 2, FuncType = FunctionType.Scalar)]
        public class DatabasePropertyEx : SqliteFunction
        {
            public override object Invoke(object[] a)
            {
                var d = Catalog.Find(Convert.ToString(a[0]));
                if (d == null) return DBNull.Value;
                switch (Convert.ToString(a[1]).ToLowerInvariant())
                {
                    case "status": return "ONLINE";
                    case "useraccess": return d.SingleUser != null ? "SINGLE_USER" : "MULTI_USER";
                    case "updateability": return "READ_WRITE";
                    case "recovery": return "SIMPLE";
                    case "collation": return "SQL_Latin1_General_CP1_CI_AS";
                    case "version": return 852L;
                    // Any property not listed gives 0 here, whereas SQL Server gives NULL for a
                    // property it does not recognize.
                    default: return 0L;
                }
            }
        }

        [SqliteFunction(Name = "OBJECT_ID", Arguments = -1, FuncType = FunctionType.Scalar)]
        public class ObjectId : SqliteFunction
        {
            public override object Invoke(object[] a)
            {
                // Only the last name part is used and any second, type argument is ignored, unlike
                // SQL Server, which honors the qualifiers and the object type.
                var parts = Sql.Tokenize(Convert.ToString(a[0])).Where(t => t.IsName).Select(t => t.Text).ToList();
                return Session.Current.ObjectId(parts.LastOrDefault() ?? "");
            }
        }

        /// <summary>Schemas are not kept: only dbo is known.</summary>
        [SqliteFunction(Name = "SCHEMA_ID", Arguments = 1, FuncType = FunctionType.Scalar)]
        public class SchemaId : SqliteFunction { public override object Invoke(object[] a) => string.Equals(Convert.ToString(a[0]), "dbo", StringComparison.OrdinalIgnoreCase) ? 1L : (object)DBNull.Value; }

        [SqliteFunction(Name = "CONVERT", Arguments = -1, FuncType = FunctionType.Scalar)]
        public class ConvertTo : SqliteFunction
        {
            public override object Invoke(object[] a)
            {
                if (a[1] is DBNull) return DBNull.Value;
                string type = Convert.ToString(a[0]);
                if (type.Contains("date"))
                {
                    // Style 101 is the only style honored, and only when a string is parsed into a
                    // date, whereas SQL Server applies its other styles too.
                    if (a[1] is string s && a.Length > 2 && Convert.ToInt32(a[2]) == 101) return Sql.FormatDate(DateTime.ParseExact(s, "MM/dd/yyyy", CultureInfo.InvariantCulture));
                    return Sql.FormatDate(Date(a[1]));
                }
                // No length in the type name is applied, so text is not cut to fit varchar(n) as
                // SQL Server would cut it.
                if (type.Contains("char") || type.Contains("text")) return a[1] is string x ? x : Convert.ToString(a[1], CultureInfo.InvariantCulture);
                // Convert.ToInt64 rounds a fractional value to the nearest integer, whereas SQL
                // Server truncates it: 2.7 becomes 3 here but 2 there.
                if (type.Contains("int") || type == "bit") return Convert.ToInt64(Convert.ToDouble(a[1], CultureInfo.InvariantCulture));
                return Convert.ToDouble(a[1], CultureInfo.InvariantCulture);
            }
        }

        [SqliteFunction(Name = "CHARINDEX", Arguments = -1, FuncType = FunctionType.Scalar)]
        public class CharIndex : SqliteFunction
        {
            public override object Invoke(object[] a)
            {
                if (a[0] is DBNull || a[1] is DBNull) return DBNull.Value;
                int start = a.Length > 2 ? Math.Max(1, Convert.ToInt32(a[2])) : 1;
                string s = Convert.ToString(a[1], CultureInfo.InvariantCulture);
                return start > s.Length ? 0L : (long)(s.IndexOf(Convert.ToString(a[0], CultureInfo.InvariantCulture), start - 1, StringComparison.OrdinalIgnoreCase) + 1);
            }
        }

        [SqliteFunction(Name = "CONCAT", Arguments = -1, FuncType = FunctionType.Scalar)]
        public class Concat : SqliteFunction
        {
            public override object Invoke(object[] a) => string.Concat(a.Select(x => x is DBNull ? "" : Convert.ToString(x, CultureInfo.InvariantCulture)));
        }

        [SqliteFunction(Name = "HAS_DBACCESS", Arguments = 1, FuncType = FunctionType.Scalar)]
        public class HasDbAccess : SqliteFunction { public override object Invoke(object[] a) => Catalog.Find(Convert.ToString(a[0])) != null ? 1L : (object)DBNull.Value; }

        [SqliteFunction(Name = "HOST_NAME", Arguments = 0, FuncType = FunctionType.Scalar)]
        public class HostName : SqliteFunction { public override object Invoke(object[] a) => Session.Current.HostName; }

        [SqliteFunction(Name = "APP_NAME", Arguments = 0, FuncType = FunctionType.Scalar)]
        public class AppName : SqliteFunction { public override object Invoke(object[] a) => Session.Current.AppName; }

        [SqliteFunction(Name = "SUSER_SNAME", Arguments = 0, FuncType = FunctionType.Scalar)]
        public class SUserSName : SqliteFunction { public override object Invoke(object[] a) => Session.Current.LoginName; }
    }
}
