/*
 * Reads and replaces the hospital details in the order fixed by Columns, so each array index means
 * the same field for GetHospital and SaveHospital.
 */
using System.Data;
using EvtatroDataAccess;

namespace ImpedanceBusiness
{
    /// <summary>
    /// 医院信息工作类（HOSPITAL表只存一条）
    /// </summary>
    public class HospitalBusiness
    {
        private const string Columns = "医院编号,医院名称,科室,地址,电话,邮编,联系人,备注";

        /// <summary>
        /// 按Columns的顺序取医院信息，没有时为空串
        /// </summary>
        public string[] GetHospital()
        {
            DataTable dt = OleHelper.GetTable("select " + Columns + " from HOSPITAL", "HOSPITAL");
            // The length comes from the query's columns, so the array has eight entries even when
            // the table is empty.
            string[] info = new string[dt.Columns.Count];
            for (int i = 0; i < info.Length; i++)
            {
                info[i] = dt.Rows.Count > 0 ? dt.Rows[0][i].ToString() : "";
            }
            return info;
        }

        /// <summary>
        /// 保存医院信息（按Columns的顺序），返回写入的行数
        /// </summary>
        public int SaveHospital(string[] info)
        {
            // Deleting first keeps the table at one row. info must supply the eight ? values in
            // Columns order.
            OleHelper.ExecuteCommand("delete from HOSPITAL");
            return OleHelper.ExecuteCommand("insert into HOSPITAL (" + Columns + ") values(?,?,?,?,?,?,?,?)", (object[])info);
        }
    }
}
