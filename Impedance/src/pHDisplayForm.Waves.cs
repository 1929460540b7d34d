/*
 * Draws one frame of a multi-channel recording view. Impedance traces (or a cloud image) and pH
 * traces sit in stacked bands of height chan_h, along with pH 4/7 reference lines, shaded acid
 * runs, peak, event and invalid-data marks, a time ruler, reticle cursors and drag rectangles.
 * DisplayWave takes its first sample from ModulePublic.r_dataStart plus any pending drag, then
 * decimates or stretches the visible samples to the plot width, starting at pixel 100. It turns
 * them into points, draws them, and calls the helper drawers. It pulls r_dataStart back when the
 * window overruns the data, publishes the reticle values and flips bIsCompress for the next draw.
 * The mark helpers write iDeStartIndex/iDeEndIndex.
 */
using DevExpress.XtraEditors;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Data;
using System.Dynamic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using System.Media;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using static System.Collections.Specialized.BitVector32;
using System.Web.UI.WebControls;

namespace Impedance
{
    public partial class pHDisplayForm : DevExpress.XtraEditors.XtraForm
    {
        /// <summary>
        /// 绘制波形图
        /// </summary>
        /// <param name="gg"></param>
        /// <param name="chan_h"></param>
        /// <param name="chan_num"></param>
        private void DisplayWave(Graphics gg, float chan_h, int chan_num)
        {
            int iImpedanceSelect = 0;
            float d_y = ModulePublic.display_y;             //每秒显示像素个数
            float iMax = 20000;
            double[] pH_rate = new double[ModulePublic.pH_channel_number];
            float i_rate = chan_h / iMax;
            // Plot area begins at pixel 100; x walks right by displayRate per drawn column and is
            // left at the end of the trace for DrawRefluxCountMark.
            float x = 100;
            int r_width = PictureWave.Width - r_right;      //波形显示框宽度
            int d_width = PictureWave.Width - r_right - 100;        //坐标尺宽
            int r_start = ModulePublic.r_dataStart;
            // Samples per pixel column: 4000 samples over 1000 px gives 4. Set back to 1 further
            // down when the data fits in the width.
            double rate = (double)fdisplayDatalength / (double)disp_width;

            if (iScreenMove != 0)
            {
                // A drag to the right (positive) only applies if the window is not already at the
                // first sample. A drag to the left only applies if the window end is still before
                // the last impedance sample.
                if ((iScreenMove > 0 && ModulePublic.r_dataStart > 0) || (iScreenMove < 0 && ModulePublic.r_dataStart + rate * disp_width < ModulePublic.Impedance_data_length))
                {
                    // A positive drag shows earlier data. With iScreenMove 50 and rate 4, the
                    // start moves back 200 samples. The shifted start is local to this draw and
                    // r_dataStart is left as is.
                    r_start = ModulePublic.r_dataStart - Convert.ToInt32(iScreenMove * rate);
                    if (r_start <= 0)
                    {
                        r_start = 0;
                    }
                    // Latest start that still fills the width: with 10000 samples and a
                    // 4000-sample window, r_max is 6000.
                    int r_max = Convert.ToInt32(ModulePublic.Impedance_data_length - rate * disp_width);
                    if (r_start > r_max)
                    {
                        r_start = r_max;
                    }
                }
            }
            // presentIndex is only refreshed when no drag is pending, so it keeps the pre-drag
            // start while dragging.
            if (iScreenMove == 0)
            {
                presentIndex = r_start;
            }

            int i_cn = 0;
            double ka = r_start;
            double aa = 0;
            int iD_X = ModulePublic.display_x / disp_width;
            int end_index = r_start + ModulePublic.display_x;
            // Event selection buffer and its counter (reset below) are rebuilt on every draw,
            // sized to the display_x span plus one.
            ModulePublic.select_event = new ModulePublic.select_event_stru[end_index - r_start + 1];
            float[] fMax = new float[ModulePublic.Impedance_channel_number];
            float[] fMin = new float[ModulePublic.Impedance_channel_number];
            float[] pHMax = new float[ModulePublic.pH_channel_number];
            float[] pHMin = new float[ModulePublic.pH_channel_number];
            bool bIsonpH = false;
            float[] fImpRate = new float[ModulePublic.Impedance_channel_number];
            float[] fImpRange = new float[ModulePublic.Impedance_channel_number];
            float[] pHImpRate = new float[ModulePublic.pH_channel_number];
            float[] pHImpRange = new float[ModulePublic.pH_channel_number];

            int position_step_count = 5;
            int pH_position_step_count = 14;
            float pHChanHigh = chan_h / pH_position_step_count;
            float position_step_rate = chan_h / position_step_count;
            float step_rate = chan_h / (d_y * 10);
            int Rate = 5;
            int fYTBits = 3;
            int i_fl = 0;
            // The window end may not run past the last pH sample.
            if (end_index >= ModulePublic.pH_data_length)
            {
                end_index = (int)(ModulePublic.pH_data_length - 1);
            }
            int Cmin = ModulePublic.display_x;
            float ff_width = 1;
            ModulePublic.select_event_num = 0;
            Bitmap bitmap;

            float rate1 = (float)(disp_width / 2048.0);

            int run_chans = ModulePublic.pH_channel_number + ModulePublic.Impedance_channel_number;
            // One point row per running channel: impedance channels first, then pH channels. Slots
            // never filled stay at (0,0), and the path building below skips them.
            Point[][] chancols = new Point[ModulePublic.RunChannels][];

            Point[][] pHchancols = new Point[ModulePublic.pH_channel_number][];
            float[][] valuecols = new float[ModulePublic.RunChannels][];
            int iContactIndex = 0;
            for (int j = 0; j <= ModulePublic.RunChannels - 1; j++)
            {
                chancols[j] = new Point[disp_width + 1];
                if (clsCloud.iShowMode == 1)
                {
                    valuecols[j] = new float[disp_width + 1];
                }
            }
            int index;
            index = 0;
            // displayRate is pixels per drawn column; it is overwritten in both branches below.
            double displayRate = (double)disp_width / (double)movelength;
            int _x = Convert.ToInt32(x);
            long dn_fhs_data_length = 0;
            // More samples than pixels: one column per pixel, stepping rate samples each time.
            // Fewer samples: every sample is drawn, spaced displayRate pixels apart, e.g. 500
            // samples over 1000 px gives 2 px per sample.
            if (fdisplayDatalength > disp_width)
            {
                displayRate = 1;
                dn_fhs_data_length = disp_width;
                index = disp_width;
            }
            else
            {
                rate = 1;
                displayRate = (double)disp_width / (double)fdisplayDatalength;
                dn_fhs_data_length = fdisplayDatalength;
                index = (int)fdisplayDatalength;
            }
            for (int i_h = 0; i_h < ModulePublic.RunChannels; i_h++)
            {
                // Channel indices below Impedance_channel_number are impedance; the rest are pH,
                // re-indexed from zero by subtracting that count.
                if (i_h < ModulePublic.Impedance_channel_number)
                {
                    // Enforces a span of at least 100 units so the scale cannot divide by zero. It
                    // writes MinValue back into BRect, so the change persists across draws.
                    if (ModulePublic.BRect[i_h].MaxValue - ModulePublic.BRect[i_h].MinValue < 100)
                        ModulePublic.BRect[i_h].MinValue = ModulePublic.BRect[i_h].MaxValue - 100;
                    fMax[i_h] = (float)ModulePublic.BRect[i_h].MaxValue;
                    fMin[i_h] = (float)ModulePublic.BRect[i_h].MinValue;
                    iMax = fMax[i_h] - fMin[i_h];
                    // Pixels per unit: a span of 1000 in a 50 px band gives 0.05.
                    fImpRate[i_h] = chan_h / iMax;
                }
                else
                {
                    // Only the pH limits are stored here; pH_rate is derived inside the sample
                    // loop, so it stays zero if that loop draws nothing.
                    pHMax[i_h - ModulePublic.Impedance_channel_number] = (float)ModulePublic.BRect[i_h].MaxValue;
                    pHMin[i_h - ModulePublic.Impedance_channel_number] = (float)ModulePublic.BRect[i_h].MinValue;
                    pHImpRange[i_h - ModulePublic.Impedance_channel_number] = pHMax[i_h - ModulePublic.Impedance_channel_number] - pHMin[i_h - ModulePublic.Impedance_channel_number];
                }
            }
            // If the window would end past the data, r_dataStart itself is pulled back so the
            // window ends at the last sample, but not below 0.
            if (r_start + rate * dn_fhs_data_length > ModulePublic.Impedance_data_length)
            {
                ModulePublic.r_dataStart = (int)(ModulePublic.Impedance_data_length - rate * dn_fhs_data_length);
                if (ModulePublic.r_dataStart < 0) ModulePublic.r_dataStart = 0;
                r_start = ModulePublic.r_dataStart;
                ka = r_start;
            }


            float[] datavalue = new float[ModulePublic.Impedance_channel_number + ModulePublic.pH_channel_number];
            // Column index under the reticle. Its channel values are captured during the loop for
            // the value readout.
            int selectpos = Convert.ToInt32((reticle_x - 100) / displayRate);
            int tempenindex = 0;
            // First sample read. tempenindex tracks the last one read, and together they bound the
            // peak range calculation.
            int tempstartindex = (int)ka;
            for (int i = 0; i < (int)dn_fhs_data_length; i++)
            {
                i_cn = 0;
                // Stops when pH data is missing or the read index passes the first pH channel's
                // length. The remaining point slots stay (0,0).
                if (ModulePublic.pH_data == null || ModulePublic.pH_data[0] == null || ka > ModulePublic.pH_data[0].Length - 1)
                {
                    break;
                }
                tempenindex = (int)ka;
                bool isonpH = false;
                for (int _i = 0; _i <= ModulePublic.RunChannels - 1; _i++)
                {
                    if (_i < ModulePublic.Impedance_channel_number)
                    {
                        if (ModulePublic.P_data != null && ModulePublic.P_data[_i] != null)
                        {
                            if (clsCloud.iShowMode == 0)
                            {
                                // Y is the bottom of band _i minus the scaled value. With chan_h
                                // 50, min 100, rate 0.05 and value 600 in channel 0: 1 + 50 - 25 =
                                // 26.
                                chancols[_i][i] = new Point(Convert.ToInt32(x), Convert.ToInt32(1 + chan_h * (_i + 1) - (ModulePublic.P_data[_i][(int)ka] - fMin[i_cn]) * fImpRate[i_cn]));
                            }
                            // i_cn counts only impedance channels that have data, and it is what
                            // indexes fMin and fImpRate above.
                            i_cn++;
                            if (i == selectpos)
                            {
                                datavalue[_i] = Convert.ToSingle(ModulePublic.P_data[_i][(int)ka]);
                            }
                        }
                        // Impedance channels end here; the block after this only runs for pH
                        // channels.
                        continue;
                    }
                    {
                        // Pixels per pH unit for this channel, e.g. a range of 0 to 14 in a 70 px
                        // band gives 5.
                        pH_rate[_i - ModulePublic.Impedance_channel_number] = chan_h / (pHMax[_i - ModulePublic.Impedance_channel_number] - pHMin[_i - ModulePublic.Impedance_channel_number]);
                        if (pHchancols[_i - ModulePublic.Impedance_channel_number] == null)
                        {
                            // Allocated on first use, with one spare slot beyond the trace rows.
                            pHchancols[_i - ModulePublic.Impedance_channel_number] = new Point[disp_width + 2];
                        }
                        // pH_data is stored in reverse: the first pH band reads the last pH_data
                        // row.
                        chancols[_i][i] = new Point(Convert.ToInt32(x), Convert.ToInt32(1 + chan_h * (_i + 1) - ((double)ModulePublic.pH_data[ModulePublic.pH_channel_number - 1 - (_i - ModulePublic.Impedance_channel_number)][(int)ka] - pHMin[_i - ModulePublic.Impedance_channel_number]) * pH_rate[_i - ModulePublic.Impedance_channel_number]));
                        // Points below pH 4 are kept for the acid fill. Other points get (0,0),
                        // which the fill code treats as the end of a run.
                        if (ModulePublic.pH_data[ModulePublic.pH_channel_number - 1 - (_i - ModulePublic.Impedance_channel_number)][(int)ka] < 4)
                        {
                            pHchancols[_i - ModulePublic.Impedance_channel_number][iContactIndex] = chancols[_i][i];
                            isonpH = true;
                        }
                        else
                        {
                            pHchancols[_i - ModulePublic.Impedance_channel_number][iContactIndex] = new Point(0, 0);
                            isonpH = true;
                        }
                        if (i == selectpos)
                        {
                            datavalue[_i] = Convert.ToSingle(ModulePublic.pH_data[ModulePublic.pH_channel_number - 1 - (_i - ModulePublic.Impedance_channel_number)][(int)ka]);
                        }
                    }
                }

                // isonpH is set on both branches, so iContactIndex advances once per column
                // whenever a pH channel was processed and stays in step with the column number.
                if (isonpH) iContactIndex++;
                x += (float)displayRate;
                // Spreads the fractional part of rate over columns. With rate 2.5, the first step
                // adds 2 (aa 0.5) and the second adds 3 (aa reaches 1, then resets), averaging
                // 2.5.
                aa += rate - (int)rate;
                ka += ((int)rate + (int)aa);
                if (aa >= 1) aa = aa - (int)aa;
            }
            // Peak ranges are recalculated unless the previous draw flagged the view as covering
            // the whole recording.
            if (!bIsCompress)
            {
                CalculatedPeakRange(tempstartindex, tempenindex);
            }
            // The flag is set when the span read, plus two steps, exceeds the recording length,
            // i.e. the whole recording is on screen. The next draw reads it.
            if (ModulePublic.pH_data != null && ModulePublic.pH_data[0] != null && tempenindex - tempstartindex + 2 * rate > ModulePublic.pH_data[0].Length)
            {
                bIsCompress = true;
            }
            else
                bIsCompress = false;
            label4.Text = tempstartindex.ToString() + "," + tempenindex.ToString();
            // Publishes the reticle column's value for each channel; the target is resized to the
            // channel count first.
            Array.Resize(ref ModulePublic.MedPICatheter.fRealValue, datavalue.Length);
            Array.Copy(datavalue, ModulePublic.MedPICatheter.fRealValue, datavalue.Length);


            int i_stind = 0;
            // ka has already advanced past the last column, so stepping back by rate gives the
            // last sample drawn.
            i_stind = Convert.ToInt32(ka - rate);
            // Dashed reference lines and labels at pH 4 and 7 in each pH band, drawn on the g
            // field rather than gg.
            for (int i_fbg = 0; i_fbg < ModulePublic.pH_channel_number; i_fbg++)
            {
                int iBgmaxY = Convert.ToInt32(1 + chan_h * (ModulePublic.Impedance_channel_number + 1 + i_fbg) - ((double)4 - pHMin[i_fbg]) * pH_rate[i_fbg]);
                g.DrawLine(pPhBgLine, _x, iBgmaxY, _x + disp_width, iBgmaxY);
                SizeF _mhhSizf = g.MeasureString("4.0", fPhFont);
                g.DrawString("4.0", fPhFont, bshPhBrush, _x - 25, iBgmaxY - (int)(_mhhSizf.Height / 2));
                iBgmaxY = Convert.ToInt32(1 + chan_h * (ModulePublic.Impedance_channel_number + 1 + i_fbg) - ((double)7 - pHMin[i_fbg]) * pH_rate[i_fbg]);
                g.DrawLine(pPhBgLine7, _x, iBgmaxY, _x + disp_width, iBgmaxY);
                g.DrawString("7.0", fPhFont, bshPhBrush, _x - 25, iBgmaxY - (int)(_mhhSizf.Height / 2));
            }
            // Show mode 1 replaces the impedance lines with a cloud image; pH channels are still
            // drawn as lines below.
            if (clsCloud.iShowMode == 1)
            {
                if (ModulePublic.Impedance_channel_number > 0)
                {
                    DrawImage(r_start, gg, chan_h);
                }
            }
            GraphicsPath aPath = new GraphicsPath();
            if (index > 0)
            {
                for (int i = 0; i <= ModulePublic.RunChannels - 1; i++)
                {
                    if (clsCloud.iShowMode == 0)
                    {
                        Pen myPen = new Pen(ModulePublic.BRect[i].clr, 1.0f);
                        aPath.Reset();
                        // Segments ending at an unfilled point (X of 0) are skipped, so a
                        // truncated loop leaves no line back to the left edge.
                        for (int i_chan = 1; i_chan <= index - 1; i_chan++)
                        {
                            if (chancols[i][i_chan].X > 0)
                            {
                                aPath.AddLine(chancols[i][i_chan - 1], chancols[i][i_chan]);
                            }
                        }
                        // Peak markers are drawn for product type 2 and above, only once, when the
                        // last impedance channel is reached.
                        if (ModulePublic.productType >= 2 && ModulePublic.feakData != null)
                        {
                            if (i == ModulePublic.Impedance_channel_number - 1)
                            {
                                int[] feakData = ModulePublic.feakData;
                                for (int j = 0; j < feakData.Length; j++)
                                {
                                    // End of the sample range covered by the drawn columns, scaled
                                    // by Impedance_fz over iShowRate.
                                    int fhsdataend = r_start + (int)(index * ModulePublic.Impedance_fz / ModulePublic.iShowRate);
                                    if (feakData[j] < fhsdataend && feakData[j] > r_start)
                                    {
                                        Pen myPenPoint = new Pen(System.Drawing.Color.Green);
                                        // Converts a peak's sample index back to a column with the
                                        // inverse of that scale. Only columns before index have
                                        // points.
                                        int feakIndex = (int)(((feakData[j]) - r_start) * ModulePublic.iShowRate / ModulePublic.Impedance_fz);
                                        if (feakIndex < index)
                                        {
                                            int feakX = (int)chancols[i][feakIndex].X;
                                            int feakY = (int)chancols[i][feakIndex].Y;
                                            int feakR = 5;
                                            // A 5 px green circle centred on the trace point, with
                                            // the sample index in red r_right pixels above it.
                                            g.DrawEllipse(myPenPoint, feakX - feakR / 2, feakY - feakR / 2, feakR, feakR);
                                            System.Drawing.SolidBrush mySolidBrush = new System.Drawing.SolidBrush(System.Drawing.Color.Red);
                                            g.DrawString(feakData[j].ToString(), fPhFont, mySolidBrush, feakX, feakY - r_right);
                                        }
                                    }
                                }
                            }
                        }
                        gg.DrawPath(myPen, aPath);
                        myPen.Dispose();
                    }
                    else
                    {
                        // In cloud mode only channels from Impedance_channel_number upward, the pH
                        // ones, get line paths.
                        if (i >= ModulePublic.Impedance_channel_number)
                        {
                            Pen myPen = new Pen(ModulePublic.BRect[i].clr, 1.0f);
                            aPath.Reset();
                            for (int i_chan = 1; i_chan <= index - 1; i_chan++)
                            {
                                if (chancols[i][i_chan].X > 0)
                                {
                                    aPath.AddLine(chancols[i][i_chan - 1], chancols[i][i_chan]);
                                }
                            }
                            gg.DrawPath(myPen, aPath);
                            myPen.Dispose();
                        }
                    }
                }
            }
            // Fills each run of sub-4 pH points as a polygon closed down to the pH 4 line, one
            // pass per pH channel.
            if (iContactIndex >= 1)
            {
                Point[] np = new Point[disp_width + 1 + 1];
                for (int i_cdn = 0, nai = 0; nai < ModulePublic.pH_channel_number; nai++)
                {
                    for (short i_ch = 0; i_ch <= (iContactIndex - 1); i_ch++)
                    {
                        // A (0,0) separator or the last column ends the current run. The last
                        // column's own point is not added.
                        if ((pHchancols[nai][i_ch].Y == 0 && pHchancols[nai][i_ch].X == 0) || (i_ch == iContactIndex - 1))
                        {
                            if (i_cdn >= 1)
                            {
                                // Closes the run by dropping from the last point's x to the pH 4
                                // line. Runs with no points are not filled.
                                np[i_cdn] = new Point(np[i_cdn - 1].X, Convert.ToInt32(1 + chan_h * (ModulePublic.Impedance_channel_number + 1 + nai) - ((double)4 - pHMin[nai]) * pH_rate[nai]));
                                i_cdn++;
                                Point[] np_cn = new Point[i_cdn];
                                Array.Copy(np, np_cn, i_cdn);
                                Color color = Color.Red;
                                // The channel chosen by bPHRemote (channel 1 when remote, else
                                // channel 0) is filled magenta; others are filled red.
                                if ((ModulePublic.bPHRemote && nai == 1) || (!ModulePublic.bPHRemote && nai == 0))
                                {
                                    color = Color.FromArgb(255, 0, 255);
                                }
                                g.FillPolygon(new SolidBrush(color), np_cn);
                            }
                            i_cdn = 0;
                        }
                        else
                        {
                            if (i_cdn == 0)
                            {
                                // A run opens with a point on the pH 4 line at the first x, then
                                // the trace point, so the polygon hangs from the reference line.
                                np[i_cdn] = new Point(pHchancols[nai][i_ch].X, Convert.ToInt32(1 + chan_h * (ModulePublic.Impedance_channel_number + 1 + nai) - ((double)4 - pHMin[nai]) * pH_rate[nai]));
                                i_cdn++;
                                np[i_cdn] = pHchancols[nai][i_ch];
                                i_cdn++;
                            }
                            else
                            {
                                np[i_cdn] = pHchancols[nai][i_ch];
                                i_cdn++;
                            }
                        }
                    }
                }

            }

            // Frame of the plot area, from x 100 to the right margin.
            gg.DrawRectangle(Pens.Black, 100, 1, iWave_w - r_right - 100, iWave_h - 1 - 1);
            DrawEventLogPicture(r_start, i_stind, r_width, gg);
            // Y of the pH 4 line in the last pH band, 15 px higher. With two local pH channels it
            // moves up one band to the first pH band.
            int iPhHigh = Convert.ToInt32(1 + chan_h * (ModulePublic.Impedance_channel_number + ModulePublic.pH_channel_number) - ((double)4 - pHMin[ModulePublic.pH_channel_number - 1]) * pH_rate[ModulePublic.pH_channel_number - 1]) - 15;
            if (ModulePublic.pH_channel_number == 2 && !ModulePublic.bPHRemote)
                iPhHigh -= (int)chan_h;
            DrawRefluxCountMark(x, r_start, (int)fdisplayDatalength, disp_width, gg, iPhHigh);

            // Reset to the plot's left edge for the event marks.
            x = 100;
            DrawRefluxEventMark(x, disp_width, gg);
            #region 绘制时间标尺
            float timeTraingle;
            // A tick spacing of 1/50 of the ruler width; the redraw step is a tenth of movelength.
            timeTraingle = (float)(d_width / 50.0);
            int movestep = Convert.ToInt32(movelength / 10.0);  // 刻度重画步长；
            // The ruler is only drawn for these two data version strings, and each passes a
            // different right margin.
            if (ModulePublic.szDataVersion == "SolmeNo Inc")
            {
                display_time(r_start, timeTraingle, movestep, ModulePublic.RunChannels, chan_h, gg, fdisplayDatalength, r_right, r_width);
            }
            else if (ModulePublic.szDataVersion == "SSI")
            {
                display_time(r_start, timeTraingle, movestep, ModulePublic.RunChannels, chan_h, gg, fdisplayDatalength, 64, r_width);
            }
            #endregion
            // Reticle bar at the current cursor position.
            gg.FillRectangle(bSelectBrush, new Rectangle(Convert.ToInt32(reticle_x), Convert.ToInt32(reticle_y), Convert.ToInt32(reticle_width), Convert.ToInt32(reticle_high - 2)));

            if (bIsPSPWCursor)
            {
                // Converts the swallow range to samples and then to pixels. With iSwallowRange 10,
                // Impedance_fz 50, displayRate 1 and rate 4, the second bar sits 125 px to the
                // right.
                int iCursorX = (int)(ModulePublic.iSwallowRange * ModulePublic.Impedance_fz * displayRate / rate);
                gg.FillRectangle(bSelectBrush, new Rectangle(Convert.ToInt32(reticle_x + iCursorX), Convert.ToInt32(reticle_y), Convert.ToInt32(reticle_width), Convert.ToInt32(reticle_high - 2)));
            }


            // Impedance marks are limited to the samples the visible width covers.
            DrawImpedanceMark(gg, r_start, Convert.ToInt64(r_start + rate * disp_width), fMin, fImpRate);

            // 绘制数据删除标记
            if (bDeleteDataMark && iDeleteDataMarkMoveLength > 0)
            {
                // While the mouse is down, the mark is anchored at the press point. Afterwards it
                // uses the stored start, so the rectangle follows the drag live.
                if (mouse_down)
                {
                    DrawDeleteDataMarkRect(gg, mousedown_x, iDeleteDataMarkMoveLength);
                }
                else
                {
                    DrawDeleteDataMarkRect(gg, iDeleteStartIndex, iDeleteDataMarkMoveLength);
                }
            }

            // 绘制基线变化标记
            if (bBaselineChangeMark && iBaselineChangeMoveLength > 0)
            {
                if (mouse_down)
                {
                    DrawBaselineChangeMarkRect(gg, mousedown_x, iBaselineChangeMoveLength);
                }
                else
                {
                    DrawBaselineChangeMarkRect(gg, iBaselineChangeStartIndex, iBaselineChangeMoveLength);
                }
            }

            // The dashed zoom rectangle shows during a zoom drag or while bGetMeaning is set.
            if (zoomState && bScreenMoveMouseDown || ModulePublic.bGetMeaning)
            {
                _ = rectMove;
                Pen pp = new Pen(Color.Red, 2);
                pp.DashStyle = DashStyle.Dash;
                gg.DrawRectangle(pp, rectMove);
            }

            // Sample under the reticle: with r_start 1000, reticle at 350, rate 4 and displayRate
            // 1, the index is 2000.
            data_index = (long)(r_start + ((reticle_x - 100f)) * rate / displayRate);
            display_currentValue(data_index, datavalue, gg);

            if (ModulePublic.Invalid_data != null)
            {
                List<int> iList1 = new List<int>();
                // Invalid marks are placed relative to the scroll bar value, not r_start.
                int _i1 = (int)HScrollBar1.Value;
                for (int i_inInd = 0; i_inInd < ModulePublic.Invalid_data.Length; i_inInd++)
                {
                    if (ModulePublic.Invalid_data[i_inInd])
                    {
                        // Invalid_data holds one flag per Impedance_fz-sample block. Blocks at or
                        // below fInvalidAnalysisBeforeTimes times 60 are not shaded.
                        if (i_inInd > ModulePublic.fInvalidAnalysisBeforeTimes * 60)
                        {
                            int _i0 = i_inInd * ModulePublic.Impedance_fz;
                            int _i2 = ((i_inInd + 1) * ModulePublic.Impedance_fz);
                            for (int _i3 = _i0; _i3 < _i2; _i3++)
                            {
                                if (_i3 >= _i1 && _i3 <= _i1 + rate * disp_width / displayRate)
                                {
                                    // Maps a sample back to a pixel column; several samples can
                                    // land on the same column.
                                    int _X = (int)((_i3 - _i1) * displayRate / rate) + 100;
                                    // Each column is shaded once, since repeated semi-transparent
                                    // fills would darken it.
                                    if (iList1.Where(t => t == _X).Count() == 0)
                                    {
                                        gg.FillRectangle(new SolidBrush(Color.FromArgb(125, Color.Gray)), _X, 0, 1, reticle_high);
                                        iList1.Add(_X);
                                    }

                                } 
                            }

                        }
                    }
                }
            }
            // This method disposes gg, so the caller must not draw on it afterwards.
            gg.Dispose();
        }
        /// <summary>
        /// Drops the cached cloud-image pixel values. DrawImage calls this after reallocating its
        /// buffer for a new width.
        /// </summary>
        private void ClearCloundImageBuffer()
        {
            ClsShowCloundImage.rgbValuesImpedance = null;
        }

