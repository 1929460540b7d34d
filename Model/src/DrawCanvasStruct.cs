using System.Drawing;

namespace Model
{
    /// <summary>
    /// 结构数据
    /// </summary>
    public struct DrawCanvasStruct
    {
        /// <summary>
        /// Canvas margins and size in pixels; a struct, so changes to a copy are not seen by the
        /// caller.
        /// </summary>
        public int itop;
        public int ileft;
        public int iright;
        public int ibottom;
        public int iWidth;
        public int iHeight;
        public Rectangle rRect;

        /// <summary>
        /// 测试通道数量
        /// </summary>
        public int iChannnelNumber;

        /// <summary>
        /// 阻抗环数量
        /// </summary>
        public int zkNumber;

        //X轴系数
        public float fXZoom;

        //Y 轴系数
        public float fYZoom;

        //横值
        public int iTimePoint;

        //标准值1 标准液1的PH值
        public float fCalSolutionValue1;

        //输出电压1
        public float fOutputVoltageValue1;

        //输出电压-2
        public float fOutputVoltageValue12;

        //温度1
        public float fTemperatureValue1;

        //标准值2 标准液2的PH值
        public float fCalSolutionValue2;

        //输出电压2
        public float fOutputVoltageValue2;

        //输出电压-2
        public float fOutputVoltageValue22;

        //温度2
        public float fTemperatureValue2;

        /// <summary>
        /// 导管类型
        /// </summary>
        public string szCatheterType;
    }
}
