/*
 * Holds one study record that links a patient code, an operation, a data path and the people
 * involved. Every value, including the date, start time and the analysis and print entries, is
 * text. DisplayName attributes give the headings a property-descriptor based view shows.
 */
namespace Model
{
    /// <summary>
    /// PatientCode carries the same display label as PatientEntity.Code, but nothing here checks
    /// that it matches an existing patient.
    /// </summary>
    public class StudyEntity
    {
        /// <summary>
        /// id has no DisplayName, so a bound view shows it under its own property name.
        /// </summary>
        public string id { get; set; }

        /// <summary>
        /// 病人编号
        /// </summary>
        [System.ComponentModel.DisplayName("病人编号")]
        public string PatientCode { get; set; }

        /// <summary>
        /// 操作编号
        /// </summary>
        [System.ComponentModel.DisplayName("操作编号")]
        public string OperateCode { get; set; }

        /// <summary>
        /// 操作类型
        /// </summary>
        [System.ComponentModel.DisplayName("操作类型")]
        public string OperateType { get; set; }

        /// <summary>
        /// 数据路径
        /// </summary>
        [System.ComponentModel.DisplayName("数据路径")]
        public string DataPath { get; set; }

        /// <summary>
        /// 医生
        /// </summary>    
        [System.ComponentModel.DisplayName("医生")]
        public string DoctorName { get; set; }

        /// <summary>
        /// 操作者
        /// </summary>
        [System.ComponentModel.DisplayName("操作者")]
        public string OptionName { get; set; }

        /// <summary>
        /// 操作日期
        /// </summary>
        [System.ComponentModel.DisplayName("日期")]
        public string OperateDate { get; set; }

        /// <summary>
        /// 开始时间
        /// </summary>
        [System.ComponentModel.DisplayName("开始时间")]
        public string StartTime { get; set; }

        /// <summary>
        /// 分析
        /// </summary>
        [System.ComponentModel.DisplayName("分析")]
        public string Analysis { get; set; }

        /// <summary>
        /// 打印
        /// </summary>
        [System.ComponentModel.DisplayName("打印")]
        public string Print { get; set; }
    }
}
