// Stand-in for Microsoft SQL Server for this project's code: value conversions and the T-SQL functions
// (GETDATE, CONVERT styles, DATEADD/DATEDIFF, LEN, ...) and the SQL Server text collation registered on SQLite.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

namespace SqlServerStub
{
    static class Types
    {
        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        static readonly string[] DateFormats = { "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-dd", "yyyyMMdd",
            "yyyyMMdd HH:mm:ss", "yyyyMMdd HH:mm", "yyyy-MM-ddTHH:mm:ss.FFFFFFF", "dd.MM.yyyy", "dd.MM.yyyy HH:mm:ss", "dd.MM.yyyy HH:mm",
            "HH:mm:ss", "HH:mm", "HH:mm:ss.FFF", "dd MMM yyyy HH:mm:ss:fff", "dd MMM yyyy HH:mm:ss", "dd MMM yyyy", "MMM dd yyyy h:mmtt", "MMM d yyyy h:mmtt" };
        static readonly Regex DateLike = new Regex(@"^\d{4}-\d\d-\d\d( \d\d:\d\d(:\d\d(\.\d+)?)?)?$");

        public static bool IsNull(object v) => v == null || v is DBNull;

        public static long ToLong(object v)
        {
            switch (v)
            {
                case null: case DBNull: return 0;
                case long l: return l;
                case int i: return i;
                case short s: return s;
                case byte b: return b;
                case bool b: return b ? 1 : 0;
                case double d: return (long)d;
                case float f: return (long)f;
                case decimal m: return (long)m;
                case string s:
                    s = s.Trim();
                    if (long.TryParse(s, NumberStyles.Integer, Inv, out var r)) return r;
                    if (double.TryParse(s, NumberStyles.Float, Inv, out var dd)) return (long)dd;
                    if (bool.TryParse(s, out var bb)) return bb ? 1 : 0;
                    return 0;
                default: return Convert.ToInt64(v, Inv);
            }
        }

        public static double ToDouble(object v)
        {
            switch (v)
            {
                case null: case DBNull: return 0;
                case string s: return double.TryParse(s.Trim(), NumberStyles.Float, Inv, out var d) ? d : 0;
                case bool b: return b ? 1 : 0;
                default: return Convert.ToDouble(v, Inv);
            }
        }

        public static string DtText(DateTime d) => d.ToString(d.Millisecond == 0 ? "yyyy-MM-dd HH:mm:ss" : "yyyy-MM-dd HH:mm:ss.fff", Inv);

        public static string ToText(object v)
        {
            switch (v)
            {
                case null: case DBNull: return null;
                case string s: return s;
                case DateTime d: return DtText(d);
                case double d: return d.ToString("R", Inv);
                case byte[] b: return Encoding.UTF8.GetString(b);
                default: return Convert.ToString(v, Inv);
            }
        }

        public static DateTime? ToDate(object v)
        {
            switch (v)
            {
                case null: case DBNull: return null;
                case DateTime d: return d;
                // An eight-digit integer that reads as yyyyMMdd becomes that date, and any other
                // integer counts days from 1900-01-01; SQL Server counts every integer as days.
                case long l: return l >= 10000101 && l <= 99991231 && DateTime.TryParseExact(l.ToString(Inv), "yyyyMMdd", Inv, DateTimeStyles.None, out var r) ? r : new DateTime(1900, 1, 1).AddDays(l);
                case double d: return new DateTime(1900, 1, 1).AddDays(d);
                case string s:
                    s = s.Trim();
                    if (DateTime.TryParseExact(s, DateFormats, Inv, DateTimeStyles.AllowWhiteSpaces | DateTimeStyles.NoCurrentDateDefault, out var x))
                        return x.Year == 1 ? new DateTime(1900, 1, 1) + x.TimeOfDay : x;
                    if (DateTime.TryParse(s, Inv, DateTimeStyles.AllowWhiteSpaces, out x)) return x;
                    return null;
                default: return null;
            }
        }

