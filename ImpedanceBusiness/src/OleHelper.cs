/*
 * Runs every query and command through Jet.JetEngine. Each call opens its own connection and
 * disposes it before returning, so results come back as detached DataTables or as readers over
 * them. Open falls back to ConnectionString when none is given. If the database file is absent and
 * SchemaFile exists, Open also runs the script's statements on the new connection. The public
 * overloads all end in the paged GetTable, GetTableOn or ExecuteCommandOn.
 */
using System;
using System.Data;
using System.Data.Common;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;

namespace EvtatroDataAccess
{
    /// <summary>
    /// 数据库访问：所有SQL都在 Data\GI.mdb 上执行（与 ModulePublic.strConnAccess 同一个库）。
    /// 库文件不存在时按 SchemaFile（Data\GI.sql）建立。值以 ? 参数依次传入。
    /// </summary>
    public static class OleHelper
    {
        /// <summary>连接字符串，测试时可指向临时文件</summary>
        public static string ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Application.StartupPath + @"\Data\GI.mdb";

        /// <summary>建库脚本</summary>
        public static string SchemaFile = Path.Combine(Path.Combine(Application.StartupPath, "Data"), "GI.sql");

        private static DbConnection Open(string connectionString)
        {
            // Both null and empty select the main database. GetReader passes "", while the other
            // overloads pass null.
            if (string.IsNullOrEmpty(connectionString)) connectionString = ConnectionString;
            string file = Jet.JetEngine.DataSource(connectionString);
            // The existence check is made before the connection opens, so the script runs only for
            // a file that was absent at that point.
            bool create = !File.Exists(file) && File.Exists(SchemaFile);
            DbConnection conn = Jet.JetEngine.Open(connectionString);
            if (create)
            {
                // Only whole lines starting with -- (after trimming) are dropped. A -- after code
                // on the same line stays in the statement.
                string[] lines = File.ReadAllLines(SchemaFile, Encoding.UTF8).Where(line => !line.Trim().StartsWith("--")).ToArray();
                // The text is split at every ';' and blank pieces are skipped. Each piece runs
                // without parameters.
                foreach (string sql in string.Join("\n", lines).Split(';').Where(sql => sql.Trim().Length > 0))
                    Jet.JetEngine.Execute(conn, sql, null);
            }
            return conn;
        }

        public static DataTable GetTable(string sql, string tableName, params object[] values)
        {
            return GetTable(sql, tableName, 1, 0, values);
        }

        /// <summary>取第 pageIndex 页（从1开始），每页 pageSize 行；pageSize 为0时取全部</summary>
        public static DataTable GetTable(string sql, string tableName, int pageIndex, int pageSize, params object[] values)
        {
            using (DbConnection conn = Open(null))
            {
                // Rows skipped = (pageIndex - 1) * pageSize, with pageIndex below 1 treated as 1.
                // Page 3 at 20 rows skips 40 and takes 20. pageSize 0 skips nothing.
                return Jet.JetEngine.Fill(conn, sql, tableName, Math.Max(pageIndex - 1, 0) * pageSize, pageSize, values);
            }
        }

        /// <summary>读出的行留在内存中，连接随即关闭</summary>
        public static DbDataReader GetReader(string sql)
        {
            return GetReader(sql, "");
        }

        /// <summary>connectionString 为空时用 ConnectionString</summary>
        public static DbDataReader GetReader(string sql, string connectionString)
        {
            // The table is filled and its connection closed before the reader is made, so reading
            // needs no open connection.
            return GetTableOn(connectionString, sql).CreateDataReader();
        }

        /// <summary>返回受影响的行数</summary>
        public static int ExecuteCommand(string sql, params object[] values)
        {
            return ExecuteCommandOn(null, sql, values);
        }

        /// <summary>在另一个库上查询</summary>
        public static DataTable GetTableOn(string connectionString, string sql, params object[] values)
        {
            using (DbConnection conn = Open(connectionString))
            {
                // No table name and no paging: all rows are returned.
                return Jet.JetEngine.Fill(conn, sql, "", 0, 0, values);
            }
        }

        /// <summary>在另一个库上执行，返回受影响的行数</summary>
        public static int ExecuteCommandOn(string connectionString, string sql, params object[] values)
        {
            using (DbConnection conn = Open(connectionString))
            {
                return Jet.JetEngine.Execute(conn, sql, values);
            }
        }
    }
}
