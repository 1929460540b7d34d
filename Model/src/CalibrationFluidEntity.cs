/*
 * Describes one calibration fluid group as settable text properties. The DisplayName labels are
 * what a view built on property descriptors, such as a bound grid, shows as headings.
 * FluidGroupCode has no label, so such a view shows its property name instead.
 */
namespace Model
{
    /// <summary>
    /// 校准液
    /// </summary>
    public class CalibrationFluidEntity
    {
        /// <summary>
        /// 校准液组号
        /// </summary>
        public string FluidGroupCode { get; set; }

        /// <summary>
        /// 校准液组描述
        /// </summary>
        [System.ComponentModel.DisplayName("名称")]
        public string FluidGroupName { get; set; }

        /// <summary>
        /// 校准液规格/规律
        /// </summary>
        [System.ComponentModel.DisplayName("校准液组规格")]
        public string FluidModes { get; set; }

        /// <summary>
        /// pH values are kept as text, so they must be parsed and range-checked wherever they are
        /// read.
        /// </summary>
        [System.ComponentModel.DisplayName("PH值1")]
        public string PH1 { get; set; }

        [System.ComponentModel.DisplayName("PH值2")]
        public string PH2 { get; set; }

        /// <summary>
        /// PDate is free text with no enforced format.
        /// </summary>
        [System.ComponentModel.DisplayName("日期")]
        public string PDate { get; set; }

        /// <summary>
        /// 校准液状态
        /// </summary>
        [System.ComponentModel.DisplayName("状态")]
        public string PType { get; set; }
    }
}
