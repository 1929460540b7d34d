/*
 * Reads and writes study records, their analysis data and their diagnosis reports in an OLE DB
 * database by building SQL text and passing it to EvtatroDataAccess.OleHelper. Each text value
 * goes through SqlText, or CommonHelper.GetSqlString for two AddStudy fields, before it is placed
 * inside single quotes. Studies are keyed by 操作编号, and GetStudyID derives a new key as one more
 * than the largest existing one. Most methods catch every exception and return null or 0.
 * ExistsStudy, AddStudy and ExistsDiagnoseReport let exceptions reach the caller.
 */
namespace ImpedanceBusiness
{
    using System;
    using System.Data;
    using System.Data.OleDb;

    public class StudyBusiness
    {
        /// <summary>
        /// Doubles each single quote so the value can sit inside a quoted SQL literal, e.g. it's
        /// becomes it''s. Null stays null, and both string.Format and concatenation render null as
        /// empty text, giving ''.
        /// </summary>
        private static string SqlText(object value)
        {
            return value == null ? null : value.ToString().Replace("'", "''");
        }

        public DataTable GetStudyByPID(string ptID)
        {
            try
            {
                // Builds 治疗时间 by slicing 开始时间 as a 14-character digit string, e.g. 12345678901234
                // becomes 1234-56-78 90:12:34. The ORDER BY left-pads 操作编号 to 10 characters so
                // text keys sort by number: 9 becomes 0000000009 and 10 becomes 0000000010, so 10
                // comes first in descending order.
                string strSQL = string.Format("select Mid(开始时间, 1, 4)+'-'+Mid(开始时间, 5, 2)+'-'+Mid(开始时间, 7, 2)+' '+Mid(开始时间, 9, 2)+':'+Mid(开始时间, 11, 2)+':'+Mid(开始时间, 13, 2) AS 治疗时间,* from Study where 病人编号 = '{0}' order by right('000000000'+操作编号,10) desc", SqlText(ptID));
                return EvtatroDataAccess.OleHelper.GetTable(strSQL, "Study", 1, 10000);
            }
            catch (Exception ex)
            {
                // Callers get null rather than an exception on any failure, so they must check
                // before using the table.
                return null;
            }
        }

        public DataTable GetStudyByID(string ID)
        {
            try
            {
                string strSQL = string.Format("select * from Study where 操作编号 = '{0}' ", SqlText(ID));
                return EvtatroDataAccess.OleHelper.GetTable(strSQL, "Study", 1, 10000);
            }
            catch (Exception ex)
            {
                return null;
            }
        }


        public int UpdateAnalysisState(string ID)
        {
            try
            {
                // AddStudy inserts this flag as '否', and this turns it to '是'. An unknown 操作编号
                // simply matches no row.
                string strSQL = string.Format("update Study set 分析 = '是' where 操作编号 = '{0}'", SqlText(ID));
                return EvtatroDataAccess.OleHelper.ExecuteCommand(strSQL);
            }
            catch (Exception ex)
            {
                return 0;
            }
        }

        public int UpdatePrintState(string ID)
        {
            try
            {
                // Same pattern as UpdateAnalysisState, but for the 打印 flag.
                string strSQL = string.Format("update Study set 打印 = '是' where 操作编号 = '{0}'", SqlText(ID));
                return EvtatroDataAccess.OleHelper.ExecuteCommand(strSQL);
            }
            catch (Exception ex)
            {
                return 0;
            }
        }

        public int UpdatePatientID(string ID, string patientID, string fileName)
        {
            try
            {
                // The patient code and data path are rewritten together in one statement, so a
                // study moved to another patient gets its new path at the same time.
                string strSQL = string.Format("update Study set 病人编号 = '{0}', 数据路径 = '{1}' where 操作编号 = '{2}'", SqlText(patientID), SqlText(fileName), SqlText(ID));
               
                return EvtatroDataAccess.OleHelper.ExecuteCommand(strSQL);
            }
            catch (Exception ex)
            {
                return 0;
            }
        }

        public bool ExistsStudy(string code)
        {
            string strSQL = "select * from study where 病人编号='" + SqlText(code) + "'";
            System.Data.Common.DbDataReader dr = EvtatroDataAccess.OleHelper.GetReader(strSQL, "");
            // Any single matching row is enough, so the first Read decides the result.
            if (dr.Read()) { return true; }
            else { return false; }
        }

        public int GetStudyID()
        {
            try
            {
                int iID = 10000;
                // CInt makes max compare numbers, not text. As text, "9" would beat "10".
                string strSQL = "select max(CInt(操作编号)) as 操作编号 from study";
                DataTable dt = EvtatroDataAccess.OleHelper.GetTable(strSQL, "study", 1, 10000);
                // On an empty table max() gives one row holding DBNull, which keeps 10000.
                if (dt != null && dt.Rows.Count > 0 && dt.Rows[0]["操作编号"] != DBNull.Value)
                {
                    // For example, if the largest key is 10023, the result is 10024.
                    iID = Convert.ToInt32(dt.Rows[0]["操作编号"].ToString()) + 1;
                }
                return iID;
            }
            catch (Exception ex)
            {
                // A failure yields 0, not a key.
                return 0;
            }
        }