        /// <summary>A client value as SQLite stores it.</summary>
        public static object ToSqlite(object v)
        {
            switch (v)
            {
                case null: return DBNull.Value;
                case DateTime d: return DtText(d);
                case bool b: return b ? 1L : 0L;
                case decimal m: return (double)m;
                case float f: return (double)f;
                case int i: return (long)i;
                case short s: return (long)s;
                case byte b: return (long)b;
                case TimeSpan t: return t.ToString(@"hh\:mm\:ss", Inv);
                default: return v;
            }
        }

        /// <summary>TDS type of a declared SQL Server column type; null where the values decide.</summary>
        public static TdsType? FromDecl(string decl)
        {
            if (string.IsNullOrEmpty(decl)) return null;
            string b = Sql.BaseType(decl);
            switch (b)
            {
                case "int": return TdsType.Int4;
                case "bigint": return TdsType.Int8;
                case "smallint": return TdsType.Int2;
                case "tinyint": return TdsType.Int1;
                case "bit": return TdsType.Bit;
                case "float": case "real": case "decimal": case "numeric": case "money": case "smallmoney": return TdsType.Float;
                case "datetime": case "smalldatetime": case "date": case "datetime2": return TdsType.DateTime;
                case "binary": case "varbinary": case "image": case "timestamp": case "rowversion": return TdsType.VarBinary;
                case "char": case "varchar": case "nchar": case "nvarchar": case "text": case "ntext": case "sysname": case "xml":
                case "uniqueidentifier": case "time": return TdsType.NVarChar;
                default: return null;
            }
        }

        public static TdsType Infer(List<object[]> rows, int i)
        {
            TdsType? t = null;
            foreach (var r in rows)
            {
                TdsType c;
                switch (r[i])
                {
                    case null: case DBNull: continue;
                    case long l: c = l < int.MinValue || l > int.MaxValue ? TdsType.Int8 : TdsType.Int4; if (t == TdsType.Int8) c = TdsType.Int8; break;
                    case double: c = TdsType.Float; break;
                    case byte[]: c = TdsType.VarBinary; break;
                    default: c = TdsType.NVarChar; break;
                }
                if (t == null || t == c || (t == TdsType.Int4 && c == TdsType.Int8)) t = c;
                else if (!(t == TdsType.Int8 && c == TdsType.Int4)) t = (t == TdsType.Float || c == TdsType.Float) && t != TdsType.NVarChar && c != TdsType.NVarChar ? TdsType.Float : TdsType.NVarChar;
            }
            return t ?? TdsType.Int4;
        }

