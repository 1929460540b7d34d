/*
 * Draws the overlays of the pH and impedance chart onto a given Graphics: reflux episodes filled
 * under each channel's curve with start and end lines, composite labels, baseline stubs and PSPW
 * boxes, peak lines, event strips along the bottom, the cursor value box, numbered reflux boxes
 * and the time axis, plus two click handlers for the side panel. The drawing methods read the
 * shared ModulePublic arrays and form fields. Several map a sample index s to pixel x as (s -
 * start) / samples-per-pixel + 100, the 100 being a left margin. Some also write state while
 * painting: DrawImpedanceMark and DrawImpedancePeak can pull ModulePublic.r_dataStart back, and
 * DrawImpedanceMark changes episode flags, DeleteSelect, shuBiao_x and its ret_ arrays.
 * DrawRefluxCountMark rebuilds AcidRefluxRect and iAcidRefluxIndex on every call.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using System.Drawing.Imaging;

namespace Impedance
{
    public partial class pHDisplayForm : DevExpress.XtraEditors.XtraForm
    {
        #region 阻抗事件标注
        /// <summary>
        /// 阻抗事件标准
        /// </summary>
        private void DrawImpedanceMark(Graphics gg, long start_index, long end_index, float[] im_min, float[] i_amp)
        {
            // Paints each channel's reflux episodes over the curve area. Each visible, enabled
            // episode is filled under its curve between start and end and gets a yellow start
            // line, a red end line, a composite label, a baseline stub and PSPW boxes. It also
            // carries out pending mouse actions: deleting the episode under the pointer,
            // highlighting it, and moving the last episode of the selected channel while
            // insertEnsure is set. boolpH becomes true if any channel has a non-null episode
            // array; with none, nothing is drawn.
            bool boolpH = false;
            for (short i = 0; i <= ModulePublic.Impedance_channel_number - 1; i++)
            {
                if ((ModulePublic.m_ImpedanceReflux != null) && (ModulePublic.m_ImpedanceReflux[i] != null))
                {
                    boolpH = true;
                }
            }
            if ((boolpH == false) || (ModulePublic.m_ImpedanceReflux == null))
            {
                return;
            }
            int numcount = 0;
            long showstart = 0;
            long showend = 0;
            float Height_start = 0;
            float Height_end = 0f;
            float Height_ZeroValue = 0f;
            float fmovelength = (float)((double)disp_width / (double)movelength);

            // Samples per pixel across the display: with fdisplayDatalength 6000 and disp_width
            // 1200, X_Value is 5. The pixel x of sample s is then (s - start_index) / X_Value +
            // 100.
            double X_Value = fdisplayDatalength / (double)disp_width;
            int MinValue = 10000;
            // n sets how many passes the k loop below makes for each episode.
            int n = 3;
            float wid = 0f;
            int[] z1 = new int[n];
            int[] zc1 = new int[n];
            double pint = 255 / (double)MinValue;

            //数据拖到比较小的时候出现的问题
            if (ModulePublic.r_dataStart + (X_Value * disp_width) > ModulePublic.Impedance_data_length)
            {
                // When the window of X_Value * disp_width samples starting at r_dataStart runs
                // past the end of the data, the start is pulled back by the overshoot W, with 0 as
                // the lowest value. Example: r_dataStart 9000, a 2000-sample window and 10000
                // samples give W 1000 and a new start of 8000. The shared ModulePublic.r_dataStart
                // is overwritten as well as the local start_index.
                int W = (int)(ModulePublic.r_dataStart + (X_Value * disp_width) - ModulePublic.Impedance_data_length);
                int n_start = ModulePublic.r_dataStart - W > 0 ? ModulePublic.r_dataStart - W : 0;
                ModulePublic.r_dataStart = n_start;
                start_index = n_start;
            }
            // The scale and the window bounds are stored on form fields, with the start taken
            // after any pull-back above.
            x_fpix = X_Value;
            xx_start = (int)start_index;
            xx_end = (int)end_index;
            for (int jj = 0; jj <= ModulePublic.Impedance_channel_number - 1; jj++)
            {
                // Channel jj occupies the row from chan_h*jj to chan_h*(jj+1). Height_end, the row
                // bottom, is the zero line that episode fills rise from, and the row bounds also
                // act as the vertical hit range for the mouse.
                Height_start = chan_h * (float)(jj);
                Height_end = chan_h * (float)(jj + 1);
                Height_ZeroValue = chan_h * (float)(jj + 2);
                if (ModulePublic.m_ImpedanceReflux[jj] != null)
                {
                    numcount = ModulePublic.m_ImpedanceReflux[jj].Length;
                    // x_num counts this channel's entries in ret_start, ret_end and ret_length
                    // during this paint. Each write resizes the arrays to x_num + 1, so the first
                    // write of a paint cuts off entries from earlier paints, while a channel with
                    // no drawn episode keeps its old arrays.
                    x_num = 0;
                    for (int i = 0; i <= numcount - 1; i++)
                    {
                        // showstart and showend are the episode's sample range, istart to istart +
                        // ilength. They are clipped to the window inside the k loop, and the
                        // clipped values then decide the marker lines further down.
                        showstart = System.Convert.ToInt64(ModulePublic.m_ImpedanceReflux[jj][i].istart);
                        showend = showstart + ModulePublic.m_ImpedanceReflux[jj][i].ilength;
                        wid = System.Convert.ToSingle(ModulePublic.m_ImpedanceReflux[jj][i].ilength / n);
                        long m3, m4;
                        // m3 and m4 are the pixel positions of the unclipped start and end, used
                        // for the start line, the end line and the mouse hit test. Example:
                        // start_index 1000, X_Value 5, istart 1500 and ilength 500 give m3 200 and
                        // m4 300.
                        m3 = (Convert.ToInt32((showstart - start_index) / X_Value) + 100);
                        m4 = (Convert.ToInt32((showend - start_index) / X_Value) + 100);
                        // With more samples than pixels, step one pixel per X_Value samples;
                        // otherwise step one sample at a time and spread samples by
                        // disp_width/fdisplayDatalength pixels. X_Value keeps its samples-per-pixel
                        // value for pixel positions.
                        if (fdisplayDatalength > disp_width)
                        {
                            fmovelength = 1f;
                        }
                        else
                        {
                            fmovelength = (float)((double)disp_width / (double)fdisplayDatalength);
                        }
                        for (int k = 0; k <= n - 1; k++)
                        {
                            Color brushcolor;
                            if (ModulePublic.m_ImpedanceReflux[jj][i].iRefluxType == 1)
                            { //判断是反流，按绿色画
                                brushcolor = Color.Green;
                            }
                            else
                            { //非反流，黄绿色画
                                brushcolor = Color.GreenYellow;
                            }
                            long z3, zc3;
                            z3 = Convert.ToInt64(ModulePublic.m_ImpedanceReflux[jj][i].istart + k * wid);
                            zc3 = Convert.ToInt64(ModulePublic.m_ImpedanceReflux[jj][i].istart + (k + 1) * wid);
                            // An episode that straddles the window's left edge is clipped to start
                            // at start_index, and one that straddles the right edge to end at
                            // end_index. An episode lying wholly outside keeps its range and fails
                            // the containment test below, so it is not filled. The clipped values
                            // persist after this loop, so a left-clipped episode no longer passes
                            // showstart > start_index later and gets no start line, and a
                            // right-clipped one gets no end line.
                            if ((showstart < start_index) && (showend > start_index))
                            {
                                showstart = start_index;
                            }
                            if ((showend > end_index) && (showstart < end_index))
                            {
                                showend = end_index;
                            }
                            if ((showstart >= start_index) && (showend <= end_index))
                            {
                                // temp_p collects the polygon: a first point on the row bottom,
                                // one point per step along the curve, and a closing point dropped
                                // back to the row bottom, so FillPolygon fills the area under the
                                // curve.
                                int Pointcout = 0;
                                Point[] temp_p = new Point[Pointcout + 1];
                                double x = Convert.ToInt32((showstart - start_index) / X_Value) + 100;
                                // An episode whose clipped start or end is sample 0 is not walked.
                                // Pointcout then stays 0, and the episode is neither filled nor
                                // recorded.
                                if (showstart != 0 && showend != 0)
                                {
                                    // Steps through the episode by X_Value samples, never by less
                                    // than one, while x advances by fmovelength pixels. The walk
                                    // stops at the last sample of P_data[jj] and once x passes the
                                    // right edge at disp_width + 100. Sample indices are truncated
                                    // from the double temp_k.
                                    for (double temp_k = showstart; (temp_k <= showend) && (temp_k < ModulePublic.P_data[jj].Length); temp_k += Math.Max(X_Value, 1))
                                    {
                                        if (x > disp_width + 100)
                                        {
                                            break;
                                        }
                                        int XValue = 0;
                                        int YValue = 0;
                                        XValue = Convert.ToInt32(x);
                                        // The curve rises from the row bottom: y = Height_end -
                                        // (value - im_min) * i_amp. Example: chan_h 100 on channel
                                        // 1 gives Height_end 200, and a value of 3000 with im_min
                                        // 1000 and i_amp 0.05 lands at y 100.
                                        YValue = Convert.ToInt32(Height_end - ((ModulePublic.P_data[jj][(int)((double)temp_k)] - im_min[jj]) * i_amp[jj]));
                                        // Before the first curve point, a point at the same x on
                                        // the row bottom is added, so the polygon's left edge runs
                                        // vertically up from the baseline.
                                        if (Pointcout == 0)
                                        {
                                            temp_p[Pointcout] = new Point(XValue, Convert.ToInt32(Height_end));
                                            Pointcout = Pointcout + 1;

                                        }
                                        Array.Resize(ref temp_p, Pointcout + 1);
                                        temp_p[Pointcout] = new Point(XValue, YValue);
                                        Pointcout = Pointcout + 1;
                                        x = x + fmovelength;
                                    }
                                }
                                // Two points are the minimum: the baseline point plus one curve
                                // sample. The added last point shares the final x and sits on the
                                // row bottom, which closes the shape.
                                if (Pointcout >= 2)
                                {
                                    Array.Resize(ref temp_p, Pointcout + 1);
                                    temp_p[Pointcout] = new Point(temp_p[Pointcout - 1].X, Convert.ToInt32(Height_end));
                                    // Only episodes with both bflag and bShow set are recorded and
                                    // drawn. Clearing bflag, as delete mode does, leaves the
                                    // episode out of later paints.
                                    if (ModulePublic.m_ImpedanceReflux[jj][i].bflag && ModulePublic.m_ImpedanceReflux[jj][i].bShow)
                                    {
                                        Array.Resize(ref ret_start[jj], x_num + 1);
                                        Array.Resize(ref ret_end[jj], x_num + 1);
                                        Array.Resize(ref ret_length[jj], x_num + 1);
                                        // ret_start and ret_end hold the clipped start and end in
                                        // pixels. ret_length holds the episode index i rather than
                                        // a length, so each entry maps a pixel span back to
                                        // m_ImpedanceReflux[jj][i].
                                        ret_start[jj][x_num] = (Convert.ToInt32((showstart - start_index) / X_Value) + 100);
                                        ret_end[jj][x_num] = (Convert.ToInt32((showend - start_index) / X_Value) + 100);
                                        ret_length[jj][x_num] = i;
                                        x_num++;

                                        if (DeleteSelect)
                                        { //删除操作
                                            // Delete mode: the episode under the mouse (inside
                                            // m3..m4 horizontally and within this channel's row,
                                            // in the picture's coordinates) is disabled and
                                            // DeleteSelect is cleared, so only one episode is
                                            // deleted per paint.
                                            if (shuBiao_x > m3 && shuBiao_x < m4 && shuBiao_y > Height_start && shuBiao_y < Height_end)
                                            {
                                                ModulePublic.m_ImpedanceReflux[jj][i].bflag = false;
                                                // Filling with the fully transparent colour leaves
                                                // the pixels unchanged, so the deleted episode is
                                                // simply not coloured in this paint.
                                                gg.FillPolygon(new SolidBrush(Color.Transparent), temp_p);
                                                DeleteSelect = false;
                                            }
                                            else
                                            {
                                                gg.FillPolygon(new SolidBrush(brushcolor), temp_p);
                                            }
                                        }
                                        else
                                        {
                                            gg.FillPolygon(new SolidBrush(brushcolor), temp_p);
                                            //鼠标移动的时候，加入鼠标框选颜色
                                            if (shuBiao_x > m3 && shuBiao_x < m4 && shuBiao_y > Height_start && shuBiao_y < Height_end)
                                            {
                                                gg.DrawPolygon(new Pen(Color.Red, 2), temp_p);
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        // comboboxtext is compared as a channel index. While insertEnsure is set,
                        // the channel's last episode is placed from the pixel positions text22 and
                        // text44 through the inverse mapping sample = (pixel - 100) * X_Value +
                        // presentIndex. Example: text22 300, text44 400, X_Value 5 and
                        // presentIndex 1000 give istart 2000 and ilength 500. This runs for every
                        // episode i and writes the same values each time.
                        if (jj == ModulePublic.comboboxtext)
                        { //当前选中通道才变化高度
                            if (ModulePublic.insertEnsure)
                            {
                                ModulePublic.m_ImpedanceReflux[(int)jj][numcount - 1].istart = (int)(Convert.ToInt64(ModulePublic.text22 - 100) * X_Value) + presentIndex;
                                ModulePublic.m_ImpedanceReflux[(int)jj][numcount - 1].ilength = Convert.ToInt32((ModulePublic.text44 - ModulePublic.text22) * X_Value);
                            }
                            else
                            {
                                // Otherwise the start line is drawn only when the clipped start
                                // lies strictly inside the window.
                                if ((showstart > start_index) && (showstart < end_index) && ModulePublic.m_ImpedanceReflux[jj][i].bflag && ModulePublic.m_ImpedanceReflux[jj][i].bShow)
                                {
                                    gg.DrawLine(new Pen(Color.Yellow), (int)m3, System.Convert.ToInt32(Height_start), (int)m3, System.Convert.ToInt32(Height_end));
                                }
                            }
                        }
                        if (bScreenMoveMouseDown)
                        { //判断有没有按下鼠标，如果按下就意味着开始移动
                            // Turns the mouse's pixel x into a sample position with the same
                            // inverse mapping used for insertion. The result replaces shuBiao_x,
                            // so the hit tests that follow compare m3 and m4 against the converted
                            // value.
                            shuBiao_x = Convert.ToSingle(((shuBiao_x - 100) * X_Value) + presentIndex);
                        }
                        // The start line and the per-episode extras below are drawn only for
                        // enabled, shown episodes whose clipped start lies strictly inside the
                        // window, so an episode clipped at the left edge gets none of them.
                        if ((showstart > start_index) && (showstart < end_index) && ModulePublic.m_ImpedanceReflux[jj][i].bflag && ModulePublic.m_ImpedanceReflux[jj][i].bShow)
                        {
                            if (DeleteSelect)
                            { //删除操作
                                // In delete mode the episode under the mouse is disabled here
                                // without clearing DeleteSelect. Every other episode still gets
                                // its yellow start line.
                                if (shuBiao_x > m3 && shuBiao_x < m4 && shuBiao_y > Height_start && shuBiao_y < Height_end)
                                {
                                    ModulePublic.m_ImpedanceReflux[jj][i].bflag = false;
                                }
                                else
                                {
                                    gg.DrawLine(new Pen(Color.Yellow), (int)m3, System.Convert.ToInt32(Height_start), (int)m3, System.Convert.ToInt32(Height_end));
                                }
                            }
                            else
                            {
                                gg.DrawLine(new Pen(Color.Yellow), (int)m3, System.Convert.ToInt32(Height_start), (int)m3, System.Convert.ToInt32(Height_end));
                            }
                            #region 复合阻抗标注
                            if (ModulePublic.sumImpedanceReflux != null)
                            {
                                // Looks for the first enabled, shown entry in sumImpedanceReflux
                                // whose istart equals this episode's istart. The match links the
                                // episode to its composite record, and the record's position
                                // nIndex numbers the label.
                                bool bsum = false;
                                int nIndex = 0;
                                for (int nsum = 0; nsum < ModulePublic.sumImpedanceReflux.Length; nsum++)
                                {
                                    if (ModulePublic.sumImpedanceReflux[nsum].bflag && ModulePublic.sumImpedanceReflux[nsum].bShow && ModulePublic.sumImpedanceReflux[nsum].istart == ModulePublic.m_ImpedanceReflux[jj][i].istart)
                                    {
                                        bsum = true;
                                        nIndex = nsum;
                                        break;
                                    }
                                }
                                if (bsum)
                                {
                                    Rectangle rectdin = new Rectangle();
                                    // The label stacks, line by line, the two-digit number (nIndex
                                    // 2 gives "03"), a blank line, the two-line type name from
                                    // GetRefluxName, two characters meaning reflux, a blank line
                                    // and the two-line acid name. The number is built into the
                                    // format string itself, and {0} takes the type name.
                                    string sstr = string.Format((nIndex + 1).ToString("00") + Environment.NewLine + Environment.NewLine + "{0}" + Environment.NewLine + "反" + Environment.NewLine + "流", GetRefluxName(ModulePublic.sumImpedanceReflux[nIndex].iRefluxType));
                                    string sstr2 = GetAciTypeName(ModulePublic.sumImpedanceReflux[nIndex].iAcidType);
                                    sstr = sstr + Environment.NewLine + Environment.NewLine + sstr2;
                                    SizeF sizefff = new SizeF();
                                    // The red box is sized from the number alone and placed at (m3
                                    // - 1, reticle_y), so it frames the first line while the rest
                                    // of the text runs below it.
                                    sizefff = gg.MeasureString((nIndex + 1).ToString("00"), new System.Drawing.Font("Times New Roman", 8, FontStyle.Regular));
                                    rectdin = new Rectangle(Convert.ToInt32(m3 - 1), Convert.ToInt32(reticle_y), Convert.ToInt32(sizefff.Width + 2), (Convert.ToInt32(sizefff.Height) + 2));
                                    gg.DrawRectangle(new Pen(Color.Red), rectdin);
                                    gg.DrawString(sstr, new System.Drawing.Font("Times New Roman", 8, FontStyle.Regular), new SolidBrush(Color.Red), m3, reticle_y + 1);
                                }
                            }
                            #endregion

                            #region 添加基线
                            // Only for productType 2 with a positive fBaselineValue: draws a
                            // 50-pixel red dash-dot-dot segment at the baseline's height, using
                            // the same y mapping as the curve. It starts 3 * Device_fz *
                            // fmovelength pixels left of the start line, but not left of the
                            // 100-pixel margin, and runs 50 pixels further left. Example: m3 400,
                            // Device_fz 20 and fmovelength 1 put it from x 340 to 290. m3 is
                            // changed in place, and nothing after this block uses it for the
                            // episode.
                            if (ModulePublic.productType == 2 && ModulePublic.m_ImpedanceReflux[jj][i].fBaselineValue > 0)
                            {
                                float fValue = Convert.ToSingle(ModulePublic.m_ImpedanceReflux[jj][i].fBaselineValue);
                                int Y = Convert.ToInt32((chan_h * (jj + 1)) - ((fValue - im_min[jj]) * i_amp[jj]));
                                Pen pen = new Pen(Color.Red, 1);
                                pen.DashStyle = System.Drawing.Drawing2D.DashStyle.DashDotDot;
                                float offset = 3 * ModulePublic.Device_fz * fmovelength;
                                m3 = Convert.ToInt64(m3 - offset);
                                if (m3 < 100)
                                {
                                    m3 = 100;
                                }
                                gg.DrawLine(pen, (int)m3, Y, Convert.ToInt32(m3 - 50), Y);
                                pen.Dispose();
                            }
                            #endregion
                            // PSPW boxes span the chart from y 1 down to iWave_h - 101. Entries
                            // that are not both enabled and shown, or that lie wholly outside the
                            // window of X_Value * disp_width samples from start_index, are
                            // skipped. The remaining entries are clipped to that window before
                            // mapping to pixels.
                            if (ModulePublic.sumImpedancePSPW != null)
                            {
                                Pen blue1 = new Pen(Color.Red, 2f);
                                blue1.DashStyle = System.Drawing.Drawing2D.DashStyle.DashDotDot;

                                Pen blue2 = new Pen(Color.Blue, 1f);

                                Pen ooo = new Pen(Color.Orange, 1);

                                blue2.DashStyle = System.Drawing.Drawing2D.DashStyle.DashDotDot;
                                ooo.DashStyle = System.Drawing.Drawing2D.DashStyle.DashDotDot;
                                for (int i2 = 0; i2 < ModulePublic.sumImpedancePSPW.Length; i2++)
                                {
                                    if (!ModulePublic.sumImpedancePSPW[i2].bflag || !ModulePublic.sumImpedancePSPW[i2].bShow)
                                    {
                                        continue;
                                    }
                                    Color ccmm = Color.Blue;

                                    long showstarts = Convert.ToInt64(ModulePublic.sumImpedancePSPW[i2].istart);
                                    long showends = showstarts + ModulePublic.sumImpedancePSPW[i2].ilength;
                                    if (showends < start_index || showstarts > (start_index + (X_Value * disp_width)))
                                    {
                                        continue;
                                    }

                                    if (showstarts < start_index)
                                    {
                                        showstarts = start_index;
                                    }

                                    if (showends > start_index + (X_Value * disp_width))
                                    {
                                        showends = (long)(start_index + (X_Value * disp_width));
                                    }

                                    long m3_, m4_;
                                    m3_ = (Convert.ToInt32((showstarts - start_index) / X_Value) + 100);
                                    m4_ = (Convert.ToInt32((showends - start_index) / X_Value) + 100);

                                    Rectangle rects;
                                    int hhh = (int)iWave_h - 100 - 1;
                                    rects = new Rectangle((int)m3_, 1, (int)(m4_ - m3_), hhh);
                                    // Selected entries get the 2-pixel red dashed pen. Otherwise
                                    // bYellow picks the orange dashed pen, and the rest get the
                                    // blue dashed pen.
                                    if (ModulePublic.sumImpedancePSPW[i2].bSelected)
                                    {
                                        gg.DrawRectangle(blue1, rects);
                                    }
                                    else
                                    {
                                        if (ModulePublic.sumImpedancePSPW[i2].bYellow)
                                            gg.DrawRectangle(ooo, rects);
                                        else
                                            gg.DrawRectangle(blue2, rects);
                                    }

                                }
                                blue1.Dispose();
                                blue2.Dispose();
                            }
                        }
                        // The red end line at m4 follows the same rule as the start line: the
                        // episode must be enabled and shown, with its clipped end strictly inside
                        // the window.
                        if ((showend > start_index) && (showend < end_index) && ModulePublic.m_ImpedanceReflux[jj][i].bflag && ModulePublic.m_ImpedanceReflux[jj][i].bShow)
                        {
                            gg.DrawLine(new Pen(Color.Red), (int)m4, System.Convert.ToInt32(Height_start), (int)m4, System.Convert.ToInt32(Height_end));
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Maps a reflux type code to a two-character label with a line break between the
        /// characters, so it reads vertically in the composite label: 1 liquid, 2 gas, 3 mixed. Any
        /// other code gives an empty string.
        /// </summary>
        private string GetRefluxName(int refluxType)
        {
            string retString = "";
            if (refluxType == 1)
            {
                retString = "液" + Environment.NewLine + "体";
            }
            else if (refluxType == 2)
            {
                retString = "气" + Environment.NewLine + "体";
            }
            else if (refluxType == 3)
            {
                retString = "混" + Environment.NewLine + "合";
            }
            return retString;
        }
        /// <summary>
        /// Uses the same vertical layout for the acid type: 1 acidic, 2 weakly acidic, 3
        /// non-acidic, and any other code gives an empty string.
        /// </summary>
        private string GetAciTypeName(int aciType)
        {
            string retString = "";
            if (aciType == 1)
            {
                retString = "酸" + Environment.NewLine + "性";
            }
            else if (aciType == 2)
            {
                retString = "弱" + Environment.NewLine + "酸";
            }
            else if (aciType == 3)
            {
                retString = "非" + Environment.NewLine + "酸";
            }
            return retString;
        }
        #endregion

        #region 绘制阻抗峰
        /// <summary>
        /// Draws a red vertical line across the first channel row for each peak index in
        /// iImpedancePeaks[0], with the same pixel mapping as DrawImpedanceMark. Only channel 0's
        /// peaks are read, and nothing is drawn when that array is null.
        /// </summary>
        private void DrawImpedancePeak(Graphics gg, long start_index)
        {
            if (ModulePublic.iImpedancePeaks[0] == null)
                return;
            float Height_start = 0f;
            float Height_end = chan_h;
            double X_Value = fdisplayDatalength / (double)disp_width;

            //数据拖到比较小的时候出现的问题
            if (ModulePublic.r_dataStart + (X_Value * disp_width) > ModulePublic.Impedance_data_length)
            {
                // Same pull-back as in DrawImpedanceMark, so either method can move
                // ModulePublic.r_dataStart.
                int W = (int)(ModulePublic.r_dataStart + (X_Value * disp_width) - ModulePublic.Impedance_data_length);
                int n_start = ModulePublic.r_dataStart - W > 0 ? ModulePublic.r_dataStart - W : 0;
                ModulePublic.r_dataStart = n_start;
                start_index = n_start;
            }
            for (int kk = 0; kk < ModulePublic.iImpedancePeaks[0].Length; kk++)
            {
                long x = 0;
                // Example: a peak at 2500 with start_index 1000 and X_Value 5 is drawn at x 400.
                x = (Convert.ToInt32((ModulePublic.iImpedancePeaks[0][kk] - start_index) / X_Value) + 100);
                gg.DrawLine(new Pen(Color.Red), (int)x, System.Convert.ToInt32(Height_start), (int)x, System.Convert.ToInt32(Height_end));
            }

        }
        #endregion

        #region event_mark,画事件
        /// <summary>
        /// 画事件
        /// </summary>
        private void display_eventmark(float x_start, int dispwidth, Graphics gg)
        {
            // Draws event markers in horizontal strips draw_evert high, stacked upward from the
            // bottom of the picture: 1006 in the lowest strip, the 1003/1004 pair in the second,
            // the 1001/1002 pair in the third and 1009 in the fourth. DrawRefluxEventMark uses the
            // fifth strip. Each event's position is its index scaled by Impedance_fz and then by
            // x_fpix.
            try
            {
                if (ModulePublic.Event_array == null)
                {
                    return;
                }
                // x_fpix is pixels per pH sample over the whole recording. Example: dispwidth 1200
                // over 2400 pH samples gives 0.5, so an event index of 100 with Impedance_fz 10
                // maps to pixel 500.
                double x_fpix = (double)dispwidth / (double)ModulePublic.pH_data[0].Length;
                bool bflag = false;
                int start1 = 0;
                int end1 = 0;
                int start2 = 0;
                int end2 = 0;
                for (int i = 0; i <= ModulePublic.Event_array.Length - 1; i++)
                {
                    switch (ModulePublic.Event_array[i].event_id)
                    {
                        // 1001 opens a span and 1002 closes it. A 1002 without an open 1001 draws
                        // nothing, and a second 1001 before the close only moves the start.
                        case 1001:
                            start1 = System.Convert.ToInt32(x_fpix * (double)ModulePublic.Event_array[i].index * (double)ModulePublic.Impedance_fz);
                            bflag = true;
                            break;
                        case 1002:
                            end1 = System.Convert.ToInt32(x_fpix * (double)ModulePublic.Event_array[i].index * (double)ModulePublic.Impedance_fz);
                            if (bflag)
                            {
                                gg.FillRectangle(new SolidBrush(ModulePublic.clrColor[2]), new Rectangle(Convert.ToInt32(x_start + start1), System.Convert.ToInt32((iWave_h - 1) - draw_evert * 3), (end1 - start1), (draw_evert - 2)));
                                bflag = false;
                            }
                            break;
                        case 1003:
                            start2 = System.Convert.ToInt32(x_fpix * (double)ModulePublic.Event_array[i].index * (double)ModulePublic.Impedance_fz);
                            break;
                        case 1004:
                            end2 = System.Convert.ToInt32(x_fpix * (double)ModulePublic.Event_array[i].index * (double)ModulePublic.Impedance_fz);
                            // start2 greater than 0 marks an open 1003 span, so a span starting at
                            // pixel 0 is never drawn. start2 is reset after drawing.
                            if (start2 > 0)
                            {
                                // The bar spans from start2 to end2 in the second row from the
                                // bottom.
                                gg.FillRectangle(new SolidBrush(ModulePublic.clrColor[1]), new Rectangle(Convert.ToInt32(start2 - x_start), System.Convert.ToInt32((iWave_h - 1) - draw_evert * 2), (end2 - start2), (draw_evert - 2)));
                                start2 = 0;
                            }
                            break;
                        case 1006:
                            // 1006 is a 3-pixel vertical tick through the lowest strip, placed 100
                            // pixels left of x_start plus the event position.
                            int xx_16 = System.Convert.ToInt32(x_fpix * (double)ModulePublic.Event_array[i].index * (double)ModulePublic.Impedance_fz);
                            gg.DrawLine(new Pen(ModulePublic.clrColor[0], 3f), Convert.ToInt32(x_start + (float)xx_16 - 100f), (int)iWave_h - 1 - draw_evert
                                , Convert.ToInt32(x_start + (float)xx_16 - 100f), iWave_h - 1 - 0 - 2);
                            break;
                        case 1009:
                            // 1009 is the same kind of tick in the fourth strip, without that
                            // 100-pixel shift.
                            int xx_09 = System.Convert.ToInt32(x_fpix * (double)ModulePublic.Event_array[i].index * (double)ModulePublic.Impedance_fz);
                            gg.DrawLine(new Pen(ModulePublic.clrColor[3], 3f), Convert.ToInt32(x_start + xx_09), (int)iWave_h - 1 - draw_evert * 4, Convert.ToInt32(x_start + xx_09), (int)iWave_h - 1 - draw_evert * 3 - 2);
                            break;
                        case 1010:   //电信号数据备用
                            break;
                        default:
                            break;
                    }
                }
            }
            catch (Exception e)
            {
                // An exception is reported through ShowMessage with this tag, and the remaining
                // events are not drawn.
                ShowMessage(e.Message.ToString(), "display_eventmark_ERROR");
            }

        }
        #endregion

        #region display_currenvalue,当前值显示
        /// <summary>
        /// 当前值显示
        /// </summary>
        private void display_currentValue(long data_index, float[] CData, Graphics gg)
        {
            // Draws the value box at the cursor and refreshes the per-channel value texts, but
            // only when data_index lies inside pH_data[0]. In PSPW cursor mode the box shows the
            // swallow range. Otherwise it shows the time at data_index, followed by temperature,
            // charge and pH voltage readings when bShowVoltage is set. Exceptions are discarded
            // without a message.
            try
            {
                if ((ModulePublic.pH_data[0] != null) && (data_index >= 0) & (data_index < ModulePublic.pH_data[0].Length))
                {
                    // bShow is true when the displayed span is shorter than 3600 * Impedance_fz
                    // samples, and it is passed on to the time formatter.
                    bool bShow = fdisplayDatalength < (3600 * ModulePublic.Impedance_fz);
                    string str = "";
                    if (bIsPSPWCursor)
                    {
                        str = "PSPW测量时间框(s):" + ModulePublic.iSwallowRange;
                    }
                    else
                    {
                        str = clsClass1.DataTime_ConverToStringSSI(data_index, "RealTime", ModulePublic.szDataVersion, false, bShow); //数据显示标准时间

                        if (ModulePublic.bShowVoltage)
                        {
                            // temperatureData and CurrentA are indexed by data_index /
                            // Impedance_fz, and the readings appear only while that index is
                            // inside temperatureData. The temperature is the stored value divided
                            // by 10, and the charge is 6000 * CurrentA / 4096 mV, so a reading of
                            // 2048 shows 3000. productType 2 also appends data_index.
                            if (data_index / ModulePublic.Impedance_fz < ModulePublic.temperatureData.Length)
                            {
                                str = str + "  温度：" + ((float)ModulePublic.temperatureData[data_index / ModulePublic.Impedance_fz] / 10).ToString() + "℃  电量：" + (((6000 * ModulePublic.CurrentA[data_index / ModulePublic.Impedance_fz]) / 4096)).ToString() + "mV"
                                    + (ModulePublic.productType == 2 ? " 索引号:" + data_index : "");
                            }
                            if ((ModulePublic.pH_voltage != null) && (ModulePublic.pH_voltage[0] != null))
                            {
                                if (ModulePublic.pH_voltage[0].Length > 0)
                                {
                                    // One voltage per pH channel, read at data_index itself rather
                                    // than at the divided index.
                                    for (int j = 0; j < ModulePublic.pH_channel_number; j++)
                                    {
                                        str = str + "  pH" + (j + 1) + "电压：" + ModulePublic.pH_voltage[j][data_index] + "mV";
                                    }
                                }
                            }
                        }
                    }
                    SizeF sizef = gg.MeasureString(str, new System.Drawing.Font("Times New Roman", 10, FontStyle.Regular));
                    int wid;
                    int hei;
                    // The box is 10 pixels wider than the measured text and 15 pixels high,
                    // centred horizontally on reticle_x at height reticle_y.
                    wid = Convert.ToInt32((sizef.Width + 10f));
                    hei = 15;
                    //显示游标选定的位置
                    Rectangle rect_ = new Rectangle(Convert.ToInt32(reticle_x - (wid / 2)), Convert.ToInt32(reticle_y), wid, hei);
                    gg.FillRectangle(new SolidBrush(Color.FromArgb(255, Color.Yellow)), rect_);
                    gg.DrawRectangle(new Pen(Color.Red, 1), rect_);
                    // Without voltage display only the last eight characters of the text are
                    // drawn, while the box keeps the width measured from the full text.
                    if (!ModulePublic.bShowVoltage)
                    {
                        str = str.Substring(str.Length - 8, 8);
                    }
                    gg.DrawString(str, new System.Drawing.Font("Times New Roman", 10, FontStyle.Regular), System.Drawing.Brushes.Black, rect_.Left + 5, reticle_y);
                    tspStatusLabelTest.Caption = data_index.ToString();
                    int eachTopHeight = System.Convert.ToInt32((float)(PictureWave.Height - 1 - 100) / (float)ModulePublic.RunChannels);
                    // The last pH_channel_number of the running channels are pH values and show
                    // two decimals; the rest show one. Example: with 8 running channels and 2 pH
                    // channels, channels 6 and 7 turn 7.0312 into "7.03", and channels 0 to 5 use
                    // one decimal.
                    for (int j = 0; j <= ModulePublic.RunChannels - 1; j++)
                    {
                        if (j >= ModulePublic.RunChannels - ModulePublic.pH_channel_number)
                        {
                            ModulePublic.BRect[j].txt = string.Format("{0:F2}",CData[j]);
                        }
                        else
                        {
                            ModulePublic.BRect[j].txt = string.Format("{0:0.0}", CData[j]);
                        }
                    }
                }
            }
            catch
            {
            }
        }
        #endregion

        #region 绘制反流标识
        private void DrawRefluxCountMark(float x_start, int startIndex, int datalength, int dispwidth, Graphics gg, int y)
        {
            // Draws numbered 20-by-14 boxes on row y for the reflux episodes in RlStart/RlEnd that
            // either start inside the window or started before it and are still running at its
            // left edge. AcidRefluxRect and iAcidRefluxIndex are rebuilt as parallel arrays,
            // holding one rectangle and its episode index for each box drawn in this call. Nothing
            // happens unless bCalReflux is set and both arrays exist, and an early return leaves
            // the previous rectangles in place.
            if (!bCalReflux)
            {
                return;
            }
            if ((RlStart == null) || (RlEnd == null))
            {
                return;
            }
            AcidRefluxRect = null;
            iAcidRefluxIndex = null;
            int count = 0;
            // Pixels per sample for this window. Example: startIndex 1000, datalength 6000 and
            // dispwidth 1200 give 0.2, so an episode starting at 4000 gets offset 600 and a box at
            // x 700.
            double x_fpix = (double)dispwidth / (double)datalength;
            int start = -1;
            for (int i = 0; i <= RlStart.Length - 1; i++)
            {
                start = -1;
                //两部分包含
                if ((RlStart[i] >= startIndex) && (RlStart[i] < startIndex + datalength))
                {
                    start = System.Convert.ToInt32(Convert.ToDouble(RlStart[i] - startIndex) * (x_fpix));
                }
                //绘制前面反流事件
                else if ((RlStart[i] < startIndex) && (RlEnd[i] >= startIndex))
                {
                    // An episode already running at the window's left edge is pinned to offset 0.
                    start = 0;
                }
                if ((start < 0))
                {
                    continue;
                }
                // A box that would run past the right edge is skipped rather than cut short.
                if (start + 20 > dispwidth)
                {
                    continue;
                }
                Rectangle rect_ = new Rectangle(start + 100, y, 20, 14);
                Array.Resize(ref AcidRefluxRect, count + 1);
                Array.Resize(ref iAcidRefluxIndex, count + 1);
                AcidRefluxRect[count] = rect_;
                iAcidRefluxIndex[count] = i;
                count = count + 1;
                SizeF sizef = g.MeasureString((i + 1).ToString(), new System.Drawing.Font("Times New Roman", 8, FontStyle.Regular));
                gg.FillRectangle(new SolidBrush(Color.White), rect_);
                gg.DrawRectangle(new Pen(Color.Black, 1), rect_);
                // The number i + 1 is centred in the box using its measured size.
                gg.DrawString((i + 1).ToString(), new System.Drawing.Font("Times New Roman", 8, FontStyle.Regular), new SolidBrush(Color.Black), start + 100 + (10 - sizef.Width / 2), rect_.Top + (rect_.Height / 2 - sizef.Height / 2));
            }
        }

        #endregion

        #region 绘制反流开始和结束信号
        private void DrawRefluxEventMark(float x_start, int dispwidth, Graphics gg)
        {
            // Draws each reflux episode as a bar in the fifth event strip from the bottom. The
            // bars are scaled over the whole recording, with Impedance_data_length samples across
            // dispwidth, not over the current window. Only the first min(RlStart.Length,
            // RlEnd.Length) pairs are used.
            try
            {
                //画反流信号
                if (!bCalReflux)
                {
                    return;
                }
                if ((RlStart == null) || (RlEnd == null))
                {
                    return;
                }
                int count = Math.Min(RlEnd.Length, RlStart.Length);
                double x_fpix;
                x_fpix = (double)dispwidth / (double)ModulePublic.Impedance_data_length;
                int xx1 = 0;
                int xx2 = 0;
                for (int i = 0; i <= count - 1; i++)
                {
                    xx1 = System.Convert.ToInt32(RlStart[i] * x_fpix);
                    xx2 = System.Convert.ToInt32(RlEnd[i] * x_fpix);
                    // An episode whose start and end map to the same pixel still gets a 1-pixel
                    // bar. A wider episode is drawn only when it spans more than 300 * Device_fz
                    // samples; with Device_fz 20 that is 6000, so a 5000-sample episode covering
                    // three pixels is not drawn.
                    if (xx2 - xx1 <= 0)
                    {
                        gg.FillRectangle(new SolidBrush(ModulePublic.clrColor[4]), System.Convert.ToInt32(x_start + xx1), System.Convert.ToInt32((iWave_h - 1) - draw_evert * 5), (xx2 - xx1 + 1), System.Convert.ToInt32(draw_evert - 2));
                    }
                    else
                    {
                        if (System.Convert.ToInt32(RlEnd[i] - RlStart[i]) > (300 * ModulePublic.Device_fz))
                        {
                            gg.FillRectangle(new SolidBrush(ModulePublic.clrColor[4]), System.Convert.ToInt32(x_start + xx1), System.Convert.ToInt32((iWave_h - 1) - draw_evert * 5), (xx2 - xx1), System.Convert.ToInt32(draw_evert - 2));
                        }
                    }
                }
            }
            catch (Exception e)
            {
                // Errors are reported through ShowMessage, and the remaining bars are not drawn.
                ShowMessage(e.Message.ToString(), "DrawRefluxEventMark_ERROR");
            }

        }
        #endregion

        #region 窗口滚动时间显示
        /// <summary>
        /// Draws the time axis under the channel rows at y = chan_h * RunChannels. It places seven
        /// labels with 5-pixel ticks at sixths of the displayed span, using disp_width /
        /// fdisplayDatalength pixels per sample plus the 100-pixel margin. A grey box at the left
        /// holds the total duration from OutputTimeString.
        /// </summary>
        private void display_time(int start_index
            , float avgtimepix, int avgtime
            , int RunChannels, float chan_h, Graphics gg, long iDataLength, int iHz, int x_end)
        {

            //PH显示6个时间
            int nn = 0;
            string MTime = ""; const string MDate = "";
            string MDateTime = "";
            string MDateTime2 = "";

            int x_Start = start_index;
            // Example: fdisplayDatalength 6000 gives length 1000, so labels fall at start_index
            // plus 0, 1000, up to 6000. With disp_width 1200 the fourth label sits at offset 600,
            // which is x 700.
            int length = System.Convert.ToInt32(fdisplayDatalength / 6.0);
            double x_fpix;

            x_fpix = (double)disp_width / (double)fdisplayDatalength;
            long k;
            SizeF sizef = new SizeF();
            int x = 0;
            int x_offset = 0;

            for (int i = 0; i <= 6; i++)
            {
                k = x_Start + (length * i);
                x_offset = Convert.ToInt32((double)(k - start_index) * x_fpix);

                MDateTime2 = clsClass1.DataTime_ConverToStringSSI(k, "RealTime", ModulePublic.szDataVersion, false, false);

                // Ticks at or past x_end are left out, but every label is still drawn.
                if (100 + (x_offset) < x_end)
                {
                    gg.DrawLine(System.Drawing.Pens.Black, (100 + (x_offset)), Convert.ToInt32((chan_h * RunChannels)), (100 + (x_offset)), Convert.ToInt32((chan_h * RunChannels - 5)));
                }
                // Only the first eight characters of the formatted time are shown.
                MDateTime2 = MDateTime2.Substring(0, 8);
                sizef = gg.MeasureString(MDateTime2, new System.Drawing.Font("Times New Roman", 10, FontStyle.Regular));
                // The first label starts at its tick, the last ends at its tick, and the middle
                // ones are centred, which keeps the outer labels inside the axis.
                if (i == 0)
                {
                    x = (100 + (x_offset));
                }
                else if (i == 6)
                {
                    x = (int)(100 + (x_offset) - sizef.Width);
                }
                else
                {
                    x = (int)(100 + (x_offset) - sizef.Width / 2);
                }

                gg.DrawString(MDateTime2, new System.Drawing.Font("Times New Roman", 10, FontStyle.Regular), Brushes.Black, x, (chan_h * RunChannels));
            }

            //左下角总时间
            gg.FillRectangle(new SolidBrush(Color.FromArgb(172, 172, 157)), new Rectangle(5, Convert.ToInt32(chan_h * RunChannels + 2), 65, 15));
            gg.DrawRectangle(new Pen(Color.Black), new Rectangle(5, Convert.ToInt32(chan_h * RunChannels + 2), 65, 15));
            string LRstring = null;
            const int lanWidth = 35;
            LRstring = OutputTimeString(iDataLength, iHz);

            sizef = gg.MeasureString(LRstring, new System.Drawing.Font("Times New Roman", 10, FontStyle.Regular));
            int x_ = 0;

            // The total-duration text is centred on x 35 (lanWidth), inside the 65-pixel box that
            // starts at x 5.
            x_ = Convert.ToInt32((float)lanWidth - sizef.Width / 2);
            gg.DrawString(LRstring, new System.Drawing.Font("Times New Roman", 10, FontStyle.Regular), System.Drawing.Brushes.Black, x_, (chan_h * RunChannels + 2));

        }
        #endregion

        #region 输出时间标签
        /// <summary>
        /// Formats the recording length as a short label from whole seconds, iDataLength / iHz.
        /// Under a minute it shows seconds (45 gives "45s"). Under an hour it shows zero-padded
        /// minutes and drops leftover seconds (300 gives "00:05m", 90 gives "00:01m"). Longer
        /// lengths show hours with minutes (5400 gives "1:30", 3900 gives "1:05"), or plain hours
        /// when the minutes are zero (7200 gives "2h"). Zero or negative seconds keep "00:00:00",
        /// and an iHz of zero throws DivideByZeroException.
        /// </summary>
        private string OutputTimeString(long iDataLength, int iHz)
        {
            string LRstring;
            int iSeconds = Convert.ToInt32(iDataLength / iHz);
            //H:MM:SS
            string timevalue = "00:00:00";
            if ((iSeconds > 0) & (iSeconds <= 59))
            {
                timevalue = iSeconds.ToString() + "s";
            }
            else if ((iSeconds >= 60) & (iSeconds < 3600))
            {
                iSeconds = iSeconds / 60;
                if ((iSeconds >= 0) & (iSeconds < 10))
                {
                    timevalue = "00:0" + iSeconds.ToString() + "m";
                }
                else
                {
                    timevalue = "00:" + iSeconds.ToString() + "m";
                }
            }
            else if ((iSeconds >= 3600))
            {
                short hh;
                int hh1;
                hh = (short)(iSeconds / 3600);
                hh1 = Convert.ToInt32((iSeconds % 3600) / 60);
                if (hh1 > 0)
                {
                    if ((hh1 > 0) & (hh1 < 10))
                    {
                        timevalue = hh.ToString() + ":0" + hh1.ToString(); //小时的标准时间
                    }
                    else
                    {
                        timevalue = hh.ToString() + ":" + hh1.ToString(); //小时的标准时间
                    }
                }
                else
                {
                    timevalue = hh.ToString() + "h";
                }

            }
            LRstring = timevalue;
            return LRstring;
        }
        #endregion

        #region 隐藏/显示右侧工具列表
        /// <summary>
        /// Toggles the side panel. When the panel becomes hidden, the picture's new size is read,
        /// display_bmp is recreated at that size, and disp_width grows by the panel width:
        /// Convert.ToInt32(!Visible) * 2 - 1 is +1 here, so 900 plus a 300-pixel panel gives 1200.
        /// The impedance image buffer is reallocated for the new width and its RGB values are
        /// cleared. Showing the panel again changes none of these values here.
        /// </summary>
        private void btnPH_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            this.Panel1.Visible = !this.Panel1.Visible;//改变Panel控件的显示属性
            if (this.Panel1.Visible == false) //显示图片呢
            {
                iWave_w = this.PictureWave.Width;
                iWave_h = this.PictureWave.Height;
                rect = new Rectangle(0, 0, iWave_w, iWave_h);
                display_bmp = new Bitmap(Convert.ToInt32(rect.Width), Convert.ToInt32(rect.Height));
                //显示绘制区域值
                disp_width = this.disp_width + (Convert.ToInt32(!this.Panel1.Visible) * 2 - 1) * Convert.ToInt32(this.Panel1.Width);
                ClsShowCloundImage.show_BufferImpedance = new float[ModulePublic.Impedance_channel_number, disp_width];
                ClsShowCloundImage.rgbValuesImpedance = null;
            }
        }
        #endregion

        /// <summary>
        /// Stops Timer2, sets the panel width to 300 and paints a pink rectangle straight onto
        /// PicturePH through CreateGraphics. The rectangle spans one to four sevenths of the width
        /// and the top nine tenths of the height; for a 700-by-500 picture that is x 100 to 400 and
        /// y 0 to 450. The fifth point repeats the first. Drawing outside the paint cycle is not
        /// kept, so the next repaint of PicturePH replaces it.
        /// </summary>
        private void Button2_Click(object sender, EventArgs e)
        {
            Timer2.Enabled = false;
            int ll = 0;
            int hh = 0;
            Panel1.Width = 300;
            ll = PicturePH.Width;
            hh = PicturePH.Height;
            Graphics g = PicturePH.CreateGraphics();
            SolidBrush red_brush = new SolidBrush(Color.Pink);
            Point[] p = new Point[5];
            p[0].X = System.Convert.ToInt32(ll / 7.0);
            p[0].Y = 0;
            p[1].X = System.Convert.ToInt32((ll / 7.0) * 4);
            p[1].Y = 0;
            p[2].X = System.Convert.ToInt32((ll / 7.0) * 4);
            p[2].Y = System.Convert.ToInt32((hh / 10.0) * 9);
            p[3].X = System.Convert.ToInt32(ll / 7.0);
            p[3].Y = System.Convert.ToInt32((hh / 10.0) * 9);
            p[4].X = System.Convert.ToInt32(ll / 7.0);
            p[4].Y = 0;
            g.FillPolygon(red_brush, p);
        }
    }
}
