namespace Model
{
    /// <summary>
    /// 事件日志
    /// </summary>
    public class EventLogEntity
    {
        /// <summary>
        /// 选中
        /// </summary>
        [System.ComponentModel.DisplayName("选中")]
        public bool Checked { get; set; }

        /// <summary>
        /// 事件名称
        /// </summary>
        [System.ComponentModel.DisplayName("事件名称")]
        public string Event_str { get; set; }

        /// <summary>
        /// 事件代码
        /// </summary>
        [System.ComponentModel.DisplayName("事件代码")]
        public string Event_code { get; set; }

        /// <summary>
        /// 日期序号
        /// </summary>
        [System.ComponentModel.DisplayName("日期序号")]
        public string Day_index { get; set; }

        /// <summary>
        /// 事件序号
        /// </summary>
        [System.ComponentModel.DisplayName("事件序号")]
        public string Event_index { get; set; }

        /// <summary>
        /// 事件时间
        /// </summary>
        [System.ComponentModel.DisplayName("事件时间")]
        public string Event_date { get; set; }
    }
}
