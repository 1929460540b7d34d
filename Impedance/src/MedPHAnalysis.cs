/*
 * Analyses an oesophageal pH and multichannel impedance recording and turns it into report values
 * and text. ImportPH_Data splits the raw pH buffer into channels. CalPHAcidity and CalPHAcidity2
 * use position and meal event markers with reflux start/end indexes to compute acid exposure,
 * episode counts, minimum pH and the DeMeester score. ReluxImpedance collects reflux candidates
 * per impedance channel, CalReflux merges them from the bottom channel upwards into
 * sumImpedanceReflux and m_ImpedanceRefluxResult, and StatisticalEvent, CalImpedancePSPW and
 * CalNMBI read those merged results. Nearly every result is written to static ModulePublic fields
 * rather than returned, so the order of calls matters, and GetDiagnoseReport has to run last
 * because it only reads what the other steps stored.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
namespace Impedance
{
    /// <summary>
    /// Besides the imported pH arrays and the voltage window, an instance holds very little. Its
    /// analysis results go to static ModulePublic fields, so any two instances overwrite the same
    /// outputs.
    /// </summary>
    public class MedPHAnalysis
    {
        /// <summary>
        /// clsData is used only for its hh:mm formatting and clock-text helpers, which turn second
        /// counts and sample indexes into report strings.
        /// </summary>
        public ClsData clsData = new ClsData();
        /// <summary>
        /// Filled by ImportPH_Data from the even positions of the interleaved input. It holds
        /// PHDataLength / 2 values.
        /// </summary>
        public float[]  p_PHData1;
        /// <summary>
        /// Filled from the odd positions of the interleaved input, so it has the same length as
        /// p_PHData1.
        /// </summary>
        public float[]  p_PHData2;
        /// <summary>
        /// Holds the first PHDataLength / 2 entries of the event array passed to ImportPH_Data, one
        /// per sample pair.
        /// </summary>
        public string[] p_PHEvent;
        /// <summary>
        /// Keeps the combined length of both interleaved channels, not the length of one channel.
        /// </summary>
        public int      p_PHDataLength;
        /// <summary>
        /// CStatistics supplies FindAverageY and FindMaxY. The segment baseline, the gas and liquid
        /// detectors and CalAcidRefluxEvent use them for window averages and peaks.
        /// </summary>
        Statistics CStatistics = new Statistics();
        /// <summary>
        /// MedpHZDiagnose uses this as the normal-score bound when its flag is true.
        /// </summary>
        public const float fNormalDeMeester = 14.72f;
        /// <summary>
        /// MedpHZDiagnose uses this bound when its flag is false.
        /// </summary>
        public const float fChinaNormalDeMeester = 12.7f;

        /// <summary>
        /// 是否分离反流
        /// </summary>
        public bool RefluxCircleDisjunction = ModulePublic.RefluxCircleDisjunction;
        /// <summary>
        /// PH基线电压
        /// </summary>
        public int iMinPHPower = 777;
        /// <summary>
        /// Together with iMinPHPower this forms an inclusive window on the raw voltage of the first
        /// pH channel. While voltage data exists, samples outside it are left out of position
        /// minutes and minimum pH in both acid-exposure methods.
        /// </summary>
        public int iMaxPHPower = 1434;
        #region 变量

        /// <summary>
        /// 阻抗数据基线
        /// </summary>
        public float[] baseline_Impedance;

        #region 反流分类
        /// <summary>
        ///反流高度分类的PH最小值 
        /// </summary>
        public const int RefluxpHMin = 0;
        /// <summary>
        /// 反流高度分类的PH中间一条线
        /// </summary>
        public const int RefluxpHMiddle = 4;
        /// <summary>
        /// 反流高度分类的PH尾数
        /// </summary>
        public const int RefluxpHMax = 7;
        #endregion

        #endregion 变量

        #region 基线
        ///<summary>
        /// 计算基线值
        /// </summary>
        public void GetBaselineValue()
        {
            // The array is allocated before the length check, so callers get one zero per channel,
            // not null, when there is no impedance data.
            baseline_Impedance = new float[ModulePublic.Impedance_channel_number];
            if (ModulePublic.Impedance_data_length > 0)
            {
                // Impedance_data must hold Impedance_channel_number rows, each at least
                // Impedance_data_length long.
                for (int j = 0; j < ModulePublic.Impedance_channel_number; j++)
                {
                    // The running total is a float, so each channel's baseline is the float sum of
                    // all its samples divided by the count.
                    float sum = 0;
                    for (int i = 0; i < ModulePublic.Impedance_data_length; i++)
                    {
                        float val = ModulePublic.Impedance_data[j][i];
                        sum += val;
                    }
                    // The baseline is the plain mean of the whole channel. For example, samples
                    // 1000, 2000 and 3000 give 2000.
                    baseline_Impedance[j] = sum / ModulePublic.Impedance_data_length;
                }
            }
        }
        #endregion

        #region 数据导入
        /// <summary>
        /// Splits one interleaved buffer into two pH channels and copies the matching events. All
        /// three target arrays are reallocated on every call, so any earlier import is replaced.
        /// </summary>
        public bool ImportPH_Data(float[] PHData, int PHDataLength, string[] PHEvent)
        {
            try
            {
                // Stored before the allocations, so p_PHDataLength already holds the new length
                // even if a later step throws and the method returns false.
                p_PHDataLength = PHDataLength;
                // Any exception in the import is shown in a message box and turned into a false
                // result, so callers must check the return value and not the arrays.
                p_PHData1 = new float[p_PHDataLength / 2];
                p_PHData2 = new float[p_PHDataLength / 2];
                p_PHEvent = new string[p_PHDataLength / 2];
                // The event loop runs before the data loop, so a short PHEvent array fails the
                // import before any pH value is copied.
                for (int j = 0; j <= p_PHDataLength / 2 - 1; j++)
                {
                    // Only the first PHDataLength/2 events are copied, so PHEvent must hold at
                    // least that many entries, or the catch reports the error and the method
                    // returns false.
                    p_PHEvent[j] = PHEvent[j];
                }
                // Both channel arrays are filled in one pass, and index i of each channel comes
                // from the same sample pair.
                for (int i = 0; i <= p_PHDataLength / 2 - 1; i++)
                {
                    // PHData is interleaved two channels per sample: even indexes go to p_PHData1
                    // and odd indexes to p_PHData2. With PHDataLength = 10, each channel gets 5
                    // values. An odd length drops the last value.
                    p_PHData1[i] = PHData[2 * i];
                    p_PHData2[i] = PHData[2 * i + 1];
                }
                // Returns true only after all three arrays are filled for every index.
                return true;
            }
            catch (Exception ex)
            {
                // The message box is shown on the calling thread, so this method needs to run
                // where UI calls are allowed.
                MessageBox.Show(ex.Message);
                return false;
            }
        }
        #endregion

        #region 食管酸暴露率分析
        /// <summary>
        /// pH食管酸反流及酸暴露时间分析
        /// </summary>
        public bool CalPHAcidity(ref string[] m_PHAcidity, int[] m_event, float[] m_data, int mdataLength, float SampleFz, float DefineRefluxCircle, float RefluxCircleAlternation, long[] data_time, long[] RlStart, long[] RlEnd)
        {
            // i is shared by the position and meal scans, and those scans also advance it inside
            // their while loops. Each for loop therefore skips ahead past every span it has
            // handled.
            int i = 0;
            // iSupineLenth counts valid supine samples; iUprightLenth is derived later from the
            // totals, not counted directly.
            int iSupineLenth = 0;
            int iUprightLenth = 0;
            int iMealLenth = 0;
            // These three counters hold the number of reflux episodes assigned to supine, upright
            // and post-meal, including short ones.
            int SupineCircle = 0;
            int UprightCircle = 0;
            int AftermealCicle = 0;
            // n, n1 and m count episodes of at least five minutes for supine, upright and
            // post-meal respectively.
            int n = 0;
            int n1 = 0;
            int m = 0;
            bool[] boolIUpright = new bool[mdataLength];
            // Each sample index inside a supine span is flagged here. Reflux episodes are later
            // classed by looking up their start index in this array, so every RlStart value must
            // be below mdataLength.
            bool[] boolISupine = new bool[mdataLength];
            // Flags sample indexes inside post-meal windows. It is used only for the meal totals
            // and never affects the supine/upright split.
            bool[] boolIAftermeal = new bool[mdataLength];
            // These hold the longest qualifying episode per position, first in valid samples and
            // then, after conversion, in minutes.
            float RefluxSupine = 0;
            float RefluxUpright = 0;
            float RefluxAftermeal = 0;
            // Minimum pH per position. They start at the sentinel 14, so only real samples below
            // 14 change them.
            float pHSupine = 0;
            float pHUpright = 0;
            float pHAftermeal = 0;
            // 14 is a sentinel for "no valid sample seen". The report fields below turn it into
            // "--" instead of a pH.
            pHUpright = 14;
            pHSupine = 14;
            pHAftermeal = 14;
            // Per-episode counters of valid samples. They are reset at the start of each episode,
            // so they never carry over between episodes.
            float MaxPossepine_dowm = 0;
            float MaxPossepine_up = 0;
            float MaxPossepine_Aftermeal = 0;
            // icheckLenth, ipossepineLenth and iMealMinute end up as the supine, upright and meal
            // durations in whole minutes, rounded half up.
            int icheckLenth = 0;
            int ipossepineLenth = 0;
            int iMealMinute = 0;
            // possepine_1, possepine_3 and possepine_2 first add up reflux samples for supine,
            // upright and meal, and are then divided into minutes.
            float possepine_1 = 0;
            // fb, fd and ff become the supine, upright and meal reflux-time percentages, each
            // relative to that position's own minutes.
            float fb = 0;
            float possepine_3 = 0;
            float fd = 0;
            float possepine_2 = 0;
            float ff = 0;
            // These hold each position's share of the whole recording, in percent of mdataLength
            // samples.
            float f_supinedown = 0;
            float F_upright = 0;
            float f_Aftermeal = 0;
            // With iStatisticCount at 1, the resize leaves ModulePublic.RefluxStatistic with two
            // elements. Array.Resize keeps any existing entries that fit.
            int iStatisticCount = 1;
            Array.Resize(ref ModulePublic.RefluxStatistic, iStatisticCount + 1);
            #region 按数据反流随意解读
            //--------卧位/立位--------------------
            for (i = 0; i <= mdataLength - 1; i++)
            {
                // After a supine span ends, the same i goes on to the upright test below, and the
                // for loop's i++ then moves past it.
                if (m_event[i] == 1001)
                {
                    // Event 1001 opens a supine span, and it runs until event 1002 or until two
                    // samples before the end. Every sample inside it is flagged in boolISupine,
                    // but only valid samples count towards iSupineLenth and the supine minimum pH.
                    while ((m_event[i] != 1002) & (i < mdataLength - 2))
                    {
                        boolISupine[i] = true;
                        // A sample is valid when its second (i / Impedance_fz) is not marked
                        // invalid and it lies past the opening fInvalidAnalysisBeforeTimes
                        // minutes. If pH voltage data exists, the first pH channel's raw voltage
                        // must also lie within [iMinPHPower, iMaxPHPower]. When there is no
                        // voltage data, that last check is skipped.
                        if (ModulePublic.Invalid_data[i / ModulePublic.Impedance_fz] == false &&
                            i > ModulePublic.fInvalidAnalysisBeforeTimes * 60 * ModulePublic.Impedance_fz
                            && (!(ModulePublic.pH_voltage != null && ModulePublic.pH_voltage.Length > 0)
                            || (ModulePublic.pH_voltage[0][i] >= iMinPHPower && ModulePublic.pH_voltage[0][i] <= iMaxPHPower)))
                        {
                            pHSupine = System.Math.Min(pHSupine, m_data[i]);
                            iSupineLenth = iSupineLenth + 1;
                        }
                        // i is advanced here instead of by the for loop, so the whole span is used
                        // up in one outer iteration.
                        i = i + 1;
                    }
                    // This steps past the 1002 marker, so the closing sample is not also tested by
                    // the upright check below.
                    if (m_event[i] == 1002 && i < mdataLength - 2)
                    {
                        // The bound matches the while condition, so i never goes past mdataLength
                        // - 2 through this step.
                        i = i + 1;
                    }
                }

                // The upright minimum pH is taken over every valid sample the outer loop reaches,
                // including the sample that follows a supine span.
                if (ModulePublic.Invalid_data[i / ModulePublic.Impedance_fz] == false &&
                    i > ModulePublic.fInvalidAnalysisBeforeTimes * 60 * ModulePublic.Impedance_fz
                    && (!(ModulePublic.pH_voltage != null && ModulePublic.pH_voltage.Length > 0)
                        || (ModulePublic.pH_voltage[0][i] >= iMinPHPower && ModulePublic.pH_voltage[0][i] <= iMaxPHPower)))
                {
                    pHUpright = System.Math.Min(pHUpright, m_data[i]);
                }
            }
            //--------餐后--------------------
            for (i = 0; i <= mdataLength - 1; i++)
            {
                // The meal scan restarts at index 0 and is independent of the position scan. A
                // sample can be both supine and post-meal.
                if (m_event[i] == 1004)
                {
                    // The post-meal window starts at event 1004 and lasts fAftermealMinute
                    // minutes. For example, 120 minutes at 50 Hz is 360000 samples. It ends early
                    // at event 1003 or near the end of the data.
                    float idec = i + ModulePublic.fAftermealMinute * 60 * SampleFz;
                    // The & operator evaluates all three tests, but they only read m_event[i] and
                    // compare numbers, so evaluation order has no side effects. idec is a float,
                    // so i is compared as a float.
                    while ((m_event[i] != 1003) & (i < mdataLength - 2) & (i <= idec))
                    {
                        // Samples are flagged here whether or not they pass the validity tests, so
                        // episode classification sees the full meal window.
                        boolIAftermeal[i] = true;
                        if (ModulePublic.Invalid_data[i / ModulePublic.Impedance_fz] == false
                            && i > ModulePublic.fInvalidAnalysisBeforeTimes * 60 * ModulePublic.Impedance_fz
                             && (!(ModulePublic.pH_voltage != null && ModulePublic.pH_voltage.Length > 0)
                        || (ModulePublic.pH_voltage[0][i] >= iMinPHPower && ModulePublic.pH_voltage[0][i] <= iMaxPHPower)))
                        {
                            pHAftermeal = System.Math.Min(pHAftermeal, m_data[i]);
                            iMealLenth = iMealLenth + 1;
                        }
                        // As in the supine scan, i advances inside the window, and after a 1003
                        // marker the for loop's i++ steps over the marker.
                        i = i + 1;
                    }
                }
            }
            //-----反流分析------
            if (RlStart != null)
            {
                // RlEnd[i] is read for each RlStart[i], so RlEnd needs at least as many entries as
                // RlStart. An episode whose end is not after its start counts 0 samples but still
                // adds one to the episode count.
                for (i = 0; i < RlStart.Length; i++)
                {
                    // Each reflux episode is assigned by its start sample alone. If it starts
                    // inside a supine span it counts as supine, otherwise as upright. A post-meal
                    // start also counts towards the meal totals, so meal episodes are counted
                    // twice.
                    if (boolISupine[RlStart[i]] == true)
                    {
                        // The running total is reset to 0 before the loop counts the valid samples
                        // of this one episode.
                        MaxPossepine_dowm = 0.0F;
                        // The episode length counts only samples whose second is not marked
                        // invalid, so a gap in the data shortens the episode instead of splitting
                        // it.
                        for (long j = RlStart[i]; j < RlEnd[i]; j++)
                        {
                            if (ModulePublic.Invalid_data[j / ModulePublic.Impedance_fz] == false)
                            {
                                MaxPossepine_dowm = MaxPossepine_dowm + 1;
                            }
                        }
                        // Every supine episode counts here, whatever its length. Only the
                        // five-minute test below is length-dependent.
                        SupineCircle = SupineCircle + 1;
                        // Adds this episode's valid samples to the supine reflux total, which
                        // becomes minutes after the loop.
                        possepine_1 = possepine_1 + MaxPossepine_dowm;
                        // 300 s × SampleFz is the five-minute threshold for a long episode. At 50
                        // Hz that is 15000 samples. The longest length is only tracked among these
                        // long episodes, so it stays 0 if none reach five minutes.
                        if (MaxPossepine_dowm >= 300 * SampleFz)
                        {
                            n = n + 1;
                            RefluxSupine = System.Math.Max(RefluxSupine, MaxPossepine_dowm);
                        }
                    }
                    else
                    {
                        // The upright branch mirrors the supine one, but adds to possepine_3, n1
                        // and RefluxUpright. Any episode not starting in a supine span lands here,
                        // including one that starts in a post-meal window.
                        MaxPossepine_up = 0.0F;
                        for (long j = RlStart[i]; j < RlEnd[i]; j++)
                        {
                            if (ModulePublic.Invalid_data[j / ModulePublic.Impedance_fz] == false)
                            {
                                MaxPossepine_up = MaxPossepine_up + 1;
                            }
                        }
                        // Upright episodes are counted whatever their length, as supine ones are.
                        UprightCircle = UprightCircle + 1;
                        possepine_3 = possepine_3 + MaxPossepine_up;
                        if (MaxPossepine_up >= 300 * SampleFz)
                        {
                            n1 = n1 + 1;
                            RefluxUpright = System.Math.Max(RefluxUpright, MaxPossepine_up);
                        }
                    }
                    // This test is independent of the supine/upright choice above, so a post-meal
                    // episode is counted in one position and also in the meal totals.
                    if (boolIAftermeal[RlStart[i]] == true)
                    {
                        MaxPossepine_Aftermeal = 0.0F;
                        for (long j = RlStart[i]; j < RlEnd[i]; j++)
                        {
                            if (ModulePublic.Invalid_data[j / ModulePublic.Impedance_fz] == false)
                            {
                                MaxPossepine_Aftermeal = MaxPossepine_Aftermeal + 1;
                            }
                        }
                        // Meal episodes feed only the meal strings. They are left out of fenzi,
                        // fenmu and the DeMeester inputs.
                        AftermealCicle = AftermealCicle + 1;
                        possepine_2 = possepine_2 + MaxPossepine_Aftermeal;
                        if (MaxPossepine_Aftermeal >= 300 * SampleFz)
                        {
                            m = m + 1;
                            RefluxAftermeal = System.Math.Max(RefluxAftermeal, MaxPossepine_Aftermeal);
                        }
                    }
                }
            }

            #endregion 数组反流随意解读
            #region 计算
            // Counts invalid seconds across the whole Invalid_data array, not just up to
            // mdataLength.
            int iInvalidLenth = 0;
            // Invalid_data holds one flag per second, so multiplying the count by SampleFz turns
            // it into samples. The upright length is whatever remains after invalid and supine
            // samples are removed from the total.
            iInvalidLenth = (int)(ModulePublic.Invalid_data.Where(t => t == true).Count() * SampleFz);
            // Supine samples that fail only the voltage check or the opening-minutes check are not
            // in iSupineLenth, so they stay inside this upright figure.
            iUprightLenth = mdataLength - iInvalidLenth - iSupineLenth;

            // The * 100 * 100 * 1 / 1 / 100 chain simply equals * 100, so this is the percentage
            // of all samples. For example, 18000 supine samples out of 72000 gives 25.
            f_supinedown = Convert.ToSingle(iSupineLenth / Convert.ToDouble(mdataLength) * 100 * 100 * 1 / 1 / 100);
            // Upright share of all samples. It can differ from 100 minus the supine share, because
            // invalid seconds count in neither.
            F_upright = Convert.ToSingle(iUprightLenth / Convert.ToDouble(mdataLength) * 100 * 100 * 1 / 1 / 100);
            // The meal share also uses all samples as its base, not the meal window length.
            f_Aftermeal = Convert.ToSingle(iMealLenth / Convert.ToDouble(mdataLength) * 100 * 100 * 1 / 1 / 100);
            // Every minute conversion below divides by 60 * SampleFz. For example, at 50 Hz one
            // minute is 3000 samples.
            if (SampleFz != 0)
            {
                // This converts samples to whole minutes, rounded half up. For example, 90000
                // samples at 50 Hz is 30 minutes.
                icheckLenth = (int)(iSupineLenth / (60 * SampleFz) + 0.5);
                ipossepineLenth = (int)(iUprightLenth / (60 * SampleFz) + 0.5);
                iMealMinute = (int)(iMealLenth / (60 * SampleFz) + 0.5);
                // The accumulated reflux sample counts become minutes here, so the percentages
                // below compare minutes against minutes.
                possepine_1 = possepine_1 / (60 * SampleFz);
                possepine_3 = possepine_3 / (60 * SampleFz);
                possepine_2 = possepine_2 / (60 * SampleFz);
                RefluxSupine = RefluxSupine / (60 * SampleFz);
                RefluxUpright = RefluxUpright / (60 * SampleFz);
                RefluxAftermeal = RefluxAftermeal / (60 * SampleFz);
            }
            else
            {
                // With a zero rate all minute values are forced to zero, so every percentage below
                // takes its zero branch.
                icheckLenth = 0;
                ipossepineLenth = 0;
                possepine_1 = 0;
                possepine_3 = 0;
                possepine_2 = 0;
                ff = 0;
            }
            if (icheckLenth != 0)
            {
                // This is the acid exposure percentage for one position: reflux minutes divided by
                // position minutes, times 100. For example, 3 minutes in 60 gives 5. A position
                // with zero minutes reports 0.
                fb = Convert.ToSingle(possepine_1 / icheckLenth * 100 * 100 * 1 / 1 / 100);
            }
            else
            {
                fb = 0;
            }
            if (ipossepineLenth != 0)
            {
                // Upright reflux percentage, computed the same way as the supine one. For example,
                // 6 reflux minutes in 600 upright minutes gives 1.
                fd = Convert.ToSingle(possepine_3 / ipossepineLenth * 100 * 100 * 1 / 1 / 100);
            }
            else
            {
                fd = 0;
            }
            if (iMealMinute != 0)
            {
                // Meal reflux percentage against meal minutes. It uses iMealMinute as the divisor
                // and not the upright or supine minutes.
                ff = Convert.ToSingle(possepine_2 / iMealMinute * 100 * 100 * 1 / 1 / 100);
            }
            else
            {
                ff = 0;
            }

            // fenmu is total monitored minutes, fenzi total reflux minutes and fenshu the total
            // reflux percentage. Meal values are in none of them.
            float fenmu;float fenzi;float fenshu;

            fenmu = 0;
            // Adds the two rounded position durations. For example, 600 upright and 480 supine
            // minutes give 1080.
            fenmu = ipossepineLenth + icheckLenth;
            fenzi = 0;
            // Reflux minutes for upright plus supine, still with their fractions.
            fenzi = possepine_3 + possepine_1;

            fenshu = 0;
            // fenmu is zero when both positions round to zero minutes. The float division then
            // gives NaN or infinity, not an exception.
            fenshu = Convert.ToSingle(fenzi / fenmu * 100 * 100 * 1 / 1 / 100);

            // A new array is created here, so whatever the caller passed in is replaced. Each row
            // is space-separated as label, upright, supine, total and unit.
            m_PHAcidity = new string[9];
            m_PHAcidity[0] = "项目名称 直立 仰卧 合计 单位";
            // Durations are the whole minutes rounded above, so the total column is an exact
            // integer sum.
            m_PHAcidity[1] = "时间周期 " + ipossepineLenth.ToString() + " " + icheckLenth.ToString() + " " + Convert.ToString(fenmu) + "分";
            // The total percentage column adds the two shares and can be below 100 when invalid
            // seconds exist.
            m_PHAcidity[2] = "周期百分比 " + F_upright.ToString() + " " + f_supinedown.ToString() + " " + Convert.ToString(F_upright + f_supinedown) + "%";
            // Reflux minutes are printed with the default float format, so they can carry many
            // decimals.
            m_PHAcidity[3] = "合计反流时间PH≤4.0 " + possepine_3.ToString() + " " + possepine_1.ToString() + " " + Convert.ToString(fenzi) + "分";
            m_PHAcidity[4] = "合计反流百分比PH≤4.0 " + fd.ToString() + " " + fb.ToString() + " " + Convert.ToString(fenshu) + "%";
            // This is the same total percentage as fenshu but without the rounding below. It is
            // the value passed into the DeMeester scoring.
            float fRefluxSum = (ipossepineLenth + icheckLenth) == 0 ? 0 : (float)((possepine_3 + possepine_1) / (ipossepineLenth + icheckLenth) * 100);
            // Counts of all reflux episodes, short or long. Meal episodes are already inside one
            // of the two positions.
            m_PHAcidity[5] = "反流周期数 " + UprightCircle.ToString() + " " + SupineCircle.ToString() + " " + Convert.ToString(UprightCircle + SupineCircle) + "次";
            // Total episodes as a float, passed to the DeMeester score after rounding.
            float fRefluxCount = UprightCircle + SupineCircle;
            m_PHAcidity[6] = "长反流周期数(>5分钟) " + n1.ToString() + " " + n.ToString() + " " + Convert.ToString(n1 + n) + "次";
            // Number of five-minute episodes in both positions. This is the long-episode input to
            // the DeMeester score.
            int iMaxRefluxCount5 = n1 + n;
            // The total column adds the two longest episodes together instead of taking the larger
            // one. The DeMeester input uses Max instead (see fMaxRefluxTime).
            m_PHAcidity[7] = "最长反流持续时间(单) " + RefluxUpright.ToString() + " " + RefluxSupine.ToString() + " " + Convert.ToString(RefluxUpright + RefluxSupine) + "分";
            // The longest single episode in minutes across both positions. It stays 0 when no
            // episode reached five minutes.
            float fMaxRefluxTime = System.Math.Max(RefluxUpright, RefluxSupine);
            // The "total" column casts each minimum to short, so it drops the fraction, unlike the
            // per-position values. For example, 1.8 and 2.3 give 1.
            m_PHAcidity[8] = "pH最低到达 " + pHUpright.ToString() + " " + pHSupine.ToString() + " " + Convert.ToString(System.Math.Min((short)pHUpright, (short)pHSupine)) + "pH";

            // Durations are passed to GethhmmFormat in seconds (samples divided by SampleFz). The
            // reflux minute totals below are multiplied by 60 for the same reason.
            ModulePublic.iSupineTime = clsData.GethhmmFormat((long)(iSupineLenth / SampleFz));
            ModulePublic.iUprightTime = clsData.GethhmmFormat((long)(iUprightLenth / SampleFz));
            // Each part is truncated to whole seconds before they are added, so the total can be
            // up to one second short of the exact sum.
            ModulePublic.iTime_sum = clsData.GethhmmFormat((long)(iSupineLenth / SampleFz) + (long)(iUprightLenth / SampleFz));
            // This is the monitored hours with one optional decimal. For example, 82800 s gives
            // "23". The report later uses it to scale counts to 24 hours.
            ModulePublic.iTime_sum_hour = (((long)(iSupineLenth / SampleFz) + (long)(iUprightLenth / SampleFz)) / 3600.0).ToString("0.#");
            // These position shares keep the default float text. The reflux percentages below use
            // a fixed "0.0" format.
            ModulePublic.iUprightPercentage = F_upright.ToString();
            ModulePublic.iSupinePercentage = f_supinedown.ToString();
            ModulePublic.iAftermealPercentage = f_Aftermeal.ToString();
            ModulePublic.iPercentage_sum = (F_upright + f_supinedown).ToString();

            // The reflux minute totals go back to seconds here, and the fractions of a second are
            // dropped.
            ModulePublic.iRefluxUprightTime = clsData.GethhmmFormat((long)(possepine_3 * 60));
            ModulePublic.iRefluxSupineTime = clsData.GethhmmFormat((long)(possepine_1 * 60));
            ModulePublic.iRefluxAftermealTime = clsData.GethhmmFormat((long)(possepine_2 * 60));
            ModulePublic.iRefluxTime_sum = clsData.GethhmmFormat((long)(fenzi * 60));

            // One decimal, rounded by the format. The DeMeester inputs are rounded separately to
            // two decimals further down.
            ModulePublic.iRefluxUprightPercentage = fd.ToString("0.0");
            ModulePublic.iRefluxSupinePercentage = fb.ToString("0.0");
            ModulePublic.iRefluxAftermealPercentage = ff.ToString("0.0");
            ModulePublic.iRefluxPercentage_sum = fenshu.ToString("0.0");

            // Episodes per hour are the episode count times 60 over position minutes. For example,
            // 12 upright episodes in 480 upright minutes gives 1.5.
            ModulePublic.iRefluxCircleHour_Upright = (ipossepineLenth == 0 ? 0.0 : UprightCircle * 60.0 / ipossepineLenth).ToString("0.0");
            ModulePublic.iRefluxCircleHour_Supine = (icheckLenth == 0 ? 0.0 : SupineCircle * 60.0 / icheckLenth).ToString("0.0");
            ModulePublic.iRefluxCircleHour_Aftermeal = (iMealMinute == 0 ? 0.0 : AftermealCicle * 60.0 / iMealMinute).ToString("0.0");
            // The hourly rate of all episodes uses fenmu. A zero total gives 0.0 instead of
            // dividing.
            ModulePublic.iRefluxCircleHour_sum = (fenmu == 0 ? 0.0 : (UprightCircle + SupineCircle) * 60.0 / fenmu).ToString("0.0");
            // Plain counts, mirroring rows 5 and 6 of the report text but stored as separate
            // fields.
            ModulePublic.iRefluxCircle_Upright = UprightCircle.ToString();
            ModulePublic.iRefluxCircle_Supine = SupineCircle.ToString();
            ModulePublic.iRefluxCircle_Aftermeal = AftermealCicle.ToString();
            ModulePublic.iRefluxCircle_sum = Convert.ToString(UprightCircle + SupineCircle);
            // Five-minute episode counts per position. The meal count is stored too, but it is
            // left out of the total.
            ModulePublic.iRefluxUprightL5 = n1.ToString();
            ModulePublic.iRefluxSupineL5 = n.ToString();
            ModulePublic.iRefluxAftermealL5 = m.ToString();
            ModulePublic.iRefluxL5_sum = Convert.ToString(n1 + n);
            // Longest episodes turned back into seconds for hh:mm display. Each one is 0 when no
            // episode of that position reached five minutes.
            ModulePublic.iMaxRefluxUprightTime = clsData.GethhmmFormat((long)(RefluxUpright * 60));
            ModulePublic.iMaxRefluxSupineTime = clsData.GethhmmFormat((long)(RefluxSupine * 60));
            ModulePublic.iMaxRefluxAftermealTime = clsData.GethhmmFormat((long)(RefluxAftermeal * 60));
            // This adds the two longest episodes, just as the report row does, instead of taking
            // the larger one.
            ModulePublic.iMaxRefluxTime_sum = clsData.GethhmmFormat((long)((RefluxUpright + RefluxSupine) * 60));
            // The sentinel test compares against exactly 14, so a real minimum of 14.0 would also
            // read as "--".
            ModulePublic.iMinPHUprigth = pHUpright == 14 ? "--" : pHUpright.ToString("0.0");
            ModulePublic.iMinPHSupine = pHSupine == 14 ? "--" : pHSupine.ToString("0.0");
            ModulePublic.iMinPHAftermeal = pHAftermeal == 14 ? "--" : pHAftermeal.ToString("0.0");
            // The overall minimum pH is the lower of the two position minimums. It reads "--" only
            // when neither position had a valid sample.
            ModulePublic.iMinPH_sum = System.Math.Min(pHUpright, pHSupine) == 14 ? "--" : System.Math.Min(pHUpright, pHSupine).ToString("0.0");
            #endregion

            // Convert.ToInt32 rounds half to even, so these round to two decimals rather than
            // truncate. For example, 4.567 becomes 4.57.
            fRefluxSum = (float)(Convert.ToInt32(fRefluxSum * 100) / 100.0);
            fd = (float)(Convert.ToInt32(fd * 100) / 100.0);
            fb = (float)(Convert.ToInt32(fb * 100) / 100.0);
            ff = (float)(Convert.ToInt32(ff * 100) / 100.0);
            // Episode counts are whole numbers, so this rounding leaves them unchanged.
            fRefluxCount = (float)(Convert.ToInt32(fRefluxCount * 100) / 100.0);
            // All the arithmetic here stays in whole numbers, so the count is returned as it was.
            iMaxRefluxCount5 = Convert.ToInt32(iMaxRefluxCount5 * 100 / 100.0);
            fMaxRefluxTime = (float)(Convert.ToInt32(fMaxRefluxTime * 100) / 100.0);
            // GetDeMeesterResult replaces this with a new seven-element array. The array is not
            // read again here.
            float[] fStrDeMeester = null;
            // The DeMeester result array must already hold at least 9 entries. GetDeMeesterResult
            // fills indexes 0–6, and the last two slots are overwritten below with the score and
            // the diagnosis.
            if (GetDeMeesterResult(fRefluxSum, fd, fb, Convert.ToInt32(fRefluxCount), iMaxRefluxCount5, fMaxRefluxTime, ref fStrDeMeester, ref ModulePublic.fDeMeester, ref ModulePublic.p_PHDeMeesterResult))
            {
                // bisNormal is always true, so the diagnosis always uses the fNormalDeMeester
                // threshold of 14.72.
                bool bisNormal = true;
                // The text comes from MedpHZDiagnose with the score just stored in
                // ModulePublic.fDeMeester.
                string szDiagnose = "";
                szDiagnose = MedpHZDiagnose(ModulePublic.fDeMeester, bisNormal);
                // Indexes are taken from the array's own length, so the score and diagnosis go
                // into its last two slots whatever its size. This array must already exist.
                int iResultLenth = ModulePublic.p_PHDeMeesterResult.Length;
                // The label and the printed normal bound come from ModulePublic. They are not the
                // fNormalDeMeester threshold used for the diagnosis text.
                ModulePublic.p_PHDeMeesterResult[iResultLenth - 2] = ModulePublic.fDeMeesterString + "评分:" + ModulePublic.fDeMeester.ToString() + "(Normal＜ " + ModulePublic.fDeMeesterNomal.ToString() + ")";
                ModulePublic.p_PHDeMeesterResult[iResultLenth - 1] = "诊断结论:" + szDiagnose;
                return true;
            }
            else
            {
                // On this path every ModulePublic field above has already been written. Only the
                // DeMeester fields and the last two result strings may be missing or stale.
                return false;
            }
        }

        /// <summary>
        /// pH食管酸反流及酸暴露时间分析
        /// </summary>
        public bool CalPHAcidity2(ref string[] m_PHAcidity, int[] m_event, float[] m_data, int mdataLength, float SampleFz, float DefineRefluxCircle, float RefluxCircleAlternation, long[] data_time, long[] RlStart, long[] RlEnd)
        {
            // Repeats the scan, episode assignment and minute conversion of CalPHAcidity inside a
            // try. It leaves m_PHAcidity alone, writes only the reflux fields whose names end in
            // 2, and does not compute a DeMeester score.
            int i = 0;
            int iSupineLenth = 0;
            int iUprightLenth = 0;
            int iMealLenth = 0;
            int SupineCircle = 0;
            int UprightCircle = 0;
            int AftermealCicle = 0;
            int n = 0;
            int n1 = 0;
            int m = 0;
            // The flag arrays are local and sized by mdataLength, so every episode start has to
            // fall inside the current data.
            bool[] boolIUpright = new bool[mdataLength];
            bool[] boolISupine = new bool[mdataLength];
            bool[] boolIAftermeal = new bool[mdataLength];
            float RefluxSupine = 0;
            float RefluxUpright = 0;
            float RefluxAftermeal = 0;
            float pHSupine = 0;
            float pHUpright = 0;
            float pHAftermeal = 0;
            pHUpright = 14;
            pHSupine = 14;
            pHAftermeal = 14;
            float MaxPossepine_dowm = 0;
            float MaxPossepine_up = 0;
            float MaxPossepine_Aftermeal = 0;
            int icheckLenth = 0;
            int ipossepineLenth = 0;
            int iMealMinute = 0;
            float possepine_1 = 0;
            float fb = 0;
            float possepine_3 = 0;
            float fd = 0;
            float possepine_2 = 0;
            float ff = 0;
            float f_supinedown = 0;
            float F_upright = 0;
            float f_Aftermeal = 0;
            // j, j2 and j3 are declared outside the episode loops, and each one is reset to the
            // episode start before use.
            long j = 0;
            long j2 = 0;
            long j3 = 0;
            try
            {
                #region 按数据反流随意解读
                //--------卧位/立位--------------------
                for (i = 0; i <= mdataLength - 1; i++)
                {
                    // The supine scan, with its validity tests and the step past the 1002 marker,
                    // behaves exactly as in CalPHAcidity.
                    if (m_event[i] == 1001)
                    {
                        while ((m_event[i] != 1002) & (i < mdataLength - 2))
                        {
                            boolISupine[i] = true;
                            if(ModulePublic.Invalid_data[i / ModulePublic.Impedance_fz] == false &&
                                i > ModulePublic.fInvalidAnalysisBeforeTimes * 60 * ModulePublic.Impedance_fz
                                && (!(ModulePublic.pH_voltage != null && ModulePublic.pH_voltage.Length > 0) 
                                || (ModulePublic.pH_voltage[0][i] >= iMinPHPower && ModulePublic.pH_voltage[0][i] <= iMaxPHPower)))
                            {
                                pHSupine = System.Math.Min(pHSupine, m_data[i]);
                                iSupineLenth = iSupineLenth + 1;
                            }
                            i = i + 1;
                        }
                        // Skips the closing marker so it is not tested again as an upright sample.
                        if (m_event[i] == 1002 && i < mdataLength - 2)
                        {
                            i = i + 1;
                        }
                    }

                    if (ModulePublic.Invalid_data[i / ModulePublic.Impedance_fz] == false &&
                        i > ModulePublic.fInvalidAnalysisBeforeTimes * 60 * ModulePublic.Impedance_fz
                        && (!(ModulePublic.pH_voltage != null && ModulePublic.pH_voltage.Length > 0)
                        || (ModulePublic.pH_voltage[0][i] >= iMinPHPower && ModulePublic.pH_voltage[0][i] <= iMaxPHPower)))
                    {
                        pHUpright = System.Math.Min(pHUpright, m_data[i]);
                    }
                }
                //--------餐后--------------------
                for (i = 0; i <= mdataLength - 1; i++)
                {
                    // Events 1004 and 1003 bound the post-meal window here in the same way as in
                    // CalPHAcidity.
                    if (m_event[i] == 1004)
                    {
                        // The meal window is measured in SampleFz samples, but validity checks use
                        // Impedance_fz. Both rates must describe the same sampling for the indexes
                        // to line up.
                        float idec = i + ModulePublic.fAftermealMinute * 60 * SampleFz;
                        while ((m_event[i] != 1003) & (i < mdataLength - 2) & (i <= idec))
                        {
                            boolIAftermeal[i] = true;
                            if (ModulePublic.Invalid_data[i / ModulePublic.Impedance_fz] == false
                                && i > ModulePublic.fInvalidAnalysisBeforeTimes * 60 * ModulePublic.Impedance_fz
                                && (!(ModulePublic.pH_voltage != null && ModulePublic.pH_voltage.Length > 0)
                                || (ModulePublic.pH_voltage[0][i] >= iMinPHPower && ModulePublic.pH_voltage[0][i] <= iMaxPHPower)))
                            {
                                pHAftermeal = System.Math.Min(pHAftermeal, m_data[i]);
                                iMealLenth = iMealLenth + 1;
                            }
                            i = i + 1;
                        }
                    }
                }
                //-----反流分析------
                if (RlStart != null)
                {
                    // Episodes are classed by their start sample. A start in a post-meal window
                    // also counts in the meal totals.
                    for (i = 0; i < RlStart.Length; i++)
                    {
                        if (boolISupine[RlStart[i]] == true)
                        {
                            MaxPossepine_dowm = 0.0F;
                             j = RlStart[i];
                            for (; j < RlEnd[i]; j++)
                            {
                                if (ModulePublic.Invalid_data[j / ModulePublic.Impedance_fz] == false)
                                {
                                    MaxPossepine_dowm = MaxPossepine_dowm + 1;
                                }
                            }
                            SupineCircle = SupineCircle + 1;
                            possepine_1 = possepine_1 + MaxPossepine_dowm;
                            // The five-minute threshold in samples is 300 × SampleFz, so at 50 Hz
                            // an episode needs 15000 valid samples to count as long.
                            if (MaxPossepine_dowm >= 300 * SampleFz)
                            {
                                n = n + 1;
                                RefluxSupine = System.Math.Max(RefluxSupine, MaxPossepine_dowm);
                            }
                        }
                        else
                        {
                            MaxPossepine_up = 0.0F;
                            j2 = RlStart[i];
                            for (; j2 < RlEnd[i]; j2++)
                            {
                                if (ModulePublic.Invalid_data[j2 / ModulePublic.Impedance_fz] == false)
                                {
                                    MaxPossepine_up = MaxPossepine_up + 1;
                                }
                            }
                            UprightCircle = UprightCircle + 1;
                            possepine_3 = possepine_3 + MaxPossepine_up;
                            if (MaxPossepine_up >= 300 * SampleFz)
                            {
                                n1 = n1 + 1;
                                RefluxUpright = System.Math.Max(RefluxUpright, MaxPossepine_up);
                            }
                        }
                        // The meal test is independent of position, so meal episodes are counted
                        // twice, as in CalPHAcidity.
                        if (boolIAftermeal[RlStart[i]] == true)
                        {
                            MaxPossepine_Aftermeal = 0.0F;
                            j3 = RlStart[i];
                            for (; j3 < RlEnd[i]; j3++)
                            {
                                if (ModulePublic.Invalid_data[j3 / ModulePublic.Impedance_fz] == false)
                                {
                                    MaxPossepine_Aftermeal = MaxPossepine_Aftermeal + 1;
                                }
                            }
                            AftermealCicle = AftermealCicle + 1;
                            possepine_2 = possepine_2 + MaxPossepine_Aftermeal;
                            if (MaxPossepine_Aftermeal >= 300 * SampleFz)
                            {
                                m = m + 1;
                                RefluxAftermeal = System.Math.Max(RefluxAftermeal, MaxPossepine_Aftermeal);
                            }
                        }
                    }
                }

                #endregion
                #region 计算
                int iInvalidLenth = 0;
                // Invalid seconds are converted to samples with SampleFz, just as in CalPHAcidity.
                iInvalidLenth = (int)(ModulePublic.Invalid_data.Where(t => t == true).Count() * SampleFz);
                // Upright length is the remainder after invalid and valid supine samples. It is
                // not counted directly.
                iUprightLenth = mdataLength - iInvalidLenth - iSupineLenth;

                f_supinedown = Convert.ToSingle(iSupineLenth / Convert.ToDouble(mdataLength) * 100 * 100 * 1 / 1 / 100);
                F_upright = Convert.ToSingle(iUprightLenth / Convert.ToDouble(mdataLength) * 100 * 100 * 1 / 1 / 100);
                f_Aftermeal = Convert.ToSingle(iMealLenth / Convert.ToDouble(mdataLength) * 100 * 100 * 1 / 1 / 100);
                // When the rate is zero every minute value is set to 0, and the zero branches
                // below then give 0 percentages.
                if (SampleFz != 0)
                {
                    icheckLenth = (int)(iSupineLenth / (60 * SampleFz) + 0.5);
                    ipossepineLenth = (int)(iUprightLenth / (60 * SampleFz) + 0.5);
                    iMealMinute = (int)(iMealLenth / (60 * SampleFz) + 0.5);
                    possepine_1 = possepine_1 / (60 * SampleFz);
                    possepine_3 = possepine_3 / (60 * SampleFz);
                    possepine_2 = possepine_2 / (60 * SampleFz);
                    RefluxSupine = RefluxSupine / (60 * SampleFz);
                    RefluxUpright = RefluxUpright / (60 * SampleFz);
                    RefluxAftermeal = RefluxAftermeal / (60 * SampleFz);
                }
                else
                {
                    icheckLenth = 0;
                    ipossepineLenth = 0;
                    possepine_1 = 0;
                    possepine_3 = 0;
                    possepine_2 = 0;
                    ff = 0;
                }
                if (icheckLenth != 0)
                {
                    fb = Convert.ToSingle(possepine_1 / icheckLenth * 100 * 100 * 1 / 1 / 100);
                }
                else
                {
                    fb = 0;
                }
                if (ipossepineLenth != 0)
                {
                    fd = Convert.ToSingle(possepine_3 / ipossepineLenth * 100 * 100 * 1 / 1 / 100);
                }
                else
                {
                    fd = 0;
                }
                if (iMealMinute != 0)
                {
                    ff = Convert.ToSingle(possepine_2 / iMealMinute * 100 * 100 * 1 / 1 / 100);
                }
                else
                {
                    ff = 0;
                }

                // fenmu, fenzi and fenshu carry the same meanings as in CalPHAcidity: total
                // minutes, total reflux minutes and the total percentage.
                float fenmu; float fenzi; float fenshu;

                fenmu = 0;
                fenmu = ipossepineLenth + icheckLenth;
                fenzi = 0;
                fenzi = possepine_3 + possepine_1;

                fenshu = 0;
                // When both position minute counts are zero this also divides by zero, which gives
                // NaN or infinity, so the total percentage string may read "NaN".
                fenshu = Convert.ToSingle(fenzi / fenmu * 100 * 100 * 1 / 1 / 100);

                // Reflux minutes go back to whole seconds for the hh:mm fields with the 2 suffix.
                ModulePublic.iRefluxUprightTime2 = clsData.GethhmmFormat((long)(possepine_3 * 60));
                ModulePublic.iRefluxSupineTime2 = clsData.GethhmmFormat((long)(possepine_1 * 60));
                ModulePublic.iRefluxAftermealTime2 = clsData.GethhmmFormat((long)(possepine_2 * 60));
                ModulePublic.iRefluxTime_sum2 = clsData.GethhmmFormat((long)(fenzi * 60));

                // Percentages use one decimal. No rounding to two decimals is needed here because
                // no score is computed.
                ModulePublic.iRefluxUprightPercentage2 = fd.ToString("0.0");
                ModulePublic.iRefluxSupinePercentage2 = fb.ToString("0.0");
                ModulePublic.iRefluxAftermealPercentage2 = ff.ToString("0.0");
                ModulePublic.iRefluxPercentage_sum2 = fenshu.ToString("0.0");

                // The per-hour rates use the same formula as CalPHAcidity. For example, 5 supine
                // episodes in 300 supine minutes gives 1.0.
                ModulePublic.iRefluxCircleHour_Upright2 = (ipossepineLenth == 0 ? 0.0 : UprightCircle * 60.0 / ipossepineLenth).ToString("0.0");
                ModulePublic.iRefluxCircleHour_Supine2 = (icheckLenth == 0 ? 0.0 : SupineCircle * 60.0 / icheckLenth).ToString("0.0");
                ModulePublic.iRefluxCircleHour_Aftermeal2 = (iMealMinute == 0 ? 0.0 : AftermealCicle * 60.0 / iMealMinute).ToString("0.0");
                ModulePublic.iRefluxCircleHour_sum2 = (fenmu == 0 ? 0.0 : (UprightCircle + SupineCircle) * 60.0 / fenmu).ToString("0.0");
                ModulePublic.iRefluxCircle_Upright2 = UprightCircle.ToString();
                ModulePublic.iRefluxCircle_Supine2 = SupineCircle.ToString();
                ModulePublic.iRefluxCircle_Aftermeal2 = AftermealCicle.ToString();
                ModulePublic.iRefluxCircle_sum2 = Convert.ToString(UprightCircle + SupineCircle);
                ModulePublic.iRefluxUprightL52 = n1.ToString();
                ModulePublic.iRefluxSupineL52 = n.ToString();
                ModulePublic.iRefluxAftermealL52 = m.ToString();
                ModulePublic.iRefluxL5_sum2 = Convert.ToString(n1 + n);
                ModulePublic.iMaxRefluxUprightTime2 = clsData.GethhmmFormat((long)(RefluxUpright * 60));
                ModulePublic.iMaxRefluxSupineTime2 = clsData.GethhmmFormat((long)(RefluxSupine * 60));
                ModulePublic.iMaxRefluxAftermealTime2 = clsData.GethhmmFormat((long)(RefluxAftermeal * 60));
                ModulePublic.iMaxRefluxTime_sum2 = clsData.GethhmmFormat((long)((RefluxUpright + RefluxSupine) * 60));
                // The sentinel 14 again shows as "--" when no valid sample was seen for that
                // position.
                ModulePublic.iMinPHUprigth2 = pHUpright == 14 ? "--" : pHUpright.ToString("0.0");
                ModulePublic.iMinPHSupine2 = pHSupine == 14 ? "--" : pHSupine.ToString("0.0");
                ModulePublic.iMinPHAftermeal2 = pHAftermeal == 14 ? "--" : pHAftermeal.ToString("0.0");
                ModulePublic.iMinPH_sum2 = System.Math.Min(pHUpright, pHSupine) == 14 ? "--" : System.Math.Min(pHUpright, pHSupine).ToString("0.0");
                #endregion
                // Returns true once every field with the 2 suffix is written. It does not report
                // whether any episode was found.
                return true;
            }
            catch (Exception rr)
            {
                // Any exception here, such as an out-of-range index, is shown to the user and
                // turned into a false result.
                MessageBox.Show(rr.Message);
                return false;

            }
        }

        /// <summary>
        /// pH食管酸反流及酸暴露时间分析_ for test procedure FindPeaks
        /// </summary>
        public bool CalPHAcidity_Test(float[] m_data, int mdatalength)
        {
            // This downsamples to one value per Impedance_fz samples. The buffer is sized as
            // length/50 + 1, which assumes Impedance_fz is at least 50; a smaller rate overruns
            // the buffer.
            int j = mdatalength / 50 + 1;
            // One pH value per Impedance_fz samples, taken from the first sample of each group and
            // not averaged.
            float[] pH值的数据等等 = new float[j];
            // jjj counts how many values have been taken so far. It is reused as the run counter
            // after downsampling.
            int jjj = 0;
            for (int i = 0; i <= mdatalength - 1; i = i + ModulePublic.Impedance_fz)
            {
                pH值的数据等等[jjj] = m_data[i];
                jjj = jjj + 1;
            }
            float[] 秒5000内最小pH值的数组 = new float[j];
            // At most 500 runs fit in these arrays. The result is only written to the console, and
            // the method always returns true.
            int[] 反流开始的时间 = new int[500];
            int[] 反流结束的时间 = new int[500];
            jjj = 0;
            // The loop stops one short of the end because it reads index i + 1.
            for (int i = 0; i < pH值的数据等等.Length - 1; i++)
            {
                // Each iteration starts with a zero run and clears the run flag before testing.
                int 小于4的起始值 = 0; int 小于4的终止值=0;
                int fanhuanshu = 0;
                bool wz_1 = false;
                 // A run starts when two seconds in a row are below pH 4. Gaps of up to two
                 // seconds above 4 are bridged while looking for the last below-4 second.
                 if(pH值的数据等等[i]<4 && pH值的数据等等[i+1]<4)
                  {
                       wz_1 = true;
                       小于4的起始值 = i;
                        // The end search starts at the second below-4 value, so the end is at
                        // least i + 1 when a run opens.
                        for(int j5=i+1;j5<pH值的数据等等.Length;j5++)
                        {
                            if(pH值的数据等等[j5]<4)
                            {
                                小于4的终止值=j5;
                                continue;
                            }
                            // The look-ahead reads j5+1 and j5+2 without a bounds check, so a run
                            // that reaches the last two seconds throws.
                            if(pH值的数据等等[j5+1]<4)
                            {
                                小于4的终止值=j5+1;
                                j5++;
                                continue;
                            }
                            if(pH值的数据等等[j5+2]<4)
                            {
                                小于4的终止值=j5+2;
                                j5=j5+2;
                                continue;
                            }
                            // The run ends when the current second and the next two are all at or
                            // above 4. For example, 3, 3, 5, 5, 5 from index 0 ends at index 1.
                            break;
                        }
                   }
                    if(wz_1==true)
                     {
                         // Once a run opens, its end is at least one after its start, so this
                         // length test is met every time.
                         if((小于4的终止值- 小于4的起始值 +1)>=2)
                         {
                           反流开始的时间[jjj]=小于4的起始值;
                           反流结束的时间[jjj]=小于4的终止值;
                           jjj++;
                           float btyiz;
                           // The printed duration is end minus start in seconds, not the count of
                           // seconds. For example, start 10 and end 14 prints 4.0.
                           btyiz=小于4的终止值-小于4的起始值;
                           Console.WriteLine(jjj.ToString()+": 开始："+小于4的起始值.ToString()+" 结束："+小于4的终止值.ToString()+" 持续时间（秒）："+btyiz.ToString("0.0"));
                        }
                         wz_1=false;
                         // Scanning continues after the end of the run, so runs never overlap. The
                         // loop's i++ moves to the second after the run.
                         i=小于4的终止值;

                      }
            }

            return true;
        }

        /// <summary>
        /// 利用贪心算法分析pH临床评分
        /// </summary>
        /// <param name="m_RefluxSum"></param>
        /// <param name="m_RefluxUprightPercentage"></param>
        /// <param name="m_RefluxSupinePercentage"></param>
        /// <param name="m_RefluxCount"></param>
        /// <param name="m_MaxRefluxCount5"></param>
        /// <param name="m_MaxRefluxTime"></param>
        /// <param name="fStrDeMeester"></param>
        /// <param name="m_StrDeMeester"></param>
        /// <param name="fDeMeester"></param>
        /// <returns></returns>
        public bool GetDeMeesterResult(float m_RefluxSum, float m_RefluxUprightPercentage, float m_RefluxSupinePercentage, int m_RefluxCount, int m_MaxRefluxCount5,
            float m_MaxRefluxTime, ref float[] fStrDeMeester, ref float fDeMeester, ref string[] m_StrDeMeester)
        {
            try
            {
                // A new seven-element array is created on each call. Only indexes 0 to 5 are
                // filled, and only when there are episodes, so index 6 stays 0.
                fStrDeMeester = new float[7];
                // The component scores start at 0 and keep that value when there are no episodes.
                float[] fDelteDeMeester = new float[6];//DeMeester得分   
                float[] fStandardX = new float[6];//均值
                float[] fStandardS = new float[6];//标准差

                //===================================成人===================================
                if (ModulePublic.iAdultOrChild == 0)
                {
                    // iAdultOrChild 0 selects the first set of means and deviations. Every other
                    // value selects the second set.
                    fStandardX[0] = 1.51F;//总反流比
                    fStandardX[1] = 2.34F;//立位反流比
                    fStandardX[2] = 0.63F;//平卧反流比
                    fStandardX[3] = 19F;//反流次数
                    fStandardX[4] = 0.84F;//长时间反流次数
                    fStandardX[5] = 6.74F;//最长反流持续时间

                    // Standard deviations matching the means above, in the same order of six
                    // components.
                    fStandardS[0] = 1.36F;
                    fStandardS[1] = 2.34F;
                    fStandardS[2] = 1F;
                    fStandardS[3] = 12.76F;
                    fStandardS[4] = 1.18F;
                    fStandardS[5] = 7.85F;
                }
                else
                {
                    // Means of the second set, in the same component order as the first.
                    fStandardX[0] = 1.86F;
                    fStandardX[1] = 0.8F;
                    fStandardX[2] = 1.59F;
                    fStandardX[3] = 10.6F;
                    fStandardX[4] = 1.73F;
                    fStandardX[5] = 8.07F;

                    // Deviations of the second set. The third component uses a much larger divisor
                    // than the others, which makes its score less sensitive.
                    fStandardS[0] = 1.6F;
                    fStandardS[1] = 1.3F;
                    fStandardS[2] = 29F;
                    fStandardS[3] = 8.2F;
                    fStandardS[4] = 2.05F;
                    fStandardS[5] = 7.19F;
                }

                // The total is reset here, so a false return through the catch can still leave
                // fDeMeester at 0.
                fDeMeester = 0;
                // With zero reflux episodes no component is computed, so the total score stays 0
                // and the component scores keep their default 0.
                if (m_RefluxCount > 0)
                {
                    // Each component is (value − mean) / SD + 1, rounded to two decimals by
                    // Convert.ToInt32. For example, an adult total of 7.0 gives (7.0 − 1.51) /
                    // 1.36 + 1 = 5.0368, which becomes 5.04.
                    fDelteDeMeester[0] = (float)(Convert.ToInt32(((m_RefluxSum - fStandardX[0]) / fStandardS[0] + 1F) * 100F) / 100.0);
                    fDelteDeMeester[1] = (float)(Convert.ToInt32(((m_RefluxUprightPercentage - fStandardX[1]) / fStandardS[1] + 1F) * 100F) / 100.0);
                    fDelteDeMeester[2] = (float)(Convert.ToInt32(((m_RefluxSupinePercentage - fStandardX[2]) / fStandardS[2] + 1F) * 100F) / 100.0);
                    fDelteDeMeester[3] = (float)(Convert.ToInt32(((m_RefluxCount - fStandardX[3]) / fStandardS[3] + 1F) * 100F) / 100.0);
                    // Integer counts mix with float means here, so the component is computed in
                    // float like the others.
                    fDelteDeMeester[4] = (float)(Convert.ToInt32(((m_MaxRefluxCount5 - fStandardX[4]) / fStandardS[4] + 1) * 100) / 100.0);
                    fDelteDeMeester[5] = (float)(Convert.ToInt32(((m_MaxRefluxTime - fStandardX[5]) / fStandardS[5] + 1) * 100) / 100.0);

                    // Only positive components add to the total. For example, components 5.04, 2.1
                    // and −0.3 give 7.14.
                    for (int i = 0; i <= 5; i++)
                    {
                        if (fDelteDeMeester[i] > 0)
                        {
                            fDeMeester = fDeMeester + fDelteDeMeester[i];
                        }
                    }
                    //将数据传递给其他函数
                    fStrDeMeester[0] = (float)(Convert.ToInt32(m_RefluxSum * 100) / 100.0);
                    fStrDeMeester[1] = (float)(Convert.ToInt32(m_RefluxUprightPercentage * 100) / 100.0);
                    fStrDeMeester[2] = (float)(Convert.ToInt32(m_RefluxSupinePercentage * 100) / 100.0);
                    // Counts are whole, so these entries equal the input counts.
                    fStrDeMeester[3] = (float)(m_RefluxCount * 100 / 100.0);
                    fStrDeMeester[4] = (float)(m_MaxRefluxCount5 * 100 / 100.0);
                    fStrDeMeester[5] = (float)(Convert.ToInt32(m_MaxRefluxTime * 100) / 100.0);
                }

                // m_StrDeMeester must already have at least seven elements, since only 0–6 are
                // written. A null or shorter array makes the method return false through the
                // catch.
                m_StrDeMeester[0] = "得分成分\t\t\t患者\t\t得分\t\t平均\t\tSD";
                // Each row is tab-separated: label, patient value, component score, mean, SD and
                // unit. Component scores show here unclamped, so a negative one appears as
                // negative.
                m_StrDeMeester[1] = "合计反流时间\t\t" + m_RefluxSum.ToString() + "\t\t" + fDelteDeMeester[0].ToString() + "\t\t" + fStandardX[0].ToString() + "\t\t" + fStandardS[0].ToString() + "\t\t合计%";
                m_StrDeMeester[2] = "合计反流时间\t\t" + m_RefluxUprightPercentage.ToString() + "\t\t" + fDelteDeMeester[1].ToString() + "\t\t" + fStandardX[1].ToString() + "\t\t" + fStandardS[1].ToString() + "\t\t直立%";
                m_StrDeMeester[3] = "合计反流时间\t\t" + m_RefluxSupinePercentage.ToString() + "\t\t" + fDelteDeMeester[2].ToString() + "\t\t" + fStandardX[2].ToString() + "\t\t" + fStandardS[2].ToString() + "\t\t仰卧%";
                m_StrDeMeester[4] = "反流周期\t\t\t" + m_RefluxCount.ToString() + "\t\t" + fDelteDeMeester[3].ToString() + "\t\t" + fStandardX[3].ToString() + "\t\t" + fStandardS[3].ToString() + "\t\t在24小时内%";
                m_StrDeMeester[5] = "长反流周期数>5min\t" + m_MaxRefluxCount5.ToString() + "\t\t" + fDelteDeMeester[4].ToString() + "\t\t" + fStandardX[4].ToString() + "\t\t" + fStandardS[4].ToString() + "\t\t在24小时内%";
                m_StrDeMeester[6] = "最长反流\t\t\t" + m_MaxRefluxTime.ToString() + "\t\t" + fDelteDeMeester[5].ToString() + "\t\t" + fStandardX[5].ToString() + "\t\t" + fStandardS[5].ToString() + "\t\t分%";

                // Negative component scores are shown as "0", to match the total, which leaves
                // them out.
                ModulePublic.szDeMessterAnalysis[0] = (fDelteDeMeester[0] < 0) ? "0" : fDelteDeMeester[0].ToString();
                ModulePublic.szDeMessterAnalysis[1] = (fDelteDeMeester[1] < 0) ? "0" : fDelteDeMeester[1].ToString();
                ModulePublic.szDeMessterAnalysis[2] = (fDelteDeMeester[2] < 0) ? "0" : fDelteDeMeester[2].ToString();
                ModulePublic.szDeMessterAnalysis[3] = (fDelteDeMeester[3] < 0) ? "0" : fDelteDeMeester[3].ToString();
                ModulePublic.szDeMessterAnalysis[4] = (fDelteDeMeester[4] < 0) ? "0" : fDelteDeMeester[4].ToString();
                ModulePublic.szDeMessterAnalysis[5] = (fDelteDeMeester[5] < 0) ? "0" : fDelteDeMeester[5].ToString();
                return true;
            }
            catch (Exception)
            {
                // Any exception, including a missing or short result array, gives false without a
                // message box, unlike most other methods here.
                return false;
            }
        }


        #region DeMeester病证结果
        /// <summary>
        /// With flag true the threshold is 14.72, otherwise 12.7. Scores below it read as normal,
        /// below 50 as mild, below 100 as moderate, and anything from 100 up as severe.
        /// </summary>
        public string MedpHZDiagnose(float fDeMeester, bool flag)
        {
            // fmin is the normal bound chosen by flag. The bands at 50 and 100 stay the same for
            // both flags.
            float fmin = 0;
            string outstr = "";
            if (flag == true)
            {
                fmin = fNormalDeMeester;
            }
            else
            {
                fmin = fChinaNormalDeMeester;
            }
            // For example, a score of 30 with flag true is at least 14.72 and below 50, so it
            // reads as mild. A NaN score fails every comparison and falls to the last branch.
            if (fDeMeester < fmin)
            {
                outstr = "正常";
            }
            else if (fDeMeester >= fmin & fDeMeester < 50)
            {
                outstr = "轻度反酸";
            }
            else if (fDeMeester >= 50 & fDeMeester < 100)
            {
                outstr = "中度反酸";
            }
            else
            {
                outstr = "重度反酸";
            }
            return outstr;
        }
        #endregion

        #endregion

        /// <summary>
        /// Events whose index is 0 or less are skipped. Among the rest, only events matching
        /// strEventName are split by the position property; all others count as "other". Slot 4 is
        /// the position total, and slot 3 is not part of it. strEventName must parse as an integer,
        /// or the catch returns false.
        /// </summary>
        public bool StatisticalEvent(int[] EventIndex, int[] iProperty, int iEventLenth, string strEventName, ref int iTotalEvent, ref int[] iEventCount)
        {
            try
            {
                // j counts every event with a positive index, matching or not, and becomes
                // iTotalEvent.
                int j = 0;
                int OtherCount = 0;
                int UprightCount = 0;
                int SupineCount = 0;
                int MealCount = 0;
                if (iEventLenth > 0)
                {
                    // Only the first iEventLenth entries are read, so EventIndex and iProperty
                    // each need at least that many.
                    for (int i = 0; i < iEventLenth; i++)
                    {
                        if (EventIndex[i] > 0)
                        {
                            j++;
                            // The name is parsed again for every event. For example, indexes {5,
                            // 5, 7, 0} with name "5" and properties Upright then Supine give a
                            // total of 3 and counts [1, 1, 0, 1, 2].
                            if (EventIndex[i] == Convert.ToInt32(strEventName))
                            {
                                // A matching event whose property is none of the three cases adds
                                // to no slot, but it still counts in iTotalEvent.
                                switch (iProperty[i])
                                {
                                    case (int)ModulePublic.AchPhStatTime.Upright:
                                        UprightCount++;
                                        break;

                                    case (int)ModulePublic.AchPhStatTime.Supine:
                                        SupineCount++;
                                        break;

                                    case (int)ModulePublic.AchPhStatTime.WaitingForMeal:
                                        MealCount++;
                                        break;
                                }
                            }
                            else
                            {
                                OtherCount++;
                            }
                        }
                    }
                }

                iTotalEvent = j;
                // The output array is replaced on every successful pass, so earlier counts are
                // never added to.
                iEventCount = new int[5];
                iEventCount[0] = UprightCount;
                iEventCount[1] = SupineCount;
                iEventCount[2] = MealCount;
                iEventCount[3] = OtherCount;
                iEventCount[4] = UprightCount + SupineCount + MealCount;

                // The outputs are filled before this test, so callers get zero counts even when
                // the result is false.
                if (j > 0)
                {
                    return true;
                }
                return false;
            }
            catch (Exception)
            {
                return false;
            }
        }

    
        /// <summary>
        /// Each distinct symptom name gets one row. Position, meal and marker events are left out.
        /// Event 1010 is kept when its name contains neither of the eating or drinking words.
        /// </summary>
        public bool StatisticalEvent()
        {
            // Returns false before touching any symptom table, so earlier tables stay in place
            // when there are no events.
            if (ModulePublic.Event_array == null || ModulePublic.Event_array.Length == 0)
            {
                return false;
            }

            //事件的分类算法
            string[]  szEventNames= ModulePublic.Event_array.Where(t => !(t.event_id == 0xFF || t.event_id == 1001 || t.event_id == 1002 || t.event_id == 1003 || t.event_id == 1004 ||
                               t.event_id == 1009 || t.event_id == 1010 || t.event_id == 1103 || t.event_id == 1104) || (t.event_id == 1010 && !t.sEventName.Contains("喝") && !t.sEventName.Contains("吃"))).Select(t => t.sEventName).ToList().GroupBy(t => t).Select(t => t.Key).ToArray();

            // GroupBy keeps the order in which names first appear, so table rows follow the first
            // occurrence of each symptom in Event_array.
            if (szEventNames.Length == 0) return false;
            // Each table gets one row per distinct name. The common table has the name plus six
            // counts, and SI, SSI and SAP have the name plus four values.
            ModulePublic.szRefluxSymptomCommon = new string[szEventNames.Length, 7];
            ModulePublic.szRefluxSymptomSI = new string[szEventNames.Length, 5];
            ModulePublic.szRefluxSymptomSSI = new string[szEventNames.Length, 5];
            ModulePublic.szRefluxSymptomSAP = new string[szEventNames.Length, 5];
            for (int i = 0; i < szEventNames.Length; i++)
            {
                int[] iSSICount = new int[6];//[0]总数,[1]酸性反流,[2]弱酸性反流,[3]非酸性反流,[4]所有的反流,[5]非反流
                // Column 0 of every table holds the symptom name. The report methods match rows by
                // this text.
                ModulePublic.szRefluxSymptomCommon[i, 0] = szEventNames[i].ToString();

                // Events are matched by name only, so an event whose id was filtered out still
                // counts if it shares a name with a kept one.
                for (int j = 0; j < ModulePublic.Event_array.Length; j++)
                {
                    if (ModulePublic.Event_array[j].sEventName == szEventNames[i])
                    {
                        iSSICount[0]++;
                        bool bliReflux = false;
                        // Refluxes are checked in the order stored in sumImpedanceReflux, so the
                        // first overlapping one decides the acid type.
                        for (int k = 0; k < ModulePublic.sumImpedanceReflux.Length; k++)
                        {
                            // A symptom matches a reflux when the reflux overlaps the window from
                            // 120 s before the symptom to 120 s after it. Event indexes are in
                            // seconds, and they are scaled by Impedance_fz to compare with reflux
                            // sample positions.
                            if ((ModulePublic.Event_array[j].index - 120) * ModulePublic.Impedance_fz <= (ModulePublic.sumImpedanceReflux[k].istart + ModulePublic.sumImpedanceReflux[k].ilength) && (ModulePublic.Event_array[j].index + 120) * ModulePublic.Impedance_fz >= ModulePublic.sumImpedanceReflux[k].istart)
                            {
                                // A reflux whose acid type is none of the three listed values does
                                // not set bliReflux, so the search goes on to later refluxes.
                                switch (ModulePublic.sumImpedanceReflux[k].iAcidType)
                                {
                                    case (int)ModulePublic.enumAcidReflux.AcidReflux:
                                        iSSICount[1]++;
                                        bliReflux = true;
                                        break;

                                    case (int)ModulePublic.enumAcidReflux.WeaklyAcidReflux:
                                        iSSICount[2]++;
                                        bliReflux = true;
                                        break;

                                    case (int)ModulePublic.enumAcidReflux.NoAcidReflux:
                                        iSSICount[3]++;
                                        bliReflux = true;
                                        break;

                                }
                            }
                            // Only the first matching reflux counts, so each symptom is counted
                            // once as acid, weakly acid, non-acid or no reflux.
                            if (bliReflux)
                            {
                                break;
                            }
                        }

                        // A symptom with no overlapping reflux of a known type counts as
                        // unmatched.
                        if (!bliReflux)
                        {
                            iSSICount[5]++;
                        }
                    }
                }
                // In iSSICount, slot 0 is the number of symptoms, slots 1–3 are the acid types,
                // slot 4 is their sum and slot 5 is unmatched. Slot 0 should equal slots 4 + 5.
                iSSICount[4] = iSSICount[1] + iSSICount[2] + iSSICount[3];

                for (int k = 0; k <= 5; k++)
                {
                    // Columns 1–6 of the common table hold iSSICount[0..5]. This is why the SAP
                    // loop reads column k + 2 to get acid type k + 1.
                    ModulePublic.szRefluxSymptomCommon[i, k + 1] = iSSICount[k].ToString();
                }

                // SI is matched symptoms over all symptoms of this name. For example, 4 heartburn
                // events with 3 acid matches give an acid SI of 75.
                ModulePublic.szRefluxSymptomSI[i, 0] = szEventNames[i] + "(%)";
                ModulePublic.szRefluxSymptomSI[i, 1] = StatisticalRefluxSymptomsIndex(iSSICount[1], iSSICount[0]).ToString("0.#");
                ModulePublic.szRefluxSymptomSI[i, 2] = StatisticalRefluxSymptomsIndex(iSSICount[2], iSSICount[0]).ToString("0.#");
                ModulePublic.szRefluxSymptomSI[i, 3] = StatisticalRefluxSymptomsIndex(iSSICount[3], iSSICount[0]).ToString("0.#");
                ModulePublic.szRefluxSymptomSI[i, 4] = StatisticalRefluxSymptomsIndex(iSSICount[4], iSSICount[0]).ToString("0.#");

                ModulePublic.szRefluxSymptomSSI[i, 0] = szEventNames[i] + "(%)";
                // irefluxSum is set only inside the branch below.
                int irefluxSum;
                // szImpedanceReflux[3, 3] is read as the total reflux count. When it is missing or
                // "0", the SSI columns stay null.
                if (ModulePublic.szImpedanceReflux[3, 3] != null && ModulePublic.szImpedanceReflux[3, 3] != "0")
                {
                    irefluxSum = Convert.ToInt32(ModulePublic.szImpedanceReflux[3, 3]);
                    // SSI divides by the total reflux count, not by the count of that acid type.
                    // For example, 2 matched symptoms and 40 refluxes give 5.
                    ModulePublic.szRefluxSymptomSSI[i, 1] = StatisticalRefluxSymptomSensitivityIndex(iSSICount[1], irefluxSum).ToString("0.#");
                    ModulePublic.szRefluxSymptomSSI[i, 2] = StatisticalRefluxSymptomSensitivityIndex(iSSICount[2], irefluxSum).ToString("0.#");
                    ModulePublic.szRefluxSymptomSSI[i, 3] = StatisticalRefluxSymptomSensitivityIndex(iSSICount[3], irefluxSum).ToString("0.#");
                    ModulePublic.szRefluxSymptomSSI[i, 4] = StatisticalRefluxSymptomSensitivityIndex(iSSICount[4], irefluxSum).ToString("0.#");
                }

                // iSR, iSRnon, iSnonR and iSnonRnon are the four cells of the SAP table for one
                // symptom and one reflux class.
                int iSR = 0;
                int iSRnon = 0;
                int iSnonR = 0;
                int iSnonRnon = 0;
                int iSsym_total = 0;
                // This divides the recording into 2-minute windows, with collection time rounded
                // to tenths of an hour. For example, 86400 s gives 720 × 240 / 240 = 720 windows.
                iSsym_total = (int)(720.0 * Math.Round(ModulePublic.collection_time * 10.0 / 3600.0) / 240.0);
                // The SAP row name carries the same "(%)" suffix as SI and SSI. The report methods
                // strip it before comparing names.
                ModulePublic.szRefluxSymptomSAP[i, 0] = szEventNames[i] + "(%)";
                // For k = 3 the SAP loop reads column 5, which is the all-reflux sum, and
                // szImpedanceReflux[3, 3], the total. For k = 0–2 it uses the acid-type columns
                // and row 3's per-type totals. Symptoms and refluxes are counted as events here,
                // not windows.
                for (int k = 0; k <= 3; k++)
                {
                    // Column k + 2 of the common table is the count of symptoms with a reflux of
                    // class k.
                    iSR = Convert.ToInt32(ModulePublic.szRefluxSymptomCommon[i, k + 2]);
                    // Symptoms of this name with no reflux of this class.
                    iSRnon = iSSICount[0] - iSR;
                    // Refluxes of this class with no symptom: the class total from
                    // szImpedanceReflux row 3 minus iSR.
                    iSnonR = Convert.ToInt32(ModulePublic.szImpedanceReflux[3, k]) - iSR;
                    // This cell is the rest of the windows. For example, 720 windows, 10 symptoms,
                    // iSR 4 and a class total of 40 give iSRnon 6, iSnonR 36 and iSnonRnon 720 −
                    // 10 − 36 = 674.
                    iSnonRnon = iSsym_total - iSSICount[0] - (Convert.ToInt32(ModulePublic.szImpedanceReflux[3, k]) - iSR);
                    // Negative cells, for example when refluxes exceed the windows, make the SAP
                    // come out as 0.
                    ModulePublic.szRefluxSymptomSAP[i, k + 1] = StatisticalSymptomAssociationProbability(iSR, iSRnon, iSnonR, iSnonRnon).ToString("0.#");
                }
            }
            return true;
        }

        /// <summary>
        /// 反流症状指数
        /// </summary>
        /// <param name="lReSymptomsCount">反流相关症状次数</param>
        /// <param name="lSymptomsSum">总症状次数</param>
        /// <returns>反流相关症状次数占总症状次数的比例（%）</returns>
        public float StatisticalRefluxSymptomsIndex(int lReSymptomsCount, int lSymptomsSum)
        {
            // A zero or negative total gives 0 instead of a division.
            if (lSymptomsSum <= 0)
                return 0;
            // This is the percentage of symptoms that matched a reflux. For example, 3 of 4 gives
            // 75. It is 0 when there are no symptoms.
            return (float)((double)lReSymptomsCount / (double)lSymptomsSum) * 100;
        }

        /// <summary>
        /// 反流症状敏感指数
        /// </summary>
        /// <param name="lReSymptomsCount">反流相关症状事件次数</param>
        /// <param name="lRefluxEventSum">反流次数</param>
        /// <returns>反流相关症状次数占总反流事件次数的比例（%）</returns>
        public float StatisticalRefluxSymptomSensitivityIndex(int lReSymptomsCount, int lRefluxEventSum)
        {
            // A zero or negative reflux total gives 0.
            if (lRefluxEventSum <= 0)
                return 0;
            // This is the percentage of refluxes with a related symptom. For example, 2 of 40
            // gives 5. It is 0 when there are no refluxes.
            return (float)((double)lReSymptomsCount / (double)lRefluxEventSum) * 100;
        }
        /// <summary>
        /// 反流症状关联性分析
        /// </summary>
        /// <returns>反流症状关联概率（%）</returns>
        public float StatisticalSymptomAssociationProbability(int lSR, int lSRnon, int lSnonR, int lSnonRnon)
        {
            // This is a Fisher exact test on the 2×2 table, with a, b, c and d as cells and n as
            // the total. The hypergeometric probability row!·col! / (n!·a!b!c!d!) is built by
            // pairing sorted margins against sorted cells, so each factorial ratio stays small.
            // SAP is 100 × (1 − p) rounded to two decimals.
            int a, b, c, d, n, a1, b1, c1, d1;

            a = lSR;
            b = lSRnon;
            c = lSnonR;
            d = lSnonRnon;
            // n is the table total. It is paired with the largest margin in the factorial ratios
            // below.
            n = a + b + c + d;
            // a1 and b1 are the row sums, symptom and no symptom. c1 and d1 are the column sums,
            // reflux and no reflux.
            a1 = a + b;
            c1 = a + c;
            b1 = c + d;
            d1 = b + d;
            // lmax holds the four cells and the total n, and lmin holds the four margins. Sorting
            // each one pairs large numbers with large numbers.
            int[] lmax = { a, b, c, d, n };
            int[] lmin = { a1, b1, c1, d1 };
            // With a = b = c = d = 1, lmax sorts to {1, 1, 1, 1, 4} and lmin to {2, 2, 2, 2}. The
            // factors are then 1/12, 2, 2, 2 and 1, so p = 8/12 and SAP = 33.33.
            Array.Sort(lmax);
            Array.Sort(lmin);

            //计算
            double f1, f2, f3, f4, f5;

            // f1 to f5 hold the five factorial ratios, and their product is the table probability.
            f1 = 0; f2 = 0; f3 = 0; f4 = 0; f5 = 0;
            bool bisTrue = false;

            // If any cell or margin is negative, for example when the symptom count is larger than
            // the window total, fact refuses it and SAP reports 0.
            bisTrue = fact(lmin[3], lmax[4], ref f1);
            if (bisTrue == false)
            {
                return 0;
            }
            // Each call pairs the next-smaller margin with the next-smaller cell, so the ratios
            // stay small.
            bisTrue = fact(lmin[2], lmax[3], ref f2);
            if (bisTrue == false)
            {
                return 0;
            }
            bisTrue = fact(lmin[1], lmax[2], ref f3);
            if (bisTrue == false)
            {
                return 0;
            }
            bisTrue = fact(lmin[0], lmax[1], ref f4);
            if (bisTrue == false)
            {
                return 0;
            }
            // The smallest cell has no margin left to pair with, so its factorial is divided out
            // alone as 1 / x!.
            bisTrue = fact(0, lmax[0], ref f5);
            if (bisTrue == false)
            {
                return 0;
            }

            try
            {
                // Large tables can overflow a factor to infinity or zero, which gives NaN or a
                // clamped value instead of an exception.
                return (float)Math.Round(((1 - f1 * f2 * f3 * f4 * f5) * 100), 2);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message.ToString(), "SAP_Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return 0;
            }
        }
        /// <summary>反流症状关联性分析算法示例</summary>
        public void SAPExample()
        {
            int a, b, c, d;
            double fresult;

            // With these cells n is 621, the symptom row is 40 and the reflux column is 9.
            a = 1;
            b = 39;
            c = 8;
            d = 573;
            // The result is not shown; the message box always shows the same text.
            fresult = StatisticalSymptomAssociationProbability(a, b, c, d);
            MessageBox.Show("SAP分析异常退出");
        }

        /// <summary>
        /// l becomes numerator!/denominator!, computed as a product over the range between them.
        /// For example, (5, 3) gives 4·5 = 20, and (3, 5) gives 1/20. A zero numerator gives
        /// 1/denominator!.
        /// </summary>
        private bool fact(int inumerator, int idenominator, ref double l)
        {
            try
            {
                // Negative inputs give false and leave l unchanged, which the SAP method treats as
                // 0.
                if (inumerator < 0 || idenominator < 0)
                {
                    return false;
                }
                int inum = 0, idem = 0;
                l = 1;
                // When the numerator is 0 the result is 1 / denominator!. For example, (0, 3)
                // gives 1/6.
                if (inumerator == 0)
                {
                    inum = 1;
                    for (int i = 1; i <= idenominator; i++)
                    {
                        l = l * i;
                    }
                    l = 1 / l;
                    return true;
                }

                // When the denominator is 0 the result is numerator!. For example, (4, 0) gives
                // 24.
                if (idenominator == 0)
                {
                    idem = 1;
                    for (int i = 1; i <= inumerator; i++)
                    {
                        l = l * i;
                    }
                    return true;
                }
                //转换到计算（分子与分母都不等于零）
                if (inumerator > idenominator)
                {
                    // For a numerator above the denominator this multiplies denominator + 1
                    // through numerator, so (5, 3) gives 20.
                    for (int i = idenominator + 1; i <= inumerator; i++)
                    {
                        l = l * i;
                    }
                }
                else
                {
                    // For a numerator at or below the denominator the product is inverted. Equal
                    // inputs leave an empty loop, so l is 1.
                    for (int i = inumerator + 1; i <= idenominator; i++)
                    {
                        l = l * i;
                    }
                    l = 1 / l;
                }
                return true;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message.ToString(), "fact_Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }
        }

        /// <summary>分段计算基线</summary>
        /// <param name="Idata">数据</param>
        /// <param name="itimeLine">分段时间</param>
        /// <param name="fBaseValue">分段基线</param>
        /// <returns></returns> 
        public bool SubsectionCalculateImpedance(float[] Idata, ref int[] itimeLine, ref float[] fBaseValue)
        {
            try
            {
                if (Idata == null)
                {
                    return false;
                }

                // Each segment covers two minutes of samples. For example, 50 Hz gives 6000. Any
                // tail shorter than a segment is dropped.
                int iDot = Convert.ToInt32(ModulePublic.Device_fz * 60 * 2);//分段点
                // Integer division drops any remainder, so Idata shorter than one segment gives
                // empty output arrays and true.
                int SegmentNum = Convert.ToInt32(Idata.Length / iDot);//分段数
                long iReflux = 0;
                itimeLine = new int[SegmentNum];
                fBaseValue = new float[SegmentNum];
                int istarPoint = 0;
                int iendPoint = 0;

                // itimeLine holds the first sample of each segment. For example, at 6000 samples
                // per segment it holds 0, 6000, 12000 and so on.
                for (int i = 0; i <= SegmentNum - 1; i++)
                {
                    istarPoint = i * iDot;
                    iendPoint = istarPoint + iDot;
                    itimeLine[i] = istarPoint;
                    // The segment range is passed as start and end sample. The average is computed
                    // by CStatistics.
                    fBaseValue[i] = CStatistics.FindAverageY(Idata, istarPoint, iendPoint, false);
                }
                return true;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message.ToString(), "信息提示");
                return false;
            }
        }

        /// <summary>阻抗反流分析</summary>
        /// <param name="data"></param>
        /// <param name="iStart"></param>
        /// <param name="iEnd"></param>
        /// <param name="iChannel"></param>
        public void  ReluxImpedance(float[] data, long iStart, long iEnd, int iChannel)
        {
            // iEnd must lie inside data and pH data must be loaded, or nothing is recorded.
            if (iStart < 0 || iEnd >= data.Length || ModulePublic.pH_data[0] == null) return;

            //===========首先计算这个点的基线==========================
            int iBaseline  = 30 * ModulePublic.Impedance_fz;
            // The baseline window covers up to 30 s before iStart and is clipped at the start of
            // the data.
            long iBaseStar = iStart - iBaseline;
            
            if(iBaseStar <0) { iBaseStar = 0; }
            float fImpedanceValue = 0, fBaselineValue=0;
            // The window includes iStart itself. For example, at 50 Hz with iStart 2000, iBaseStar
            // is 500 and the window holds 1501 values.
            float[]  fTmpdataEvat = new float[iStart - iBaseStar+1];

            Array.Copy(data, iBaseStar, fTmpdataEvat, 0, iStart-iBaseStar +1);
            var z = fTmpdataEvat;
            var srtz = z.ToList();
            srtz.Sort();
            // For an even window this takes the upper middle value. For example, 4 values gives
            // index 2.
            fBaselineValue = srtz[(int)(iStart - iBaseStar + 1) / 2];

            //------求类型的阻抗值------
            float m_min = 20000.0F, m_max=-20000.0F;
            long lmindataNum = 0, lmaxdataNum = 0;
            bool bisTypeOne = false;
            bool bisTypeTwo = false;
            // The scan covers iStart up to but not including iEnd.
            for (long ichkCount = iStart; ichkCount < iEnd; ichkCount++)
            {
                //------判断为最小是否为Ⅱ点------
                if (m_min > data[(int)ichkCount])
                {
                    m_min = data[(int)ichkCount];
                    lmindataNum = ichkCount;
                    // Type one means the level drops below half the baseline (liquid). Type two
                    // means it rises above 1.5× baseline, at least 3000 over baseline and above
                    // 5000 (gas). Both tests look only at each new running minimum or maximum.
                    if (data[(int)lmindataNum] < fBaselineValue * 0.5)
                    {
                        bisTypeOne = true;
                    }
                }

                //------判断为极大值点是否为Ⅲ点------
                if (m_max < data[(int)ichkCount])
                {
                    m_max = data[(int)ichkCount];
                    lmaxdataNum = ichkCount;
                    if (data[(int)lmaxdataNum] > fBaselineValue * 1.5 && data[(int)lmaxdataNum] - fBaselineValue > 3000 && data[(int)lmaxdataNum] > 5000)
                    {
                        bisTypeTwo = true;
                    }
                }
            }
            //-------------样本增加容器------------
            ModulePublic.ImpedanceReflux[] ImpedanceRefluxs = ModulePublic.m_ImpedanceReflux[iChannel];
            // iwsj is the index the new entry takes, which is the old length.
            int iwsj = ImpedanceRefluxs != null ? ImpedanceRefluxs.Length : 0;

            // When neither shape is found, a one-second placeholder is stored with bflag false,
            // starting one second after iStart, so this window is not searched again.
            if (bisTypeOne == false && bisTypeTwo == false)
            {
                Array.Resize(ref ImpedanceRefluxs, (int)(iwsj + 1));
                ImpedanceRefluxs[iwsj].istart = iStart + ModulePublic.Impedance_fz;
                ImpedanceRefluxs[iwsj].ilength = (int)(ModulePublic.Impedance_fz);
                ImpedanceRefluxs[iwsj].bflag = false;
                ImpedanceRefluxs[iwsj].iRefluxType = 1;
                ImpedanceRefluxs[iwsj].bShow = false;
                ImpedanceRefluxs[iwsj].iMaxIndex = 0;
                ImpedanceRefluxs[iwsj].iMinIndex = 0;
                ImpedanceRefluxs[iwsj].fBaselineValue = fBaselineValue;
                if (ImpedanceRefluxs != null) ModulePublic.m_ImpedanceReflux[iChannel] = ImpedanceRefluxs;
            }
            else
            {
                long lBeforeNum = 0, lLastNum = 0;
                //----近端反流确认-----
                if (bisTypeOne == true && bisTypeTwo != true || bisTypeOne == true && bisTypeTwo == true)
                {
                    double  iMainHalf = 0;
                    iMainHalf = fBaselineValue * 0.5;
                    //-------逆向寻找点Ⅰ附近的点-------
                    for (long i = lmindataNum; i > iBaseStar; i--)
                    {
                        // Walking back from the minimum, the start is the first sample at or above
                        // half baseline that is still falling. The two seconds before it must all
                        // stay above half baseline, which keeps a start inside an earlier dip from
                        // being accepted.
                        if (data[(int)i] >= iMainHalf && data[(int)i - 1] > data[(int)i])
                        {
                            // bisMainHalf stays false when the start lies within two seconds of
                            // the data start, so the walk keeps going back.
                            bool bisMainHalf = false;
                            long iMainNums = 2 * ModulePublic.Impedance_fz;
                            if (i > iMainNums)
                            {
                                float[] fTmplist = new float[iMainNums];
                                float fmin = 0;
                                // The check window is the two seconds just before i, not including
                                // i.
                                Array.Copy(data, i - iMainNums, fTmplist, 0, iMainNums);
                                fmin = fTmplist.Min();
                                if (fmin > iMainHalf)
                                {
                                    bisMainHalf = true;
                                }
                            }
                            if (bisMainHalf == true)
                            {
                                lBeforeNum = i;
                                break;
                            }

                        }
                    }

                    //----向后寻找结束点----
                    int iN = 0;
                    // The search for the end may run up to 30 s past iEnd and stops at the end of
                    // data.
                    long iAfterNum = iEnd + iBaseline;
                    for (long i = lmindataNum; i < iAfterNum; i++)
                    {
                        if (i >= data.Length)
                        {
                            break;
                        }

                        // The end is the first sample at or above half baseline, counted after the
                        // minimum. Samples that drop again within two seconds are skipped. During
                        // gas events the first two seconds after the peak count as flushing and
                        // are skipped too.
                        if (data[(int)i] >= iMainHalf)
                        {
                            //-----如果反流过程中有下降点,跳过冲洗点但不该跳过反流时间-----
                            if (i + 2 * ModulePublic.Impedance_fz < iAfterNum && i + 2 * ModulePublic.Impedance_fz < data.Length && data[(int)(i + 2 * ModulePublic.Impedance_fz)] < data[(int)(i)])
                            {
                                continue;
                            }
                            // iN counts recovery samples that passed the drop test. The flushing
                            // skip applies only while fewer than two seconds of them have been
                            // seen.
                            iN++;
                            if (bisTypeTwo == true && i < lmaxdataNum + 2 * ModulePublic.Impedance_fz && iN < 2 * ModulePublic.Impedance_fz)
                            {
                                //这是冲洗点
                                continue;
                            }
                            // The end is the first recovery sample that is not part of flushing.
                            lLastNum = i;
                            break;
                        }
                    }
                }

                // When no recovery is found within 30 s after iEnd, the detected window end is
                // used.
                if (lBeforeNum > 0 && lLastNum == 0)
                {
                    lLastNum = iEnd;
                }
                if (lBeforeNum > 0 && lLastNum > 0)
                {
                    //----判断反流是否与现有的反流点相交：如果相交则已经分析过了----
                    bool bIsTmrueInstard = false;

                    // If this episode overlaps one already stored on the channel, it is dropped,
                    // so rescanning the same region does not add duplicates.
                    for (int i = 0; i < iwsj; i++)
                    {
                        ModulePublic.ImpedanceReflux tmpreflux = ModulePublic.m_ImpedanceReflux[iChannel][i];
                        if (tmpreflux.istart < lLastNum && tmpreflux.istart + tmpreflux.ilength > lBeforeNum)
                        {
                            bIsTmrueInstard = true;
                            break;
                        }
                    }
                    if (bIsTmrueInstard == false)
                    {
                        // The length is in samples and is measured from the found start to the
                        // found end, not from iStart and iEnd.
                        int iReChkLenth = Convert.ToInt32(lLastNum - lBeforeNum);
                        // Upper channels need at least one second. The last channel needs
                        // DefineRegurgitationCircle seconds.
                        bool bisLengthValid = (iChannel < ModulePublic.Impedance_channel_number - 1 && iReChkLenth >= ModulePublic.Impedance_fz)
                            || iReChkLenth >= ModulePublic.DefineRegurgitationCircle * ModulePublic.Impedance_fz;
                        if (!bisLengthValid)
                        {
                            return;
                        }
                    
                        // Type two is kept only if the peak falls inside the final episode. Types:
                        // 1 liquid, 2 gas, 3 mixed.
                        bisTypeTwo = bisTypeTwo && lmaxdataNum > lBeforeNum && lmaxdataNum < lLastNum;
                        Array.Resize(ref ImpedanceRefluxs, (int)(iwsj + 1));
                        ImpedanceRefluxs[iwsj].istart = lBeforeNum;
                        ImpedanceRefluxs[iwsj].ilength = Convert.ToInt32(lLastNum - lBeforeNum);
                        ImpedanceRefluxs[iwsj].bflag = true;
                        ImpedanceRefluxs[iwsj].iRefluxType = (bisTypeOne == true && bisTypeTwo == true) ? 3 : (bisTypeTwo == true ? 2 : 1);
                        // Whether the new episode is shown depends only on productType. The merge
                        // step can set it again later.
                        ImpedanceRefluxs[iwsj].bShow = ModulePublic.productType > 1;
                        ImpedanceRefluxs[iwsj].iMaxIndex = lmaxdataNum;
                        ImpedanceRefluxs[iwsj].iMinIndex = lmindataNum;
                        ImpedanceRefluxs[iwsj].fBaselineValue = fBaselineValue;
                       
                        //-----兼容没有ph导入的数据-----
                        float fmin_pH = 7, fmax_pH = 0, fsum_pH=0f;
                        // The pH range covers the episode from its start up to one sample before
                        // its end.
                        for (long i = lBeforeNum; i <= lLastNum - 1; i++)
                        {
                            // Without pH data, or when past its end, the pH stats stay at their
                            // starting values of 7 and 0, which gives a non-acid class.
                            if (ModulePublic.pH_data[0]==null || !(i < ModulePublic.pH_data[0].Length))
                            {
                                break;
                            }
                            if (ModulePublic.pH_data[0][i] < fmin_pH)
                            {
                                // Comparisons use the raw value but store it rounded to one
                                // decimal. For example, a raw 3.96 is stored as 4.0.
                                fmin_pH = (float)Math.Round(ModulePublic.pH_data[0][i], 1);
                            }
                            if (ModulePublic.pH_data[0][i] > fmax_pH)
                            {
                                fmax_pH = (float)Math.Round(ModulePublic.pH_data[0][i], 1);
                            }
                            fsum_pH += ModulePublic.pH_data[0][i];
                        }
                        // The average divides by the full episode length even when pH data ends
                        // early. For example, 100 samples all at pH 5 average 5.0.
                        float ifag = (float)Math.Round(fsum_pH / (lLastNum - lBeforeNum), 1);
                        // Acid type: 1 when min pH is below fAcidReflux, 2 when it is below
                        // fWeaklyAcidReflux, 3 otherwise.
                        ImpedanceRefluxs[iwsj].iAcidType = fmin_pH < ModulePublic.fAcidReflux ? 1 : (fmin_pH >= ModulePublic.fAcidReflux && fmin_pH < ModulePublic.fWeaklyAcidReflux ? 2 : 3);
                        ImpedanceRefluxs[iwsj].iMaxPH = fmax_pH;
                        ImpedanceRefluxs[iwsj].iMinPH = fmin_pH;
                        ImpedanceRefluxs[iwsj].iAvePH = ifag;
                        if (ImpedanceRefluxs != null) ModulePublic.m_ImpedanceReflux[iChannel] = ImpedanceRefluxs;
                    }
                }
                else
                {
                    // This branch stores the window itself as a shown-off type 1 candidate. It is
                    // reached when no start was found or when the window held only a gas shape.
                    Array.Resize(ref ImpedanceRefluxs, (int)(iwsj + 1));
                    ImpedanceRefluxs[iwsj].istart = iStart;
                    ImpedanceRefluxs[iwsj].ilength = Convert.ToInt32(iEnd - iStart);
                    ImpedanceRefluxs[iwsj].bflag = true;
                    ImpedanceRefluxs[iwsj].iRefluxType = 1;
                    ImpedanceRefluxs[iwsj].bShow = false;
                    ImpedanceRefluxs[iwsj].iMaxIndex = 0;
                    ImpedanceRefluxs[iwsj].iMinIndex = 0;
                    ImpedanceRefluxs[iwsj].fBaselineValue = fBaselineValue;
                    if (ImpedanceRefluxs != null) ModulePublic.m_ImpedanceReflux[iChannel] = ImpedanceRefluxs;
                }
            }
        }

        /// <summary> 计算液体反流</summary>
        /// <param name="data"></param>
        /// <param name="fBvalue"></param>
        /// <param name="istart"></param>
        /// <param name="iend"></param>
        /// <returns></returns>
        public bool CalLiquidReflux(float[] data, float fBvalue, int istart, int iend)
        {
            try
            {
                if (data == null)
                {
                    return false;
                }
                float fBaseline = fBvalue;
                float fFactor = fBvalue;

                bool bisTrue = true;
                int ilenth = 0; // 数组大小

                // Clamping iend keeps the outer loop inside data, but data[j] can still read index
                // iend.
                if (iend > data.Length)
                {
                    iend = data.Length;
                }

                // The temporary list is cleared first, so callers see only the episodes from this
                // call.
                ModulePublic.tmpImpedanceReflux = null;
                float fTmpValue = 0.0F;
                // Each pass stores an episode starting at i and then jumps to its end.
                for (long i = istart; i <= iend - 1; i++)
                {
                    if (!(i < data.Length))
                    {
                        break;
                    }
                    float fAverageY = 0.0F;
                    long j = i;
                    bisTrue = true;
                    fTmpValue = 0.0F;

                    if (j > data.Length)
                    {
                        bisTrue = false;
                        break;
                    }

                    // Every pass adds one entry, whether or not the signal is below the baseline
                    // at i.
                    Array.Resize(ref ModulePublic.tmpImpedanceReflux, ilenth + 1);
                    while (bisTrue)
                    {
                        // j stops at iend, but data[j] can still read index iend, which is past
                        // the array when iend equals data.Length.
                        if (j < iend)  //防止死循环
                        {
                            j = j + 1;
                            fTmpValue += data[j];
                            // This is the running mean of data from i + 1 through j.
                            fAverageY = fTmpValue / (j - i);

                            //------反流过程：两个条件满足或者其一满足就判断为反流过程------
                            if (data[j] > fBaseline * 0.5 && fAverageY <= fBaseline * 0.5 || fAverageY > fBaseline * 0.5)
                            {
                                bisTrue = false;
                            } 
                        }
                        else
                        {
                            bisTrue = false;
                        }
                    }

                    ModulePublic.tmpImpedanceReflux[ilenth].istart = i;
                    // The stored length ends one sample before j, where the stop condition was
                    // met.
                    ModulePublic.tmpImpedanceReflux[ilenth].ilength = Convert.ToInt32((j - 1) - i);
                    ModulePublic.tmpImpedanceReflux[ilenth].bflag = true;
                    ModulePublic.tmpImpedanceReflux[ilenth].iRefluxType = 1;
                    ModulePublic.tmpImpedanceReflux[ilenth].bShow = false;

                    float fmin_pH = 7, fmax_pH = 0,fag_pH=0;
                    for (long k = i; k <= j - 1; k++)
                    {
                        // ModulePublic.pH_data[0] is read directly here, so it has to be loaded
                        // before this is called.
                        if (!(k < ModulePublic.pH_data[0].Length))
                        {
                            break;
                        }
                        //==========计算pH==========
                        if (ModulePublic.pH_data[0][k] < fmin_pH)
                        {
                            fmin_pH = (float)Math.Round(ModulePublic.pH_data[0][k], 1);
                        }
                        if (ModulePublic.pH_data[0][k] > fmax_pH)
                        {
                            fmax_pH = (float)Math.Round(ModulePublic.pH_data[0][k], 1);
                        }
                        fag_pH = fag_pH + ModulePublic.pH_data[0][k];
                    }

                    // The sum covers i through j − 1, which is j − i samples, so this is the plain
                    // mean.
                    float iafg = (float)Math.Round((double)(fag_pH / (j - i)), 1);
                    ModulePublic.tmpImpedanceReflux[ilenth].iAcidType =
                        (fmin_pH < ModulePublic.fAcidReflux
                            ? 1
                           : fmin_pH >= ModulePublic.fAcidReflux && fmin_pH < ModulePublic.fWeaklyAcidReflux
                                ? 2
                                : 3);
                    ModulePublic.tmpImpedanceReflux[ilenth].iMaxPH = fmax_pH;
                    ModulePublic.tmpImpedanceReflux[ilenth].iMinPH = fmin_pH;
                    ModulePublic.tmpImpedanceReflux[ilenth].iAvePH = iafg;
                    ilenth = ilenth + 1;
                    // With i set to j, the loop's i++ starts the next episode one sample after
                    // this one's stop point.
                    i = j;
                }

                return true;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message.ToString(), "CalLiquidReflux_ERROR");
                return false;
            }
        }
        /// <summary>
        /// Finds liquid episodes as runs whose mean stays at or below half of fBvalue. The start
        /// needs a sample at or below half whose DefineRefluxCircle-second mean is also at or below
        /// half.
        /// </summary>
        public bool CalLiquidReflux_old(float[] data, float fBvalue, int istart, int iend)
        {
            try
            {
                if (data == null)
                {
                    return false;
                }
                float fBaseline = fBvalue;
                float fFactor = fBvalue;

                bool bisTrue = false;
                int ilenth = 0; // 数组大小
                ModulePublic.tmpImpedanceReflux = null;
                for (int i = istart; i <= iend - 1; i++)
                {
                    // tmpImpedanceReflux is null here, so this write throws on the first pass and
                    // the method reports through the catch.
                    ModulePublic.tmpImpedanceReflux[ilenth].fBaselineValue = fBaseline;
                    // A sample at or below half of fFactor, which equals the baseline here, is the
                    // entry test for a liquid episode.
                    if (data[i] <= fFactor * 0.5)
                    {
                        float fAverageY = 0.0F;
                        // The first window covers DefineRefluxCircle seconds at Device_fz samples
                        // per second.
                        long j = (long)(i + ModulePublic.Device_fz * ModulePublic.DefineRefluxCircle);

                        // A first window that runs past the data ends the whole scan, not just
                        // this candidate.
                        if (j > data.Length)
                        {
                            bisTrue = false;
                            break;
                        }
                        fAverageY = CStatistics.FindAverageY(data, i, (int)j, true);
                        // Only a first window whose mean stays low opens an episode; otherwise the
                        // scan moves on one sample.
                        if (fAverageY <= fBaseline * 0.5)
                        {
                            bisTrue = true;
                            Array.Resize(ref ModulePublic.tmpImpedanceReflux, ilenth + 1);
                            while (bisTrue)
                            {
                                if (j < iend)  //防止死循环
                                {
                                    j = j + 1;
                                    // The mean is recomputed over the whole span from i to j at
                                    // every step.
                                    fAverageY = CStatistics.FindAverageY(data, i, (int)j, true);
                                    if (fAverageY > fBaseline * 0.5)
                                    {
                                        bisTrue = false;
                                    }
                                }
                                else
                                {
                                    bisTrue = false;
                                }
                            }


                            // Start and length follow the same convention as CalLiquidReflux,
                            // ending one sample before j.
                            ModulePublic.tmpImpedanceReflux[ilenth].istart = i;
                            ModulePublic.tmpImpedanceReflux[ilenth].ilength = Convert.ToInt32((j - 1) - i);
                            ModulePublic.tmpImpedanceReflux[ilenth].bflag = true;
                            ModulePublic.tmpImpedanceReflux[ilenth].iRefluxType = 1;
                            ModulePublic.tmpImpedanceReflux[ilenth].bShow = false;
                            ModulePublic.tmpImpedanceReflux[ilenth].fBaselineValue = fBaseline;

                            float fmin_pH = 7, fmax_pH = 0, fsum_pH = 0;
                            for (long k = i; k <= j - 1; k++)
                            {
                                if (!(k < ModulePublic.pH_data[0].Length))
                                {
                                    break;
                                }
                                //==========计算pH==========
                                if (ModulePublic.pH_data[0][k] < fmin_pH)
                                {
                                    fmin_pH = (float)Math.Round(ModulePublic.pH_data[0][k], 1);
                                }
                                if (ModulePublic.pH_data[0][k] > fmax_pH)
                                {
                                    fmax_pH = (float)Math.Round(ModulePublic.pH_data[0][k], 1);
                                }
                                fsum_pH = fsum_pH + ModulePublic.pH_data[0][k];
                            }
                            float iafg = (float)Math.Round((double)(fsum_pH / (j - i)), 1);
                            ModulePublic.tmpImpedanceReflux[ilenth].iAcidType =
                                (fmin_pH < ModulePublic.fAcidReflux
                                    ? 1
                                    : fmin_pH >= ModulePublic.fAcidReflux && fmin_pH < ModulePublic.fWeaklyAcidReflux
                                        ? 2
                                        : 3);
                            ModulePublic.tmpImpedanceReflux[ilenth].iMaxPH = fmax_pH;
                            ModulePublic.tmpImpedanceReflux[ilenth].iMinPH = fmin_pH;
                            ModulePublic.tmpImpedanceReflux[ilenth].iAvePH = iafg;
                            ilenth = ilenth + 1;
                            // The next candidate is tested one sample after j.
                            i = (int)j;

                        }

                    }
                }

                return true;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message.ToString(), "CalLiquidReflux_ERROR");
                return false;
            }
        }

        /// <summary>
        /// 计算气体反流
        /// </summary>
        /// <param name="data"></param>
        /// <param name="fBvalue"></param>
        /// <param name="istart"></param>
        /// <param name="iend"></param>
        /// <returns></returns>
        public bool CalGASReflux_old(float[] data, float fBvalue, int istart, int iend)
        {
            try
            {
                if (data == null)
                {
                    return false;
                }
                float fBaseline = fBvalue;

                bool bisTrue = false;
                int ilenth = 0; // 数组大小
                long ipkStartTime = istart;
                ModulePublic.tmpImpedanceReflux = null;

                // A gas episode starts at a sample of at least 1.5× baseline and above 5000, where
                // the average over the next DefineRefluxCircle seconds is also at least 1.5×
                // baseline and above 5000. It extends while the average stays at or above 1.5×
                // baseline.
                for (int i = istart; i <= iend - 1; i++)
                {
                    if (data[i] >= fBaseline * 1.5)
                    {
                        // ipkStartTime is set by the 1.5× test alone, before the 5000 test, but
                        // here it always ends up equal to i.
                        ipkStartTime = i;
                        if (data[i] > 5000)
                        {

                            float fAverageY = 0.0F;
                            // The initial window covers DefineRefluxCircle seconds, as in the
                            // liquid version.
                            long j = i + (long)(ModulePublic.Device_fz * ModulePublic.DefineRefluxCircle);

                            // A window past the end of the data stops the scan.
                            if (j > data.Length)
                            {
                                bisTrue = false;
                                break;
                            }
                            fAverageY = CStatistics.FindAverageY(data, i, (int)j, true);
                            if (fAverageY >= fBaseline * 1.5 & fAverageY > 5000)
                            {
                                //' 如果平均值bigger than 1.5*基线值，then 它的阻抗类型为符合
                                //' a reflux with gas special character.
                                bisTrue = true;
                                Array.Resize(ref ModulePublic.tmpImpedanceReflux, ilenth + 1);
                                while (bisTrue)
                                {
                                    if (j < iend)   //防止死循环
                                    {
                                        j = j + 1;
                                        // The episode grows one sample at a time while its whole
                                        // mean stays at or above 1.5× baseline.
                                        fAverageY = CStatistics.FindAverageY(data, i, (int)j, true);
                                        if (fAverageY < fBaseline * 1.5)
                                        {
                                            bisTrue = false;
                                        }
                                    }
                                    else
                                    {
                                        bisTrue = false;
                                    }
                                }

                                // The start is ipkStartTime, which equals i for an accepted
                                // episode.
                                ModulePublic.tmpImpedanceReflux[ilenth].istart = ipkStartTime;
                                ModulePublic.tmpImpedanceReflux[ilenth].ilength = Convert.ToInt32((Convert.ToInt32(j - 1))
                                                                                        - ipkStartTime);
                                ModulePublic.tmpImpedanceReflux[ilenth].bflag = true;
                                ModulePublic.tmpImpedanceReflux[ilenth].iRefluxType = 2;//------气体反流增加类型------
                                ModulePublic.tmpImpedanceReflux[ilenth].bShow = false;
                                float fmin_pH = 7, fmax_pH = 0, fsum_pH = 0;
                                // The pH statistics cover i through j − 1.
                                for (long k = i; k <= j - 1; k++)
                                {
                                    if (!(k < ModulePublic.pH_data[0].Length))
                                    {
                                        break;
                                    }
                                    //==========计算pH==========
                                    if (ModulePublic.pH_data[0][k] < fmin_pH)
                                    {
                                        fmin_pH = (float)Math.Round(ModulePublic.pH_data[0][k], 1);
                                    }
                                    if (ModulePublic.pH_data[0][k] > fmax_pH)
                                    {
                                        fmax_pH = (float)Math.Round(ModulePublic.pH_data[0][k], 1);
                                    }
                                    fsum_pH = fsum_pH + ModulePublic.pH_data[0][k];
                                }
                                float iafg = (float)Math.Round((double)(fsum_pH / (j - i)), 1);
                                ModulePublic.tmpImpedanceReflux[ilenth].iAcidType =
                                    (fmin_pH < ModulePublic.fAcidReflux
                                        ? 1
                                        : fmin_pH >= ModulePublic.fAcidReflux && fmin_pH < ModulePublic.fWeaklyAcidReflux
                                            ? 2
                                            : 3);
                                ModulePublic.tmpImpedanceReflux[ilenth].iMaxPH = fmax_pH;
                                ModulePublic.tmpImpedanceReflux[ilenth].iMinPH = fmin_pH;
                                ModulePublic.tmpImpedanceReflux[ilenth].iAvePH = iafg;
                                ilenth = ilenth + 1;
                                // The scan resumes one sample after j.
                                i = (int)j;
                            }
                        }
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message.ToString(), "CalLiquidReflux_ERROR");
                return false;
            }

        }

        /// <summary>
        /// 计算气体反流
        /// </summary>
        /// <param name="data"></param>
        /// <param name="fBvalue"></param>
        /// <param name="istart"></param>
        /// <param name="iend"></param>
        /// <returns></returns>
        public bool CalGASReflux(float[] data, float fBvalue, int istart, int iend)
        {
            try
            {
                if (data == null)
                {
                    return false;
                }
                float fBaseline = fBvalue;

                bool bisTrue = false;
                int ilenth = 0; // 数组大小

                ModulePublic.tmpImpedanceReflux = null;
                // FindMaxY is given the last index iend − 1 as its end. If the peak minus the
                // baseline is 3000 or less, no episodes are stored and the method returns true.
                float fTmpValue = CStatistics.FindMaxY(data, istart, iend - 1);
                // The scan runs only if the peak rises more than 3000 above baseline. Each window
                // of 3 s whose average is at least 1.5× baseline starts an episode.
                if ((fTmpValue - fBvalue) > 3000.0F)
                {
                    for (int i = istart; i <= iend - 1; i++)
                    {
                        float fAverageY = 0.0F;
                        // Each candidate window is 3 s long at Device_fz.
                        long j = i + ModulePublic.Device_fz * 3;

                        // A window past the data ends the scan for every remaining sample.
                        if (j > data.Length)
                        {
                            bisTrue = false;
                            break;
                        }
                        fAverageY = CStatistics.FindAverageY(data, i, (int)j, true);
                        // The average over the window must reach 1.5× baseline. For example, a
                        // baseline of 2000 needs an average of at least 3000.
                        if (fAverageY >= fBaseline * 1.5)
                        {
                            //' 如果平均值bigger than 1.5*基线值，then 它的阻抗类型为符合
                            //' a reflux with gas special character.
                            bisTrue = true;
                            Array.Resize(ref ModulePublic.tmpImpedanceReflux, ilenth + 1);
                            while (bisTrue)
                            {
                                if (j < iend)   //防止死循环
                                {
                                    j = j + 1;
                                    fAverageY = CStatistics.FindAverageY(data, i, (int)j, true);
                                    // This extension stops when the average falls below 1.5×
                                    // baseline.
                                    if (fAverageY < fBaseline * 1.5)
                                    {
                                        bisTrue = false;
                                    }
                                }
                                else
                                {
                                    bisTrue = false;
                                }
                            }

                            // The start is the first sample of the window that met the test.
                            ModulePublic.tmpImpedanceReflux[ilenth].istart = i;
                            ModulePublic.tmpImpedanceReflux[ilenth].ilength = Convert.ToInt32((Convert.ToInt32(j - 1)) - i);
                            ModulePublic.tmpImpedanceReflux[ilenth].bflag = true;
                            ModulePublic.tmpImpedanceReflux[ilenth].iRefluxType = 2;//------气体反流增加类型------
                            ModulePublic.tmpImpedanceReflux[ilenth].bShow = false;
                            // The pH limits start at 7 and 0, so a span with no pH data keeps them
                            // and is classed by its starting minimum of 7.
                            float fmin_pH = 7, fmax_pH = 0,fsum_pH=0;
                            for (long k = i; k <= j - 1; k++)
                            {
                                if (!(k < ModulePublic.pH_data[0].Length))
                                {
                                    break;
                                }
                                //==========计算pH==========
                                if (ModulePublic.pH_data[0][k] < fmin_pH)
                                {
                                    fmin_pH = (float)Math.Round(ModulePublic.pH_data[0][k], 1);
                                }
                                if (ModulePublic.pH_data[0][k] > fmax_pH)
                                {
                                    fmax_pH = (float)Math.Round(ModulePublic.pH_data[0][k], 1);
                                }
                                fsum_pH = fsum_pH + ModulePublic.pH_data[0][k];
                            }


                            float iafg = (float)Math.Round((double)(fsum_pH / (j - i)), 1);
                            ModulePublic.tmpImpedanceReflux[ilenth].iAcidType =
                                (fmin_pH < ModulePublic.fAcidReflux
                                    ? 1
                                    : fmin_pH >= ModulePublic.fAcidReflux && fmin_pH < ModulePublic.fWeaklyAcidReflux
                                        ? 2
                                        : 3);
                            ModulePublic.tmpImpedanceReflux[ilenth].iMaxPH = fmax_pH;
                            ModulePublic.tmpImpedanceReflux[ilenth].iMinPH = fmin_pH;
                            ModulePublic.tmpImpedanceReflux[ilenth].iAvePH = iafg;
                            ilenth = ilenth + 1;
                            // The next window starts one sample after j.
                            i = (int)j;
                        }
                    }
                }

                return true;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message.ToString(), "CalLiquidReflux_ERROR");
                return false;
            }

        }

        /// <summary>食管远端/近端反流分析,反流得高低的分析</summary>
        /// <param name="data">数据集</param>
        /// <param name="PeakStyle">分析类型[0：反流类型、1：气体吞咽类型、2：蠕动分析（默认）]</param>
        /// <returns>返回一个Int数组</returns> 
        public static int[] FindPeaksTest(float[] data, int PeakStyle) {
            if (data == null) return null;

            // 创建集合对象
            List<int> rebackStartPeak = new List<int>();
            // The front window is analysiscycle seconds and the back window is
            // DefineRegurgitationCircle seconds. data must be longer than both together, or
            // Array.Copy throws.
            int badge = ClsBaseline.analysiscycle * ModulePublic.Impedance_fz;//基线统计分析数据包数量
            int badge2 = (int)ModulePublic.DefineRegurgitationCircle * ModulePublic.Impedance_fz;//反流统计分析数据包数量

            float[] dFrontBaselineValue = new float[badge];//反流之前基线统计数据包
            float[] dBackBaselineValue = new float[badge2];//反流之后基线统计数据包
            Array.Copy(data, 0, dFrontBaselineValue, 0, badge);
            Array.Copy(data, badge, dBackBaselineValue, 0, badge2);

            // These starting averages cover the first analysiscycle seconds and the
            // DefineRegurgitationCircle seconds after them.
            float dFrontBaseline = dFrontBaselineValue.Average();//反流之前基线统计均值
            float dBackBaseline = dBackBaselineValue.Average();//反流之后基线统计均值
            bool bIsReflux = false;//是否反流
            int iReflux = 0;

            // The loop stops badge2 samples before the end, so the forward window never reads past
            // the data.
            for (int i = badge; i < data.Length - badge2; i++) {
                //判断该区域是否存在突变点（反流点）
                if (!bIsReflux) {
                    // A reflux opens when the following average drops more than 50% below the
                    // preceding one and stays under 1500. It closes when the two differ by less
                    // than 50%, and the recorded peak is the midpoint.
                    if (dFrontBaseline > dBackBaseline && ClsBaseline.CalculateDifferencePercentage(dBackBaseline, dFrontBaseline) > 50 && dBackBaseline < 1500) {
                        iReflux = i;
                        bIsReflux = true;
                    }
                }
                else {
                    //如果不存在突变点，则停止继续寻找峰点
                    if (ClsBaseline.CalculateDifferencePercentage(dBackBaseline, dFrontBaseline) < 50) {
                        // The recorded peak is the midpoint between opening and closing. For
                        // example, opening at 1000 and closing at 1300 gives 1150.
                        rebackStartPeak.Add((i + iReflux) / 2);
                        bIsReflux = false;
                    }
                }

                //移动点位，计下一个数据点的基线值
                dFrontBaseline = (dFrontBaseline * badge + data[i] - data[i - badge]) / badge;
                dBackBaseline = (dBackBaseline * badge2 + data[i + badge2] - data[i]) / badge2;

            }

            return rebackStartPeak.ToArray();
        }

        /// <summary>食管远端/近端反流分析 一阶差分求极值</summary>
        /// <param name="data">数据集</param>
        /// <param name="PeakStyle">分析类型[0：反流类型、1：气体吞咽类型、2：蠕动分析（默认）]</param>
        /// <returns>返回一个Int数组</returns>        
        public static int[] FindPeaks(float[] data, int PeakStyle)
        {
            //对原始数据进行一阶差分运算（求导变换）得到的新的数组
            double[] X_Log1 = new double[data.Length - 1];
            //【一阶差分】
            for (int i = 0; i < X_Log1.Length; i++)
            {
                // The sign of the first difference marks rising (1), flat (0) or falling (−1). A
                // zero takes the sign of its next neighbour, or of its previous one at the end.
                X_Log1[i] = data[i + 1] - data[i];
            }

            //大于0的替换为1，等于0的替换为0，小于0的替换为-1，得到新的数组
            int[] X_Log2 = new int[X_Log1.Length];
            // X_Log2 holds only −1, 0 or 1, taken from the sign of each difference.
            for (int i = 0; i < X_Log2.Length; i++)
            {
                if (X_Log1[i] > 0) X_Log2[i] = 1;
                else if (X_Log1[i] == 0) X_Log2[i] = 0;
                else X_Log2[i] = -1;
            }

            //由于为前后比较，所以如果存在0值，以相邻的值替换，即修改数组内0为1/-1/0
            for (int i = 0; i <= X_Log2.Length - 1; i++)
            {
                // Zeros are replaced from left to right using the neighbour's current value. For
                // example, signs [1, 0, 0, −1] become [1, 0, −1, −1], so only the last zero in a
                // run takes a sign.
                if (X_Log2[i] == 0)
                {
                    if (i == X_Log2.Length - 1)
                    {
                        if (X_Log2[i - 1] > 0)
                        {
                            X_Log2[i] = 1;
                        }
                        else if (X_Log2[i - 1] < 0)
                        {
                            X_Log2[i] = -1;
                        }
                    }
                    else
                    {
                        if (X_Log2[i + 1] > 0)
                        {
                            X_Log2[i] = 1;
                        }
                        else if (X_Log2[i + 1] < 0)
                        {
                            X_Log2[i] = -1;
                        }
                    }
                }
            }

            //创建集合对象
            List<int> rebackStartPeak = new List<int>();

            //对一阶差分后取符号的新数组进行统计
            for (int i = 0; i != X_Log2.Length - 1; i++)
            {
                // Each step compares the sign change between difference i and difference i + 1.
                // The sample between them is data[i + 1].
                bool bisTrue = false;//反流点限定
                if (PeakStyle == (int)ModulePublic.AIFlag.AIFewFlash)
                {
                    // A change of −2 marks rising then falling, which is a local maximum.
                    if (X_Log2[i + 1] - X_Log2[i] == -2)
                    {
                        bisTrue = true;
                    }
                }
                else if (PeakStyle == (int)ModulePublic.AIFlag.AIAlot)
                {
                    // Only AIAlot yields results: a local minimum (falling then rising) below 1000
                    // is added as index i + 1. The other styles set a flag that is never used.
                    if (X_Log2[i + 1] - X_Log2[i] == 2)
                    {
                        bisTrue = true;
                        // For example, data 1200, 800, 900 gives signs −1 and 1, a change of 2,
                        // and data[1] = 800 is below 1000, so index 1 is added.
                        if (data[i + 1] < 1000)
                        {
                            rebackStartPeak.Add(i + 1);
                        }
                    }
                }
                else if (PeakStyle == (int)ModulePublic.AIFlag.AIPeristalsis)
                {
                    // An absolute change of 2 marks either a maximum or a minimum.
                    if (Math.Abs(X_Log2[i + 1] - X_Log2[i]) == 2)
                    {
                        bisTrue = true;
                    }
                }

            }
            return rebackStartPeak.ToArray();
        }

        /// <summary> 判断酸反流</summary>
        /// <param name="data"></param>
        /// <param name="tstart"></param>
        /// <param name="tend"></param>
        /// <returns></returns>
        public bool CalAcidRefluxEvent(float[] data, long[] tstart, long[] tend)
        {
            try
            {
                if (tstart == null || tend == null)
                {
                    return false;
                }
                // wait5second holds three seconds of samples at Device_fz.
                int wait5second = 3 * ModulePublic.Device_fz;
                int iDefineRefluxCircle = 10 * ModulePublic.Device_fz;

                bool bisTrue = false;
                long iRefluxLenth = 0;
                long j = 0;
                for (int dr = 0; dr <= tstart.Length - 1; dr++)
                {
                    //' 3~13秒
                    long i = Convert.ToInt64(tstart[dr] - 13 * ModulePublic.Device_fz);
                    // The baseline is averaged from 13 s to 3 s before the episode start, with
                    // both ends clipped at 0. For example, a start of 2000 at 50 Hz gives 1350 to
                    // 1850.
                    long i1 = Convert.ToInt64(tstart[dr] - 3 * ModulePublic.Device_fz);
                    if (i < 0)
                    {
                        i = 0;
                    }
                    if (i1 < 0)
                    {
                        i1 = 0;
                    }
                    float fBaselineValue = 0.0F;
                    // Both window ends are passed to FindAverageY, which computes the mean.
                    fBaselineValue = CStatistics.FindAverageY(data, (int)i, (int)i1, false);

                    //-----
                    i = Convert.ToInt64(tstart[dr] - wait5second);
                    // The search starts 3 s before the episode and never before sample 0.
                    if (!(i > 0))
                    {
                        i = 0;
                    }

                    // The search limit is 3 s past the episode end, clipped to the pH data length
                    // even though data is scanned.
                    i1 = Convert.ToInt64(tend[dr] + 3 * ModulePublic.Device_fz);
                    if (i1 > ModulePublic.pH_data[0].Length)
                    {
                        i1 = ModulePublic.pH_data[0].Length;
                    }
                    bisTrue = false;
                    // Each i2 opens a 3 s window. The first one whose mean is at or below half the
                    // baseline starts the acid episode.
                    for (long i2 = i; i2 <= tend[dr] + 3 * ModulePublic.Device_fz; i2++)
                    {
                        float fAverageY = 0.0F;
                        // The average covers the 3 s window that starts at i2, and the scan ends
                        // where that window would be empty.
                        long iWindowEnd = Math.Min(i2 + 3 * ModulePublic.Device_fz, i1);
                        if (iWindowEnd <= i2) break;
                        fAverageY = CStatistics.FindAverageY(data, (int)i2, (int)iWindowEnd, true);
                        if (fAverageY <= fBaselineValue * 0.5)
                        {
                            //'如果小于1/2基线值
                            bisTrue = true;
                            // AciRefluxImpedance is resized from 1 on each call, so earlier
                            // results are overwritten from index 0.
                            Array.Resize(ref ModulePublic.AciRefluxImpedance, (int)(iRefluxLenth + 1));
                            ModulePublic.AciRefluxImpedance[iRefluxLenth].fBaselineValue = fBaselineValue;
                            // Growth starts from the end of the 3 s window that met the test.
                            j = i2 + 3 * ModulePublic.Device_fz;
                            while (bisTrue)
                            {
                                if (j < i1)
                                {
                                    j = j + 1;
                                    // The growing mean covers i2 + 1 through j and stops at the
                                    // first step whose mean rises above half the baseline.
                                    fAverageY = CStatistics.FindAverageY(data, (int)i2 + 1, (int)j, true);
                                    if (fAverageY > fBaselineValue * 0.5)
                                    {
                                        bisTrue = false;
                                    }
                                }
                                else
                                {
                                    bisTrue = false;
                                }
                            }

                            // The stored episode starts one sample after i2 and ends one sample
                            // before j.
                            ModulePublic.AciRefluxImpedance[iRefluxLenth].istart = i2 + 1;
                            ModulePublic.AciRefluxImpedance[iRefluxLenth].ilength = Convert.ToInt32(Convert.ToInt32(j - 1) - i2 - 1);
                            ModulePublic.AciRefluxImpedance[iRefluxLenth].bflag = true;
                            iRefluxLenth = iRefluxLenth + 1;
                            // Only one acid episode is stored for each entry of tstart.
                            break;
                        }
                    }
                }
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>如果达到阈值则开始进入一个比较，和其他通道比较
        /// </summary>
        /// <param name="data"></param>
        /// <param name="istart"></param>
        /// <param name="iend"></param>
        /// <param name="iChan"></param>
        /// <param name="h"></param>
        public bool CalAnotherChannelReflux(float[] data, long istart, long iend, int iChan, int h)
        {
            try
            {
                // There is no clipping, so a start less than 13 s into the data gives negative
                // indexes. The catch then returns false.
                long i = Convert.ToInt64(istart - 13 * ModulePublic.Device_fz);
                long i1 = Convert.ToInt64(istart - 3 * ModulePublic.Device_fz);

                // The baseline window runs from 13 s to 3 s before istart.
                float fBaselineValue = CStatistics.FindAverageY(data, (int)i, (int)i1, false);
                long j = 0, j1 = 0;
                j = -100;
                j1 = -100;
                //====重新定位开始反流点======
                for (long j2 = istart; j2 <= iend; j2++)
                {
                    // When no sample falls below half baseline, j or j1 stays −100 and is stored
                    // as is.
                    if (data[(int)j2] <= fBaselineValue * 0.5 && j == -100)
                    {
                        j = j2;
                        break;
                    }
                }
                //-----重新定位结束反流点====
                for (long j3 = iend; j3 >= istart; j3--)
                {
                    // Searching backward from iend, the new end is the last sample strictly below
                    // half the baseline. The test is strict here but not at the start.
                    if (data[(int)j3] < fBaselineValue * 0.5 && j1 == -100)
                    {
                        j1 = j3;
                        break;
                    }
                }

                // This overwrites slot h in place, so m_ImpedanceReflux[iChan] must already hold
                // an entry at h.
                ModulePublic.m_ImpedanceReflux[iChan][h].istart = j;
                ModulePublic.m_ImpedanceReflux[iChan][h].ilength = (int)(j1 - j);
                ModulePublic.m_ImpedanceReflux[iChan][h].bflag = true;
                ModulePublic.m_ImpedanceReflux[iChan][h].fBaselineValue = fBaselineValue;

                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary> PSPW统计</summary>
        public bool CalImpedancePSPW() {
            // Nothing happens unless merged results exist for channel 0, and the method returns
            // false in every case.
            if (ModulePublic.m_ImpedanceRefluxResult != null && ModulePublic.m_ImpedanceRefluxResult[0] != null)
            {
                if (ModulePublic.m_ImpedancePSPWReslut == null)
                {
                    // The outer array is fixed at 6 channels, while the inner loops use
                    // Impedance_channel_number.
                    ModulePublic.m_ImpedancePSPWReslut = new ModulePublic.ImpedancePSPW[6][];
                    for (int i = 0; i < ModulePublic.Impedance_channel_number; i++) ModulePublic.m_ImpedancePSPWReslut[i] = new ModulePublic.ImpedancePSPW[ModulePublic.m_ImpedanceRefluxResult[i].Length];

                }
                else
                {
                    // On later calls the arrays are resized to the current result counts and only
                    // their flags are cleared. Other fields keep their earlier values until they
                    // are overwritten.
                    for (int i = 0; i < ModulePublic.Impedance_channel_number; i++)
                    {
                        if (ModulePublic.m_ImpedanceRefluxResult[i] == null) continue;
                        Array.Resize(ref ModulePublic.m_ImpedancePSPWReslut[i], ModulePublic.m_ImpedanceRefluxResult[i].Length);
                        for (int j = 0; j < ModulePublic.m_ImpedancePSPWReslut[i].Length; j++)
                        {
                            ModulePublic.m_ImpedancePSPWReslut[i][j].bflag = false;
                            ModulePublic.m_ImpedancePSPWReslut[i][j].bShow = false;
                        }
                    }
                }

                // The summary array gets one slot per merged reflux, with the same index as
                // m_ImpedanceRefluxResult.
                if (ModulePublic.sumImpedancePSPW == null)
                {
                    ModulePublic.sumImpedancePSPW = new ModulePublic.ImpedancePSPW[ModulePublic.m_ImpedanceRefluxResult[0].Length];
                }
                else
                {
                    Array.Resize(ref ModulePublic.sumImpedancePSPW, ModulePublic.m_ImpedanceRefluxResult[0].Length);
                    for (int i = 0; i < ModulePublic.sumImpedancePSPW.Length; i++)
                    {
                        ModulePublic.sumImpedancePSPW[i].bflag = false;
                        ModulePublic.sumImpedancePSPW[i].bShow = false;
                    }
                }

                //对所有反流点进行PSPW分析
                if (ModulePublic.m_ImpedanceRefluxResult[ModulePublic.Impedance_channel_number - 1] != null)
                {
                    // These per-reflux variables are reset at the top of each pass, so no channel
                    // search sees another reflux's state.
                    long firstIndex = 0, lastIndex = 0;
                    int currentIndex = -1;
                    int oldIndexObject = 0;
                    int iRisingCount = 0;
                    long pspwStart = 0;
                    long pspwEnd = 0;

                    ModulePublic.ImpedanceReflux[] arrRefluxs;
                    arrRefluxs = ModulePublic.m_ImpedanceRefluxResult[ModulePublic.Impedance_channel_number - 1];
                    // The progress bar moves 30 units spread over all refluxes, starting from its
                    // current value.
                    int initTimestamp = clsCloud.progressBarAnalysisValue;
                    float progressBarRank = (float)30 / arrRefluxs.Length;
                    for (int i = 0; i < arrRefluxs.Length; i++)
                    {
                        firstIndex = 0;
                        lastIndex = 0;
                        currentIndex = -1;
                        oldIndexObject = 0;
                        iRisingCount = 0;
                        pspwStart = 0;
                        pspwEnd = 0;

                        // Only shown, numbered refluxes are searched. The search window starts at
                        // the reflux end and runs iSwallowRange seconds. It is skipped when the
                        // next reflux ends inside it.
                        if (arrRefluxs[i].bShow && arrRefluxs[i].iRefluxNo > 0)
                        {
                            // The search begins where the merged reflux on the bottom channel
                            // ends.
                            firstIndex = arrRefluxs[i].istart + arrRefluxs[i].ilength;//搜索开始寻找的点
                            // The window is iSwallowRange seconds long. For example, 30 s at 50 Hz
                            // spans 1500 samples.
                            lastIndex = firstIndex + ModulePublic.iSwallowRange * ModulePublic.Impedance_fz;//在这个范围内寻找
                            if (i < arrRefluxs.Length - 1) //要寻找后面的反流
                            {
                                {
                                    long nextTimeStamp = arrRefluxs[i + 1].istart + arrRefluxs[i + 1].ilength;

                                    // The next reflux's end is used, not its start, so a swallow
                                    // window that overlaps the next reflux's end is dropped.
                                    if (lastIndex >= nextTimeStamp)
                                    {
                                        //如果范围内有下一个反流，那么不算这个
                                        continue;
                                    }
                                }
                            }

                            // The window is clipped to the end of the impedance data.
                            if (lastIndex >= ModulePublic.Impedance_data_length) //寻找的时间点大于数据的最后一点
                            {
                                lastIndex = ModulePublic.Impedance_data_length; //那么从反流结束的点到数据的最后一点来寻找
                            }

                            // currentIndex ties every channel's PSPW and the summary entry to the
                            // same result slot.
                            currentIndex = i;
                            long lastRazeIndex = 0;

                            // Ten flags, one per channel, record which channels passed the strict
                            // half-value test.
                            bool[] tmpOldStruct = new bool[10];

                            // Channels are scanned bottom to top. lastIndex shrinks to each PSPW
                            // end found, so upper channels must find their swallow before the
                            // lower one ends.
                            for (int s = ModulePublic.Impedance_channel_number - 1; s >= 0; s--)//必须从下到上
                            {
                                // Each channel uses its own merged entry at this result index,
                                // including that entry's baseline.
                                ModulePublic.ImpedanceReflux reflux = ModulePublic.m_ImpedanceRefluxResult[s][currentIndex];
                                // lastIndex may have shrunk on a lower channel, so upper channels
                                // search a shorter span.
                                long refluxlength = lastIndex - firstIndex;
                                float[] tmpdatalist;
                                if (ModulePublic.Impedance_data == null) return false;
                                // The window is copied from firstIndex for refluxlength samples.
                                tmpdatalist = ModulePublic.Impedance_data[s].Skip((int)firstIndex).Take((int)refluxlength).ToArray();
                                float istartblval = 100000;
                                long istartblindex = 0;
                                long ii = 0, oldIndexTS = 0, jj = 0;
                                // This finds the lowest value in the window and its absolute
                                // sample index.
                                for (int iConut = 0; iConut < refluxlength; iConut++)
                                {
                                    if (tmpdatalist[iConut] < istartblval)
                                    {
                                        istartblval = tmpdatalist[(int)iConut];
                                        istartblindex = firstIndex + iConut;
                                    }
                                }
                                //----------判断是否是反流阻抗点-------
                                if (istartblval <= reflux.fBaselineValue * 0.5F)
                                {
                                    //----------寻找反流前的拐点-------
                                    for (long l = istartblindex; l > firstIndex; l--)
                                    {
                                        if (ModulePublic.Impedance_data[s][(int)l] >= reflux.fBaselineValue * 0.8)
                                        {
                                            ii = l;
                                            break;
                                        }
                                    }
                                    //-----------寻找反流后的拐点-------

                                    for (long l = istartblindex; l < lastIndex; l++)
                                    {
                                        if (ModulePublic.Impedance_data[s][(int)l] >= reflux.fBaselineValue * 0.8)
                                        {
                                            jj = l;
                                            break;
                                        }
                                    }
                                    //-------允许局部点上下误差0.3秒-------
                                    float iptp_lcal = 0.3f;                                   
                                    // The minimum must sit at least 0.3 s from both edges and be
                                    // no more than half of each edge value. Only then does the
                                    // channel count towards the "two adjacent channels" check.
                                    if (istartblindex - iptp_lcal * ModulePublic.Impedance_fz >= ii && istartblindex + iptp_lcal * ModulePublic.Impedance_fz <= jj)
                                    {
                                        if (istartblval <= ModulePublic.Impedance_data[s][(int)ii] * 0.5 && istartblval <= ModulePublic.Impedance_data[s][(int)jj] * 0.5)
                                        {
                                             lastRazeIndex++;
                                             tmpOldStruct[s] = true;
                                        }
                                    }
                                   

                                    //--------该通道不会出现一个反流次数对应多个PSPW--
                                    if (ii > 0 && jj > 0 && jj > ii)
                                    {
                                        ModulePublic.m_ImpedancePSPWReslut[s][currentIndex].bflag = true;
                                        ModulePublic.m_ImpedancePSPWReslut[s][currentIndex].bShow = false;//默认为False
                                        ModulePublic.m_ImpedancePSPWReslut[s][currentIndex].istart = ii;
                                        ModulePublic.m_ImpedancePSPWReslut[s][currentIndex].ilength = (int)(jj - ii);
                                        ModulePublic.m_ImpedancePSPWReslut[s][currentIndex].iRefluxNo = reflux.iRefluxNo;
                                        ModulePublic.m_ImpedancePSPWReslut[s][currentIndex].fBaselineValue = reflux.fBaselineValue;
                                        ModulePublic.m_ImpedancePSPWReslut[s][currentIndex].bManualAnalysed = false;
                                        
                                        //-----统计有多少个PSPW－
                                        oldIndexObject = oldIndexObject + 1;
                                        if (ii > oldIndexTS) iRisingCount = iRisingCount + 1;

                                        oldIndexTS = ii;//记下开始点
                                        // The summary span runs from the earliest start to the
                                        // latest end across channels.
                                        if (pspwStart == 0 || pspwStart > ii)
                                        {
                                            pspwStart = ii;
                                        }
                                        if (pspwEnd == 0 || pspwEnd < jj)
                                        {
                                            pspwEnd = jj;
                                        }
                                        //-----最后一个PSPW的结束点为搜索终点
                                        if (pspwEnd > 0 && lastIndex > pspwEnd)
                                        {
                                            lastIndex = pspwEnd;
                                        }
                                    }
                                }
                            }

                            // A summary PSPW needs more than one channel. It is flagged yellow
                            // unless two adjacent channels among 0–5 both passed the strict test.
                            if (oldIndexObject > 1 && pspwEnd > 0 && pspwStart > 0 && pspwEnd > pspwStart)
                            {
                                //有没有连续的两个通道都达到指标
                                bool bisSucess = false;
                                 // The loop checks the pairs (0,1) through (4,5), so only the
                                 // first six channels can set bisSucess.
                                 for(int m=0; m<5; m++)
                                 {
                                   if(tmpOldStruct[m] && tmpOldStruct[m+1])
                                   {
                                       bisSucess = true;
                                       break;
                                    }
                                 }
                                 // bYellow is true when no adjacent pair of channels passed the
                                 // strict test.
                                 if(bisSucess) ModulePublic.sumImpedancePSPW[currentIndex].bYellow = false;
                                 else ModulePublic.sumImpedancePSPW[currentIndex].bYellow = true;
                                

                                ModulePublic.sumImpedancePSPW[currentIndex].bflag = true;
                                ModulePublic.sumImpedancePSPW[currentIndex].bShow = true;//默认为ture
                                ModulePublic.sumImpedancePSPW[currentIndex].istart = pspwStart;
                                ModulePublic.sumImpedancePSPW[currentIndex].ilength = (int)(pspwEnd - pspwStart);
                                ModulePublic.sumImpedancePSPW[currentIndex].iRefluxNo = arrRefluxs[currentIndex].iRefluxNo;
                                // Each channel has its own baseline, so the summary stores 0.
                                ModulePublic.sumImpedancePSPW[currentIndex].fBaselineValue = 0;//基线值在不同的通道，因为本身没有意义
                                ModulePublic.sumImpedancePSPW[currentIndex].bManualAnalysed = false;
                            }
                        }
                        // Progress is updated for every reflux, including skipped ones.
                        clsCloud.progressBarAnalysisValue = initTimestamp + (int)(progressBarRank * i);
                    }
                }
            }
            // This always returns false. Results are available only through ModulePublic.
            return false;
        }
        /// <summary> 获取PSPW结果</summary>
        public string Get_PSPWResult(){
            string szresult = "";
            // With no summary array the result reads "N/A".
            if (ModulePublic.sumImpedancePSPW == null) return "N/A";
            int icount = ModulePublic.sumImpedancePSPW.Length;
            int iPSPW = 0;
            for (int i = 0; i < icount; i++)
            {
                // Only entries marked shown count as PSPW.
                if (ModulePublic.sumImpedancePSPW[i].bShow) iPSPW++;
            }
            // The total reflux count from szImpedanceReflux row 3, column 3 is the denominator.
            icount = Convert.ToInt32(ModulePublic.szImpedanceReflux[3, 3]);
            if (icount <= 0) return "N/A";
            // The percentage truncates. For example, 25 of 40 gives 62, which is above 61 and
            // reads as normal.
            float fvalue = iPSPW / Convert.ToSingle(ModulePublic.szImpedanceReflux[3, 3]);
            int ispw_pc = (int)(fvalue * 100);
            // The bound is strict, so exactly 61 reads as possibly pathological.
            if (ispw_pc > 61)//正常值>61%
            {
                szresult = "PSPW指数(%):" + ispw_pc.ToString() + "，正常（PSPW指数正常值>61%）。";
            }
            else
            {
                szresult = "PSPW指数(%):" + ispw_pc.ToString() + "，可能存在病理性反流（PSPW指数正常值>61%）。";
            }
            return szresult;
        }

        /// <summary>反流分析</summary>
        /// <returns>是否反流</returns>
        public bool CalReflux() {
            int i1 = 0;
            long lRefluxStart = 0;
            long lRefluxEnd = 0;
            long lTrueIndex = 0;
            long lTrueEndIndex = 0;
            bool bFirst = false;
            int iUp_Down = 0;
            int iForwardCount = 0;
            int ireflux_type = 1;
            bool bListnerLast = false;
            int iTrue_Value = 0;
            // The last channel is the anchor. Each of its candidates starts a merge upward through
            // the channels above it.
            int iChan = ModulePublic.Impedance_channel_number - 1;
            // Returns false at once when the anchor channel has no candidates.
            if (ModulePublic.m_ImpedanceReflux[iChan] == null) return false;
            int i = 0;
            //将反流分析结果排下顺序
            int[] iIndex;
            ModulePublic.ImpedanceReflux[] ImpedanceRefluxs;
            for (int dr = 0; dr < ModulePublic.Impedance_channel_number; dr++) {
                // Each channel's candidates are sorted by start, so the range scans below take the
                // earliest match.
                if (ModulePublic.m_ImpedanceReflux[dr] == null) continue;
                ModulePublic.m_ImpedanceReflux[dr] = ModulePublic.m_ImpedanceReflux[dr].ToList().OrderBy(t => t.istart).ToArray();
            }
            #region 先有远端的反流开始标注为反流阻抗
            // iIndex holds, for each channel, the index of the candidate matched to the current
            // anchor, or −1 when none matched.
            iIndex = new int[ModulePublic.Impedance_channel_number];
            int pc = clsCloud.progressBarAnalysisValue;
            // Progress moves 30 units spread over the anchor's candidates.
            float pr = (float)30 / ModulePublic.m_ImpedanceReflux[iChan].Length;
            for (int dr = 0; dr < ModulePublic.m_ImpedanceReflux[iChan].Length; dr++)
            {
                bFirst = false;
                bListnerLast = false;
                iUp_Down = 0;
                for (int i10 = 0; i10 < iIndex.Length; i10++)
                {
                    iIndex[i10] = -1;
                }

                // A fresh set of per-channel entries is built for each anchor candidate. It is
                // copied into the results only if the reflux is accepted.
                ImpedanceRefluxs = new ModulePublic.ImpedanceReflux[ModulePublic.Impedance_channel_number];
                ImpedanceRefluxs[iChan].fBaselineValue = ModulePublic.m_ImpedanceReflux[iChan][dr].fBaselineValue;
                
                // A candidate that starts before the previous merged reflux ended is skipped,
                // unless it was analysed by hand.
                if (ModulePublic.m_ImpedanceReflux[iChan][dr].istart < lRefluxEnd && ModulePublic.m_ImpedanceReflux[iChan][dr].bManualAnalysed == false) continue;
                // Unflagged placeholders from ReluxImpedance are skipped here.
                if (ModulePublic.m_ImpedanceReflux[iChan][dr].bflag)//处理有反流的
                {
                    //-------------最后一个通道有反流数据-------------
                    bFirst = true;
                    iUp_Down = 1;
                    iTrue_Value = 0;
                    // lRefluxStart stays at the anchor start, while lTrueIndex moves upward with
                    // each matched channel.
                    lRefluxStart = lTrueIndex = ModulePublic.m_ImpedanceReflux[iChan][dr].istart;
                    lTrueEndIndex = lTrueIndex + ModulePublic.m_ImpedanceReflux[iChan][dr].ilength;
                    ireflux_type = ModulePublic.m_ImpedanceReflux[iChan][dr].iRefluxType;
                    lRefluxEnd = lTrueEndIndex;

                    ImpedanceRefluxs[iChan].istart = lTrueIndex;
                    ImpedanceRefluxs[iChan].ilength = (int)(lTrueEndIndex - lTrueIndex);
                    ImpedanceRefluxs[iChan].iAcidType = ModulePublic.m_ImpedanceReflux[iChan][dr].iAcidType;
                    ImpedanceRefluxs[iChan].iRefluxType = ModulePublic.m_ImpedanceReflux[iChan][dr].iRefluxType;
                    ImpedanceRefluxs[iChan]._area = ModulePublic.m_ImpedanceReflux[iChan][dr]._area;
                    ImpedanceRefluxs[iChan].iFoodClearTime = ModulePublic.m_ImpedanceReflux[iChan][dr].iFoodClearTime;
                    ImpedanceRefluxs[iChan].iMaxPH = ModulePublic.m_ImpedanceReflux[iChan][dr].iMaxPH;
                    ImpedanceRefluxs[iChan].iMinPH = ModulePublic.m_ImpedanceReflux[iChan][dr].iMinPH;
                    ImpedanceRefluxs[iChan].iAvePH = ModulePublic.m_ImpedanceReflux[iChan][dr].iAvePH;
                    ImpedanceRefluxs[iChan].iMaxIndex = ModulePublic.m_ImpedanceReflux[iChan][dr].iMaxIndex;
                    //----索引值记录---
                    iIndex[iChan] = dr;

                    // The anchor episode's length in whole seconds, kept as the food clearance
                    // time.
                    iTrue_Value = ImpedanceRefluxs[iChan].ilength / ModulePublic.Impedance_fz;
                    
                    long IntOLD = 0;
                    // Channels are scanned from the one above the anchor up to channel 0.
                    for (int i2 = iChan - 1; i2 >= 0; i2--)//向上循环
                    {
                        if (ModulePublic.m_ImpedanceReflux[i2] == null) continue;
                        for (int j = 0; j < ModulePublic.m_ImpedanceReflux[i2].Length; j++) //检查从下到上每个通道反流点是否在反流分析的时间范围内
                        {
                            // An upper channel matches if one of its candidates starts within one
                            // second of the merged span, on either side. Later starts count as
                            // rising (+1); earlier starts count against it.
                            bool bInRange = ModulePublic.m_ImpedanceReflux[i2][j].istart <= lRefluxEnd + ModulePublic.Impedance_fz && !(ModulePublic.m_ImpedanceReflux[i2][j].istart < lRefluxStart - ModulePublic.Impedance_fz);
                            if (ModulePublic.m_ImpedanceReflux[i2][j].bflag && bInRange)
                            {
                                // bFirst is true when this channel's candidate starts at or after
                                // the merged start.
                                bFirst = (ModulePublic.m_ImpedanceReflux[i2][j].istart) >= lRefluxStart;
                                //----说明临近的延时通道有反流----
                                if (bFirst == true)
                                {
                                    // iUp_Down starts at 1 for the anchor and goes up by one for
                                    // each upper channel that starts later.
                                    iUp_Down = (iUp_Down + 1);
                                    //-----SAP就近原则-----
                                    if(i2 == 0)                             
                                        IntOLD = ModulePublic.m_ImpedanceReflux[i2][j].istart;
                                }
                                else
                                {
                                    if (i2 == iChan - 1 && ModulePublic.m_ImpedanceReflux[i2][j].iAcidType > (int)ModulePublic.enumAcidReflux.AcidReflux)  
                                    {// 当上面出现冲洗时，且pH不符合酸反流时，酸反流标志位回退
                                        // An early start on the channel right above that is not
                                        // acid removes a further iChan. The reflux then usually
                                        // fails the iUp_Down > 0 test.
                                        iUp_Down = iUp_Down - iChan;
                                    }
                                    iUp_Down = (iUp_Down - 1);                                       
                                }

                                // iForwardCount is never reset between candidates, so it grows
                                // across the whole recording.
                                if (!(lTrueIndex > ModulePublic.m_ImpedanceReflux[i2][j].istart))
                                {
                                    iForwardCount = iForwardCount + 1;
                                }
                                // Each later channel compares its start against the previous
                                // matched channel's start, not against the anchor.
                                lTrueIndex = ModulePublic.m_ImpedanceReflux[i2][j].istart;
                                lTrueEndIndex = lTrueIndex + ModulePublic.m_ImpedanceReflux[i2][j].ilength;
                                // The merged end grows to the latest end of any matched channel.
                                // Later channels then search within a wider range.
                                lRefluxEnd = Math.Max(lRefluxEnd, lTrueEndIndex);
                                int iRefluxType = ModulePublic.m_ImpedanceReflux[i2][j].iRefluxType;
                                ModulePublic.m_ImpedanceReflux[i2][j].iRefluxType = iRefluxType;
                                bool bInvalidPoint = true;
                                if (!ModulePublic.Invalid_data[lTrueIndex / ModulePublic.Impedance_fz] && !ModulePublic.Invalid_data[lTrueEndIndex / ModulePublic.Impedance_fz])
                                {
                                    bInvalidPoint = false;
                                }
                                // The anchor's stored type is overwritten with the type of the
                                // most recent upper match.
                                ImpedanceRefluxs[iChan].iRefluxType = iRefluxType;
                                ImpedanceRefluxs[i2].istart = lTrueIndex;
                                ImpedanceRefluxs[i2].ilength = (int)(lTrueEndIndex - lTrueIndex);
                                ImpedanceRefluxs[i2].iAcidType = ModulePublic.m_ImpedanceReflux[i2][j].iAcidType;
                                ImpedanceRefluxs[i2].iRefluxType = iRefluxType;
                                ImpedanceRefluxs[i2]._area = ModulePublic.m_ImpedanceReflux[i2][j]._area;
                                ImpedanceRefluxs[i2].iFoodClearTime = ModulePublic.m_ImpedanceReflux[i2][j].iFoodClearTime;
                                ImpedanceRefluxs[i2].iMaxPH = ModulePublic.m_ImpedanceReflux[i2][j].iMaxPH;
                                ImpedanceRefluxs[i2].iMinPH = ModulePublic.m_ImpedanceReflux[i2][j].iMinPH;
                                ImpedanceRefluxs[i2].iAvePH = ModulePublic.m_ImpedanceReflux[i2][j].iAvePH;
                                ImpedanceRefluxs[i2].bflag = bInvalidPoint;
                                ImpedanceRefluxs[i2].bShow = bInvalidPoint;
                               
                                // 索引值记录
                                iIndex[i2] = j;
                                ImpedanceRefluxs[i2].fBaselineValue = ModulePublic.m_ImpedanceReflux[i2][j].fBaselineValue;
                                // bListnerLast is set only when the channel right above the anchor
                                // matches.
                                if (i2 == iChan - 1)
                                {
                                    bListnerLast = true;
                                }
                                // Only the first flagged candidate in range is used on each
                                // channel.
                                break;
                            }
                            else if (bInRange)
                            {
                                // An upper channel without a flagged match still gets an empty
                                // placeholder at the current result slot, so the per-channel
                                // result arrays stay in step.
                                ImpedanceRefluxs[i2].bflag = false;
                                ImpedanceRefluxs[i2].bShow = false;
                                ImpedanceRefluxs[i2].istart = lRefluxStart;
                                ImpedanceRefluxs[i2].ilength = (int)(lRefluxEnd - lRefluxStart);
                                ImpedanceRefluxs[i2].fBaselineValue = ModulePublic.m_ImpedanceReflux[i2][j].fBaselineValue;
                                // This writes into the result arrays at the next reflux index,
                                // before the reflux is known to be accepted.
                                Array.Resize(ref ModulePublic.m_ImpedanceRefluxResult[i2], i1 + 1);
                                ModulePublic.m_ImpedanceRefluxResult[i2][i1] = ImpedanceRefluxs[i2];
                            }
                       }
                    }
                    //----次数多的才是反流点
                    if (bListnerLast & bFirst && iUp_Down > 0 && (float)iForwardCount / (float)iUp_Down >= 0.5)
                    {
                        #region 10秒内连续波动时无反流情况处理
                        // Refluxes are dropped when the first channel, in the 5 s before the
                        // start, has a peak above 1.5× and a trough below 0.5× the preceding
                        // average, with the peak first and within 2 s of the trough.
                        if (ClsBaseline.analysiscycle > 5)
                        {
                            // The candidate gets here only when the channel above the anchor
                            // matched, the last match started no earlier than the merged start,
                            // iUp_Down is positive and iForwardCount / iUp_Down is at least 0.5.
                            // For example, iUp_Down 3 with iForwardCount 2 gives 0.67. This loop
                            // then runs once, for channel 0 only.
                            for (int i2 = 0; i2 < 1; i2++)
                            {
                                // 统计分析周期数据包
                                int badge = ClsBaseline.analysiscycle * ModulePublic.Impedance_fz;
                                // 反流区域统计判定周期，5秒
                                int badge2 = 5 * ModulePublic.Impedance_fz;
                                float[] dFrontBaselineValue = new float[badge];//反流之前基线统计数据包
                                float[] dBackBaselineValue = new float[badge2];//反流之后基线统计数据包
                                // The front window is clipped at sample 0 but always copies
                                // analysiscycle seconds, so P_data[0] must be at least that long.
                                long startPointer = lRefluxStart - badge;
                                if (startPointer < 0) startPointer = 0;
                                Array.Copy(ModulePublic.P_data[i2], startPointer, dFrontBaselineValue, 0, badge);
                                // The 5 s window before lRefluxStart is clipped at the data start.
                                long backPointer = lRefluxStart - badge2;
                                if (backPointer < 0) backPointer = 0;
                                Array.Copy(ModulePublic.P_data[i2], backPointer, dBackBaselineValue, 0, badge2);

                                List<float> lstFrontBaselineValue = dFrontBaselineValue.ToList();
                                List<float> lstBackBaselineValue = dBackBaselineValue.ToList();

                                //计算分析周期中除5秒的平均值
                                float dFrontBaseline = lstFrontBaselineValue.GetRange(0, badge - 5 * ModulePublic.Impedance_fz).Average();
                                //整个反流误判容错
                                float lstBackMax = lstBackBaselineValue.Max();
                                // The peak and trough of the 5 s window before the start decide
                                // the flushing check.
                                float lstBackMin = lstBackBaselineValue.Min();

                                //反流范围满足条件情况
                                if (lstBackMax > dFrontBaseline * 1.5 && lstBackMin < dFrontBaseline * 0.5)
                                {
                                    //反流结束点峰点与底点的位置
                                    int dFrontPeakIndex = 0;
                                    int dFrontBottomIndex = 0;
                                    // When a value repeats, the later index wins for both peak and
                                    // trough.
                                    for (int k = 0; k < badge2; k++)
                                    {
                                        if (dBackBaselineValue[k] == lstBackMax)
                                        {
                                            dFrontPeakIndex = k;
                                        }
                                        if (dBackBaselineValue[k] == lstBackMin)
                                        {
                                            dFrontBottomIndex = k;
                                        }
                                    }
                                    
                                    if (dFrontPeakIndex < dFrontBottomIndex && dFrontPeakIndex > IntOLD)
                                    {//在冲洗之前开始并在冲洗之后结束为无效反流
                                        if (Math.Abs(dFrontPeakIndex - dFrontBottomIndex) <= 2 * ModulePublic.Impedance_fz) { bFirst = false; }
                                    }
                                }
                            }
                        }
                        #endregion 

                        // bFirst still holds the result from the last matched upper channel,
                        // possibly cleared by the check above.
                        if (bFirst) 
                        {
                            //最后添加类型
                            Array.Resize(ref ModulePublic.sumImpedanceReflux, i1 + 1);
                            ModulePublic.sumImpedanceReflux[i1].bflag = true;
                            ModulePublic.sumImpedanceReflux[i1].istart = lRefluxStart;
                            ModulePublic.sumImpedanceReflux[i1].ilength = (int)(lRefluxEnd - lRefluxStart);
                            //默认为最后通道的反流类型，若各通道类型不同，则为混合类型
                            int iRefluxType = ModulePublic.m_ImpedanceReflux[iChan][dr].iRefluxType;
                            for (int i2 = 0; i2 < ModulePublic.Impedance_channel_number; i2++)
                            {
                                // This compares the candidates matched on each channel (iIndex).
                                if (iIndex[i2] < 0 || (!ModulePublic.m_ImpedanceReflux[i2][iIndex[i2]].bflag || !ModulePublic.m_ImpedanceReflux[i2][iIndex[i2]].bShow)) continue;
                                if (ModulePublic.m_ImpedanceReflux[i2][iIndex[i2]].iRefluxType != iRefluxType)
                                {
                                    iRefluxType = (int)ModulePublic.enumRefluxType.MainProximalRefluxAndDistalReflux;
                                }
                            }
                            ModulePublic.sumImpedanceReflux[i1].iRefluxType = iRefluxType;
                            float fmin_pH = 7, fmax_pH = 0,fsum_pH=0, fago_ph=0;
                            // The pH statistics use the merged span from lRefluxStart to one
                            // sample before lRefluxEnd.
                            for (long k = lRefluxStart; k <= lRefluxEnd - 1; k++)
                            {
                                if (!(k < ModulePublic.pH_data[0].Length))
                                {
                                    break;
                                }
                                //==========计算pH==========
                                if (ModulePublic.pH_data[0][k] < fmin_pH)
                                {
                                    fmin_pH = (float)Math.Round(ModulePublic.pH_data[0][k], 1);
                                }
                                if (ModulePublic.pH_data[0][k] > fmax_pH)
                                {
                                    fmax_pH = (float)Math.Round(ModulePublic.pH_data[0][k], 1);
                                }
                                fsum_pH = fsum_pH + ModulePublic.pH_data[0][k];

                            }
                            // A zero-length merged span divides by zero, so the average pH becomes
                            // NaN.
                            fago_ph = (float)Math.Round((double)(fsum_pH / (lRefluxEnd - lRefluxStart)), 1);
                            ModulePublic.sumImpedanceReflux[i1].iAcidType =
                                (fmin_pH < ModulePublic.fAcidReflux
                                    ? 1
                                    : fmin_pH >= ModulePublic.fAcidReflux && fmin_pH < ModulePublic.fWeaklyAcidReflux
                                        ? 2
                                        : 3);
                            // iFoodClearTime is the last channel's episode length in whole
                            // seconds.
                            ModulePublic.sumImpedanceReflux[i1].iFoodClearTime = iTrue_Value;
                            ModulePublic.sumImpedanceReflux[i1].bShow = true;
                            ModulePublic.m_ImpedanceReflux[iChan][dr].bShow = true;
                            
                            // Every channel's result array is resized to i1 + 1, so all channels
                            // keep the same length as sumImpedanceReflux.
                            for (int i3 = 0; i3 < ModulePublic.Impedance_channel_number; i3++)
                            {
                                Array.Resize(ref ModulePublic.m_ImpedanceRefluxResult[i3], i1 + 1);
                                ModulePublic.m_ImpedanceRefluxResult[i3][i1] = ImpedanceRefluxs[i3];
                                if (iIndex[i3] >= 0)
                                {
                                    //同步时将其他通道的酸类型也匹配上
                                    ModulePublic.m_ImpedanceReflux[i3][iIndex[i3]].bShow = true;
                                    ModulePublic.m_ImpedanceReflux[i3][iIndex[i3]].iRefluxNo = i1 + 1;
                                    // Matched candidates on every channel take the merged acid
                                    // type and reflux number.
                                    ModulePublic.m_ImpedanceReflux[i3][iIndex[i3]].iAcidType = ModulePublic.sumImpedanceReflux[i1].iAcidType;
                                    ModulePublic.m_ImpedanceRefluxResult[i3][i1].iAcidType = ModulePublic.sumImpedanceReflux[i1].iAcidType;
                                    ModulePublic.m_ImpedanceRefluxResult[i3][i1].iRefluxNo = i1 + 1;
                                    ModulePublic.m_ImpedanceRefluxResult[i3][i1].bflag = true;
                                    ModulePublic.m_ImpedanceRefluxResult[i3][i1].bShow = true;
                                }
                            }
                            // i1 is the next free slot and the 1-based number of the next reflux.
                            i1 = i1 + 1;
                        }
                    }
                }
                // Progress is updated for every anchor candidate, including skipped ones.
                clsCloud.progressBarAnalysisValue = pc + (int)(pr * dr);
            }
            #endregion
            // The result reflects only the last anchor candidate, not whether any reflux was
            // accepted.
            return bFirst;
        }

        #region 夜间平均基线阻抗MNBI
        /// <summary>
        /// Computes the mean nocturnal baseline impedance from up to three 30000-sample windows
        /// that lie inside supine spans. The result goes to ModulePublic.fMNBI, and bMNBIAnalysis
        /// stops repeat runs.
        /// </summary>
        public string CalNMBI()
        {
            // Once the done flag is set, later calls return straight away.
            if (ModulePublic.bMNBIAnalysis) return "";
            // Only the first clock time is used to find the first window. The other windows follow
            // at fixed sample steps.
            string[] szTime = { "01:00:00", "02:00:00", "03:00:00" };
            bool[] bisTrue = new bool[3];
            //---MNBI值---
            float[] fmeanImp = new float[3]; float fmean;
            long[] iiiTime = new long[3];
            // MNBI is computed only for one data format. Any other format sets the done flag and
            // returns.
            if (ModulePublic.szDataVersion != "SolmeNo Inc") { ModulePublic.bMNBIAnalysis = true; return ""; }
            if (!(ModulePublic.Impedance_channel_number > 0)) return "";

            bool bisd = false;
            List<long> lstNightStart = new List<long>();
            List<long> lstNightEnd = new List<long>();
            //夜间MNBI基线阻抗按照卧位区间统计
            bisd = GetSleepTime(ModulePublic.Event_array, ref lstNightStart, ref lstNightEnd);
            if (!bisd)
            {
                ModulePublic.bMNBIAnalysis = true;
                return "当前数据无卧位开始和卧位结束标记，无法使用夜间评估阻抗基线";
            }            
            if (ModulePublic.T_data == null) return "";
            long lDataLenthCount = ModulePublic.T_data.Length;

            long ltmpTime = 0;
            // The first conversion uses index 0 and only sets up szTmpDateTime.
            string szTmpDateTime = clsData.DataTime_ConvertToStringSolmeNo(ltmpTime, "RealTime", false);
            bisTrue[0] = true;
            long iTestStar = 0;
            while (bisTrue[0])
            {
                // The clock is stepped 40 samples at a time until it reads 01:00:00, then walked
                // back to that second's first sample.
                long iflagTime = 40; ltmpTime = ltmpTime + 40;
                if (!(ltmpTime < lDataLenthCount))
                {
                    bisTrue[0] = false; break;
                }
                // The clock text is compared exactly, so the step of 40 has to land inside the
                // one-hour second.
                szTmpDateTime = clsData.DataTime_ConvertToStringSolmeNo(ltmpTime, "RealTime", false);
                if (szTmpDateTime == szTime[0])
                {
                    iTestStar = ltmpTime;
                    //-----这个周期的开始-----
                    for (long i = iTestStar; i >= 0; i--)
                    {
                        szTmpDateTime = clsData.DataTime_ConvertToStringSolmeNo(i, "RealTime", false);
                        if (szTmpDateTime != szTime[0])
                        {
                            // The window starts at the first index that reads as the target
                            // second.
                            iTestStar = i + 1;
                            break;
                        }
                    }
                    bisTrue[0] = false; break;
                }
            }
            //------------------------get MNBI data -----------
            szTmpDateTime = "";
            bisTrue[0] = false;
            for (int i = 0; i < 3; i++)
            {
                //----------------睡眠区域-----------
                long iend50 = iTestStar + 30000;
                // lDataLenthCount and the supine span bounds are multiplied by 50 before they are
                // compared with sample indexes.
                if (!(iend50 < lDataLenthCount * 50))
                {
                    break;
                }
                
                for (int k = 0; k < lstNightStart.Count; k++)
                {
                    if (iTestStar >= lstNightStart[k] * 50 && iend50 <= lstNightEnd[k] * 50)
                    {
                        int ik = ModulePublic.Impedance_channel_number - 1;
                        // The average uses the last impedance channel.
                        fmeanImp[i] = (float)CStatistics.FindAverageY(ModulePublic.P_data[ik], (int)iTestStar, (int)iend50, false);
                        // A window counts only if it lies completely inside a supine span. The
                        // next one is 180000 samples later. Windows that fall outside keep the
                        // value 0, and NMBI skips them.
                        bisTrue[0] = true;
                        break;
                    }
                }
                // The next window starts 180000 samples later, whether or not this one was used.
                iTestStar = iTestStar + 180000;
            }
            // If no window fell inside a supine span, fMNBI keeps its previous value.
            if (bisTrue[0]==false) return "";
            // Windows that were skipped are still 0, and NMBI leaves them out of the mean.
            fmean = NMBI(fmeanImp);
            ModulePublic.fMNBI = fmean;

            // A successful run also returns an empty string, and the value lands in fMNBI. The
            // done flag is not set on this path.
            return "";

        }

        /// <summary>
        /// Pairs each 1001 event with the next 1002 event and appends both indexes to the lists. A
        /// 1001 with no later 1002 adds nothing.
        /// </summary>
        public bool GetSleepTime(ModulePublic.EventArray[] eventArrays, ref List<long> lstarttime, ref List<long> lendtime)
        {
            if (eventArrays == null) return false;
            int ieventcount = eventArrays.Length;
            long starttimeindex, endtimeindex = 0;
            for (int i = 0; i < ieventcount; i++)
            {
                if (eventArrays[i].event_id == (int)ModulePublic.EventIndex.I1001_PatinetOnPositionLying)
                {
                    starttimeindex = eventArrays[i].index;
                    // The search resumes after the 1002 that closed the span, so spans never
                    // overlap.
                    for (int j = i + 1; j < ieventcount; j++)
                    {
                        if (eventArrays[j].event_id == (int)ModulePublic.EventIndex.I1002_PatinetOnPositionStanding)
                        {
                            endtimeindex = eventArrays[j].index;
                            i = j;

                            // The lists are appended to, not cleared, so callers must pass empty
                            // lists.
                            lstarttime.Add(starttimeindex);
                            lendtime.Add(endtimeindex);
                            break;

                        }
                    }
                }
            }
            if (lstarttime == null) return false;
            if (lstarttime.Count <= 0) return false;
            return true;
        }

        /// <summary>计算MNBI</summary>
        /// <param name="fImpedance"></param>
        /// <returns></returns>
        public float NMBI(float[] fImpedance)
        {
            // This is the mean of the non-zero values. It is −1 when there are none, which the
            // report treats as "N/A".
            float fvalue = -1.0f;
            if (fImpedance == null) return -1.0f;
            int ilenth = fImpedance.Length;
            float fSumValue = 0.0f;
            int iValidCount = 0;
            for (int i = 0; i < ilenth; i++)
            {
                // Zero entries stand for unused windows and are skipped.
                if (fImpedance[i] == 0)
                {
                    continue;
                }
                fSumValue = fSumValue + fImpedance[i];
                ++iValidCount;
            }
            if (iValidCount == 0) return -1.0f;
            fvalue = fSumValue / iValidCount;
            return fvalue;

        }


        public string Get_NMBIResult(float fvalue)
        {
            // The bound is strict. The normal branch prints one decimal, while the other branch
            // prints the default float text.
            if (fvalue > ModulePublic.iMNBI)
                return "MNBI=" + fvalue.ToString("0.0") + "Ω,夜间平均基线阻抗正常，（正常值＞" + ModulePublic.iMNBI.ToString() + "Ω）。";
            else
                return "MNBI=" + fvalue.ToString() + "Ω,夜间平均基线阻抗异常，（正常值＞" + ModulePublic.iMNBI.ToString() + "Ω）。";
        }

        #endregion
        #region catheter spec state
        /// <summary>获取导管的反流值高低（True：高反流，False：正常反流）</summary>
        /// <param name="sCatheterType"></param>
        /// <returns></returns>
        public bool Get_RefluxHighState(string sCatheterType)
        {
            if (sCatheterType == null || sCatheterType == "") return false;
            string szEvent = sCatheterType.ToUpper();
            // szPH_CatheterSpec and bPH_RefluxHigh are parallel arrays indexed the same way, and
            // the first matching name wins.
            int icout = ModulePublic.szPH_CatheterSpec.Length;
            for (int i = 0; i < icout; i++)
            {
                // Catheter names are compared without regard to case. An unknown or empty name
                // gives false.
                if (szEvent == ModulePublic.szPH_CatheterSpec[i].ToUpper())
                {
                    return ModulePublic.bPH_RefluxHigh[i];
                }
            }
            return false;
        }

        /// <summary>是否包含阻抗检测</summary>
        /// <param name="sCatheterType"></param>
        /// <returns></returns>
        public bool Get_ImpedanceCatheterState(string sCatheterType)
        {
            if (sCatheterType == null || sCatheterType == "") return false;
            string szEvent = sCatheterType.ToUpper();
            // The same name lookup as Get_RefluxHighState, but it reads the bImpedanceCatheter
            // flag array.
            int icout = ModulePublic.szPH_CatheterSpec.Length;
            for (int i = 0; i < icout; i++)
            {
                if (szEvent == ModulePublic.szPH_CatheterSpec[i].ToUpper())
                {
                    return ModulePublic.bImpedanceCatheter[i];
                }
            }
            return false;
        }
        /// <summary>儿童导管状态</summary>
        /// <param name="sCatheterType"></param>
        /// <returns></returns>
        public bool Get_ChildrenState(string sCatheterType)
        { 
            if (sCatheterType == null || sCatheterType == "") return false;
            string szEvent = sCatheterType.ToUpper();
            // The same lookup again, reading the bChildren flag array.
            int icout = ModulePublic.szPH_CatheterSpec.Length;
            for (int i = 0; i < icout; i++)
            {
                if (szEvent == ModulePublic.szPH_CatheterSpec[i].ToUpper())
                {
                    return ModulePublic.bChildren[i];
                }
            }
            return false;
        }

        /// <summary>
        /// 反流结果与正常值（酸、弱酸和非酸）：行为酸/弱酸/非酸反流，
        /// 列为直立位次数、卧位次数、总次数、正常值、结果（正常值与结果两列留空）
        /// </summary>
        public void RefluxResultNormalValue1()
        {
            // Fills a 3×3 grid, by acid type on rows and by upright, supine and total on columns.
            // It does nothing when there are no merged refluxes.
            int[,] iCount = CountRefluxByPosition(true);
            if (iCount == null) return;
            for (int i = 0; i < 3; i++)
                for (int j = 0; j < 3; j++)
                    ModulePublic.szRefluxResultNormalValue1[i, j] = iCount[i, j].ToString();
        }

        /// <summary>
        /// 反流结果（液体、混合和气体）：行为液体/混合/气体反流，列为直立位次数、卧位次数、总次数
        /// </summary>
        public void RefluxResultNormalValue2()
        {
            // The same grid, but rows follow liquid, mixed and gas.
            int[,] iCount = CountRefluxByPosition(false);
            if (iCount == null) return;
            for (int i = 0; i < 3; i++)
                for (int j = 0; j < 3; j++)
                    ModulePublic.szRefluxResultNormalValue2[i, j] = iCount[i, j].ToString();
        }

        /// <summary>按酸性（bAcid）或反流性质分类统计直立位/卧位/总的阻抗反流次数</summary>
        private int[,] CountRefluxByPosition(bool bAcid)
        {
            // Returns null when there are no merged refluxes, so the callers leave their tables
            // alone.
            if (ModulePublic.sumImpedanceReflux == null) return null;
            List<long> lstart = new List<long>();
            List<long> lend = new List<long>();
            // With no 1001/1002 pairs the span lists stay empty, and every reflux counts as
            // upright.
            GetSleepTime(ModulePublic.Event_array, ref lstart, ref lend);
            int[,] iCount = new int[3, 3];
            foreach (ModulePublic.ImpedanceReflux reflux in ModulePublic.sumImpedanceReflux)
            {
                // 行：酸性 1/2/3 → 0/1/2；性质 液体1/混合3/气体2 → 0/1/2（同 szImpedanceReflux）
                int iRow = bAcid ? reflux.iAcidType - 1 : (reflux.iRefluxType == 1 ? 0 : reflux.iRefluxType == 3 ? 1 : reflux.iRefluxType == 2 ? 2 : -1);
                // Refluxes with an unknown type are left out of every column.
                if (iRow < 0 || iRow > 2) continue;
                bool bSupine = false;
                for (int k = 0; k < lstart.Count; k++)
                {
                    // Span bounds are in seconds and scaled by Impedance_fz. The start is
                    // inclusive and the end exclusive.
                    if (reflux.istart >= lstart[k] * ModulePublic.Impedance_fz && reflux.istart < lend[k] * ModulePublic.Impedance_fz) bSupine = true;
                }
                // Each reflux adds to its position column and to the total column.
                iCount[iRow, bSupine ? 1 : 0]++;
                iCount[iRow, 2]++;
            }
            return iCount;
        }
        #endregion
        #region 诊断报告解读
        /// <summary>
        /// 报告—获取诊断报告
        /// </summary>
        /// <param name="RbImpedanceBool"></param>
        /// <returns></returns>
        public string GetDiagnoseReport(bool RbImpedanceBool)//阻抗=true or pH=false
        {
            try
            {
                // The reflux count from the pH analysis. It is read, then used only in a scaled
                // value that nothing else uses.
                string szRefluxCount_SUM = ModulePublic.iRefluxCircle_sum;
                string iRefluxCount_acid = "0";         //酸反流
                string iRefluxCount_Weakacid = "0";     //弱酸反流
                string iRefluxCount_noacid = "0";       //非酸反流
                string iRefluxCount_zhichashaoyu = "0"; //阻抗反流总数
                string iRefluxCount_gas = "0";
                string iRefluxCount_sum_shangshiguan = "0";
                string iRefluxCount_Sum_gas = "0";      //气体反流
                string iRefluxCount_all = "0";          //液体反流合计
                string iRefluxTypestr = "";             //反流种类判断

                //阻抗与PH分类统计
                if (ModulePublic.szImpedanceReflux != null)
                {
                    // Per acid column, rows 0 and 1 of szImpedanceReflux are added. Row 3, column
                    // 3 gives the impedance total.
                    iRefluxCount_acid = (Convert.ToInt32(ModulePublic.szImpedanceReflux[0, 0]) + Convert.ToInt32(ModulePublic.szImpedanceReflux[1, 0])).ToString();
                    iRefluxCount_Weakacid = (Convert.ToInt32(ModulePublic.szImpedanceReflux[0, 1]) + Convert.ToInt32(ModulePublic.szImpedanceReflux[1, 1])).ToString();
                    iRefluxCount_noacid = (Convert.ToInt32(ModulePublic.szImpedanceReflux[0, 2]) + Convert.ToInt32(ModulePublic.szImpedanceReflux[1, 2])).ToString();
                    iRefluxCount_all = (Convert.ToInt32(ModulePublic.szImpedanceReflux[0, 0]) + Convert.ToInt32(ModulePublic.szImpedanceReflux[1, 0]) +
                    Convert.ToInt32(ModulePublic.szImpedanceReflux[0, 1]) + Convert.ToInt32(ModulePublic.szImpedanceReflux[1, 1]) +
                    Convert.ToInt32(ModulePublic.szImpedanceReflux[0, 2]) + Convert.ToInt32(ModulePublic.szImpedanceReflux[1, 2])).ToString();
                    iRefluxCount_zhichashaoyu = ModulePublic.szImpedanceReflux[3, 3];
                    iRefluxCount_gas = ModulePublic.szImpedanceReflux[1, 3];
                    iRefluxCount_sum_shangshiguan = ModulePublic.szImpedanceReflux[0, 3];
                    iRefluxCount_Sum_gas = ModulePublic.szImpedanceReflux[2, 3];
                    // A single dominant type is reported only when it strictly exceeds both
                    // others. On a tie, acid is named if there is any acid reflux.
                    if (Convert.ToDouble(iRefluxCount_Weakacid) > Convert.ToDouble(iRefluxCount_acid) && Convert.ToDouble(iRefluxCount_Weakacid) > Convert.ToDouble(iRefluxCount_noacid))
                    {
                        iRefluxTypestr = "，以弱酸反流为主";
                    }
                    else if (Convert.ToDouble(iRefluxCount_noacid) > Convert.ToDouble(iRefluxCount_acid) && Convert.ToDouble(iRefluxCount_noacid) > Convert.ToDouble(iRefluxCount_Weakacid))
                    {
                        iRefluxTypestr = "，以非酸反流为主";
                    }
                    else if (Convert.ToDouble(iRefluxCount_acid) > 0)
                    {
                        iRefluxTypestr = "，以酸反流为主";
                    }
                }

                //====================解读部分============================

                string iReportData_Refluxstr = "";
                //反流高度分类
                string szRefluxCount_Func = "";
                string iRefluxCount_ShangshiguanFlah = "0";//近端反流
                string iRefluxCount_other = "0";    //其他反流
                if (RbImpedanceBool == true)
                {
                    // The gas sentence is added only when the row 2, column 3 count is positive.
                    if (iRefluxCount_Sum_gas != null && Convert.ToInt32(iRefluxCount_Sum_gas) > 0)
                    {
                        iReportData_Refluxstr = "，加上气体反流" + iRefluxCount_Sum_gas + "次，阻抗通道共计反流次数" + iRefluxCount_zhichashaoyu + "次。";

                    }
                    if (ModulePublic.szImpedanceRefluxResult != null)
                    {
                        // Row 1, column 8 of szImpedanceRefluxResult is read as the proximal
                        // count. Every other liquid reflux counts as "other".
                        iRefluxCount_ShangshiguanFlah = ModulePublic.szImpedanceRefluxResult[1, 8];
                        iRefluxCount_other = (Convert.ToInt32(iRefluxCount_all) - Convert.ToInt32(ModulePublic.szImpedanceRefluxResult[1, 8])).ToString();
                        // The comparison is strict, so a tie reports distal.
                        if (Convert.ToDouble(iRefluxCount_ShangshiguanFlah) > Convert.ToDouble(iRefluxCount_other))
                        {
                            szRefluxCount_Func = "，以近端反流为主";
                        }
                        else
                        {
                            szRefluxCount_Func = "，以远端反流为主";
                        }
                    }
                }

                //==========================症状

                string szdiagnosestr = "";
                bool bit01 = false, bit02 = false, bit03 = false;

                //判断 SI >= 50
                if (ModulePublic.szRefluxSymptomSI != null && ModulePublic.szRefluxSymptomSI[0, 0] != null)
                {
                    for (int i = 0; i < ModulePublic.szRefluxSymptomSI.GetLength(0); i++)
                    {
                        if (Convert.ToDouble(ModulePublic.szRefluxSymptomSI[i, 4]) >= 50)
                        {
                            bit01 = true;
                            break;
                        }
                    }
                }
                //判断 SSI >= 10
                if (ModulePublic.szRefluxSymptomSSI != null && ModulePublic.szRefluxSymptomSSI[0, 0] != null)
                {
                    for (int i = 0; i < ModulePublic.szRefluxSymptomSSI.GetLength(0); i++)
                    {
                        if (Convert.ToDouble(ModulePublic.szRefluxSymptomSSI[i, 4]) >= 10)
                        {
                            bit02 = true;
                            break;
                        }
                    }
                }
                //判断 SAP >95%
                if (ModulePublic.szRefluxSymptomSAP != null && ModulePublic.szRefluxSymptomSAP[0, 0] != null)
                {
                    for (int i = 0; i < ModulePublic.szRefluxSymptomSAP.GetLength(0); i++)
                    {
                        if (Convert.ToDouble(ModulePublic.szRefluxSymptomSAP[i, 4]) > 95)
                        {
                            bit03 = true;
                            break;
                        }
                    }
                }
                string szgw = "＜";
                int ijudge = 0;
                // For adults the bounds are inclusive: DeMeester at or above its norm, and AET at
                // or above 4.
                bool zhengjian_de = ModulePublic.fDeMeester >= ModulePublic.fDeMeesterNomal;
                if (ModulePublic.iRefluxPercentage_sum == null) ModulePublic.iRefluxPercentage_sum = "0";
                bool zhengjian_AET = Convert.ToDouble(ModulePublic.iRefluxPercentage_sum) >= 4;
                // The child rules use strict comparisons (> 4% AET and > norm), and the report
                // then shows "≤" as the normal bound.
                if(ModulePublic.iAdultOrChild == 1)
                {
                    zhengjian_de = ModulePublic.fDeMeester > ModulePublic.fDeMeesterNomal;
                    zhengjian_AET = Convert.ToDouble(ModulePublic.iRefluxPercentage_sum) > 4;
                                szgw = "≤";
                }
                // GERD is concluded only when both AET and the score are abnormal and both SI and
                // SAP are positive. One abnormal measure gives "possible pathological acid
                // reflux".
                if (zhengjian_de || zhengjian_AET)
                {
                    // ijudge 2 means possible pathological reflux. It becomes 1 (GERD) only when
                    // both measures are abnormal and both SI and SAP are positive.
                    ijudge = 2;
                    if (zhengjian_de && zhengjian_AET)
                    {
                        szdiagnosestr = "AET及" + ModulePublic.fDeMeesterString + "不正常";
                        if (bit01 && bit03)
                        {
                            ijudge = 1;
                        }
                    }
                    else if (zhengjian_de)
                    {
                        szdiagnosestr = "AET正常，" + ModulePublic.fDeMeesterString + "不正常";
                    }
                    else if (zhengjian_AET)
                    {
                        szdiagnosestr = "AET不正常，" + ModulePublic.fDeMeesterString + "正常";
                    }
                    if (bit01)
                    {
                        szdiagnosestr += "，SI≥50%";
                    }
                    else
                    {
                        szdiagnosestr += "，SI＜50%";
                    }
                    if (bit03)
                    {
                        szdiagnosestr += "，SAP＞95%";
                    }
                    else
                    {
                        szdiagnosestr += "，SAP≤95%";
                    }
                    if (ijudge == 1)
                    {
                        szdiagnosestr += "，胃食管反流（GERD）。";
                    }
                    else
                    {
                        szdiagnosestr += "。";
                    }
                }
                else
                {
                    // With both measures normal, SI and SAP choose between hypersensitivity,
                    // possible hypersensitivity and functional heartburn.
                    if (bit01 && bit03)
                    {
                        szdiagnosestr = "AET及" + ModulePublic.fDeMeesterString + "正常，SI≥50%，SAP＞95%，反流高敏感（RH）。";
                    }
                    else if (bit01 && !bit03)
                    {
                        szdiagnosestr = "AET及" + ModulePublic.fDeMeesterString + "正常，SI≥50%，SAP正常，反流高敏感（RH）可能。";
                    }
                    else if (!bit01 && bit03)
                    {
                        szdiagnosestr = "AET及" + ModulePublic.fDeMeesterString + "正常，SI正常，SAP＞95%，反流高敏感（RH）可能。";
                    }
                    else
                    {
                        szdiagnosestr = "AET、" + ModulePublic.fDeMeesterString + "、SI、SAP都正常，功能性烧心（FH）。";
                    }
                }

                // MNBI shows "N/A" when fMNBI is still −1.
                string szMNBI_ResultStr = "N/A";
                if (ModulePublic.fMNBI != -1)
                {
                    szMNBI_ResultStr = Get_NMBIResult(ModulePublic.fMNBI);
                }

                //-------反流吞咽诱发蠕动波指数(Post-reflux swallowing-induced peristaltic wave,PSPW)
                string szPSPW_ResultStr = Get_PSPWResult();
                string tmpstr_01 = "未达到病理性酸反流。";
                // This value is computed but not used.
                double dRefluxCount_Total = Convert.ToDouble(szRefluxCount_SUM) * 24 / Convert.ToDouble(ModulePublic.iTime_sum_hour);
                if (ijudge > 0)
                {
                    if (ijudge == 1)
                    {
                        tmpstr_01 = "达到病理性酸反流。";
                    }
                    else
                    {
                        tmpstr_01 = "病理性酸反流可能。";
                    }

                }
                string tmpstr_02 = "正常";
                // Reflux counts are scaled to 24 hours by the monitored hours. The limit is ≥ 73
                // for diagnostic code 0 and > 80 for code 1.
                double dRefluxCount_RefluxSum = Convert.ToDouble(iRefluxCount_zhichashaoyu) * 24 / Convert.ToDouble(ModulePublic.iTime_sum_hour);
                // The scaled count is the impedance total times 24 over monitored hours. For
                // example, 60 refluxes in 20 hours gives 72.
                if (ModulePublic.iDiagnosticCode == 0 && dRefluxCount_RefluxSum >= 73 || ModulePublic.iDiagnosticCode == 1 && dRefluxCount_RefluxSum > 80)
                {
                    tmpstr_02 = "大于正常";
                }

                //---插管说明--
                int iCathertype = ModulePublic.ImportCatheterDeep[0]; // 插管深度
                // The electrode distance is 5 for adults and 3 for children.
                int iDistance = 5;//默认成人插管距离
                if (ModulePublic.iAdultOrChild == 1)
                {
                    // 儿童插管距离
                    iDistance = 3;
                }
                
                string szcatheterinfo = "插管信息：根据(测压或pH梯度法 )定位："+"ph电极置于LES上缘" + iDistance.ToString() + "cm处，插管深度为" + iCathertype.ToString() + "cm。"+Environment.NewLine +
                                        "停药7天监测 / 服药监测（服药名称，用法用量）；" + ModulePublic.iTime_sum_hour + "小时监测期间患者活动量与进食量与平日（减少；大致相同）";

                //验证功能是否具备了阻抗
                if (RbImpedanceBool == true)
                {
                    szcatheterinfo += "；症状与平日（减少；大致相同）。";
                }
                else
                {
                    szcatheterinfo += "。";
                }
                //---诊断结论----

                int i1 = 1;
                // The summary list is rebuilt from scratch on every call, numbered from 1, and the
                // impedance item appears only in impedance mode.
                ModulePublic.diagnose_result = Environment.NewLine + i1.ToString()
                    + ".pH监测显示：患者" + tmpstr_01;

                i1 = i1 + 1;
                if (RbImpedanceBool == true)
                {
                    ModulePublic.diagnose_result = ModulePublic.diagnose_result + Environment.NewLine + i1.ToString()
                    + ".食管阻抗监测显示：反流次数" + iRefluxCount_zhichashaoyu + "次，" + tmpstr_02 + "。";
                    i1 = i1 + 1;
                }

                ModulePublic.diagnose_result = ModulePublic.diagnose_result + Environment.NewLine + i1.ToString()
                    + ".症状与反流相关性：" + GetEventRelationResult();

                ModulePublic.diagnose_result = ModulePublic.diagnose_result + Environment.NewLine + Environment.NewLine
                    + szcatheterinfo + Environment.NewLine + Environment.NewLine + szdiagnosestr
                    + Environment.NewLine + Environment.NewLine + "此结果仅供参考，请结合临床";

                //---诊断详细----
                int i2 = 1;
                // The detail text repeats the stored AET, counts and DeMeester values as strings,
                // with the normal bound sign chosen above.
                string Detaildiagnose_result = Environment.NewLine + i2.ToString() + ".pH监测显示："
                    + "有效监测时间" + ModulePublic.iTime_sum_hour
                    + "小时" + Environment.NewLine
                    + "(1)酸反流次数" + ModulePublic.iRefluxCircle_sum + "次，总AET(酸暴露时间%)"
                    + ModulePublic.iRefluxPercentage_sum + "(正常值" + szgw + "4%)"
                    + "，立位" + ModulePublic.iRefluxCircle_Upright + "次，卧位"
                    + ModulePublic.iRefluxCircle_Supine + "次；"
                    + Environment.NewLine + "(2)" + ModulePublic.fDeMeesterString + "：" + ModulePublic.fDeMeester.ToString("0.##")
                    + "(" + ModulePublic.fDeMeesterString + "正常值" + szgw +
                    ModulePublic.fDeMeesterNomal.ToString()
                    + ")。" + Environment.NewLine + Environment.NewLine;

                // The impedance section lists the acid breakdown, the dominant type and the
                // proximal count.
                if (RbImpedanceBool == true)
                {
                    i2 = i2 + 1;
                    Detaildiagnose_result = Detaildiagnose_result + i2.ToString() + ".阻抗监测显示："
                        + Environment.NewLine + "(1)总反流次数" + iRefluxCount_all + "次，酸反流"
                        + iRefluxCount_acid + "次，弱酸反流"
                        + iRefluxCount_Weakacid + "次，非酸反流"
                        + iRefluxCount_noacid + "次" + iRefluxTypestr + "；"
                        + iReportData_Refluxstr + Environment.NewLine + "(2)反流高度，根据阻抗监测，近端反流"
                        + iRefluxCount_ShangshiguanFlah
                        + "次（LES上缘15cm）。"
                        + Environment.NewLine + Environment.NewLine;
                }

                i2 = i2 + 1;
                Detaildiagnose_result = Detaildiagnose_result + i2.ToString() + ".症状与反流的相关性："
                    + "患者" + ModulePublic.iTime_sum_hour + "小时监测期间"
                    + Environment.NewLine + GetEventRelation()
                    + Environment.NewLine + "反流症状相关概率(SAP正常值:≤95%)，反流症状指数(SI正常值＜50%)"
                    + Environment.NewLine + Environment.NewLine;
                // MNBI and PSPW sections appear only in impedance mode.
                if (RbImpedanceBool == true)
                {
                    i2 = i2 + 1;
                    Detaildiagnose_result = Detaildiagnose_result + i2.ToString() + ".夜间平均基线阻抗："
                        + Environment.NewLine + szMNBI_ResultStr
                        + Environment.NewLine + Environment.NewLine;
                    i2 = i2 + 1;
                    Detaildiagnose_result = Detaildiagnose_result + i2.ToString() 
                                            + ".反流吞咽诱发蠕动波指数："+Environment.NewLine + szPSPW_ResultStr;
                }

                // The footer shows the acid and weakly acid pH bounds taken from ModulePublic.
                Detaildiagnose_result = Detaildiagnose_result + Environment.NewLine 
                    + Environment.NewLine + Environment.NewLine + Environment.NewLine 
                    + Environment.NewLine + Environment.NewLine
                     + "备注说明：酸反流：pH值＜" + ModulePublic.fAcidReflux.ToString() + "；弱酸反流：" + ModulePublic.fAcidReflux.ToString() + "≤pH＜" + ModulePublic.fWeaklyAcidReflux.ToString() + Environment.NewLine;


                // Only the detailed text is returned. The summary goes to
                // ModulePublic.diagnose_result, and any exception gives an empty string.
                return Detaildiagnose_result;
            }
            catch
            {
                // Any exception in building either text gives an empty detail string, and
                // diagnose_result may be only partly updated.
                return "";
            }
        }
        private string GetEventRelationResult()
        {
            string szd = "";
            // One sentence fragment is built per symptom row. A row that fails to parse is skipped
            // by the empty catch.
            if(ModulePublic.szRefluxSymptomCommon != null && ModulePublic.szRefluxSymptomCommon[0,0] != null){
                for (int i = 0; i < ModulePublic.szRefluxSymptomCommon.GetLength(0 ); i++)
                {
                    try {
                        string szEventName = ModulePublic.szRefluxSymptomCommon[i, 0];
                        // Column 1 is the total count of that symptom. Columns 2 to 4 are the
                        // acid, weakly acid and non-acid matches.
                        int iothercount = Convert.ToInt32(ModulePublic.szRefluxSymptomCommon[i, 1]);
                        int iAcid = Convert.ToInt32(ModulePublic.szRefluxSymptomCommon[i, 2]);
                        int iWe = Convert.ToInt32(ModulePublic.szRefluxSymptomCommon[i, 3]);
                        int iNo = Convert.ToInt32(ModulePublic.szRefluxSymptomCommon[i, 4]);
                        // A separator is added only once the text is longer than six characters.
                        if (szd.Length > 6) szd += "；";
                        // Only the name is formatted here; iothercount is ignored by the {1}-only
                        // format.
                        szd += string.Format("{1}症状",iothercount,szEventName);

                        bool bisdo = false;
                        if (ModulePublic.szRefluxSymptomSI != null && ModulePublic.szRefluxSymptomSI[0, 0] != null)
                        {
                            for (int j = 0; j < ModulePublic.szRefluxSymptomSI.GetLength(0); j++)
                            {
                                // Rows are matched by name after the "(%)" suffix is stripped.
                                string szsiev = ModulePublic.szRefluxSymptomSI[j, 0].Replace("(%)","");
                                // A symptom is tied to reflux when either its SI is at least 50 or
                                // its SAP is above 95.
                                if (szsiev == szEventName && Convert.ToDouble(ModulePublic.szRefluxSymptomSI[j, 4]) >= 50)//正常值<50%
                                {
                                    bisdo = true;break;
                                }
                            }
                        }
                        if (ModulePublic.szRefluxSymptomSAP != null && ModulePublic.szRefluxSymptomSAP[0, 0] != null)
                        {
                            for (int j = 0; j < ModulePublic.szRefluxSymptomSAP.GetLength(0); j++)
                            {
                                string szsiev = ModulePublic.szRefluxSymptomSAP[j, 0].Replace("(%)","");
                                if (szsiev == szEventName && Convert.ToDouble(ModulePublic.szRefluxSymptomSAP[j, 4]) > 95)//正常值≤95%
                                {
                                    bisdo = true; break;
                                }
                            }
                        }
                        if (bisdo)
                        {
                            szd += string.Format("，与反流相关");
                        }
                        else
                        {
                            szd += string.Format("，与反流无关");
                        }
                    }
                    catch { }
                }
                // The final full stop is added only when some text was built.
                if (!string.IsNullOrEmpty(szd))
                {
                    szd += "。";
                }
            }
            // With no symptom rows the whole result becomes the no-association sentence.
            if (!(ModulePublic.szRefluxSymptomCommon != null && ModulePublic.szRefluxSymptomCommon.Length > 0) || ModulePublic.szRefluxSymptomCommon[0, 0] == null)
            {
                szd = "无症状关联。";
            }
            return szd;
        }

        private string GetEventRelation()
        {
            try
            {
                string szd = "";
                if (ModulePublic.szRefluxSymptomCommon != null && ModulePublic.szRefluxSymptomCommon[0, 0] != null)
                {
                    for (int i = 0; i < ModulePublic.szRefluxSymptomCommon.GetLength(0); i++)
                    {
                        string szEventName = ModulePublic.szRefluxSymptomCommon[i, 0];
                        int iothercount = Convert.ToInt32(ModulePublic.szRefluxSymptomCommon[i, 1]);
                        int iAcid = Convert.ToInt32(ModulePublic.szRefluxSymptomCommon[i, 2]);
                        int iWe = Convert.ToInt32(ModulePublic.szRefluxSymptomCommon[i, 3]);
                        int iNo = Convert.ToInt32(ModulePublic.szRefluxSymptomCommon[i, 4]);

                        if (szd.Length > 6) szd += "；";
                        // Each symptom is listed with its total count from column 1.
                        szd += string.Format("记录{0}次{1}症状",iothercount,szEventName);                        
                    }
                    if (!string.IsNullOrEmpty(szd))
                    {
                        szd = szd + "。" + Environment.NewLine;
                    }
                }
                // The SI/SAP lines are added only when both tables exist and have the same number
                // of rows.
                if (ModulePublic.szRefluxSymptomSI != null && ModulePublic.szRefluxSymptomSI[0, 0] != null && ModulePublic.szRefluxSymptomSAP != null && ModulePublic.szRefluxSymptomSAP[0, 0] != null && ModulePublic.szRefluxSymptomSI.GetLength(0) == ModulePublic.szRefluxSymptomSAP.GetLength(0))
                {
                    int icount = 0;
                    icount = ModulePublic.szRefluxSymptomSAP.GetLength(0);
                    // Only the first five symptoms are listed, and "... ..." marks any more.
                    if (icount > 5)
                    {
                        icount = 5;
                    }
                    for (int j = 0; j < icount; j++)
                    {
                        szd += string.Format("症状{0}:{1}，SI={2}%，SAP={3}%；" + Environment.NewLine, j + 1, ModulePublic.szRefluxSymptomSI[j, 0].Replace("(%)", ""), ModulePublic.szRefluxSymptomSI[j, 4],
                            ModulePublic.szRefluxSymptomSAP[j, 4]);
                    }
                    if (ModulePublic.szRefluxSymptomSAP.GetLength(0) > 5)
                    {
                        szd = szd + "... ..." + Environment.NewLine;
                    }
                }
                // As in GetEventRelationResult, no symptom rows replace everything with the
                // no-association sentence.
                if (!(ModulePublic.szRefluxSymptomCommon != null && ModulePublic.szRefluxSymptomCommon.Length > 0) || ModulePublic.szRefluxSymptomCommon[0, 0] == null)
                {
                    szd = "无症状关联。";
                }
                return szd;
            }
            catch
            {
                // Any exception, such as a count that cannot be parsed, gives an empty string.
                return "";
            }

        }

        #endregion
    }
}