        private void DrawImage(int start_index, Graphics g, float chan_h)
        {
            // The buffer follows disp_width, which each draw takes from the window's size.
            if (ClsShowCloundImage.show_BufferImpedance.GetLength(1) != disp_width)
            {
                ClsShowCloundImage.show_BufferImpedance = new float[ModulePublic.Impedance_channel_number, disp_width];
                ClearCloundImageBuffer();
            }
            // Fills the buffer starting at start_index across fdisplayDatalength samples. The
            // result is checked for null, and drawing stops if either the buffer or the bitmap is
            // missing.
            ClsShowCloundImage.GetImageData(start_index, disp_width, fdisplayDatalength);
            if (ClsShowCloundImage.show_BufferImpedance == null)
            {
                return;
            }
            // The image spans the plot width and every impedance band, and is drawn at x 100 to
            // line up with the traces.
            ClsShowCloundImage.bitmap = ClsShowCloundImage.DrawCloundImage(disp_width, (int)(chan_h * ModulePublic.Impedance_channel_number), 0);
            if (ClsShowCloundImage.bitmap == null)
            {
                return;
            }
            g.DrawImage(ClsShowCloundImage.bitmap, 100, 0, ClsShowCloundImage.bitmap.Width, ClsShowCloundImage.bitmap.Height);
        }
        /// <summary>
        /// 绘制数据删除标记
        /// </summary>
        /// <param name="gg"></param>
        /// <param name="start_index"></param>
        /// <param name="imovelength"></param>
        private void DrawDeleteDataMarkRect(Graphics gg, long start_index, int imovelength)
        {
            long width = 0;
            long X = 0;
            // A zero start with zero length means no mark has been made.
            if (start_index == 0 && imovelength == 0) return;
            // start_index is a pixel x. A negative length means a leftward drag, so the rectangle
            // starts at start plus length: start 400 with length -150 gives X 250 and width 150.
            if (imovelength > 0)
            {
                X = start_index;
            }
            else
            {
                X = start_index + imovelength;
            }
            width = Math.Abs(imovelength);
            // Covers nearly the full plot height, leaving 100 px at the bottom.
            int high = iWave_h - 100 - 1;
            Rectangle rectMove = new Rectangle((int)X, 1, (int)width, high);

            // 绘制背景色块
            gg.FillRectangle(new SolidBrush(Color.FromArgb(125, 0, 0, 255)), rectMove);

            //绘制虚线矩型框
            Pen p = new Pen(Color.Red, 2);
            p.DashStyle = DashStyle.Dash;
            gg.DrawRectangle(p, rectMove);

            int r_start = ModulePublic.r_dataStart;
            // Converts pixel edges to sample indices. With r_start 0, 4000 samples over 1000 px
            // and X 250, the start index is 600.
            long startIndex = (long)(r_start + (X - 100) * ((double)fdisplayDatalength / (double)disp_width));
            long endIndex = (long)(r_start + (X + Math.Abs(imovelength) - 100) * ((double)fdisplayDatalength / (double)disp_width));
            // The selected sample range is stored for later use; DrawBaselineChangeMarkRect writes
            // the same two fields.
            iDeStartIndex = startIndex;
            iDeEndIndex = endIndex;

            // 显示数据长度
            if (ModulePublic.productType > 1)
            {
                // Times are formatted differently when the displayed span is under an hour of
                // samples (3600 × Impedance_fz).
                bool bIsTime = fdisplayDatalength < 3600 * ModulePublic.Impedance_fz;
                string s = clsClass1.DataTime_ConverToStringSSI(startIndex, "RealTime", ModulePublic.szDataVersion, false, bIsTime);
                string s1 = clsClass1.DataTime_ConverToStringSSI(endIndex, "RealTime", ModulePublic.szDataVersion, false, bIsTime);
                // The label shows start time and index, end time and index, and the total sample
                // count.
                gg.DrawString(s + "," + startIndex.ToString()
                    + "    " + s1 + "," + endIndex.ToString()
                    + "," + ModulePublic.Impedance_data_length.ToString(),
                    new System.Drawing.Font("宋体", 10, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point), new SolidBrush(Color.Red),
                    X, (float)1);
            }
        }
        /// <summary>
        /// 绘制基线变化标记
        /// </summary>
        /// <param name="gg"></param>
        /// <param name="start_index"></param>
        /// <param name="imovelength"></param>
        private void DrawBaselineChangeMarkRect(Graphics gg, long start_index, int imovelength)
        {
            long width = 0;
            long X = 0;
            // Same pixel-to-rectangle logic as the delete mark, with leftward drags normalised the
            // same way.
            if (start_index == 0 && imovelength == 0) return;
            if (imovelength > 0)
            {
                X = start_index;
            }
            else
            {
                X = start_index + imovelength;
            }
            width = Math.Abs(imovelength);
            // Only one band tall, at the y held in iBaselineY.
            int high = (int)chan_h;
            int Y = iBaselineY;
            Rectangle rectMove = new Rectangle((int)X, Y, (int)width, high);

            // 绘制背景色块
            gg.FillRectangle(new SolidBrush(Color.FromArgb(125, 0, 0, 255)), rectMove);

            //绘制虚线矩型框
            Pen p = new Pen(Color.Red, 2);
            p.DashStyle = DashStyle.Dash;
            gg.DrawRectangle(p, rectMove);

            int r_start = ModulePublic.r_dataStart;
            long startIndex = (long)(r_start + (X - 100) * ((double)fdisplayDatalength / (double)disp_width));
            long endIndex = (long)(r_start + (X + Math.Abs(imovelength) - 100) * ((double)fdisplayDatalength / (double)disp_width));
            // Shares iDeStartIndex and iDeEndIndex with the delete mark. DisplayWave calls this
            // after the delete mark, so the baseline range wins when both are active.
            iDeStartIndex = startIndex;
            iDeEndIndex = endIndex;
        }
    }

}
