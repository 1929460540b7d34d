namespace Model
{
    /// <summary>
    /// Patient record. Age is the only numeric field, so it defaults to zero when unset, while
    /// height, weight and birth date stay as free text.
    /// </summary>
    public class PatientEntity
    {
        /// <summary>
        /// Lowercase id is a separate property from the uppercase ID shown as the patient ID; both
        /// exist and can hold different values.
        /// </summary>
        public string id { get; set; }

        /// <summary>
        /// 病人编号
        /// </summary>
        [System.ComponentModel.DisplayName("病人编号")]
        public string Code { get; set; }

        /// <summary>
        /// 病人名称
        /// </summary>
        [System.ComponentModel.DisplayName("病人名称")]
        public string Name { get; set; }

        /// <summary>
        /// 性别 
        /// </summary>
        [System.ComponentModel.DisplayName("性别")]
        public string Gender { get; set; }

        /// <summary>
        /// 年龄 
        /// </summary>
        [System.ComponentModel.DisplayName("年龄")]
        public int Age { get; set; }

        /// <summary>
        /// 身高  
        /// </summary>
        [System.ComponentModel.DisplayName("身高")]
        public string High { get; set; }

        /// <summary>
        /// 体重
        /// </summary>
        [System.ComponentModel.DisplayName("体重")]
        public string Weight { get; set; }

        /// <summary>
        /// 出生年月 
        /// </summary>
        [System.ComponentModel.DisplayName("出生年月")]
        public string BirthYear { get; set; }

        /// <summary>
        /// 婚否  
        /// </summary>
        [System.ComponentModel.DisplayName("婚否")]
        public string Mariage { get; set; }

        /// <summary>
        /// 地址  
        /// </summary>
        [System.ComponentModel.DisplayName("地址")]
        public string Address { get; set; }

        /// <summary>
        /// 联系电话 
        /// </summary>
        [System.ComponentModel.DisplayName("联系方式")]
        public string Phone { get; set; }

        /// <summary>
        /// 主要症状
        /// </summary>
        [System.ComponentModel.DisplayName("主要症状")]
        public string MainStatue { get; set; }

        /// <summary>
        /// 住院号  
        /// </summary>
        [System.ComponentModel.DisplayName("住院号")]
        public string HospitalNo { get; set; }

        /// <summary>
        /// 备注  
        /// </summary>
        [System.ComponentModel.DisplayName("备注")]
        public string Remark { get; set; }

        /// <summary>
        /// 临床诊断
        /// </summary>
        [System.ComponentModel.DisplayName("临床诊断")]
        public string Diagnosis { get; set; }

        /// <summary>
        /// 用药情况   
        /// </summary>
        [System.ComponentModel.DisplayName("用药情况")]
        public string Medication { get; set; }

        /// <summary>
        /// ID
        /// </summary>
        [System.ComponentModel.DisplayName("患者ID")]
        public string ID { get; set; }

        /// <summary>
        /// 婴幼儿
        /// </summary>
        [System.ComponentModel.DisplayName("婴幼儿")]
        public bool Children { get; set; }
    }
}
