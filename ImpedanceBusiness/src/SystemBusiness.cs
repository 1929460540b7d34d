/*
 * Static helpers that inspect and change the database schema through OleHelper. ExistsTable counts
 * matching names in the Access MSysObjects catalog, GetTableFieldType reads a column's provider
 * type name from a one-row query, and SetTableFieldType issues ALTER COLUMN. EscapeSql doubles
 * single quotes so that values can sit inside quoted SQL literals, and UserBusiness uses it too.
 * The type helpers swallow every exception and report "" or 0 instead.
 */
using System;
using System.Data;
using System.Data.OleDb;
using EvtatroDataAccess;
namespace ImpedanceBusiness
{
    public static class SystemBusiness
    {
        public static bool ExistsTable(string tableName)
        {
            string strSql = "SELECT Count(*) AS RTab FROM MSysObjects WHERE (MSysObjects.Name = '" + EscapeSql(tableName) + "')";
            System.Data.Common.DbDataReader odr = OleHelper.GetReader(strSql);
            // True only when a reader came back, it has a row, and the count in its first column
            // is above zero.
            if (odr != null && odr.Read() && Convert.ToInt32(odr[0]) > 0)
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// 转义SQL字符串中的单引号
        /// </summary>
        internal static string EscapeSql(string value)
        {
            // Null becomes an empty string, and "O'Brien" becomes "O''Brien", which reads back as
            // O'Brien inside '...'.
            return value == null ? "" : value.Replace("'", "''");
        }

        /// <summary>
        /// 获取表格中字段的列类型
        /// </summary>
        public static string GetTableFieldType(string TableName, string FieldName)
        {
            try
            {
                // FieldCount and GetName need no Read call, so column names are found even when
                // the table has no rows.
                string strSql = "SELECT TOP 1 * FROM [" + TableName + "]";
                System.Data.Common.DbDataReader reader = OleHelper.GetReader(strSql);
                for (int c = 0; c < reader.FieldCount; c++)
                {

                    // Ordinal C# comparison, so the case of FieldName must match exactly.
                    if (reader.GetName(c) == FieldName)
                    {
                        string res = reader.GetDataTypeName(c);//取字段类型
                        reader.Close();
                        return res;

                    }
                }


            }
            catch (Exception)
            {
            }
            // Reached when no column matches or when any exception was caught.
            return "";
        }

        public static int SetTableFieldType(string TableName, string FieldName, string FieldType)
        {
            try
            {
                // FieldType is inserted verbatim, so it must be a complete type clause such as
                // TEXT(100).
                string strSql = string.Format("ALTER TABLE [{0}] alter column [{1}] {2}", TableName, FieldName, FieldType);
                int res = OleHelper.ExecuteCommand(strSql);
                return res;
            }
            catch (Exception)
            {
            }
            return 0;
        }
    }
}
