/*
 * Stores and fetches a description and conclusion text per study in the studyDes table, keyed by
 * 操作编号, with single quotes doubled by SqlText.
 */
namespace ImpedanceBusiness
{
    using System;
    using System.Data;
    using System.Data.OleDb;

    public class StudyDesBusiness
    {
        private static string SqlText(object value)
        {
            return value == null ? null : value.ToString().Replace("'", "''");
        }

        /// <summary>
        /// Despite its parameter name, this matches 操作编号, and it returns null on any failure.
        /// </summary>
        public DataTable GetStudyByID(string ptID)
        {
            try
            {
                string strSQL = string.Format("select * from studyDes where 操作编号 = '{0}' ", SqlText(ptID));
                return EvtatroDataAccess.OleHelper.GetTable(strSQL, "studyDes", 1, 10000);
            }
            catch (Exception ex)
            {
                return null;
            }
        }

        /// <summary>
        /// Always inserts. Exceptions are not caught here.
        /// </summary>
        public int AddStudy(string studyId,string des,string results)
        {
            string strSQL = "insert into studyDes (操作编号,报告描述,结论)"
                + "values('" + SqlText(studyId) + "','" + SqlText(des) + "','" + SqlText(results) + "')";
            return EvtatroDataAccess.OleHelper.ExecuteCommand(strSQL);
        }
    }
}
