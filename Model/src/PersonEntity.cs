/*
 * Holds one doctor's record as plain settable text properties. DisplayName attributes give the
 * labels that a view built on property descriptors, such as a bound grid, shows in place of
 * property names.
 */
namespace Model
{
    /// <summary>
    /// No field is required or validated here, so any property may be left null.
    /// </summary>
    public class PersonEntity
    {
        /// <summary>
        /// id has no DisplayName, so a bound view labels it by its property name. It is separate
        /// from Code, and nothing here keeps the two in step.
        /// </summary>
        public string id { get; set; }

        /// <summary>
        /// 医生编号
        /// </summary>
        [System.ComponentModel.DisplayName("医生编号")]
        public string Code { get; set; }

        /// <summary>
        /// 姓名 
        /// </summary>
        [System.ComponentModel.DisplayName("医生姓名")]
        public string Name { get; set; }

        /// <summary>
        /// 职务  
        /// </summary>
        [System.ComponentModel.DisplayName("职务")]
        public string Position { get; set; }

        /// <summary>
        /// 联系电话 
        /// </summary>
        [System.ComponentModel.DisplayName("联系方式")]
        public string Contact { get; set; }

        /// <summary>
        /// 住址  
        /// </summary>
        [System.ComponentModel.DisplayName("住址")]
        public string Address { get; set; }

        /// <summary>
        /// 工作单位  
        /// </summary>
        [System.ComponentModel.DisplayName("工作单位")]
        public string Employer { get; set; }

        /// <summary>
        /// 备注  
        /// </summary>
        [System.ComponentModel.DisplayName("备注")]
        public string Remark { get; set; }
    }
}