        // ---------------- functions on SQLite ----------------
        public static void Register(SqliteConnection c)
        {
            // Orders by upper-cased code points after dropping trailing spaces. SQL Server's
            // case-insensitive collations also ignore trailing spaces but order by linguistic
            // rules.
            c.CreateCollation("SQLSRV", (a, b) => string.Compare(a.TrimEnd(' '), b.TrimEnd(' '), StringComparison.OrdinalIgnoreCase));
            c.CreateFunction("getdate", () => DtText(DateTime.Now), false);
            c.CreateFunction("getutcdate", () => DtText(DateTime.UtcNow), false);
            c.CreateFunction("newid", () => Guid.NewGuid().ToString().ToUpperInvariant(), false);
            c.CreateFunction("tsbit", (object v) => IsNull(v) ? null : (object)(ToLong(v) != 0 ? 1L : 0L), true);
            c.CreateFunction("tsdt", (object v, string b) => IsNull(v) ? null : ToDate(v) is DateTime d ? (b == "date" ? d.ToString("yyyy-MM-dd", Inv) : DtText(d)) : v, true);
            c.CreateFunction("tsconvert", (string t, object v) => ConvertTo(t, v, null), true);
            c.CreateFunction("tsconvert", (string t, object v, object s) => ConvertTo(t, v, IsNull(s) ? null : ToLong(s)), true);
            c.CreateFunction("tslen", (object v) => IsNull(v) ? null : (object)(long)ToText(v).TrimEnd(' ').Length, true);
            c.CreateFunction("tsleft", (object v, long n) => IsNull(v) ? null : Left(ToText(v), n), true);
            // A negative length gives an empty string here and in Left, where SQL Server's RIGHT
            // and LEFT raise an error.
            c.CreateFunction("tsright", (object v, long n) => { if (IsNull(v)) return null; var s = ToText(v); return n >= s.Length ? s : s.Substring(s.Length - (int)Math.Max(0, n)); }, true);
            // An empty search string gives 1 here, where SQL Server's CHARINDEX gives 0.
            c.CreateFunction("charindex", (object a, object b) => IsNull(a) || IsNull(b) ? null : (object)(long)(ToText(b).IndexOf(ToText(a), StringComparison.OrdinalIgnoreCase) + 1), true);
            // A negative count gives an empty string here and in replicate, where SQL Server's
            // SPACE and REPLICATE give NULL.
            c.CreateFunction("space", (long n) => new string(' ', (int)Math.Max(0, n)), true);
            c.CreateFunction("replicate", (string s, long n) => s == null ? null : new StringBuilder().Insert(0, s, (int)Math.Max(0, n)).ToString(), true);
            c.CreateFunction("dateadd", (string u, long n, object d) => ToDate(d) is DateTime x ? DtText(Add(u, n, x)) : null, true);
            c.CreateFunction("datediff", (string u, object a, object b) => ToDate(a) is DateTime x && ToDate(b) is DateTime y ? (object)Diff(u, x, y) : null, true);
            c.CreateFunction("datepart", (string u, object d) => ToDate(d) is DateTime x ? (object)Part(u, x) : null, true);
            c.CreateFunction("year", (object d) => ToDate(d) is DateTime x ? (object)(long)x.Year : null, true);
            c.CreateFunction("month", (object d) => ToDate(d) is DateTime x ? (object)(long)x.Month : null, true);
            c.CreateFunction("day", (object d) => ToDate(d) is DateTime x ? (object)(long)x.Day : null, true);
        }

        static string Left(string s, long n) => n >= s.Length ? s : s.Substring(0, (int)Math.Max(0, n));

        static DateTime Add(string u, long n, DateTime d)
        {
            switch (u)
            {
                case "year": case "yy": case "yyyy": return d.AddYears((int)n);
                case "quarter": case "qq": case "q": return d.AddMonths(3 * (int)n);
                case "month": case "mm": case "m": return d.AddMonths((int)n);
                case "week": case "wk": case "ww": return d.AddDays(7 * n);
                case "hour": case "hh": return d.AddHours(n);
                case "minute": case "mi": case "n": return d.AddMinutes(n);
                case "second": case "ss": case "s": return d.AddSeconds(n);
                case "millisecond": case "ms": return d.AddMilliseconds(n);
                // Any unlisted unit, including an unknown one, adds days, where SQL Server rejects
                // an unknown datepart.
                default: return d.AddDays(n);
            }
        }

        static long Diff(string u, DateTime a, DateTime b)
        {
            switch (u)
            {
                case "year": case "yy": case "yyyy": return b.Year - a.Year;
                case "month": case "mm": case "m": return (b.Year - a.Year) * 12 + b.Month - a.Month;
                case "week": case "wk": case "ww": return ((b.Date - a.Date).Days - (int)b.DayOfWeek + (int)a.DayOfWeek) / 7;
                case "hour": case "hh": return (long)Math.Floor((b - a.Date).TotalHours) - (long)Math.Floor((a - a.Date).TotalHours);
                case "minute": case "mi": case "n": return (long)(Trunc(b, TimeSpan.TicksPerMinute) - Trunc(a, TimeSpan.TicksPerMinute));
                case "second": case "ss": case "s": return (long)(Trunc(b, TimeSpan.TicksPerSecond) - Trunc(a, TimeSpan.TicksPerSecond));
                case "millisecond": case "ms": return (long)(b - a).TotalMilliseconds;
                default: return (b.Date - a.Date).Days;
            }
        }

        static long Trunc(DateTime d, long unit) => d.Ticks / unit;

