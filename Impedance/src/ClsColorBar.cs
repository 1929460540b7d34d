/*
 * Maps impedance readings to colors and draws the matching vertical legend. IniColorBarParameter
 * must run first: it fixes the bar height and colorwidth, builds an eight-segment pColor ramp, and
 * fills ImpedancePColor with a ramp from black through blue to near white, with later entries
 * repeating the last step. getcolorImpedance then turns a value between iImpedanceBarMin and
 * iImpedanceBarMax into an index into ImpedancePColor. DrawColorBar paints those same entries row
 * by row and labels them with the bounds, and ChangeColorBarValue moves the bounds in steps of 5.
 * All state is static and shared by every caller.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Impedance
{
    public class ClsColorBar
    {
        /// <summary>
        /// ChangeColorBarValue acts only on COLORBAR_IMPEDANCE; HIGH values move iImpedanceBarMax,
        /// LOW values move iImpedanceBarMin, UP adds 5 and DOWN subtracts 5.
        /// </summary>
        public enum ColorBarTpye //色柱类型
        {
            COLORBAR_PRESSURE = 3,
            COLORBAR_IMPEDANCE=6
        }
        public enum ColorBarProcess
        {
            COLORBARPROCESSHIGHUP = 1,
            COLORBARPROCESSHIGHDOWN = 2,
            COLORBARPROCESSLOWUP = 3,
            COLORBARPROCESSLOWDOWN = 4,
        }
        public const int COLORBARMAX = 400;//压力色柱最大值
        public const int COLORBARMIN = -20;//压力色柱最小值

        //存储色柱的颜色
        static public byte[] colorArray = new byte[27] {
            0,0,
            190,
            55,

            205,
            219,

            63,
            231,
            30,

            198,
            250,
            17,

            251,
            184,

            18,
            241,
            76,
            10,

            234,
            15,

            19,
            154,

            5,
            105,
            78,
            23,
            66};
        /// <summary>
        /// getcolorImpedance divides by the span between these bounds; with the defaults it is
        /// 4900.
        /// </summary>
        static public int iImpedanceBarMax = 5000;//电阻色柱最大值
        static public int iImpedanceBarMin = 100;//电阻色柱最小值


        /// <summary>
        /// IniColorBarParameter sets this equal to iColorBarHeight; DrawColorBar paints ramp rows
        /// up to it and white rows from it to iColorBarHeight.
        /// </summary>
        static public int iImpedanceBarHeight;//阻抗图像高度
        static public int iColorBarHeight;//色柱图像高度
        static public int iColorBarWidth;//色柱图像宽度
        public static Point btnLocation1;//色柱最大值的位置
        public static Point btnLocation2;//色柱最小值的位置
        /// <summary>
        /// The btnILocation points sit on the bar's right edge, 45 px right of btnLocation1 and
        /// btnLocation2, which share their heights.
        /// </summary>
        public static Point btnILocation1;//阻抗最大值的位置
        public static Point btnILocation2;//阻抗最小值的位置
        public static Point btnILocation3;//阻抗零值的位置
        /// <summary>
        /// Starts at 600 to size the arrays below; IniColorBarParameter resets it to a multiple of
        /// 8 no larger than 600.
        /// </summary>
        static public int colorwidth = 600;//色柱宽度
        static public Color[] pColor = new Color[colorwidth]; //色柱的颜色
        /// <summary>
        /// Allocated once at 600 entries and not resized, so it stays large enough when colorwidth
        /// shrinks; entries are default Color values until IniColorBarParameter fills them.
        /// </summary>
        static public Color[] ImpedancePColor = new Color[colorwidth]; //色柱的颜色
        //根据阻抗值转换为颜色
        public static Color getcolorImpedance(float value)
        {

            // Values at or above the max map to entry 0 and values at or below the min map to the
            // last used entry, so high impedance is drawn dark and low impedance light. For values
            // in between, the index is the distance below the max scaled to colorwidth: with max
            // 5000, min 100 and colorwidth 600, the value 2550 gives 2450 × 600 / 4900 = 300,
            // which is entry 255 + 45 = (45, 54, 255).
            float iPressureRange = (float)(iImpedanceBarMax - iImpedanceBarMin);
            if (value >= iImpedanceBarMax)
            {
                return ImpedancePColor[0];
            }
            else if (value <= iImpedanceBarMin)
            {
                // A height under 8 makes colorwidth 0, and Math.Max then keeps this index at 0.
                return ImpedancePColor[Math.Max(colorwidth - 1, 0)];
            }
            else
            {
                return ImpedancePColor[(int)((iImpedanceBarMax - value) * colorwidth / iPressureRange)];
            }
        }

        /*设置色柱的属性值*/
        public static void IniColorBarParameter(int iClrBarImageHight)
        {
            // Height is capped at 600 to fit ImpedancePColor, then colorwidth is rounded down to a
            // multiple of 8 so pColor splits into eight equal segments: a 500-pixel image gives i
            // = 62 and colorwidth 496.
            if (iClrBarImageHight >= 600)
            {
                iColorBarHeight = 600;
            }
            else {
                iColorBarHeight = iClrBarImageHight; 
            }
            iImpedanceBarHeight = iColorBarHeight;
            int i = iColorBarHeight / 8;
            colorwidth = i * 8;
            iColorBarWidth = 20;
            pColor = new Color[colorwidth];

            // Each loop fills i entries of one segment, stepping every channel from a start value
            // by a fixed change using integer division, so each segment stops one step short of
            // its end value.
            for (int a = 0; a < i; a++)
            {
                pColor[a] = Color.FromArgb(55 * a / i, 205 * a / i, 190 + 29 * a / i);
            }
            for (int a = i; a < 2 * i; a++)
            {
                pColor[a] = Color.FromArgb(colorArray[3] + 8 * (a - i) / i,
                    205 + 26 * (a - i) / i,
                    219 - 189 * (a - i) / i);
            }
            for (int a = 2 * i; a < 3 * i; a++)
            {
                pColor[a] = Color.FromArgb(63 + 135 * (a - 2 * i) / i,
                    231 + 19 * (a - 2 * i) / i,
                    30 - 13 * (a - 2 * i) / i);
            }
            for (int a = 3 * i; a < 4 * i; a++)
            {
                pColor[a] = Color.FromArgb(198 + 53 * (a - 3 * i) / i,
                    250 - 66 * (a - 3 * i) / i,
                    17 + (a - 3 * i) / i);
            }
            for (int a = 4 * i; a < 5 * i; a++)
            {
                pColor[a] = Color.FromArgb(251 - 4 * (a - 4 * i) / i,
                    184 - 108 * (a - 4 * i) / i,
                    18 - 8 * (a - 4 * i) / i);
            }
            for (int a = 5 * i; a < 6 * i; a++)
            {
                pColor[a] = Color.FromArgb(247 - 13 * (a - 5 * i) / i,
                    76 - 61 * (a - 5 * i) / i,
                    10 + 9 * (a - 5 * i) / i);
            }
            for (int a = 6 * i; a < 7 * i; a++)
            {
                pColor[a] = Color.FromArgb(234 - 80 * (a - 6 * i) / i,
                    15 - 10 * (a - 6 * i) / i,
                    19 + 86 * (a - 6 * i) / i);
            }
            for (int a = 7 * i; a < 8 * i; a++)
            {
                pColor[a] = Color.FromArgb(154 - 76 * (a - 7 * i) / i,
                    5 + 18 * (a - 7 * i) / i,
                    105 - 39 * (a - 7 * i) / i);
            }
            
            // Steps are whole-number divisions by 255, so from black to blue only blue rises, by 1
            // per entry: ImpedancePColor[m] is (0, 0, m) for m from 0 to 254.
            Color cl11 = Color.FromArgb(0, 0, 0);// 色柱的起点颜色
            Color cl22 = Color.FromArgb(0, 0, 255);//色柱的终止颜色
            int baeColorClr = 255;//色柱的颜色宽度
            int bae_ClrR = (cl22.R - cl11.R) / baeColorClr;
            int bae_ClrG = (cl22.G - cl11.G) / baeColorClr;
            int bae_ClrB = (cl22.B - cl11.B) / baeColorClr;
            for (int m = 0; m < baeColorClr; m++)
            {
                int iClrR = cl11.R + m * bae_ClrR;
                int iClrG = cl11.G + m * bae_ClrG;
                int iClrB = cl11.B + m * bae_ClrB;
                ImpedancePColor[m] = Color.FromArgb(iClrR, iClrG, iClrB);
            }
            // Second half, entries 255 to 509: red and green rise from pure blue while blue stays
            // 255.
            cl11 = Color.FromArgb(0, 0, 255);
            cl22 = Color.FromArgb(255,255,255);//白色
            baeColorClr = 255;
            bae_ClrR = (cl22.R - cl11.R) / baeColorClr;
            bae_ClrG = (cl22.G - cl11.G) / baeColorClr;
            bae_ClrB = (cl22.B - cl11.B) / baeColorClr;
            for (int m = 0; m < baeColorClr; m++)
            {
                int iClrR = cl11.R + m * bae_ClrR;
                // Green reaches 255 at m = 213, and the cap holds it there for the rest of the
                // half.
                int iClrG = cl11.G + (int)(m * bae_ClrG*1.2);//G部分多增加20%，见效果更明显
                if (iClrG >= 256)
                    iClrG = 255;
                int iClrB = cl11.B + m * bae_ClrB;
                ImpedancePColor[m + 255] = Color.FromArgb(iClrR, iClrG, iClrB);
            }
            // Entries from 510 to the end repeat entry 509, so every index getcolorImpedance can
            // produce has a color.
            for (int m = 2 * baeColorClr; m < ImpedancePColor.Length; m++)
            {
                ImpedancePColor[m] = ImpedancePColor[2 * baeColorClr - 1];
            }
           
        }
        private static int CalculateColorValue(int startValue, int endValue, int totalSteps, int currentStep)
        {
            // 计算颜色值的增量
            int deltaValue = (endValue - startValue) * currentStep / totalSteps;

            return startValue + deltaValue;
        }
        public static void DrawColorBar(Graphics g, int iCanvasHeight, int iCanvasWidth)
        {
            int iStarp1;
            // Centers the bar vertically: a 700-pixel canvas with colorwidth 600 gives a top of
            // 50. A canvas no taller than colorwidth uses iColorBarHeight instead, and the result
            // can be 0 or less.
            if (iCanvasHeight > colorwidth)
                iStarp1 = (iCanvasHeight - colorwidth) / 2;
            else
                iStarp1 = (iCanvasHeight - iColorBarHeight) / 2;
            // iStartX first anchors btnLocation1 and btnLocation2, then moves 45 px right to the
            // left edge of the 20-px bar.
            int iStartX = (iCanvasWidth - 85) / 2;
            //在长条上部分和下部分加三角形
            btnLocation1 = new Point(iStartX + 20, iStarp1);
            btnLocation2 = new Point(iStartX + 20, iStarp1 + iColorBarHeight - 15);
            //左右偏离一些，画出色柱图
            iStartX = iStartX + 45;

            // Row i takes ImpedancePColor[i], so the top row shows the color for iImpedanceBarMax
            // and the rows lighten downward.
            for (int i = 0; i < iImpedanceBarHeight; i++)//进行Impedance色柱的绘制
            {
                Pen penHight = new Pen(ImpedancePColor[i], 0.1f); //颜色逐渐变高
                Point p1Hight = new Point(iStartX, iStarp1 + i);
                Point p2Hight = new Point(iStartX + 20, iStarp1 + i);
                g.DrawLine(penHight, p1Hight, p2Hight);
            }
            for (int i = iImpedanceBarHeight; i < iColorBarHeight; i++)//进行Impedance色柱的绘制
            {
                Pen penHight = new Pen(Color.White, 0.1f); //颜色逐渐变高
                Point p1Hight = new Point(iStartX, iStarp1 + i);
                Point p2Hight = new Point(iStartX + 20, iStarp1 + i);
                g.DrawLine(penHight, p1Hight, p2Hight);
            }
            //画长方形框边框
            Pen penRec = new Pen(Color.Gray, 0.1f);
            Point pLeft = new Point(iStartX, iStarp1);
            Point pRight = new Point(iStartX + 20, iStarp1);//上横线
            g.DrawLine(penRec, pLeft, pRight);
            pLeft = new Point(iStartX, iStarp1 + iColorBarHeight);
            pRight = new Point(iStartX + 20, iStarp1 + iColorBarHeight);//下横线
            g.DrawLine(penRec, pLeft, pRight);
            pLeft = new Point(iStartX, iStarp1);
            pRight = new Point(iStartX, iStarp1 + iColorBarHeight);//左竖线
            g.DrawLine(penRec, pLeft, pRight);
            pLeft = new Point(iStartX + 20, iStarp1);
            pRight = new Point(iStartX + 20, iStarp1 + iColorBarHeight);//右竖线
            g.DrawLine(penRec, pLeft, pRight);

            btnILocation1 = new Point(iStartX + 20, iStarp1);//色柱最大值的位置
            btnILocation2 = new Point(iStartX + 20, iStarp1 + iColorBarHeight - 15);//色柱最小值的位置
            btnILocation3 = new Point(iStartX + 20, iStarp1 + iImpedanceBarHeight - 7);//零值的位置

            // The labels show the bounds at draw time, so the legend must be redrawn after
            // ChangeColorBarValue before the new numbers appear.
            g.DrawString("(Ω)" + Environment.NewLine + iImpedanceBarMax.ToString(), new Font("宋体", 15, FontStyle.Regular, GraphicsUnit.Pixel),
                (new SolidBrush(Color.Black)), new Point(iStartX - 5, iStarp1 - 35));//顶端的数字加底端的数字  
            g.DrawString(iImpedanceBarMin.ToString(), new Font("宋体", 15, FontStyle.Regular, GraphicsUnit.Pixel),
                (new SolidBrush(Color.Black)), new Point(iStartX - 5, iStarp1 + iColorBarHeight + 5));//顶端的数字加底端的数字     
        }

        /// <summary>
        /// Each call moves exactly one bound by 5; getcolorImpedance uses the new value on its next
        /// call.
        /// </summary>
        public static void ChangeColorBarValue(ColorBarTpye colorbartype, ColorBarProcess colorbarprocess)
        {
            if (colorbartype == ColorBarTpye.COLORBAR_IMPEDANCE)
            {
                //Impedance
                switch (colorbarprocess)
                {
                    case ColorBarProcess.COLORBARPROCESSHIGHUP:
                        iImpedanceBarMax += 5;
                        break;
                    case ColorBarProcess.COLORBARPROCESSHIGHDOWN:
                        iImpedanceBarMax -= 5;
                        break;
                    case ColorBarProcess.COLORBARPROCESSLOWUP:
                        iImpedanceBarMin += 5;
                        break;
                    case ColorBarProcess.COLORBARPROCESSLOWDOWN:
                        iImpedanceBarMin -= 5;
                        break;
                }
            }
        }
    }
}
