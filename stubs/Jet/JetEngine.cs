// Stand-in for the Microsoft Jet 4.0 OLE DB provider (the Access .mdb engine), which does not run
// here. The database file named by "Data Source=" is a SQLite database, opened through
// Mono.Data.Sqlite. The Jet functions that the program's SQL calls (Mid, CInt, Format, Right) are
// registered, and the Jet-only forms it uses (SELECT TOP n, '+' joining text, AUTOINCREMENT in
// CREATE TABLE) are turned into SQLite's in ToSqlite. Values go in as positional '?' parameters,
// as with OleDb.
using System;
using System.Data;
using System.Data.Common;
using System.Globalization;
using System.IO;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace Jet
{
    public static class JetEngine
    {
        static JetEngine()
        {
            SqliteFunction.RegisterFunction(typeof(MidFunction));
            SqliteFunction.RegisterFunction(typeof(CIntFunction));
            SqliteFunction.RegisterFunction(typeof(FormatFunction));
            SqliteFunction.RegisterFunction(typeof(RightFunction));
        }

        /// <summary>The file that the connection string's Data Source names, with '/' where the code writes '\'.</summary>
        public static string DataSource(string connectionString)
        {
            var builder = new DbConnectionStringBuilder { ConnectionString = connectionString };
            string path = builder.ContainsKey("Data Source") ? builder["Data Source"].ToString() : "";
            return path.Replace('\\', Path.DirectorySeparatorChar);
        }

        /// <summary>Opens the database that a Jet connection string names (the file is made when missing).</summary>
        public static DbConnection Open(string connectionString)
        {
            var conn = new SqliteConnection("Data Source=" + DataSource(connectionString) + ";Version=3");
            conn.Open();
            return conn;
        }

        static DbCommand Command(DbConnection conn, string sql, object[] values)
        {
            DbCommand cmd = conn.CreateCommand();
            cmd.CommandText = ToSqlite(sql);
            foreach (object value in values ?? new object[0])
            {
                DbParameter p = cmd.CreateParameter();
                p.Value = value ?? DBNull.Value;
                cmd.Parameters.Add(p);
            }
            return cmd;
        }

        /// <summary>Rows changed by INSERT, UPDATE and DELETE; -1 for other statements, as OleDb reports.</summary>
        public static int Execute(DbConnection conn, string sql, object[] values)
        {
            using (DbCommand cmd = Command(conn, sql, values))
            {
                int n = cmd.ExecuteNonQuery();
                return Regex.IsMatch(sql, @"^\s*(insert|update|delete)\b", RegexOptions.IgnoreCase) ? n : -1;
            }
        }

        /// <summary>Fills a table with the rows from startRecord on (at most maxRecords of them).</summary>
        public static DataTable Fill(DbConnection conn, string sql, string tableName, int startRecord, int maxRecords, object[] values)
        {
            var table = new DataTable(tableName);
            using (DbCommand cmd = Command(conn, sql, values))
            using (var adapter = new SqliteDataAdapter((SqliteCommand)cmd))
            {
                adapter.Fill(startRecord, maxRecords, table);
            }
            return table;
        }

        /// <summary>Turns the Jet-only forms of a statement into SQLite's; text literals stay as they are.</summary>
        static string ToSqlite(string sql)
        {
            // SELECT TOP n ... → SELECT ... LIMIT n
            Match top = Regex.Match(sql, @"^(\s*select\s+)top\s+(\d+)\s+", RegexOptions.IgnoreCase);
            if (top.Success)
                sql = top.Groups[1].Value + sql.Substring(top.Length).TrimEnd().TrimEnd(';') + " LIMIT " + top.Groups[2].Value;
            bool create = Regex.IsMatch(sql, @"^\s*create\s+table\b", RegexOptions.IgnoreCase);
            string[] parts = sql.Split('\'');
            for (int i = 0; i < parts.Length; i += 2)
            {
                string p = parts[i];
                // ID AUTOINCREMENT → ID INTEGER, which the table's PRIMARY KEY(ID) makes the row id
                p = Regex.Replace(p, @"\bAUTOINCREMENT\b", "INTEGER", RegexOptions.IgnoreCase);
                // Jet compares text without regard to case
                if (create) p = Regex.Replace(p, @"\b(TEXT|LONGTEXT|MEMO)\b(\s*\(\s*\d+\s*\))?", "$0 COLLATE NOCASE", RegexOptions.IgnoreCase);
                // RIGHT is a keyword in SQLite: call the function by its quoted name
                p = Regex.Replace(p, @"\bRight(?=\s*\()", "[Right]", RegexOptions.IgnoreCase);
                // '+' beside a text literal joins text in Jet
                if (i > 0) p = Regex.Replace(p, @"^(\s*)\+", "$1||");
                if (i < parts.Length - 1) p = Regex.Replace(p, @"\+(\s*)$", "||$1");
                parts[i] = p;
            }
            return string.Join("'", parts);
        }

        internal static string Text(object value)
        {
            return value == null || value is DBNull ? null : Convert.ToString(value, CultureInfo.InvariantCulture);
        }
    }

    /// <summary>Mid(text, start[, length]), start counted from 1.</summary>
    [SqliteFunction(Name = "Mid", Arguments = -1, FuncType = FunctionType.Scalar)]
    public class MidFunction : SqliteFunction
    {
        public override object Invoke(object[] args)
        {
            string s = JetEngine.Text(args[0]);
            if (s == null) return DBNull.Value;
            int start = Math.Min(Convert.ToInt32(args[1]) - 1, s.Length);
            int length = args.Length > 2 ? Math.Min(Convert.ToInt32(args[2]), s.Length - start) : s.Length - start;
            return s.Substring(start, length);
        }
    }

    /// <summary>CInt(value): a 16-bit integer, rounded half to even; out of range is an overflow error.</summary>
    [SqliteFunction(Name = "CInt", Arguments = 1, FuncType = FunctionType.Scalar)]
    public class CIntFunction : SqliteFunction
    {
        public override object Invoke(object[] args)
        {
            if (args[0] == null || args[0] is DBNull) return DBNull.Value;
            return (int)Convert.ToInt16(Convert.ToDouble(args[0], CultureInfo.InvariantCulture));
        }
    }

    /// <summary>Format(value, format): dates and numbers written with the given pattern, other text unchanged.</summary>
    [SqliteFunction(Name = "Format", Arguments = 2, FuncType = FunctionType.Scalar)]
    public class FormatFunction : SqliteFunction
    {
        public override object Invoke(object[] args)
        {
            string s = JetEngine.Text(args[0]);
            string format = JetEngine.Text(args[1]);
            if (s == null) return DBNull.Value;
            DateTime date;
            double number;
            if (DateTime.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.None, out date))
                return date.ToString(format, CultureInfo.InvariantCulture);
            if (double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out number))
                return number.ToString(format, CultureInfo.InvariantCulture);
            return s;
        }
    }

    /// <summary>Right(text, length).</summary>
    [SqliteFunction(Name = "Right", Arguments = 2, FuncType = FunctionType.Scalar)]
    public class RightFunction : SqliteFunction
    {
        public override object Invoke(object[] args)
        {
            string s = JetEngine.Text(args[0]);
            if (s == null) return DBNull.Value;
            int n = Math.Min(Convert.ToInt32(args[1]), s.Length);
            return s.Substring(s.Length - n);
        }
    }
}