        static long Part(string u, DateTime d)
        {
            switch (u)
            {
                case "year": case "yy": case "yyyy": return d.Year;
                case "month": case "mm": case "m": return d.Month;
                // Sunday is always 1, which SQL Server gives only under its default DATEFIRST of
                // 7.
                case "weekday": case "dw": return (int)d.DayOfWeek + 1;
                case "dayofyear": case "dy": case "y": return d.DayOfYear;
                case "hour": case "hh": return d.Hour;
                case "minute": case "mi": case "n": return d.Minute;
                case "second": case "ss": case "s": return d.Second;
                // Quarter, week, millisecond and any other unlisted part give the day of the
                // month, where SQL Server's DATEPART returns the part asked for.
                default: return d.Day;
            }
        }

        static string Style(DateTime d, long style)
        {
            switch (style)
            {
                case 101: return d.ToString("MM/dd/yyyy", Inv);
                case 102: return d.ToString("yyyy.MM.dd", Inv);
                case 103: return d.ToString("dd/MM/yyyy", Inv);
                case 104: return d.ToString("dd.MM.yyyy", Inv);
                case 105: return d.ToString("dd-MM-yyyy", Inv);
                case 108: case 8: return d.ToString("HH:mm:ss", Inv);
                case 110: return d.ToString("MM-dd-yyyy", Inv);
                case 111: return d.ToString("yyyy/MM/dd", Inv);
                case 112: return d.ToString("yyyyMMdd", Inv);
                case 113: case 13: return d.ToString("dd MMM yyyy HH:mm:ss:fff", Inv);
                case 114: return d.ToString("HH:mm:ss:fff", Inv);
                case 120: case 20: return d.ToString("yyyy-MM-dd HH:mm:ss", Inv);
                case 121: case 21: return d.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv);
                case 126: return d.ToString("yyyy-MM-ddTHH:mm:ss.fff", Inv);
                // Unlisted styles such as 106 or 23 fall back to the style 0 form, where SQL
                // Server gives each style its own format.
                default: return d.ToString("MMM", Inv) + " " + d.Day.ToString(Inv).PadLeft(2) + " " + d.Year + " " + (d.Hour % 12 == 0 ? 12 : d.Hour % 12).ToString(Inv).PadLeft(2) + d.ToString(":mmtt", Inv);
            }
        }

        /// <summary>CONVERT(type, value[, style]) / CAST.</summary>
        public static object ConvertTo(string type, object v, long? style)
        {
            if (IsNull(v)) return null;
            string b = Sql.BaseType(type);
            if (Sql.IsTextType(type))
            {
                string s;
                var d = v is DateTime || (v is string str && DateLike.IsMatch(str.Trim())) ? ToDate(v) : null;
                if (d != null && (style != null || v is DateTime)) s = Style(d.Value, style ?? 0);
                else if (d != null && v is string) s = Style(d.Value, 0);
                else s = ToText(v);
                int p = type.IndexOf('(');
                int len = p < 0 ? 30 : int.TryParse(type.Substring(p + 1).TrimEnd(')'), out var n) ? n : int.MaxValue;
                return s.Length > len ? s.Substring(0, len) : s;
            }
            switch (b)
            {
                // A string that is not an integer gives 0 or a truncated number, with no range
                // check, where SQL Server raises a conversion or overflow error.
                case "int": case "bigint": case "smallint": case "tinyint": return ToLong(v);
                case "bit": return ToLong(v) != 0 ? 1L : 0L;
                // These come back as double, without the fixed precision and scale SQL Server
                // keeps for decimal, numeric and money.
                case "float": case "real": case "decimal": case "numeric": case "money": return ToDouble(v);
                case "datetime": case "smalldatetime": case "datetime2": return ToDate(v) is DateTime x ? DtText(x) : null;
                case "date": return ToDate(v) is DateTime y ? y.ToString("yyyy-MM-dd", Inv) : null;
                case "varbinary": case "binary": case "image": return v is byte[] ? v : Encoding.UTF8.GetBytes(ToText(v));
                default: return v;
            }
        }
    }
}
