/*
 * Links to an external records system whose directory holds MEDHIS.mdb, opened through OleHelper's
 * ...On methods. GetProject finds a selected project row, and both ExistsProjectSelected and
 * ProjectSelectedReportPath are built on it. InsertReport reads the directory from the registry
 * itself and adds a REPORT row. When the directory or the database file is missing, these return
 * false, null or 0 without opening anything.
 */
using System;
using System.Data;
using System.IO;
using EvtatroDataAccess;
using Microsoft.Win32;

namespace ImpedanceBusiness
{
    /// <summary>
    /// 医院信息系统（MEDHIS）：注册表 HKCU\SOFTWARE\MEDHIS\StartupPath 指向其目录，
    /// 目录中的 MEDHIS.mdb 有 PROJECT（已选中的检查项目及其报告目录）和 REPORT（上传的报告）两个表。
    /// 没有该目录时不接入。
    /// </summary>
    public class MedHisBusiness
    {
        private static string ConnString(string dir)
        {
            return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Path.Combine(dir, "MEDHIS.mdb");
        }

        private static DataRow GetProject(string dir, string code, string name)
        {
            // The file is checked first because OleHelper.Open runs its schema script when a
            // database file is absent.
            if (string.IsNullOrEmpty(dir) || !File.Exists(Path.Combine(dir, "MEDHIS.mdb"))) return null;
            // Only rows marked 选中 = '是' count. If several match, the first one returned is used.
            DataTable dt = OleHelper.GetTableOn(ConnString(dir), "select * from PROJECT where 项目编号 = ? and 项目名称 = ? and 选中 = '是'", code, name);
            return dt.Rows.Count > 0 ? dt.Rows[0] : null;
        }

        /// <summary>
        /// 项目是否在医院信息系统中选中
        /// </summary>
        public bool ExistsProjectSelected(string dir, string code, string name)
        {
            return GetProject(dir, code, name) != null;
        }

        /// <summary>
        /// 项目的报告目录，未选中时为 null
        /// </summary>
        public string ProjectSelectedReportPath(string dir, string code, string name)
        {
            DataRow project = GetProject(dir, code, name);
            if (project == null) return null;
            // 报告路径 is combined with dir, so a relative path lands under that directory.
            // CreateDirectory does nothing when the folder already exists.
            string path = Path.Combine(dir, project["报告路径"].ToString());
            Directory.CreateDirectory(path);
            return path;
        }

        /// <summary>
        /// 登记导出的报告
        /// </summary>
        public int InsertReport(string studyId, string reportName, string pdfPath, string date, string applyId, string description, string result)
        {
            string dir = null;
            // Unlike the other methods, this one gets its directory from the registry rather than
            // a parameter. A missing key or a non-string value leaves dir null.
            using (RegistryKey key = Registry.CurrentUser.OpenSubKey(@"SOFTWARE\MEDHIS"))
            {
                if (key != null) dir = key.GetValue("StartupPath") as string;
            }
            if (string.IsNullOrEmpty(dir) || !File.Exists(Path.Combine(dir, "MEDHIS.mdb"))) return 0;
            // Values are bound in column order, from studyId for 操作编号 to result for 报告结论. date is
            // stored as the given string.
            return OleHelper.ExecuteCommandOn(ConnString(dir), "insert into REPORT (操作编号,报告名称,报告路径,报告日期,申请单号,报告描述,报告结论) values(?,?,?,?,?,?,?)",
                studyId, reportName, pdfPath, date, applyId, description, result);
        }
    }
}
