/*
 * Draws the pH panel of the display form and handles the marker and progress actions for that
 * view. On each Timer2 tick the panel is redrawn into the off-screen bitmap display_pH and then
 * copied onto PicturePH. DrawpHBar runs first: it paints a coloured 0 to 11 pH scale, marks the
 * live readings on it, and reads back the bar colour at each reading. DrawpHICatheter then draws a
 * catheter diagram whose pH sensors are tinted with those colours. Both drawing methods read
 * shared static state in ModulePublic (BRect readings, MedPICatheter geometry, RunChannels) and
 * the sToolDisplay flags, and they swallow their own exceptions.
 */
using Microsoft.VisualBasic;
using System;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
namespace Impedance
{
    public partial class pHDisplayForm : DevExpress.XtraEditors.XtraForm
    {
        /// <summary>
        /// Paints a fixed pink polygon into display_pH, placed by the PicturePH size, and copies it
        /// onto the control. For a 80x200 box the points are (20,20), (40,20), (40,180), (20,180)
        /// and (20,0). Any exception stops Timer3 so that the error box is shown once and not on
        /// every tick.
        /// </summary>
        private void Timer3_Tick(object sender, EventArgs e)
        {

            try
            {
                // A new Graphics is taken over the shared display_pH bitmap on every tick, so all
                // drawing below lands in the off-screen image and not directly on screen.
                pH_g = System.Drawing.Graphics.FromImage(display_pH);
                pH_g.PixelOffsetMode = System.Drawing.Drawing2D.PixelOffsetMode.Half;
                pH_g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighSpeed;
                pH_g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.SystemDefault;
                // Clears the area given by the form field rect2 so that the previous frame does
                // not show through.
                pH_g.FillRectangle(Brushes.White, rect2);

                // The polygon is laid out in eighths of the width and tenths of the height, so it
                // scales with the control.
                var barW = 0;
                var barH = 0;
                barW = this.PicturePH.Width;
                barH = this.PicturePH.Height;

                SolidBrush sb = new SolidBrush(System.Drawing.Color.Pink);
                Point[] point = new Point[5];
                point[0].X = System.Convert.ToInt32((barW) / 8.0 * 2);
                point[0].Y = System.Convert.ToInt32((barH) / 10.0);
                point[1].X = System.Convert.ToInt32((barW) / 8.0 * 4);
                point[1].Y = System.Convert.ToInt32((barH) / 10.0);
                point[2].X = System.Convert.ToInt32((barW) / 8.0 * 4);
                point[2].Y = System.Convert.ToInt32((barH) / 10.0 * 9);
                point[3].X = System.Convert.ToInt32((barW) / 8.0 * 2);
                point[3].Y = System.Convert.ToInt32((barH) / 10.0 * 9);
                point[4].X = System.Convert.ToInt32((barW) / 8.0 * 2);
                point[4].Y = 0;
                pH_g.FillPolygon(sb, point);

                // Copies the finished off-screen image onto the visible control in a single step.
                PicturePH.CreateGraphics().DrawImage(display_pH, 0, 0);
            }
            catch (Exception ex)
            {
                // Stopping the timer before showing the message keeps further ticks from raising
                // the same error again while the modal box is open.
                this.Timer3.Enabled = false;
                ShowMessage(ex.Message, "出错提示", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Rebuilds the wave bitmap at the new PictureWave size, but only while Timer1 is running
        /// and the window is not minimized. A minimized window reports a client size of zero, and a
        /// Bitmap cannot be created at that size.
        /// </summary>
        private void pHDisplayForm_Resize(object sender, EventArgs e)
        {
            if (Timer1.Enabled & !(this.WindowState == FormWindowState.Minimized))
            {
                iWave_w = this.PictureWave.Width;
                iWave_h = this.PictureWave.Height;
                rect = new Rectangle(0, 0, iWave_w, iWave_h);
                // Replaces the off-screen wave bitmap, so any later drawing uses the new width and
                // height.
                display_bmp = new Bitmap(System.Convert.ToInt32(rect.Width), System.Convert.ToInt32(rect.Height));
            }
        }


        /// <summary>
        /// Main refresh of the pH panel. It clears display_pH, optionally draws the pH bar and the
        /// catheter, and then copies the image to PicturePH. Any exception silently stops Timer2.
        /// </summary>
        private void Timer2_Tick(object sender, EventArgs e)
        {
            try
            {
                pH_g = System.Drawing.Graphics.FromImage(display_pH);
                pH_g.PixelOffsetMode = System.Drawing.Drawing2D.PixelOffsetMode.Half;
                pH_g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighSpeed;
                pH_g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.SystemDefault;
                pH_g.FillRectangle(Brushes.White, rect2);

                // Both sensor colours start as red. They stay red when the bar is hidden or when
                // DrawpHBar returns before sampling.
                System.Drawing.Color ph_clr = Color.Red;
                System.Drawing.Color ph_clr2 = Color.Red;

                // The bar must be drawn before the catheter. DrawpHBar fills ph_clr and ph_clr2 by
                // ref with pixels read back from the bar it has just painted, and the catheter
                // uses them as sensor colours.
                if (sToolDisplay.bphBar)
                {
                    this.DrawpHBar(pH_g, ref ph_clr, ref ph_clr2);
                }
                if (sToolDisplay.bpot)
                {
                    this.DrawpHICatheter(pH_g, ph_clr, ph_clr2);
                }

                PicturePH.CreateGraphics().DrawImage(display_pH, 0, 0);
            }
            catch (Exception ex)
            {
                // Unlike Timer3, a failure here stops the refresh without telling the user.
                this.Timer2.Enabled = false;
            }
        }

        /// <summary>
        /// Paints a vertical gradient pH scale with tick labels. It places a marker for the live
        /// reading of one or two pH channels, reads the bar colour under each marker, and returns
        /// it through ph_clr and ph_clr2. g must draw into display_pH, because the colour is
        /// sampled from that bitmap with GetPixel.
        /// </summary>
        private void DrawpHBar(System.Drawing.Graphics g, ref System.Drawing.Color ph_clr, ref System.Drawing.Color ph_clr2)
        {
            try
            {
                if (Convert.ToBoolean(false))
                {
                    return;
                }
                // A zero-height box would give a negative bar height, so nothing is drawn.
                if (!(this.PicturePH.Height > 0))
                {
                    return;
                }
                // The bar starts 40 px from the top and leaves 40 px at the bottom, so BarHeight
                // is the box height minus 80.
                int Y0 = 40;
                int BarWidth = 20; int BarHeight = this.PicturePH.Height - 80;
                int BarX;
                // When the catheter is also shown, the bar moves right of centre to make room for
                // it; otherwise the 20 px bar is centred (half width minus 10).
                if (sToolDisplay.bpot)
                {
                    BarX = System.Convert.ToInt32(this.PicturePH.Width / 2.0 + 40);
                }
                else
                {
                    BarX = System.Convert.ToInt32(this.PicturePH.Width / 2.0 - 10);
                }

                if (ModulePublic.bar_color == null)
                {
                    return;
                }
                // num is the number of gradient segments. Each segment blends two neighbouring
                // entries of bar_color, so n colours give n - 1 segments.
                short num = System.Convert.ToInt16(ModulePublic.bar_color.Length - 1); //11-1

                // For example, BarHeight 440 with num 11 gives segments 40 px high.
                float SingleBarHeight = System.Convert.ToSingle(BarHeight / System.Convert.ToDouble(num)); //30   

                System.Drawing.Rectangle[] rects = new System.Drawing.Rectangle[System.Convert.ToInt32(num)];
                System.Drawing.Drawing2D.LinearGradientBrush lb = null;
                string s = "";
                Single s_w = 11;
                // Segments are stacked downward from Y0. The top segment i = 0 uses the highest
                // colour indices, so high pH is at the top.
                for (int i = 0; i <= num - 1; i++)
                {
                    // Each segment after the first starts at the previous bottom rather than at Y0
                    // + height * i. Rounding the height to whole pixels therefore leaves no gaps
                    // between segments.
                    if (i > 0)
                    {
                        rects[i] = new System.Drawing.Rectangle(BarX, rects[i - 1].Bottom, BarWidth, System.Convert.ToInt32(SingleBarHeight));
                    }
                    else
                    {
                        rects[i] = new System.Drawing.Rectangle(BarX, System.Convert.ToInt32(Y0 + SingleBarHeight * i), BarWidth, System.Convert.ToInt32(SingleBarHeight));
                    }

                    // Each segment fades from bar_color[num - i] at its top edge to bar_color[num
                    // - 1 - i] at its bottom edge, so adjacent segments join on the same colour.
                    lb = new System.Drawing.Drawing2D.LinearGradientBrush(rects[i], ModulePublic.bar_color[num - 1 - i + 1], ModulePublic.bar_color[num - 1 - i], System.Drawing.Drawing2D.LinearGradientMode.Vertical);
                    g.FillRectangle(lb, rects[i]);

                    // k is the pH value at the segment's top edge; with num 11 it runs from 11 at
                    // i = 0 down to 1 at the last segment.
                    int k = num - i;

                    // Only pH 11, 7, 4 and 0 get a tick. The last segment (k = 1) is labelled 0 at
                    // its bottom edge instead of 1 at its top. If num is below 11, the 11 tick
                    // never appears.
                    if (k == 1 | k == 4 | k == 7 | k == 11)
                    {
                        int l = 0;
                        if (k == 1)
                        {
                            l = System.Convert.ToInt32(rects[i].Bottom + 1);
                            k = 0;
                        }
                        else
                        {
                            l = System.Convert.ToInt32(rects[i].Top + 1);
                        }
                        // Each tick runs from the bar's left edge to 1.5 bar widths, and its label
                        // sits right of the bar, just above the line.
                        g.DrawLine(new System.Drawing.Pen(Color.Black, 1.0F), BarX, l, System.Convert.ToInt32(BarX + BarWidth * 1.5), l); //   '画坐标线
                        s = k.ToString() + ".0";
                        System.Drawing.SizeF sf = g.MeasureString(s, new System.Drawing.Font("Times New Roman", 12, FontStyle.Bold, GraphicsUnit.Pixel));

                        var sft = System.Convert.ToInt32((l - sf.Height));
                        var sfx = System.Convert.ToInt32(rects[i].Right + 2);

                        g.DrawString(s, new Font("Times New Roman", 12, FontStyle.Bold, GraphicsUnit.Pixel), new System.Drawing.SolidBrush(Color.Black), sfx, sft);
                    }
                }

                // The marker needs live readings. The first pH channel is taken as the last
                // running channel, RunChannels - 1.
                if (ModulePublic.BRect == null) return;
                var lp = ModulePublic.RunChannels - 1;
                if (ModulePublic.BRect.Length < lp) return;
                // txt holds the reading as text; a value that does not parse throws and ends the
                // drawing in the catch below.
                var text1 = float.Parse(ModulePublic.BRect[lp].txt);

                // Marker placement maps pH 0 to 11 onto the whole bar height, independent of how
                // many colour segments were drawn.
                float y_height = (float)(BarHeight / 11.0);

                // Readings are clamped to 0 to 11, so the marker never leaves the bar.
                if (text1 >= 11)
                {
                    text1 = 11;
                }
                else if (text1 < 0)
                {
                    text1 = 0;
                }

                // For example, BarHeight 440 gives 40 px per pH unit; a reading of 4 lands at 40 +
                // (11 - 4) * 40 = 320.
                float yPosition = Y0 + (11 - text1) * y_height;

                if (display_pH == default(Bitmap))
                {
                    return;
                }

                int m_x = BarX + 3;
                // Reads the colour already painted into display_pH, 3 px inside the bar at the
                // marker height, so the sensor colour matches the scale at that reading.
                var ColorToColumn = display_pH.GetPixel(m_x, Convert.ToInt32(yPosition));
                ph_clr = ColorToColumn;

                // The marker is 8 px tall, centred on the reading, and overhangs the bar by 3 px
                // on the left and 5 px on the right.
                var rect = new Rectangle(BarX - 3, Convert.ToInt32(yPosition - 3), BarWidth + 8, 8);

                g.FillRectangle(new SolidBrush(ColorToColumn), rect);
                g.DrawRectangle(new Pen(Color.Black), rect);

                // The channel name ("pH" plus pH_channel_number) is right-aligned 2 px left of the
                // marker. The value, with one decimal, is drawn right of the bar, and both are
                // centred vertically on the reading.
                s = string.Format("pH{0:N0}", ModulePublic.pH_channel_number);

                var sf2 = g.MeasureString(s, new Font("", 20, FontStyle.Bold, GraphicsUnit.Pixel));

                int sfx2 = 0;
                int sfT2 = 0;

                // Drawing at yPosition minus half the text height centres the label on the marker
                // line.
                sfT2 = Convert.ToInt32(yPosition - sf2.Height / 2f);
                sfx2 = Convert.ToInt32(BarX - 3 - sf2.Width - 2);

                g.DrawString(s, new Font("", 20, FontStyle.Bold, GraphicsUnit.Pixel), new SolidBrush(Color.Black), sfx2, sfT2);

                s = string.Format("{0:N1}", text1);
                sf2 = g.MeasureString(s, new Font("", 20, FontStyle.Bold, GraphicsUnit.Pixel));
                sfx2 = 0;
                sfT2 = 0;
                sfT2 = Convert.ToInt32(yPosition - sf2.Height / 2f);
                sfx2 = Convert.ToInt32(BarX - 3 - sf2.Width - 2);

                // The x position computed just above is not used here; the value is placed 3 px
                // right of the bar.
                g.DrawString(s, new Font("", 20, FontStyle.Bold, GraphicsUnit.Pixel), new SolidBrush(Color.Black), BarX + BarWidth + 3, sfT2);

                // With two pH channels, the second reading comes from the channel before the
                // first, RunChannels - 2. It is labelled pH_channel_number - 1 and returned
                // through ph_clr2.
                if (ModulePublic.pH_channel_number == 2)    //双通道
                {
                    // The check below only returns when lp is larger than the BRect length.
                    lp = ModulePublic.RunChannels - 2;
                    if (ModulePublic.BRect.Length < lp) return;
                    text1 = float.Parse(ModulePublic.BRect[lp].txt);
                    y_height = (float)(BarHeight / 11.0);

                    if (text1 >= 11)
                    {
                        text1 = 11;
                    }
                    else if (text1 < 0)
                    {
                        text1 = 0;
                    }

                    // Same mapping as the first channel: 11 minus the clamped value, times the
                    // height of one pH unit, below Y0.
                    yPosition = Y0 + (11 - text1) * y_height;

                    if (display_pH == default(Bitmap))
                    {
                        return;
                    }

                    m_x = BarX + 3;
                    var ColorToColumn2 = display_pH.GetPixel(m_x, Convert.ToInt32(yPosition));

                    // The local rect2 here is separate from the form field of that name used to
                    // clear the image.
                    ph_clr2 = ColorToColumn2;
                    var rect2 = new Rectangle(BarX - 3, Convert.ToInt32(yPosition - 3), BarWidth + 8, 8);

                    g.FillRectangle(new SolidBrush(ColorToColumn2), rect2);
                    g.DrawRectangle(new Pen(Color.Black), rect2);

                    // With pH_channel_number 2, this label reads pH1.
                    s = string.Format("pH{0:N0}", ModulePublic.pH_channel_number - 1);

                    sf2 = g.MeasureString(s, new Font("", 20, FontStyle.Bold, GraphicsUnit.Pixel));

                    sfx2 = 0;
                    sfT2 = 0;

                    sfT2 = Convert.ToInt32(yPosition - sf2.Height / 2f);
                    sfx2 = Convert.ToInt32(BarX - 3 - sf2.Width - 2);

                    g.DrawString(s, new Font("", 20, FontStyle.Bold, GraphicsUnit.Pixel), new SolidBrush(Color.Black), sfx2, sfT2);

                    s = string.Format("{0:N1}", text1);
                    sf2 = g.MeasureString(s, new Font("", 20, FontStyle.Bold, GraphicsUnit.Pixel));
                    sfx2 = 0;
                    sfT2 = 0;
                    sfT2 = Convert.ToInt32(yPosition - sf2.Height / 2f);
                    sfx2 = Convert.ToInt32(BarX - 3 - sf2.Width - 2);

                    g.DrawString(s, new Font("", 20, FontStyle.Bold, GraphicsUnit.Pixel), new SolidBrush(Color.Black), BarX + BarWidth + 3, sfT2);
                }
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Draws a vertical catheter with its impedance pots and pH sensors. Sensors are tinted
        /// with ph_color and ph_color2, each pH reading is shown as a horizontal bracket whose
        /// length scales with pH, and an optional impedance curve is added. Layout comes from
        /// MedPICatheter positions, scaled to pixels by ratio, and bPHRemote switches between two
        /// sensor layouts. A catheter with no impedance channels (INumber 0) uses a simple pH-only
        /// layout.
        /// </summary>
        private void DrawpHICatheter(Graphics g, System.Drawing.Color ph_color, System.Drawing.Color ph_color2)
        {
            try
            {
                if (Convert.ToBoolean(false))
                {
                    return;
                }
                // Pots are 16 px wide and 30 px tall.
                float pot_w2 = 16;    // '探头高度（逐行）
                float pot_h = 30;  //探头长度(逐列)
                float pot_y0 = 0;
                // The catheter length comes from the wave area height (iWave_h), not from
                // PicturePH, less 1 px and a 100 px margin.
                float catheter_height = (iWave_h - 1) - 100;  //导管总长度
                // Spacing between sensors is the length divided by the total count of impedance
                // and pH channels; it is used below to trim half a spacing from the length.
                float pot_height2 = catheter_height / (ModulePublic.MedPICatheter.INumber + ModulePublic.MedPICatheter.PNumber); // '每个pot之间的间隔

                float pot_x = PicturePH.Width;
                float m_w = 10;
                float rect_x = pot_x / 2 - m_w / 2 - 80;
                // With the pH bar shown, the 10 px catheter body is shifted 80 px left of centre,
                // so it stays clear of the bar drawn right of centre.
                if (sToolDisplay.bphBar)   //phBar
                {
                    rect_x = pot_x / 2 - m_w / 2 - 80;
                }
                else
                {
                    rect_x = pot_x / 2 - m_w / 2;
                }

                // The body starts at y = 1 and spans the full catheter height, with a diagonal
                // white-to-grey shading.
                System.Drawing.Rectangle rect = new System.Drawing.Rectangle(Convert.ToInt32(rect_x), 1, Convert.ToInt32(m_w), Convert.ToInt32(catheter_height));
                System.Drawing.Drawing2D.LinearGradientBrush LineBrush = new System.Drawing.Drawing2D.LinearGradientBrush(rect, Color.White, Color.FromArgb(150, 150, 150), System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal);
                g.FillRectangle(LineBrush, rect);

                if (ModulePublic.MedPICatheter.INumber > 0)
                {
                    // Half a spacing is removed before computing the scale, so pots near the end
                    // do not run past the drawn body.
                    catheter_height = catheter_height - pot_height2 / 2;
                    // ratio is pixels per unit of catheter length. For example, 400 px over a
                    // valid length of 20 gives 20 px per unit.
                    var ratio = catheter_height / ModulePublic.MedPICatheter.ValidLength;

                    // One rectangle per pot; IPotNumber is taken as the pot count, independent of
                    // INumber.
                    System.Drawing.Rectangle[] rects = new System.Drawing.Rectangle[ModulePublic.MedPICatheter.IPotNumber];
                    // Pots start 3 px left of the body, so the 16 px pot overhangs the 10 px body
                    // by 3 px on each side.
                    var pot_x2 = rect_x - 3;

                    int i = 1;
                    int sfx = 0;
                    int sfT = 0;
                    int sfy = 0;
                    int sfx2 = 0;
                    // ists collects the vertical centre of each impedance marker; the impedance
                    // curve uses them as its y values.
                    int[] ists = new int[ModulePublic.MedPICatheter.INumber];
                    for (int j = 0; j <= rects.Length - 1; j++)
                    {
                        // Pots are walked from the last ZPot entry to the first, and the pixel y
                        // is measured up from catheter_height. In the remote layout, offsets are
                        // taken from ZPot[0] with a -10 shift. Otherwise they are taken from
                        // PPot[1] plus 1 unit, with a 140 px shift.
                        if (ModulePublic.bPHRemote)
                        {
                            pot_y0 = -10 + ratio * (ModulePublic.MedPICatheter.ZPot[rects.Length - 1 - j] - ModulePublic.MedPICatheter.ZPot[0]);
                        }
                        else
                        {
                            pot_y0 = 140 + ratio * (1 + ModulePublic.MedPICatheter.ZPot[rects.Length - 1 - j] - ModulePublic.MedPICatheter.PPot[1]);
                        }

                        // Larger pot offsets give a smaller y, so they are drawn higher on the
                        // screen.
                        rects[j] = new System.Drawing.Rectangle(Convert.ToInt32(pot_x2), Convert.ToInt32(catheter_height - pot_y0), Convert.ToInt32(pot_w2), Convert.ToInt32(pot_h));
                        System.Drawing.Drawing2D.LinearGradientBrush lb = new System.Drawing.Drawing2D.LinearGradientBrush(rects[j], Color.White, Color.FromArgb(204, 204, 204), System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal);
                        g.FillRectangle(lb, rects[j]);

                        // A 20 px lead line starts at each pot's right edge at mid-height. sfx2
                        // keeps the end of the last lead, and the pH brackets and the impedance
                        // scale are measured from it.
                        sfx = rects[j].Right;
                        sfx2 = sfx + 20;
                        sfT = Convert.ToInt32(rects[j].Top + Convert.ToInt32(rects[j].Height / 2.0));

                        g.DrawLine(new Pen(Color.Black), sfx, sfT, sfx2, sfT);

                        // The gap above pot 0 and the gap between pots 2 and 3 get no impedance
                        // channel. Every other gap between pots j - 1 and j becomes channel i,
                        // numbered from 1 upward.
                        if (!(j == 0 | j == 3))
                        {
                            // The coloured bar at the lead ends spans from the middle of the
                            // previous pot down by the bottom-to-bottom distance of the two pots.
                            int y_height = Convert.ToInt32(rects[j].Bottom - rects[j - 1].Bottom);

                            sfy = Convert.ToInt32(rects[j - 1].Top + Convert.ToInt32(rects[j - 1].Height / 2.0));
                            // The bar is drawn in the colour of channel i - 1 in BRect, so it
                            // matches that channel's trace colour.
                            g.DrawLine(new Pen(ModulePublic.BRect[i - 1].clr, 3.0F), sfx2, sfy, sfx2, sfy + y_height);    //显示探头对应的pH值颜色
                            // The label uses ZDirect in reverse order: channel 1 reads
                            // ZDirect[INumber - 1], channel 2 reads ZDirect[INumber - 2], and so
                            // on.
                            var s = "Z" + i.ToString() + "(" + ModulePublic.MedPICatheter.ZDirect[ModulePublic.MedPICatheter.INumber - 1 - (i - 1)].ToString() + "cm)";
                            var sf = g.MeasureString(s, new Font("Times New Roman", 12, FontStyle.Bold, GraphicsUnit.Pixel));
                            int sft = Convert.ToInt32(sfy + y_height / 2.0 - sf.Height / 2);

                            g.DrawString(s, new Font("Times New Roman", 12, FontStyle.Bold, GraphicsUnit.Pixel), new SolidBrush(ModulePublic.BRect[i - 1].clr), sfx2 + 2, sft);
                            g.DrawLine(new Pen(Color.Black, 1.0F), rect_x + 5, rects[j].Top, rect_x + 5, rects[j - 1].Bottom);
                            // The 6 px ring is centred between the previous pot's bottom and this
                            // pot's top; subtracting 3 turns its centre into a top-left corner.
                            float s_y = (Convert.ToInt32(rects[j - 1].Bottom + Convert.ToInt32((rects[j].Top - rects[j - 1].Bottom) / 2))) - 3;   //50探头黑圈
                            g.FillEllipse(new SolidBrush(ModulePublic.BRect[i - 1].clr), new Rectangle(Convert.ToInt32(rect_x + 2), Convert.ToInt32(s_y), 6, 6));     //'Geometry.FillEllipse
                            g.DrawEllipse(new Pen(Color.Black), new Rectangle(Convert.ToInt32(rect_x + 2), Convert.ToInt32(s_y), 6, 6));
                            // Adding the 3 back stores the ring's centre y for the impedance
                            // curve.
                            ists[i - 1] = Convert.ToInt32(s_y + 3);
                            i += 1;
                        }
                    }

                    //定义pH所在行
                    int[] ints = new int[ModulePublic.MedPICatheter.PNumber];

                    // Each pH sensor sits in the gap after pot m. m starts at (2 - PNumber) * 5
                    // and steps by 5, so two sensors use pots 0 and 5 and one sensor uses pot 5.
                    int m = (2 - ModulePublic.MedPICatheter.PNumber) * 5;
                    System.Drawing.Color color;
                    for (int j = 0; j <= ModulePublic.MedPICatheter.PNumber - 1; j++)
                    {
                        // In the remote layout the sensor takes ph_color, otherwise ph_color2. The
                        // first of two sensors is overridden further down.
                        color = ph_color;
                        if (!ModulePublic.bPHRemote)
                        {
                            color = ph_color2;
                        }

                        // By default the 8 px sensor dot is centred on the midpoint of the gap
                        // between pots m and m + 1.
                        var pHy = (rects[m].Bottom + rects[m + 1].Top) / 2f - 4;
                        if (ModulePublic.MedPICatheter.PNumber == 2)
                        {
                            // With two sensors, the first one is placed off the pot chain: above
                            // pot m in the remote layout, or below the last pot otherwise. Its
                            // colour and label are chosen here.
                            if (j == 0)
                            {
                                if (ModulePublic.bPHRemote)
                                {
                                    // Puts the dot one pot pitch (m + 1 top minus m top) above the
                                    // centre of pot m. The label position adds 4 to the first
                                    // ZDirect reading.
                                    pHy = ((rects[m].Top + rects[m].Height / 2) * 2 - (rects[m + 1].Top - rects[m].Top) * 2) / 2f - 4;
                                    color = ph_color2;

                                    string s = "pH1" + "(" + (ModulePublic.MedPICatheter.ZDirect[ModulePublic.MedPICatheter.INumber - 1] + 4).ToString() + "cm)"; //'cm后面不要空格
                                    var sf = g.MeasureString(s, new System.Drawing.Font("Times New Roman", 12, FontStyle.Bold, GraphicsUnit.Pixel));
                                    g.DrawString(s, new System.Drawing.Font("Times New Roman", 12, FontStyle.Bold, GraphicsUnit.Pixel), new SolidBrush(ModulePublic.BRect[0].clr), sfx2 + 13, pHy);
                                }
                                else
                                {
                                    // Puts the dot below the last pot by two catheter units plus 8
                                    // px. It is labelled as the 0 cm sensor.
                                    pHy = rects[rects.Length - 1].Top + rects[rects.Length - 1].Height + ratio * 2 + 8;
                                    color = ph_color;

                                    string s = "pH2" + "(0cm)"; //'cm后面不要空格
                                    var sf = g.MeasureString(s, new System.Drawing.Font("Times New Roman", 12, FontStyle.Bold, GraphicsUnit.Pixel));
                                    g.DrawString(s, new System.Drawing.Font("Times New Roman", 12, FontStyle.Bold, GraphicsUnit.Pixel), new SolidBrush(ModulePublic.BRect[0].clr), sfx2 + 13, pHy);
                                }
                            }
                        }
                        g.FillEllipse(new SolidBrush(color), new Rectangle(Convert.ToInt32(rect_x + 1), Convert.ToInt32(pHy), 8, 8));     //'Geometry.FillEllipse
                        g.DrawEllipse(new Pen(Color.Black), new Rectangle(Convert.ToInt32(rect_x + 1), Convert.ToInt32(pHy), 8, 8));    //'Geometry.FillEllipse

                        // Each bracket runs from the pot's right edge. Its scale end moves 5 px
                        // right for every sensor, so the brackets of two sensors do not overlap.
                        sfx = rects[m].Right;
                        sfx2 += 5;
                        // The bracket normally spans the gap from the bottom of pot m to the top
                        // of pot m + 1.
                        sfT = rects[m].Bottom;

                        var pot_y2 = rects[m + 1].Top;
                        if (ModulePublic.MedPICatheter.PNumber == 2)
                        {
                            if (j == 0)
                            {
                                if (ModulePublic.bPHRemote)
                                {
                                    // The remote first sensor gets a bracket from the top of the
                                    // image down to the top of pot m.
                                    sfT = 0;
                                    pot_y2 = rects[m].Top;
                                }
                                else
                                {
                                    // The local first sensor gets a bracket below the last pot.
                                    // The ratio is truncated to an integer before doubling.
                                    sfT = rects[rects.Length - 1].Top + rects[rects.Length - 1].Height;
                                    pot_y2 = sfT + (int)ratio * 2 + 20;
                                }
                            }
                        }

                        // pH 0 to 11 maps onto the width from the pot edge to the scale end. For
                        // example, a 30 px width and pH 5.5 give a bracket 15 px long.
                        Single x_width = (sfx2 - sfx) / 11f;
                        // Selects the BRect reading for sensor j. With RunChannels 8 and two
                        // sensors, the remote layout reads channels 6 then 7, and the local layout
                        // reads 7 then 6.
                        var t = ModulePublic.RunChannels - 1 - (ModulePublic.MedPICatheter.PNumber - j - 1);
                        if (!ModulePublic.bPHRemote)
                        {
                            t = ModulePublic.RunChannels - 1 - j;
                        }
                        // The value is not clamped here, so a reading above 11 draws past the
                        // scale end.
                        var text2 = float.Parse(ModulePublic.BRect[t].txt);
                        var tx = sfx + x_width * text2;
                        g.DrawLine(new Pen(color, 1.0f), sfx, sfT, System.Convert.ToInt32(tx), sfT);
                        // The lower arm is skipped for the local first sensor, whose bracket is
                        // open at the bottom.
                        if (ModulePublic.bPHRemote || j == 1)
                        {
                            g.DrawLine(new Pen(color, 1.0f), sfx, pot_y2, System.Convert.ToInt32(tx), pot_y2);
                        }
                        // The thick vertical at the pH position closes the bracket and shows the
                        // value.
                        g.DrawLine(new Pen(color, 3.0f), System.Convert.ToInt32(tx), sfT, System.Convert.ToInt32(tx), pot_y2);

                        // Moves to the next sensor's gap, five pots further along.
                        m += 5;
                    }

                    // The local layout extends the catheter below the last pot: a black centre
                    // line runs down 2 units, and a 20 px shaded stub follows after a short gap.
                    if (!ModulePublic.bPHRemote)
                    {
                        int line_x = (int)rect_x + 5;
                        sfT = rects[rects.Length - 1].Top + rects[rects.Length - 1].Height;
                        // Reassigns rect. The impedance curve below uses rect.Left and rect.Width,
                        // which are the same for both rectangles.
                        var pot_y2 = sfT + (int)ratio * 2 + 20 - 5;

                        rect = new Rectangle(Convert.ToInt32(rect_x), pot_y2 + 10, Convert.ToInt32(m_w), Convert.ToInt32(20));
                        LineBrush = new System.Drawing.Drawing2D.LinearGradientBrush(rect, Color.White, Color.FromArgb(150, 150, 150), System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal);
                        g.FillRectangle(LineBrush, rect);
                        g.DrawLine(new Pen(Color.Black, 1.0F), rect_x + 5, (int)(pot_y2 + 10), rect_x + 5, (int)(pot_y2 + 30));

                        pot_y2 = sfT + (int)ratio * 2;
                        g.DrawLine(new Pen(Color.Black, 1.0f), line_x, sfT, line_x, pot_y2);
                    }

                    // Plots the impedance values as a curve from the catheter centre line toward
                    // sfx2. Each point sits at the height of its channel ring.
                    if (sToolDisplay.bImpedanceLine)
                    {
                        //画导管阻抗曲线
                        float MaxImpedanceValue = 5000; //阻抗数据的最大显示范围
                        // The curve starts at the catheter's centre line.
                        float string_x = Convert.ToInt32(rect.Left + rect.Width / 2);
                        // Impedance 0 to 5000 maps onto the width up to sfx2. For example, 100 px
                        // gives 0.02 px per unit, so 2500 is drawn 50 px right of the centre.
                        float x_width = (sfx2 - string_x) / MaxImpedanceValue;
                        float x = 0;
                        // One more point than channels: the extra point repeats the last plotted
                        // one.
                        PointF[] p = new PointF[ModulePublic.MedPICatheter.INumber + 1];
                        // Only the first Length - 1 values are read, and the loop stops at the
                        // number of rings collected. Unfilled points stay at (0,0).
                        for (int j = 0; j <= ModulePublic.MedPICatheter.fRealValue.Length - 2; j++)
                        {
                            if (j >= ists.Length)
                                break;

                            // Values above the maximum are drawn at the maximum, so the curve
                            // never passes sfx2.
                            if (ModulePublic.MedPICatheter.fRealValue[j] <= MaxImpedanceValue)
                            {
                                x = string_x + x_width * ModulePublic.MedPICatheter.fRealValue[j];
                            }
                            else
                            {
                                x = string_x + x_width * MaxImpedanceValue;
                            }
                            p[j] = new PointF(Convert.ToInt32(x), ists[j]);
                        }
                        p[p.Length - 1] = p[p.Length - 2];

                        // DrawBeziers reads the points as one start point plus three points per
                        // curve segment, so it accepts 4, 7, 10 and so on. Any other count throws
                        // and ends in the catch below.
                        g.DrawBeziers(new Pen(Color.OrangeRed, 2.0f), p);
                    }
                }
                else   //单通道
                {
                    // pH-only catheter: sensors are spaced from the lower end upward by their PPot
                    // positions.
                    var ratio = catheter_height / ModulePublic.MedPICatheter.ValidLength;
                    for (int j = 0; j <= ModulePublic.MedPICatheter.PNumber - 1; j++)
                    {
                        // Sensor j sits j * PPot[j] units above a base 20 px plus one unit up from
                        // the bottom. For example, height 500, ratio 5 and PPot[1] 15 give 475 for
                        // sensor 0 and 400 for sensor 1.
                        var pHbili1 = (int)(catheter_height - 20 - ratio - j * ratio * ModulePublic.MedPICatheter.PPot[j]);
                        // Sensor 0 takes ph_color and any other sensor takes ph_color2.
                        var color = j == 0 ? ph_color : ph_color2;
                        g.FillEllipse(new SolidBrush(color), new Rectangle(Convert.ToInt32(rect_x + 1), Convert.ToInt32(pHbili1), 8, 8));     //'Geometry.FillEllipse
                        g.DrawEllipse(new Pen(Color.Black), new Rectangle(Convert.ToInt32(rect_x + 1), Convert.ToInt32(pHbili1), 8, 8));    //'Geometry.FillEllipse

                        //Line
                        float x = (int)rect_x + m_w;
                        // Each pH bracket starts at the body's right edge, spans 25 px for pH 0 to
                        // 11, and is one unit tall above and below the dot's top.
                        float x2 = x + 25;
                        float y = pHbili1 - ratio;
                        var y2 = pHbili1 + ratio;
                        Single x_width = (x2 - x) / 11f;
                        // Readings are taken in reverse: sensor 0 uses BRect[PNumber - 1] and is
                        // labelled pH{PNumber}.
                        var z_n = float.Parse(ModulePublic.BRect[ModulePublic.MedPICatheter.PNumber - 1 - j].txt);
                        var x_m = x + x_width * z_n;

                        g.DrawLine(new Pen(color, 1.0f), x, y, System.Convert.ToInt32(x_m), y);
                        g.DrawLine(new Pen(color, 1.0f), x, y2, System.Convert.ToInt32(x_m), y2);
                        g.DrawLine(new Pen(color, 3.0f), System.Convert.ToInt32(x_m), y, System.Convert.ToInt32(x_m), y2);

                        // The label shows the sensor's PPot position in cm, in that channel's
                        // colour, 13 px right of the scale end.
                        var s = "pH" + (ModulePublic.MedPICatheter.PNumber - j).ToString() + "(" + ModulePublic.MedPICatheter.PPot[j].ToString() + "cm)";
                        var sf = g.MeasureString(s, new Font("Times New Roman", 12, FontStyle.Bold, GraphicsUnit.Pixel));

                        g.DrawString(s, new Font("Times New Roman", 12, FontStyle.Bold, GraphicsUnit.Pixel), new SolidBrush(ModulePublic.BRect[ModulePublic.MedPICatheter.PNumber - 1 - j].clr), x2 + 13, pHbili1);
                    }
                }
            }
            catch (Exception ex)
            {
            }
        }

        //插入标记
        private void InputPicture_Click(object sender, EventArgs e)
        {
            // Markers are only inserted once a reflux analysis exists. m_ImpedanceReflux is sized
            // for six channels, and a channel's inner array is created when a marker is inserted.
            if (!ModulePublic.bRefluxState)
            {
                // Stops here when no reflux analysis has been run.
                CommonHelper.ShowMessage("还未进行反酸分析", "信息提示");
                return;
            }
            if (ModulePublic.m_ImpedanceReflux == null)
            {
                ModulePublic.m_ImpedanceReflux = new ModulePublic.ImpedanceReflux[6][];
            }
            float y1 = 0;
            float y2 = 0;
            int n = 0;
            // sn is data samples per screen pixel. For example, 36000 displayed samples over 720
            // px gives 50, and 360 samples over 720 px (zoomed in) gives 0.5.
            double sn = (double)fdisplayDatalength / disp_width;
            // Set to true only after the confirmation and the duplicate check both pass for a
            // channel.
            bool bInsert = false;
            // The insert happens only after the user confirms. Even after No, the end of the
            // method still copies text2 and text4 into text22 and text44.
            if (ShowMessage("确定要手动插入分析标记吗", "插入", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
            {
                ModulePublic.insertEnsure = true;
                this.DeleteSelect = false;
                ModulePublic.Device_fz = 1;
                // When the mouse-up x differs from the reticle, the marker window is re-anchored
                // on the reticle. Its end is set 2 * 60 * Device_fz pixels later, which is 120
                // with Device_fz set to 1.
                if (mouseup_x != reticle_x)
                {
                    ModulePublic.text2 = reticle_x;
                    ModulePublic.text4 = ModulePublic.text2 + ModulePublic.Device_fz * 60 * 2;
                }
                // Six channel bands, each chan_h tall, are tested against the mouse-down y. The
                // check is inclusive at both ends, so a y exactly on a boundary matches two
                // adjacent channels and both get a marker.
                for (int j = 0; j <= 5; j++)
                {
                    y1 = chan_h * j;
                    y2 = chan_h * (j + 1);
                    if (mousedown_y1 >= y1 & mousedown_y1 <= y2)     //在选择区域里
                    {
                        // The channel's marker array is created empty on first use, so Length and
                        // Resize below have an array to work on.
                        if (ModulePublic.m_ImpedanceReflux[j] == null)
                        {
                            ModulePublic.m_ImpedanceReflux[j] = new ModulePublic.ImpedanceReflux[0];
                        }
                        n = ModulePublic.m_ImpedanceReflux[j].Length;
                        // bInsert stays true unless a marker in the channel already starts at the
                        // same sample. A channel with no markers therefore gets the new one.
                        bInsert = true;
                        for (int k = 0; k <= n - 1; k++)
                        {
                            // The start sample is the reticle x minus 100 pixels, times samples
                            // per pixel, plus presentIndex. For example, x 400, sn 50 and
                            // presentIndex 10000 give 25000.
                            if ((long)((ModulePublic.text2 - 100) * sn) + presentIndex == ModulePublic.m_ImpedanceReflux[j][k].istart)
                            {
                                ShowMessage("不能在同一起始点插入标记");
                                bInsert = false;
                                break;
                            }
                            else
                            {
                                bInsert = true;
                            }
                        }

                        if (bInsert)
                        {
                            ModulePublic.comboboxtext = j;
                            // Grows the channel's marker array by exactly one; the new marker is
                            // the last element.
                            Array.Resize(ref ModulePublic.m_ImpedanceReflux[ModulePublic.comboboxtext], ModulePublic.m_ImpedanceReflux[ModulePublic.comboboxtext].Length - 1 + 1 + 1);
                            // The new marker gets the computed start sample and is flagged as a
                            // manually inserted (type 1), analysed and visible marker.
                            ModulePublic.m_ImpedanceReflux[ModulePublic.comboboxtext][ModulePublic.m_ImpedanceReflux[ModulePublic.comboboxtext].Length - 1].istart = (long)((ModulePublic.text2 - 100) * sn) + presentIndex;
                            ModulePublic.m_ImpedanceReflux[ModulePublic.comboboxtext][ModulePublic.m_ImpedanceReflux[ModulePublic.comboboxtext].Length - 1].bflag = true;
                            ModulePublic.m_ImpedanceReflux[ModulePublic.comboboxtext][ModulePublic.m_ImpedanceReflux[ModulePublic.comboboxtext].Length - 1].iRefluxType = 1;    //表示插入的标记
                            ModulePublic.m_ImpedanceReflux[ModulePublic.comboboxtext][ModulePublic.m_ImpedanceReflux[ModulePublic.comboboxtext].Length - 1].bManualAnalysed = true;
                            ModulePublic.m_ImpedanceReflux[ModulePublic.comboboxtext][ModulePublic.m_ImpedanceReflux[ModulePublic.comboboxtext].Length - 1].bShow = true;
                        }
                    }
                }
            }

            // Copies the window bounds, whether or not a marker was inserted.
            ModulePublic.text22 = ModulePublic.text2;
            ModulePublic.text44 = ModulePublic.text4;
        }

        //删除选定的区域
        private void DeletePicture_Click(object sender, EventArgs e)
        {
            // On confirmation this only sets DeleteSelect; the area is not removed here.
            // InputPicture_Click clears the flag again.
            if (ShowMessage("要删除选中区域吗", "删除", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
            {
                this.DeleteSelect = true;
            }
        }

        //显示进度条
        private void ShowProgressbar()
        {
            // Sets the shared analysing flag before the dialog opens. It is not cleared in this
            // method.
            clsCloud.bAnalysising = true;
            var frm = new progressbarForm();
            frm.progressBar.Maximum = clsCloud.progressBarAnalysisMaxValue;
            frm.progressBar.Value = 0;
            // The title is built once while Value is 0, so it always shows 0% at opening.
            frm.Text = "正在分析,请稍候..." + ((int)((frm.progressBar.Value / (double)frm.progressBar.Maximum) * 100)).ToString() + "%";
            frm.TopMost = true;
            // ShowDialog blocks until the progress form closes. The result check below runs only
            // afterwards.
            frm.ShowDialog();
            frm.Dispose();
            // A non-empty analysis result text is shown to the user once the progress form has
            // closed.
            if (!string.IsNullOrEmpty(ClsData.sAnalysisResult))
            {
                ShowMessage(ClsData.sAnalysisResult);
            }
        }
    }
}
