/*
 * Computes descriptive statistics for a float sample copied into a fixed internal buffer, and
 * finds a robust average by repeatedly discarding points farther than one standard deviation from
 * the mean. SetVarianceData copies up to 10000 values and immediately calls DoAerageCal, which
 * fills the mean, average deviation, variance, skewness and kurtosis fields that the getters
 * return. FindAverageY drives this pair in a loop, so it overwrites those fields as a side effect.
 */
using System;

namespace Impedance
{
    public class Statistics
    {
        private float fAveage;   //平均值
        private float fAdevi;    //平均偏差
        private float fSdevi;    //标准偏差
        private float fSkew;     //偏度
        private float fKurt;     //自度
        private float fVariance;   //样本方差
        private float fMaxi;
        private float fMini;
        private float[] fdata;
        private int nTotal;

        public Statistics()
        {
            fAveage = 0;
            fAdevi = 0;
            fSdevi = 0;
            fSkew = 0;
            fKurt = 0;
            fVariance = 0;
            fMaxi = 0;
            fMini = 0;
            // One slot more than the 10000 values SetVarianceData will ever copy.
            fdata = new float[10001];
        }

        public void DoAerageCal()//Calculate information of sample data.
        {
            int j;
            float s, p;
            // With zero or one sample nothing is recomputed, so the getters keep returning the
            // results of the previous call.
            if (nTotal <= 1) return;
            s = 0;
            for (j = 0; j <= nTotal - 1; j++)
                s += fdata[j];
            fAveage = s / nTotal;

            fAdevi = 0;
            fVariance = 0;
            fSkew = 0;
            fKurt = 0;

            p = 0;
            for (j = 0; j <= nTotal - 1; j++)
            {
                s = fdata[j] - fAveage;
                fAdevi += Math.Abs(s);
                p += s;
                fVariance += s * s;
                fSkew += s * s * s;
                fKurt += s * s * s * s;
            }
            fAdevi /= nTotal;
            // Sample variance with an n-1 divisor; subtracting p*p/n corrects for float rounding
            // in the mean, since p would be exactly 0 in exact arithmetic. Example {1,2,3}: mean
            // 2, deviations -1,0,1, variance (2-0)/2 = 1, average deviation 2/3, skewness 0,
            // kurtosis 2/(3*1*1)-3 ≈ -2.33.
            fVariance = (float)((fVariance - p * p / nTotal) / (nTotal - 1));
            fSdevi = (float)Math.Sqrt(fVariance);
            if (fVariance > 0)
            {
                fSkew /= (nTotal * fVariance * fSdevi);
                // Excess kurtosis: 3 is subtracted so that a normal distribution scores about 0.
                fKurt = (float)(fKurt / (nTotal * fVariance * fVariance) - 3.0);
            }
            else
            {
                fSkew = 0;
                fKurt = 0;
            }
        }

        public void SetVarianceData(float[] data, int n) //Set Sample Data
        {
            nTotal = n;
            if (nTotal > 10000) nTotal = 10000;
            int j;
            for (j = 0; j <= nTotal - 1; j++)
                fdata[j] = data[j];
            DoAerageCal();
        }

        public float GetfAverage()
        {
            return fAveage;
        }

        public float GetAverageDeviation()
        {
            return fAdevi;
        }

        public float GetStandardDeviation()
        {
            return fSdevi;
        }

        public float GetSkewness()
        {
            return fSkew;
        }

        public float GetKurtosis()
        {
            return fKurt;
        }

        public float FindMaxY(float[] data, int iStart, int iEnd)
        {
            int j;
            float max;
            int n;
            n = iEnd - iStart;
            if (n > 10000)
            {
                n = 10000;
                iEnd = iStart + n;
            }
            // Starting from 0 means the result is never negative; a range holding only negative
            // values returns 0.
            max = 0;

            for (j = iStart; j <= iEnd - 1; j++)
                max = Math.Max(max, data[j]);

            return max;
        }

        //Calculate average of the input dataseries.
        public float FindAverageY(float[] data, int iStart, int iEnd, bool bPureAverage)
        {
            float[] m_TestSample = new float[(100000 + 1)];
            float s;
            int j;
            int n;
            n = iEnd - iStart;
            if (n > 100000)
            {
                n = 100000;
                iEnd = iStart + n;
            }


            if (bPureAverage)
            {
                m_TestSample = null;
                s = 0;
                for (j = iStart; j <= iEnd - 1; j++)
                    s += data[j];
                // An empty range (iEnd equal to iStart) gives 0/0.0, which is NaN.
                s = (float)(s / (1.0 * n));
                return s;
            }

            //过滤样本
            for (j = iStart; j <= iEnd - 1; j++)
            {
                if (j - iStart < n)
                    m_TestSample[j - iStart] = data[j];
            }
            // Values past the first 10000 are dropped by SetVarianceData, even though up to 100000
            // are copied here.
            SetVarianceData(m_TestSample, n);
            float average = GetfAverage();//样本平均数
            float deviation = GetAverageDeviation();//样本平均偏差
            float standardDeviation = GetStandardDeviation();
            float kurtosis = GetKurtosis();
            float skewness = GetSkewness();

            int iLoopTimes = 0;
            while (true)
            {
                float delta = standardDeviation;
                n = 0;
                for (j = iStart; j <= iEnd - 1; j++)
                {
                    // Strict less-than: a point exactly one standard deviation from the mean is
                    // discarded.
                    if (Math.Abs(data[j] - average) < delta)
                    {
                        m_TestSample[n] = data[j];
                        n += 1;
                    }
                }
                if (n > 0)
                {
                    SetVarianceData(m_TestSample, n);
                    average = GetfAverage();
                    standardDeviation = GetStandardDeviation();
                }
                iLoopTimes += 1;
                // Stops once 10 or fewer points survive, the spread falls to 1.0 or less, or after
                // five passes; if no point survives, the previous average is returned unchanged.
                if (n <= 10 | standardDeviation <= 1.0 | iLoopTimes >= 5)
                {
                    break;
                }
            }
            m_TestSample = null;
            return average;
        }

        public float[] GetCol(float[][] matrix, int col)
        {
            //get length of col z
            long numRows = matrix.GetLength(0);

            //create array
            float[] result = new float[numRows];
            for (int i = 0; i < numRows; i++) result[i] = matrix[i][col];

            //return array
            return result;
        }

    }
}
