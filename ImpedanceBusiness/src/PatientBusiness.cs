/*
 * Queries and edits the PATIENT table through OleHelper with ? parameters. Columns and the Values
 * helper list the same seventeen fields in the same order. AddPatient appends 登记日期 after them, and
 * UpdatePatient moves 病人编号 from the front to the where clause. GetPatientByKey builds one where
 * clause and one value list and uses them for both the count and the paged select.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using EvtatroDataAccess;
using Model;

namespace ImpedanceBusiness
{
    /// <summary>
    /// 病人工作类
    /// </summary>
    public class PatientBusiness
    {
        private const string Columns = "病人编号,病人名称,性别,年龄,身高,体重,出生年月,婚否,住址,联系方式,主要症状,住院号,备注,临床诊断,用药情况,ID,婴幼儿";

        /// <summary>
        /// 按编号、姓名、住院号（包含）和登记日期范围（yyyy-MM-dd，含两端）分页查询，页数从1开始
        /// </summary>
        public Page GetPatientByKey(string code, string name, string hospitalNo, string dateFrom, string dateTo, int pageIndex, int pageSize)
        {
            // "1=1" lets every filter start with " and"; with no filters, all rows match.
            string where = " where 1=1";
            List<object> values = new List<object>();
            // The filters are substring matches, so code "12" matches both 0120 and A12.
            if (!string.IsNullOrEmpty(code)) { where += " and 病人编号 like ?"; values.Add("%" + code + "%"); }
            if (!string.IsNullOrEmpty(name)) { where += " and 病人名称 like ?"; values.Add("%" + name + "%"); }
            if (!string.IsNullOrEmpty(hospitalNo)) { where += " and 住院号 like ?"; values.Add("%" + hospitalNo + "%"); }
            // Dates are compared as yyyy-MM-dd text, so each end includes its whole day. dateFrom
            // and dateTo must be in that form to compare correctly.
            if (!string.IsNullOrEmpty(dateFrom)) { where += " and Format(登记日期,'yyyy-MM-dd') >= ?"; values.Add(dateFrom); }
            if (!string.IsNullOrEmpty(dateTo)) { where += " and Format(登记日期,'yyyy-MM-dd') <= ?"; values.Add(dateTo); }

            Page page = new Page { pageIndex = pageIndex, pageSize = pageSize };
            DataTable count = OleHelper.GetTable("select count(*) from PATIENT" + where, "PATIENT", values.ToArray());
            page.recordCount = Convert.ToInt32(count.Rows[0][0]);
            // Rounds up: 41 records at 20 per page gives 3 pages. pageSize must be above 0 here,
            // since it is a divisor.
            page.pageCount = (page.recordCount + pageSize - 1) / pageSize;
            // Uses the same values as the count, so both queries see the same filter. Newest
            // registrations come first, with ties ordered by 病人编号.
            page.data = OleHelper.GetTable("select * from PATIENT" + where + " order by 登记日期 desc, 病人编号", "PATIENT", pageIndex, pageSize, values.ToArray());
            return page;
        }

        public DataTable GetPatientByID(string code)
        {
            return OleHelper.GetTable("select * from PATIENT where 病人编号 = ?", "PATIENT", code);
        }

        public bool ExistsPatient(string code)
        {
            return GetPatientByID(code).Rows.Count > 0;
        }

        /// <summary>
        /// 添加病人，登记日期为当前时间
        /// </summary>
        public int AddPatient(PatientEntity patient)
        {
            string sql = "insert into PATIENT (" + Columns + ",登记日期) values(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)";
            List<object> values = Values(patient);
            // The registration time is added as text after the 17 entity values, matching 登记日期
            // after Columns.
            values.Add(DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"));
            return OleHelper.ExecuteCommand(sql, values.ToArray());
        }

        /// <summary>
        /// 修改病人信息（按病人编号）
        /// </summary>
        public int UpdatePatient(PatientEntity patient)
        {
            // Removing "病人编号," and turning each comma into "=?," gives "病人名称=?,性别=?,...,婴幼儿=?",
            // which is 16 set clauses.
            string sql = "update PATIENT set " + Columns.Substring("病人编号,".Length).Replace(",", "=?,") + "=? where 病人编号=?";
            List<object> values = Values(patient);
            // Dropping Code from the front lines the 16 values up with the set clauses. Code is
            // then added last for the where clause.
            values.RemoveAt(0);
            values.Add(patient.Code);
            return OleHelper.ExecuteCommand(sql, values.ToArray());
        }

        public int DeletePatient(string code)
        {
            return OleHelper.ExecuteCommand("delete from PATIENT where 病人编号 = ?", code);
        }

        /// <summary>
        /// 病人表的字段（报告字段设置用）
        /// </summary>
        public DbDataReader GetPatientReader()
        {
            // "1=0" returns no rows but keeps the column schema for the reader.
            return OleHelper.GetTable("select * from PATIENT where 1=0", "PATIENT").CreateDataReader();
        }

        private static List<object> Values(PatientEntity p)
        {
            return new List<object> { p.Code, p.Name, p.Gender, p.Age, p.High, p.Weight, p.BirthYear, p.Mariage, p.Address, p.Phone,
                p.MainStatue, p.HospitalNo, p.Remark, p.Diagnosis, p.Medication, p.ID, p.Children };
        }
    }
}
