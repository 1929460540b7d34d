/*
 * Paints the fixed frame of a multi-channel waveform view and the event strip drawn over it.
 * ZuobiaoXY splits the drawing area into one horizontal band per running channel above a 100-pixel
 * timeline strip, with a 100-pixel label column at the left and r_right pixels kept free at the
 * right. It draws channel labels, scale boxes and the event-row legend, then calls DisplayWave and
 * disposes the Graphics it was given. DrawEventLogPicture maps each flagged event's sample index
 * into the visible sample window and passes the pixel position to display_eventpicture, which
 * draws an icon, a text box or a timeline bar for each event type. The methods share form fields
 * (chan_h, draw_evert, ihz, eventMark) and the ModulePublic tables; the event bars read
 * draw_evert, which ZuobiaoXY sets.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Impedance
{
    /// <summary>
    /// 显示图形深度
    /// </summary>
    public partial class pHDisplayForm : DevExpress.XtraEditors.XtraForm
    {
        #region 绘制波形
        //坐标赋值
        private void ZuobiaoXY(Graphics gg)
        {
            //绘制波形
            int y = iWave_h - 1 - 100;
            int i = 0;
            // y is the height of the channel area: the full height minus the bottom 100-pixel
            // timeline strip and one pixel. chan_h splits it evenly, so iWave_h 501 with 4
            // channels gives y 400 and chan_h 100.
            chan_h = Convert.ToSingle(y / (double)ModulePublic.RunChannels);
            // Both brushes are one channel tall and fade vertically from white. A
            // LinearGradientBrush repeats its gradient outside its rectangle by default, so every
            // band filled below shows the same fade. brus fills impedance bands and brus2 fills pH
            // bands.
            System.Drawing.Drawing2D.LinearGradientBrush brus = new System.Drawing.Drawing2D.LinearGradientBrush(
                 new Rectangle(0, 0, iWave_w - 100 - r_right, Convert.ToInt32(chan_h)),
                 Color.White,
                 Color.FromArgb(191, 191, 255),
                 System.Drawing.Drawing2D.LinearGradientMode.Vertical);
            System.Drawing.Drawing2D.LinearGradientBrush brus2 = new System.Drawing.Drawing2D.LinearGradientBrush(
                 new Rectangle(0, 0, iWave_w - 100 - r_right, Convert.ToInt32(chan_h)),
                 Color.White,
                 Color.FromArgb(255, 223, 191),
                 System.Drawing.Drawing2D.LinearGradientMode.Vertical);


            // Bands are stacked top to bottom, and channel i covers y from chan_h*i to
            // chan_h*(i+1).
            for (i = 0; i <= ModulePublic.RunChannels - 1; i++)
            {
                // In mode 0 every channel gets a short divider across the label column at its
                // lower edge. In other modes only the last impedance channel and the channels
                // after it get one, so the impedance rows share one undivided label area.
                if ((clsCloud.iShowMode == 0) || i >= ModulePublic.Impedance_channel_number - 1)
                {
                    gg.DrawLine(Pens.Black, 0, Convert.ToInt32(chan_h * (i + 1)), 100, Convert.ToInt32(chan_h * (i + 1)));
                    // The boundary after the last impedance channel also gets a full-width orange
                    // line, which separates the impedance group from the pH channels below it.
                    if (i == ModulePublic.Impedance_channel_number - 1)
                    {
                        gg.DrawLine(Pens.Orange, 100, Convert.ToInt32(chan_h * (i + 1)), iWave_w - r_right, Convert.ToInt32(chan_h * (i + 1)));
                    }
                }
                // The last pH_channel_number channels are the pH channels and are always shaded,
                // while impedance bands are shaded only in mode 0. For example, 8 running channels
                // with 2 pH channels make indices 6 and 7 pH.
                if (i >= ModulePublic.RunChannels - ModulePublic.pH_channel_number)
                {
                    gg.FillRectangle(brus2, new Rectangle(100, Convert.ToInt32(chan_h * i), iWave_w - 100 - r_right,
                           Convert.ToInt32(chan_h)));
                }
                else if (clsCloud.iShowMode == 0)
                {
                    gg.FillRectangle(brus, new Rectangle(100, Convert.ToInt32(chan_h * i), iWave_w - 100 - r_right,
                          Convert.ToInt32(chan_h)));
                }


            }
            brus2.Dispose();
            brus.Dispose();
            // maxheight is chan_h rounded to whole pixels and positions the labels and scale
            // boxes. When chan_h is fractional these positions can drift from the band edges by a
            // growing amount further down.
            int maxheight = Convert.ToInt32((iWave_h - 1 - 100) / (double)ModulePublic.RunChannels);
            //绘 Z1,Z2...Z9
            for (int k = 0; k <= ModulePublic.RunChannels - 1; k++)
            {
                // Each label uses its channel's colour from the BRect entry. The brush is disposed
                // after the label and created again further down for the channel text.
                SolidBrush sbrus = new SolidBrush(ModulePublic.BRect[k].clr);


                if (k >= ModulePublic.RunChannels - ModulePublic.pH_channel_number)
                {
                    // pH channels are numbered from 1 within their group: with 8 channels and 2
                    // pH, k 6 gives pH1 and k 7 gives pH2. The text sits a third of a band below
                    // the band top.
                    gg.DrawString("pH" + Convert.ToString(k - (ModulePublic.RunChannels - ModulePublic.pH_channel_number) + 1), new Font("Times New Roman", 12, FontStyle.Bold), sbrus, 5,
                               Convert.ToSingle(1 + (maxheight * k + maxheight / 3.0)));

                }
                else
                {
                    // In mode 1 the impedance rows get no Z labels. Instead a colour bar is drawn
                    // with a height of chan_h times the impedance channel count, and its parameter
                    // is set to that height less one channel.
                    if (clsCloud.iShowMode == 1)
                    {
                        int height = Convert.ToInt32(chan_h * ModulePublic.Impedance_channel_number);
                        ClsColorBar.IniColorBarParameter((int)(height - chan_h));
                        ClsColorBar.DrawColorBar(g, height, 100);
                    }
                    else
                    {
                        // Impedance labels read Z1, Z2 and so on, and only the first one carries
                        // the unit.
                        gg.DrawString("Z" + Convert.ToString(k + 1) + (k == 0 ? "(Ω)" : ""), new Font("Times New Roman", 12, FontStyle.Bold), sbrus, 5,
                               Convert.ToSingle(1 + (maxheight * k + maxheight / 3.0)));
                    }
                }
                sbrus.Dispose();
                //绘左边的数字方框
                if (!(k >= ModulePublic.RunChannels - ModulePublic.pH_channel_number) && !(clsCloud.iShowMode == 0))
                    continue;
                // Scale boxes are built for pH channels always and for impedance channels only in
                // mode 0; other impedance rows were skipped above. The rectangles are stored on
                // the shared BRect entry, so the layout is kept after this paint.
                ModulePublic.BRect[k].upRect = new Rectangle(65 - 2, 1 + maxheight * k + 2, 35, 15);
                // upRect sits at the top of the band and downRect at its bottom, both at x 63 and
                // 35 by 15 pixels. With maxheight 100 and k 1, upRect spans y 103 to 118 and
                // downRect spans y 182 to 197. allRect covers the band's part of the label column.
                ModulePublic.BRect[k].downRect = new Rectangle(65 - 2, 1 + maxheight * (k + 1) - 17 - 2, 35, 15);
                ModulePublic.BRect[k].allRect = new Rectangle(0, 1 + maxheight * k, 100, maxheight);
                gg.FillRectangle(new SolidBrush(System.Drawing.Color.FromArgb(172, 172, 157)), ModulePublic.BRect[k].upRect);
                gg.FillRectangle(new SolidBrush(System.Drawing.Color.FromArgb(172, 172, 157)), ModulePublic.BRect[k].downRect);
                gg.DrawRectangle(new System.Drawing.Pen(Color.Black, 1), ModulePublic.BRect[k].upRect);
                gg.DrawRectangle(new System.Drawing.Pen(Color.Black, 1), ModulePublic.BRect[k].downRect);
                // The upper box shows the channel's MaxValue and the lower box shows its MinValue.
                gg.DrawString(Convert.ToString(ModulePublic.BRect[k].MaxValue), new Font("Times New Roman", 9, FontStyle.Regular), Brushes.Black, ModulePublic.BRect[k].upRect.Left, ModulePublic.BRect[k].upRect.Top);//最大值
                gg.DrawString(Convert.ToString(ModulePublic.BRect[k].MinValue), new Font("Times New Roman", 9, FontStyle.Regular), Brushes.Black, ModulePublic.BRect[k].downRect.Left, ModulePublic.BRect[k].downRect.Top);//最小值
                sbrus = new SolidBrush(ModulePublic.BRect[k].clr);

                // Optional channel text is drawn 20 pixels left of the boxes, halfway between
                // their tops. The sum is halved in integer arithmetic before conversion, so tops
                // 103 and 182 put the text at y 142.
                if (!string.IsNullOrEmpty(ModulePublic.BRect[k].txt))
                    gg.DrawString(ModulePublic.BRect[k].txt, new Font("Times New Roman", 10, FontStyle.Bold), sbrus, ModulePublic.BRect[k].downRect.Left - 20, Convert.ToSingle((ModulePublic.BRect[k].downRect.Top + ModulePublic.BRect[k].upRect.Top) / 2));
                sbrus.Dispose();
            }
            // Top border of the timeline strip, 100 pixels above the bottom edge.
            gg.DrawLine(Pens.Black, 1, iWave_h - 1 - 100, iWave_w - r_right, iWave_h - 1 - 100);
            int k1 = 6;
            // draw_evert is the row pitch of the timeline strip. 99 divided by 6 is 16.5, which
            // Convert.ToInt32 rounds to even, giving 16. display_eventpicture places its bars in
            // these rows.
            draw_evert = Convert.ToInt32((100 - 1) / Convert.ToDouble(k1));

            //时间轴
            for (i = 0; i <= k1 - 1; i++)
            {
                // Six lines are drawn upward from the bottom, for example at y 500, 484, 468, 452,
                // 436 and 420 for iWave_h 501, and they bound five rows.
                gg.DrawLine(Pens.Black, 100, iWave_h - 1 - draw_evert * i,
                                 iWave_w - r_right, iWave_h - 1 - draw_evert * i);
                // Only the five rows between the lines get a legend. Row i runs from
                // draw_evert*(i+1) to draw_evert*i above the bottom line. Its legend box at x 30
                // uses strEvent[i] and clrColor[i], the same colour the event bars in that row
                // use.
                if (i != k1 - 1)
                {
                    SizeF sf = gg.MeasureString(ModulePublic.strEvent[i], new Font("Times New Roman", 8, FontStyle.Regular));
                    Rectangle rect = new Rectangle(Convert.ToInt32(35 - 5), iWave_h - 1 - draw_evert * i - draw_evert,
                       Convert.ToInt32(sf.Width + 10), Convert.ToInt32(sf.Height + 2));
                    gg.FillRectangle(new SolidBrush(ModulePublic.clrColor[i]), rect);
                    gg.DrawRectangle(new System.Drawing.Pen(Color.Black, 1), rect);
                    gg.DrawString(ModulePublic.strEvent[i],
                                  new Font("Times New Roman", 8, FontStyle.Regular), Brushes.Black,
                                 35, iWave_h - 1 - draw_evert * i - draw_evert + 1);//事件标签
                }

            }
            DisplayWave(gg, chan_h, 2);
            // The Graphics passed in is disposed here, so the caller must not draw on it after
            // this call.
            gg.Dispose();

        }

        #endregion
        #region 绘制工作日志图片
        /// <summary>
        /// Draws markers for events whose scaled index lies between start_index and end_index, and
        /// passes x_end on as the right pixel limit. eat1, drink1, sleep1 and the mark counter live
        /// only for one call, so start and end events pair up only within this loop.
        /// </summary>
        private void DrawEventLogPicture(long start_index, long end_index, int x_end, Graphics gg)//起始 坐标轴位置（以此增加）
        {
            if (ModulePublic.Event_array == null)
                return;
            // s is samples per pixel: a window from 0 to 5000 over a disp_width of 1000 gives 5.
            float s = (end_index - start_index) / (float)disp_width;
            int x_start = 0;
            // For the "SolmeNo Inc" data version, event indices are multiplied by Impedance_fz to
            // match the sample scale. For every other version, the factor is 1.
            if (ModulePublic.szDataVersion == "SolmeNo Inc")
            {
                // ihz is a form field, so the factor chosen here stays set after the call returns.
                ihz = ModulePublic.Impedance_fz;
            }
            else if (ModulePublic.szDataVersion == "SSI")
            {
                ihz = 1;
            }
            else
            {
                ihz = 1;
            }
            // These hold the left pixel edge of the last eat, drink and lying-down start icon
            // until the matching end event draws its bar. A value of 0 means no start was seen in
            // this call.
            int eat1 = 0; int drink1 = 0; int sleep1 = 0;

            int ieventmarkcount = 0;
            // eventMark is rebuilt on every call: it is reset to null here and grows by one entry
            // per icon drawn, with ieventmarkcount as its length.
            eventMark = null;
            for (int r = 0; r <= ModulePublic.Event_array.Length - 1; r++)
            {
                // Events without bflag, or with an id of zero or less, are ignored.
                if (!ModulePublic.Event_array[r].bflag) continue;
                if (ModulePublic.Event_array[r].event_id <= 0)
                    continue;
                // Events outside the window are skipped, except for the six paired start and end
                // ids, which always go on. Those before start_index still stop in
                // display_eventpicture because their offset is negative. Those after end_index are
                // passed on, so a closing event can finish its bar at the right edge.
                if (!(ModulePublic.Event_array[r].event_id.ToString() == "1001" || ModulePublic.Event_array[r].event_id.ToString() == "1002" || ModulePublic.Event_array[r].event_id.ToString() == "1003" || ModulePublic.Event_array[r].event_id.ToString() == "1004" || ModulePublic.Event_array[r].event_id.ToString() == "1103" || ModulePublic.Event_array[r].event_id.ToString() == "1104")
                    && (Convert.ToInt32(ModulePublic.Event_array[r].index * ihz) < start_index || Convert.ToInt32(ModulePublic.Event_array[r].index * ihz) > end_index))
                    continue;
                // This is the pixel offset from the window start: with ihz 1, s 5 and start_index
                // 0, index 1200 maps to 240. Convert.ToInt32 throws OverflowException if the long
                // difference is outside the int range.
                x_start = Convert.ToInt32(Convert.ToInt32(ModulePublic.Event_array[r].index * ihz) - start_index);
                x_start = Convert.ToInt32(x_start / s);
                // r_up 1 places every icon and text box at the top of the picture.
                display_eventpicture(r, x_start, x_end, 1, gg, ref eat1, ref drink1, ref sleep1, ref ieventmarkcount);
            }
        }


        /// <summary>
        /// Draws one event at x_start, measured from the plot area's left edge, and records any
        /// icon in eventMark. The ref arguments carry the pairing state and the mark count from one
        /// call to the next.
        /// </summary>
        private void display_eventpicture(int r, float x_start, float x_end, int r_up, Graphics gg, ref int eat1, ref int drink1, ref int sleep1, ref int ieventmarkcount)
        {
            if (ModulePublic.Event_array == null)
                return;


            if (r > ModulePublic.Event_array.Length - 1)
            {
                return;
            }
            if (!ModulePublic.Event_array[r].bflag) return;

            // The offset is shifted right past the 100-pixel label column. Anything still left of
            // that column is an event before the window and draws nothing.
            x_start = 100 + x_start;
            if (x_start < 100) return;
            Bitmap getbit = null;
            string drawstring = "";
            SizeF sf = new SizeF(0.0f, 0.0f);
            Rectangle rectangle = new Rectangle();
            Rectangle rectangle1 = new Rectangle();
            bool mix = false;
            // Ids are matched as strings. Icon events load their image from embedded resources,
            // draw it centred on x_start and add a name and bounds entry to eventMark. Text events
            // set mix and are drawn after the switch.
            switch (ModulePublic.Event_array[r].event_id.ToString())
            {
                case "0"://开始事件
                    drawstring = "结束记录" + clsClass1.DataTime_ConvertToStringSolmeNo(Convert.ToInt64(Convert.ToInt32(ModulePublic.Event_array[r].index * ModulePublic.Impedance_fz) - 1), "RealTime", false);
                    string s = "开始记录" + "\r" + ModulePublic.Event_array[r].sDaytime;
                    sf = gg.MeasureString(s, new Font("Times New Roman", 8, FontStyle.Regular));
                    rectangle = new Rectangle(Convert.ToInt32(x_start - sf.Width / 2 - 1), Convert.ToInt32(r_up - 1 + sf.Height), Convert.ToInt32(sf.Width + 2), Convert.ToInt32(sf.Height + 2));
                    gg.FillRectangle(new SolidBrush(Color.Aqua), rectangle);
                    gg.DrawRectangle(new Pen(Color.Black), rectangle);
                    gg.DrawString(s, new Font("Times New Roman", 8, FontStyle.Regular), new SolidBrush(Color.Red), x_start - sf.Width / 2, r_up + 1 + sf.Height);
                    gg.DrawLine(Pens.Purple, Convert.ToInt32(x_start), Convert.ToInt32(sf.Height * 2), Convert.ToInt32(x_start), iWave_h - r_up - 100);
                    mix = true;
                    break;
                // Point events such as this one also draw a tick in timeline row 0. The tick spans
                // x_start minus 2 to x_start plus 2 and narrows to x_end minus x_start near the
                // right edge.
                case "1006":
                    Array.Resize(ref eventMark, ieventmarkcount + 1);
                    getbit = new Bitmap(ModulePublic.GetEmbeddedResource("Impedance.Resources.heart.png"));

                    // The icon's width becomes 0 when the event lies past x_end, so it is still
                    // recorded in eventMark but does not show.
                    rectangle1 = new Rectangle(Convert.ToInt32(x_start - getbit.Width / 2.0), r_up, x_end - x_start >= 0 ? getbit.Width : 0, getbit.Height);
                    gg.DrawImage(getbit, rectangle1);
                    eventMark[ieventmarkcount].rectangle1 = rectangle1;
                    eventMark[ieventmarkcount].szEventMarkName = "烧心";
                    ieventmarkcount = ieventmarkcount + 1;
                    rectangle = new Rectangle((int)x_start - 2, iWave_h - 1 - 0 - draw_evert + 3, (int)(x_end - x_start > 5 ? 5 : (x_end - x_start)), 7);
                    gg.FillRectangle(new SolidBrush(ModulePublic.clrColor[0]), rectangle);
                    break;
                // A meal start keeps its icon's left edge in eat1 for the matching 1004 event.
                case "1003":
                    Array.Resize(ref eventMark, ieventmarkcount + 1);
                    getbit = new Bitmap(ModulePublic.GetEmbeddedResource("Impedance.Resources.eat.png"));

                    eat1 = Convert.ToInt32(x_start - getbit.Width / 2.0);
                    rectangle1 = new Rectangle(eat1, r_up, x_end - x_start >= 0 ? getbit.Width : 0, getbit.Height);

                    gg.DrawImage(getbit, rectangle1);
                    eventMark[ieventmarkcount].rectangle1 = rectangle1;
                    eventMark[ieventmarkcount].szEventMarkName = "吃饭";
                    ieventmarkcount = ieventmarkcount + 1;
                    break;
                case "1004":
                    Array.Resize(ref eventMark, ieventmarkcount + 1);
                    getbit = new Bitmap(ModulePublic.GetEmbeddedResource("Impedance.Resources.eat_over.png"));

                    rectangle1 = new Rectangle(Convert.ToInt32(x_start - getbit.Width / 2.0), r_up, x_end - x_start >= 0 ? getbit.Width : 0, getbit.Height);

                    gg.DrawImage(getbit, rectangle1);
                    eventMark[ieventmarkcount].rectangle1 = rectangle1;
                    eventMark[ieventmarkcount].szEventMarkName = "吃饭结束";
                    ieventmarkcount = ieventmarkcount + 1;
                    // The bar end is clamped to x_end, so a meal that ends past the window stops
                    // at the right edge.
                    x_start = (x_start > x_end ? x_end : x_start);
                    // The bar runs in row 1 from the stored start edge to x_start, and with no
                    // start seen (eat1 is 0) it begins at the label column edge. For example, eat1
                    // 0 and x_start 250 give x 100 and width 150, while eat1 180 gives x 180 and
                    // width 70.
                    rectangle = new Rectangle((eat1 < 100 ? 100 : (int)eat1), iWave_h - 1 - 0 - draw_evert - draw_evert + 3, (int)((eat1 < 100 ? (x_start < 100 ? 0 : x_start - 100) : (x_start - eat1))), 7);
                    gg.FillRectangle(new SolidBrush(ModulePublic.clrColor[1]), rectangle);
                    // Resetting eat1 means the next meal bar starts at the left edge unless its
                    // own start event comes first.
                    eat1 = 0;
                    break;

                // Drink pairs work like meals: they use drink1 and share row 1 and its colour.
                case "1103":
                    Array.Resize(ref eventMark, ieventmarkcount + 1);
                    getbit = new Bitmap(ModulePublic.GetEmbeddedResource("Impedance.Resources.drink_1.png"));
                    drink1 = Convert.ToInt32(x_start - getbit.Width / 2.0);
                    rectangle1 = new Rectangle(drink1, r_up, x_end - x_start >= 0 ? getbit.Width : 0, getbit.Height);
                    gg.DrawImage(getbit, rectangle1);
                    eventMark[ieventmarkcount].rectangle1 = rectangle1;
                    eventMark[ieventmarkcount].szEventMarkName = "喝水";
                    ieventmarkcount = ieventmarkcount + 1;
                    break;

                case "1104":
                    Array.Resize(ref eventMark, ieventmarkcount + 1);
                    getbit = new Bitmap(ModulePublic.GetEmbeddedResource("Impedance.Resources.drink_2.png"));

                    rectangle1 = new Rectangle(Convert.ToInt32(x_start - getbit.Width / 2.0), r_up, x_end - x_start >= 0 ? getbit.Width : 0, getbit.Height);

                    gg.DrawImage(getbit, rectangle1);
                    eventMark[ieventmarkcount].rectangle1 = rectangle1;
                    eventMark[ieventmarkcount].szEventMarkName = "喝水结束";
                    ieventmarkcount = ieventmarkcount + 1;
                    x_start = (x_start > x_end ? x_end : x_start);
                    rectangle = new Rectangle((drink1 < 100 ? 100 : (int)drink1), iWave_h - 1 - 0 - draw_evert - draw_evert + 3, (int)((drink1 < 100 ? (x_start < 100 ? 0 : x_start - 100) : (x_start - drink1))), 7);
                    gg.FillRectangle(new SolidBrush(ModulePublic.clrColor[1]), rectangle);
                    drink1 = 0;
                    break;


                // Lying-down pairs work the same way, using sleep1 and row 2.
                case "1001":
                    Array.Resize(ref eventMark, ieventmarkcount + 1);
                    getbit = new Bitmap(ModulePublic.GetEmbeddedResource("Impedance.Resources.sleep.png"));
                    sleep1 = Convert.ToInt32(x_start - getbit.Width / 2.0);
                    rectangle1 = new Rectangle(sleep1, r_up, x_end - x_start >= 0 ? getbit.Width : 0, getbit.Height);

                    gg.DrawImage(getbit, rectangle1);
                    eventMark[ieventmarkcount].rectangle1 = rectangle1;
                    eventMark[ieventmarkcount].szEventMarkName = "平卧";
                    ieventmarkcount = ieventmarkcount + 1;
                    break;
                case "1002":
                    Array.Resize(ref eventMark, ieventmarkcount + 1);
                    getbit = new Bitmap(ModulePublic.GetEmbeddedResource("Impedance.Resources.sleep_over.png"));

                    rectangle1 = new Rectangle(Convert.ToInt32(x_start - getbit.Width / 2.0), r_up, x_end - x_start >= 0 ? getbit.Width : 0, getbit.Height);

                    gg.DrawImage(getbit, rectangle1);
                    eventMark[ieventmarkcount].rectangle1 = rectangle1;
                    eventMark[ieventmarkcount].szEventMarkName = "平卧结束";
                    ieventmarkcount = ieventmarkcount + 1;
                    x_start = (x_start > x_end ? x_end : x_start);
                    // draw_evert*2 - draw_evert places the bar three pitches above the bottom
                    // line, which is the top of row 2.
                    rectangle = new Rectangle((sleep1 < 100 ? 100 : (int)sleep1), iWave_h - 1 - 0 - draw_evert * 2 - draw_evert + 3, (int)((sleep1 < 100 ? (x_start < 100 ? 0 : x_start - 100) : (x_start - sleep1))), 7);
                    gg.FillRectangle(new SolidBrush(ModulePublic.clrColor[2]), rectangle);
                    sleep1 = 0;
                    break;

                case "1009":
                    Array.Resize(ref eventMark, ieventmarkcount + 1);
                    getbit = new Bitmap(ModulePublic.GetEmbeddedResource("Impedance.Resources.medicine.png"));

                    rectangle1 = new Rectangle(Convert.ToInt32(x_start - getbit.Width / 2.0), r_up, x_end - x_start >= 0 ? getbit.Width : 0, getbit.Height);

                    gg.DrawImage(getbit, rectangle1);
                    eventMark[ieventmarkcount].rectangle1 = rectangle1;
                    eventMark[ieventmarkcount].szEventMarkName = "吃药";
                    ieventmarkcount = ieventmarkcount + 1;
                    // Medicine events draw their tick in row 3 with clrColor[3].
                    rectangle = new Rectangle((int)x_start - 2, iWave_h - 1 - 0 - draw_evert * 3 - draw_evert + 3, (int)(x_end - x_start > 5 ? 5 : (x_end - x_start)), 7);
                    gg.FillRectangle(new SolidBrush(ModulePublic.clrColor[3]), rectangle);
                    break;
                // These ids draw no icon, only a text box with a fixed label after the switch.
                case "1007":
                    drawstring = "胸痛";
                    mix = true;
                    break;
                case "1200":
                    mix = true;
                    drawstring = "恶心";
                    break;
                case "1300":
                    mix = true;
                    drawstring = "嗳气";
                    break;
                case "1400":
                    Array.Resize(ref eventMark, ieventmarkcount + 1);
                    getbit = new Bitmap(ModulePublic.GetEmbeddedResource("Impedance.Resources.pharynx.png"));

                    rectangle1 = new Rectangle(Convert.ToInt32(x_start - getbit.Width / 2.0), r_up, x_end - x_start >= 0 ? getbit.Width : 0, getbit.Height);

                    gg.DrawImage(getbit, rectangle1);
                    eventMark[ieventmarkcount].rectangle1 = rectangle1;
                    eventMark[ieventmarkcount].szEventMarkName = "咽部不适";
                    ieventmarkcount = ieventmarkcount + 1;
                    rectangle = new Rectangle((int)x_start - 2, iWave_h - 1 - 0 - draw_evert + 3, (int)(x_end - x_start > 5 ? 5 : (x_end - x_start)), 7);
                    gg.FillRectangle(new SolidBrush(ModulePublic.clrColor[0]), rectangle);
                    break;
                case "1500":
                    Array.Resize(ref eventMark, ieventmarkcount + 1);
                    getbit = new Bitmap(ModulePublic.GetEmbeddedResource("Impedance.Resources.Cough.png"));
                    rectangle1 = new Rectangle(Convert.ToInt32(x_start - getbit.Width / 2.0), r_up, x_end - x_start >= 0 ? getbit.Width : 0, getbit.Height);
                    gg.DrawImage(getbit, rectangle1);
                    eventMark[ieventmarkcount].rectangle1 = rectangle1;
                    eventMark[ieventmarkcount].szEventMarkName = "咳嗽";
                    ieventmarkcount = ieventmarkcount + 1;
                    rectangle = new Rectangle((int)x_start - 2, iWave_h - 1 - 0 - draw_evert + 3, (int)(x_end - x_start > 5 ? 5 : (x_end - x_start)), 7);
                    gg.FillRectangle(new SolidBrush(ModulePublic.clrColor[0]), rectangle);
                    break;
                case "1600":
                    Array.Resize(ref eventMark, ieventmarkcount + 1);
                    getbit = new Bitmap(ModulePublic.GetEmbeddedResource("Impedance.Resources.relux.png"));
                    rectangle1 = new Rectangle(Convert.ToInt32(x_start - getbit.Width / 2.0), r_up, x_end - x_start >= 0 ? getbit.Width : 0, getbit.Height);
                    gg.DrawImage(getbit, rectangle1);
                    eventMark[ieventmarkcount].rectangle1 = rectangle1;
                    eventMark[ieventmarkcount].szEventMarkName = "反酸";
                    ieventmarkcount = ieventmarkcount + 1;
                    rectangle = new Rectangle((int)x_start - 2, iWave_h - 1 - 0 - draw_evert + 3, (int)(x_end - x_start > 5 ? 5 : (x_end - x_start)), 7);
                    gg.FillRectangle(new SolidBrush(ModulePublic.clrColor[0]), rectangle);
                    break;
                // Id 1010 and any id not listed show the event's own sEventName in the text box.
                case "1010":
                    mix = true;
                    drawstring = ModulePublic.Event_array[r].sEventName;

                    break;
                default:
                    mix = true;
                    drawstring = ModulePublic.Event_array[r].sEventName;


                    break;
            }
            // Text boxes are aqua with red text, centred on x_start at r_up and sized from the
            // measured string plus one pixel of padding on each side. They are not added to
            // eventMark.
            if (mix)
            {
                sf = gg.MeasureString(drawstring, new Font("Times New Roman", 8, FontStyle.Regular));
                rectangle = new Rectangle(Convert.ToInt32(x_start - sf.Width / 2 - 1), r_up - 1, Convert.ToInt32(sf.Width + 2), Convert.ToInt32(sf.Height + 2));
                gg.FillRectangle(new SolidBrush(Color.Aqua), rectangle);
                gg.DrawRectangle(new Pen(Color.Black), rectangle);
                gg.DrawString(drawstring, new Font("Times New Roman", 8, FontStyle.Regular), new SolidBrush(Color.Red), x_start - sf.Width / 2, r_up);
            }
        }
        #endregion
    }
}