        public int AddStudy(Model.StudyEntity study)
        {
            // New studies start with both 分析 and 打印 set to '否'.
            string strSQL = "insert into Study (病人编号,操作编号,操作类型,数据路径,医生,操作者,日期,开始时间,分析,打印)"
                + "values('" + CommonHelper.GetSqlString(study.PatientCode) + "','" + CommonHelper.GetSqlString(study.OperateCode) + "',"
                + "'" + SqlText(study.OperateType) + "','" + SqlText(study.DataPath) + "','" + SqlText(study.DoctorName) + "','" + SqlText(study.OptionName) + "',"
                + "'" + SqlText(study.OperateDate) + "','" + SqlText(study.StartTime) + "','否','否')";
            return EvtatroDataAccess.OleHelper.ExecuteCommand(strSQL);
        }

        public DataTable GetAnalyseDataByID(string currentlyFileId)
        {
            try
            {
                string strSQL = string.Format("select * from AnalyseData where  操作编号='{0}'", SqlText(currentlyFileId));
                return EvtatroDataAccess.OleHelper.GetTable(strSQL, "AnalyseData", 1, 10000);
            }
            catch (Exception ex)
            {
                return null;
            }
        }

        public DataTable GetDiagnoseReportByID(string currentlyFileId)
        {
            try
            {
                string strSQL = string.Format("select * from DiagnoseReport where  操作编号='{0}'", SqlText(currentlyFileId));
                return EvtatroDataAccess.OleHelper.GetTable(strSQL, "DiagnoseReport", 1, 10000);
            }
            catch (Exception ex)
            {
                return null;
            }
        }

        /// <summary>
        /// 诊断 结论
        /// </summary>
        public int SetDiagnoseReportByID(string patientID, string patientName, string doctor, string description, string result, string doctorAdvice, string currentlyFileId)
        {
            try
            {
                int studyID = GetStudyID();
                string date = DateTime.Now.ToString("yyyy-MM-dd");
                // Works as an upsert keyed by 操作编号: it updates the existing report if one is
                // found, otherwise it inserts a new one.
                string sql = string.Format("select * from DiagnoseReport where 操作编号='{0}'", SqlText(currentlyFileId));
                System.Data.Common.DbDataReader dr = EvtatroDataAccess.OleHelper.GetReader(sql, "");
                if (dr.Read())
                {
                    // The update rewrites only the three diagnosis texts and the date. It keeps
                    // the patient and doctor names stored by the first insert.
                    sql = string.Format("update DiagnoseReport set 诊断结果='{0}', 诊断结论='{1}', 医生建议='{2}', 诊断日期='{3}' where  操作编号='{4}'"
                        , SqlText(description), SqlText(result), SqlText(doctorAdvice), date, SqlText(currentlyFileId));
                    return EvtatroDataAccess.OleHelper.ExecuteCommand(sql);
                   
                }
                
                // 诊断日期 is today's date as yyyy-MM-dd text.
                sql = string.Format("INSERT INTO DiagnoseReport(操作编号,病人编号,病人姓名,医生姓名,诊断结果,诊断结论,医生建议,诊断日期)VALUES('{0}','{1}','{2}','{3}','{4}','{5}','{6}','{7}')"
                    , SqlText(currentlyFileId), SqlText(patientID), SqlText(patientName), SqlText(doctor), SqlText(description), SqlText(result), SqlText(doctorAdvice), date);
               return EvtatroDataAccess.OleHelper.ExecuteCommand(sql);
            }
            catch (Exception ex)
            {
                return 0;
            }
        }

        public bool ExistsDiagnoseReport(string currentlyFileId)
        {
           string sql = string.Format("select * from DiagnoseReport where 操作编号='{0}'", SqlText(currentlyFileId));
           System.Data.Common.DbDataReader dr = EvtatroDataAccess.OleHelper.GetReader(sql, "");
            // A null reader counts as no report.
            if (dr != null && dr.Read()) { return true; }
            else { return false; }
        }

        public DataTable exportPatientStudy(DateTime date1value,DateTime date2value)
        {
            try
            {
                // Both 日期 and the bounds become yyyy-MM-dd text. That fixed-width, zero-padded
                // form sorts the same way as the dates, and BETWEEN includes both end days
                // whatever the time of day. Only studies with a matching PATIENT row are returned.
                string strSQL = "SELECT PATIENT.病人编号,病人名称,性别,年龄,身高,体重,出生年月,婚否,住址,联系方式,主要症状,住院号,备注,临床诊断,用药情况,操作编号,操作类型,数据路径,医生,操作者,日期 as 检查日期 FROM STUDY INNER JOIN PATIENT ON PATIENT.病人编号 = STUDY.病人编号 "
                        + "WHERE Format(日期,'yyyy-MM-dd') BETWEEN '" + date1value.ToString("yyyy-MM-dd") + "' and '" + date2value.ToString("yyyy-MM-dd") + "'";
                
                return EvtatroDataAccess.OleHelper.GetTable(strSQL, "Study", 1, 10000);
            }
            catch (Exception ex)
            {
                return null;
            }
        }
    }
}
