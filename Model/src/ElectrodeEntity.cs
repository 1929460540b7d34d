/*
 * Describes one electrode as a flat set of string properties: identity and model, pH and impedance
 * counts, fixed slots for distances and pairing codes, and a date and status. Every value, counts
 * included, is text, so whoever fills or reads an instance does the parsing and range checks.
 * DisplayName attributes supply the headings a bound grid or property view shows. ElectrodeCode
 * has none and would appear under its own name.
 */
namespace Model
{
    /// <summary>
    /// 电极
    /// </summary>
    public class ElectrodeEntity
    {
        /// <summary>
        /// 电极编号
        /// </summary>
        public string ElectrodeCode { get; set; }

        /// <summary>
        /// 电极名称
        /// </summary>
        [System.ComponentModel.DisplayName("电极名称")]
        public string ElectrodeName { get; set; }

        /// <summary>
        /// 规格型号
        /// </summary>
        [System.ComponentModel.DisplayName("规格型号")]
        public string PModels { get; set; }

        /// <summary>
        /// 电极类型
        /// </summary>
        [System.ComponentModel.DisplayName("电极类型")]
        public string ElectrodeType { get; set; }

        /// <summary>
        /// pH电极类型
        /// </summary>
        [System.ComponentModel.DisplayName("pH电极类型")]
        public string PHEletrodeType { get; set; }

        /// <summary>
        /// pH数量
        /// </summary>
        [System.ComponentModel.DisplayName("pH数量")]
        public string PHNum { get; set; }

        /// <summary>
        /// P距离1
        /// </summary>
        [System.ComponentModel.DisplayName("P距离1")]
        public string PDistance1 { get; set; }

        /// <summary>
        /// P距离2
        /// </summary>
        [System.ComponentModel.DisplayName("P距离2")]
        public string PDistance2 { get; set; }

        /// <summary>
        /// 阻抗通道数量
        /// </summary>
        [System.ComponentModel.DisplayName("阻抗通道数量")]
        public string ImpChannelNum { get; set; }

        /// <summary>
        /// 阻抗金属环数量
        /// </summary>
        [System.ComponentModel.DisplayName("阻抗金属环数量")]
        public string ImpNum { get; set; }

        /// <summary>
        /// The Z distances are twelve separate properties rather than a collection, so code that
        /// walks them must name each one or use reflection. Nothing here ties how many of them are
        /// filled to ImpNum or ImpChannelNum.
        /// </summary>
        [System.ComponentModel.DisplayName("Z距离1")]
        public string ZDistance1 { get; set; }

        [System.ComponentModel.DisplayName("Z距离2")]
        public string ZDistance2 { get; set; }

        [System.ComponentModel.DisplayName("Z距离3")]
        public string ZDistance3 { get; set; }

        [System.ComponentModel.DisplayName("Z距离4")]
        public string ZDistance4 { get; set; }

        /// <summary>
        /// A slot that is never set stays null, which a bound grid shows as an empty cell.
        /// </summary>
        [System.ComponentModel.DisplayName("Z距离5")]
        public string ZDistance5 { get; set; }

        [System.ComponentModel.DisplayName("Z距离6")]
        public string ZDistance6 { get; set; }

        [System.ComponentModel.DisplayName("Z距离7")]
        public string ZDistance7 { get; set; }

        /// <summary>
        /// Each slot is independent, so filling ZDistance8 does not require the earlier slots to be
        /// set.
        /// </summary>
        [System.ComponentModel.DisplayName("Z距离8")]
        public string ZDistance8 { get; set; }

        [System.ComponentModel.DisplayName("Z距离9")]
        public string ZDistance9 { get; set; }

        [System.ComponentModel.DisplayName("Z距离10")]
        public string ZDistance10 { get; set; }

        [System.ComponentModel.DisplayName("Z距离11")]
        public string ZDistance11 { get; set; }

        /// <summary>
        /// ZDistance12 is the last slot, so a thirteenth distance has no property to go in.
        /// </summary>
        [System.ComponentModel.DisplayName("Z距离12")]
        public string ZDistance12 { get; set; }

        /// <summary>
        /// 配对码1
        /// </summary>
        [System.ComponentModel.DisplayName("配对码1")]
        public string Pair1 { get; set; }

        /// <summary>
        /// 配对码2
        /// </summary>
        [System.ComponentModel.DisplayName("配对码2")]
        public string Pair2 { get; set; }

        /// <summary>
        /// 配对码3
        /// </summary>
        [System.ComponentModel.DisplayName("配对码3")]
        public string Pair3 { get; set; }

        /// <summary>
        /// 配对码4
        /// </summary>
        [System.ComponentModel.DisplayName("配对码4")]
        public string Pair4 { get; set; }

        /// <summary>
        /// 配对码5
        /// </summary>
        [System.ComponentModel.DisplayName("配对码5")]
        public string Pair5 { get; set; }

        /// <summary>
        /// 配对码6
        /// </summary>
        [System.ComponentModel.DisplayName("配对码6")]
        public string Pair6 { get; set; }

        /// <summary>
        /// PDate is plain text, so sorting or comparing electrodes by date needs the reader to
        /// parse it first.
        /// </summary>
        [System.ComponentModel.DisplayName("日期")]
        public string PDate { get; set; }

        /// <summary>
        /// 电极状态
        /// </summary>
        [System.ComponentModel.DisplayName("状态")]
        public string PType { get; set; }
    }
}
