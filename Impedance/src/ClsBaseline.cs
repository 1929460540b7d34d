using System;

namespace Impedance
{
    /// <summary>
    /// 阻抗基线统计：基线分析周期与前后基线均值的差异百分比
    /// </summary>
    public class ClsBaseline
    {
        /// <summary>基线统计分析周期（秒）</summary>
        public static int analysiscycle = ModulePublic.BASELINECYCLETIME;

        /// <summary>
        /// 前后两段基线均值的差异百分比：|front - back| / front × 100
        /// </summary>
        /// <param name="back">反流之后基线均值</param>
        /// <param name="front">反流之前基线均值</param>
        public static float CalculateDifferencePercentage(float back, float front)
        {
            if (front == 0) return 0;
            return Math.Abs(front - back) / Math.Abs(front) * 100;
        }
    }
}
