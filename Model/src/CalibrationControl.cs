/*
 * Value type holding counters, start and current times and a working flag; assignment copies every
 * field.
 */
using System;

namespace Model
{
    /// <summary>
    /// 类别控件数据封装类
    /// </summary>
    public struct CalibrationControl
    {
        public int ivalue;
        public long lLastime;
        public DateTime dStartTime;
        public DateTime dCurrentTime;
        public bool IsWork;
    }
}
