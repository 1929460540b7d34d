/*
 * Reads and edits DOCTOR rows, where 职务 separates doctors from operators. Add and update share one
 * Values array ordered name, position, contact, address, employer, remark, code. The insert lists
 * its columns in that order and the update ends with 医生编号 in the where clause, so both take the
 * same seven values.
 */
using System;
using System.Data;
using System.Data.Common;
using EvtatroDataAccess;
using Model;

namespace ImpedanceBusiness
{
    /// <summary>
    /// 医生、操作者工作类（职务为 医师 或 操作者）
    /// </summary>
    public class PersonBusiness
    {
        public DbDataReader GetPerson(string role)
        {
            // Sorted by 医生编号. The reader reads an already filled table, so no connection stays
            // open.
            return OleHelper.GetTable("select * from DOCTOR where 职务 = ? order by 医生编号", "DOCTOR", role).CreateDataReader();
        }

        /// <summary>
        /// 按姓名和职务取医生编号，没有时为空
        /// </summary>
        public string GetPersonID(string name, string role)
        {
            DataTable dt = OleHelper.GetTable("select 医生编号 from DOCTOR where 医生姓名 = ? and 职务 = ?", "DOCTOR", name, role);
            // If several persons share a name and role, the first row returned is used. No match
            // gives "".
            return dt.Rows.Count > 0 ? dt.Rows[0][0].ToString() : "";
        }

        public DataTable GetAllPerson()
        {
            return OleHelper.GetTable("select * from DOCTOR order by 医生编号", "DOCTOR");
        }

        public bool ExistsPerson(string code)
        {
            return OleHelper.GetTable("select 医生编号 from DOCTOR where 医生编号 = ?", "DOCTOR", code).Rows.Count > 0;
        }

        public int AddPerson(PersonEntity person)
        {
            return OleHelper.ExecuteCommand("insert into DOCTOR (医生姓名,职务,联系方式,住址,工作单位,备注,医生编号) values(?,?,?,?,?,?,?)", Values(person));
        }

        public int UpdatePerson(PersonEntity person)
        {
            return OleHelper.ExecuteCommand("update DOCTOR set 医生姓名=?,职务=?,联系方式=?,住址=?,工作单位=?,备注=? where 医生编号=?", Values(person));
        }

        public int DeletePerson(string code)
        {
            return OleHelper.ExecuteCommand("delete from DOCTOR where 医生编号 = ?", code);
        }

        private static object[] Values(PersonEntity p)
        {
            return new object[] { p.Name, p.Position, p.Contact, p.Address, p.Employer, p.Remark, p.Code };
        }
    }
}
