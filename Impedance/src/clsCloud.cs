/*
 * Turns per-channel values into a false-colour bitmap, with one pixel column per sample and
 * channel rows interpolated between. Initiazation must run first: it allocates shared buffers in
 * ModulePublic, builds a 400-entry colour palette and stores the bitmap size that CreateCloudBmp
 * later reads. CreateCloudBmp fills ModulePublic.pixIData column by column from
 * ModulePublic.P_data. ConvertToOneArray flattens that grid row by row, GetCloudChange maps each
 * value through GetColor to three colour bytes, and LockUnlockBitsExample copies the bytes into
 * the bitmap. Failures are shown in message boxes or reported as false. The static DrawBackground
 * paints the top mark band and bottom time band of a canvas, and ModuleStructure only groups plain
 * data structs.
 */
using System;

namespace Impedance
{


    /// <summary>
    /// The palette and data buffers live in static ModulePublic fields, so every instance shares
    /// them; only bmpHeight and bmpWidth belong to the instance.
    /// </summary>
    public class clsCloud
    {

        #region "Function"


        //*************************************************************
        //*************************************************************
        //*************************************************************
        public void Initiazation(System.Drawing.Bitmap bmp)
        {

            // Each buffer has one spare element beyond width*height, pixIData has one spare column
            // and row, and all are replaced on every call, discarding earlier contents.
            ModulePublic.pData = new byte[bmp.Width * bmp.Height * 3 + 1];
            ModulePublic.pixData = new int[bmp.Height * bmp.Width + 1];

            ModulePublic.pixIData = new int[bmp.Width + 1, bmp.Height + 1];
            // The palette is rebuilt from ModulePublic.ColorArray here and must exist before
            // GetColor is called.
            iniColor();

            // CreateCloudBmp takes its row count from these stored sizes, not from the bitmap it
            // is given, so this call has to use a bitmap of the same size.
            bmpHeight = bmp.Height;
            bmpWidth = bmp.Width;
        }


        //*************************************************************
        //*************************************************************
        //*************************************************************
        public bool CreateCloudBmp(System.Drawing.Bitmap bmp,  int _chanNum,int istart,int iend,ref System.Drawing.Bitmap display_bmp)
        {
            int i;
            int ii;
            int j;
            int k;
            try
            {

                // At least two channels are required because the row spacing divides by _chanNum -
                // 1 and the fill loop needs at least one channel pair.
                if (_chanNum < 2)
                {
                    System.Windows.Forms.MessageBox.Show("通道数设置不能小于2");
                    return false;
                }
                int iHeight = this.bmpHeight;
                int iWidth = this.bmpWidth;
                float[] Z_Pressure_Data = new float[iHeight * iWidth + 1];

                // Rows per channel pair as a fraction: a height of 400 with 8 channels gives
                // 57.14.
                double divideLen = (double)iHeight / (_chanNum - 1);

                //在相邻通道之间线性插值，填充所有数据点
                for (i = 0; i <= bmp.Width - 1; i++)
                {
                    // k restarts at the top row for each column and keeps counting across pairs,
                    // so each pair continues where the previous one stopped.
                    k = 0;
                    for (j = 1; j <= _chanNum - 1; j++)
                    {
                        // Per-row step in display units. Example: P_data values 2000 and 4000 with
                        // divideLen 57.14 give firstValue 2.0 and slope 0.035, so row 10 gets
                        // 2.35. Each pair starts exactly at the upper channel's value and stops
                        // one row short of the lower channel, whose value starts the next pair.
                        double fSlope = (ModulePublic.P_data[j][i] - ModulePublic.P_data[j - 1][i]) / (divideLen * 1000.0);
                        float firstValue = (float)(ModulePublic.P_data[j - 1][i] / 1000.0f);

                        // Each channel pair fills Math.Floor(divideLen) rows, where divideLen is
                        // iHeight divided by _chanNum - 1. Example: a height of 400 with 8 channels
                        // fills 57 rows per pair, 7 pairs, so 399 rows; any rows below keep their
                        // previous contents.
                        for (ii = 0; ii <= Convert.ToInt32(Math.Floor(divideLen) - 1); ii++)
                        {
                            float fValue = (float)(firstValue + fSlope * ii);
                            // Convert.ToInt32 rounds to the nearest integer, with halves going to
                            // the even value, so 2.35 is stored as 2 and 2.5 as 2.
                            ModulePublic.pixIData[i, k] = Convert.ToInt32(fValue);
                            k = k + 1;
                        }
                    }
                }

                string msgError = "";
                // Only msgError decides the result. ConvertToOneArray sets it to "0" only after
                // the bitmap has been written.
                ConvertToOneArray(bmp, ModulePublic.pixIData, ref msgError, ref display_bmp);
                if (msgError == "0")
                {
                    return true;
                }
                else
                {
                    return false;
                }

            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message.ToString());

                return false;
            }

        }
        //*************************************************************
        //*************************************************************
        //*************************************************************
        public void LockUnlockBitsExample(System.Drawing.Bitmap bmp, byte[] rgbValues)
        {
            try
            {
                // Lock the bitmap's bits.  

                System.Drawing.Rectangle rect = new System.Drawing.Rectangle(0, 0, bmp.Width, bmp.Height);
                // The lock uses 24 bits per pixel, matching the 3 bytes per pixel of the buffer.
                // Unlock runs only when the copy succeeds.
                System.Drawing.Imaging.BitmapData bmpData = bmp.LockBits(rect,
                    System.Drawing.Imaging.ImageLockMode.ReadWrite, System.Drawing.Imaging.PixelFormat.Format24bppRgb);

                // Get the address of the first line.
                System.IntPtr ptr = bmpData.Scan0;

                // Number of bytes to copy.
                int bytes = bmp.Width * bmp.Height * 3;

                // Array.Resize gives the local rgbValues a new array of exactly width*height*3
                // bytes, dropping the spare last byte. The caller's reference is not replaced.
                Array.Resize(ref rgbValues, bytes);

                // Copy the RGB values back to the bitmap, one row at a time at the locked stride.
                int rowBytes = bmp.Width * 3;
                // The copy goes row by row because Stride can exceed width*3. GDI+ pads each row
                // to a multiple of 4 bytes, so a width of 101 has 303 data bytes per row but a
                // stride of 304.
                for (int y = 0; y < bmp.Height; y++)
                {
                    // Row y is read from offset y*rowBytes of the packed buffer and written at
                    // Scan0 plus y*Stride, so the padding bytes of the bitmap are left untouched.
                    System.Runtime.InteropServices.Marshal.Copy(rgbValues, y * rowBytes, new System.IntPtr(ptr.ToInt64() + (long)y * bmpData.Stride), rowBytes);
                }


                // Unlock the bits.
                bmp.UnlockBits(bmpData);
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message.ToString());
            }

        }



        //*************************************************************
        //*************************************************************
        //*************************************************************
        public bool ConvertToOneArray(System.Drawing.Bitmap bmp, int[,] pixPressureData, ref string msgError,ref System.Drawing.Bitmap _Image)
        {
            try
            {

                int i;
                int j;
                // Holds one value per pixel plus one spare element.
                int[] p_CloudColor = new int[bmp.Height * bmp.Width + 1];

                if (p_CloudColor.Length < bmp.Height * bmp.Width)
                {
                    msgError = "数据转化长度异常";
                    return false;
                }

                for (i = 0; i <= bmp.Width - 1; i++)
                {
                    for (j = 0; j <= bmp.Height - 1; j++)
                    {
                        // Flattens the array row by row, so index = j * Width + i.
                        // GetCloudChange reads the same flat array as j * Width + L, row by row.
                        p_CloudColor[j * bmp.Width + i] = pixPressureData[i, j];
                    }
                }

                // Three zeroed bytes per pixel plus one spare. GetCloudChange fills it, then
                // LockUnlockBitsExample writes it into bmp.
                byte[] _byte = new byte[bmp.Height * bmp.Width * 3 + 1];
                GetCloudChange(bmp, ref _byte, p_CloudColor);
                LockUnlockBitsExample(bmp, _byte);
                // bmp is changed in place, so _Image ends up referring to the same Bitmap object
                // the caller passed in.
                _Image = bmp;
                msgError = "0";
                return true;
            }
            catch (Exception ex)
            {
                // On failure msgError carries the exception text, and CreateCloudBmp returns false
                // because it is not "0".
                msgError = ex.Message.ToString();
                return false;
            }

        }



        //*************************************************************
        //*************************************************************
        //*************************************************************
        /// <summary>
        /// 获取描数云图颜色变化值，将颜色值存入传入参数_byte中
        /// </summary>
        /// <param name="bmp">位图</param>
        /// <param name="_byte">颜色值参数</param>
        /// <param name="p_CloudColor">云图颜色数据,1000对应1毫伏</param>
        public void GetCloudChange(System.Drawing.Bitmap bmp, ref byte[] _byte, int[] p_CloudColor)
        {
            int i;
            int j;
            int k;
            int L;
            try
            {
                k = 0;
                for (j = 0; j <= bmp.Height - 1; j++)
                {
                    // i is the byte offset of row j in a packed buffer with no row padding. A
                    // width of 101 puts row 2 at 606.
                    i = j * bmp.Width * 3;

                    for (L = 0; L <= bmp.Width - 1; L++)
                    {
                        k = L * 3;
                        System.Drawing.Color _pColor = GetColor(p_CloudColor[j * bmp.Width + L]);
                        // The colour looked up just above is written in blue, green, red order.
                        _byte[i + k] = _pColor.B;
                        _byte[i + k + 1] = _pColor.G;
                        _byte[i + k + 2] = _pColor.R;
                    }
                }
            }
            catch (Exception ex)
            {
                // An exception stops the fill. The bytes not yet written stay zero and draw as
                // black.
                System.Windows.Forms.MessageBox.Show(ex.Message.ToString());
            }

        }
        // *******************************************************
        // *******************************************************
        // *******************************************************
        public System.Drawing.Color GetColor(int _value)
        {

            System.Drawing.Color _pColor = new System.Drawing.Color();
            // Values at or above colorMax clamp to the last of the 400 palette entries, and values
            // at or below colorMin clamp to the first.
            if (_value >= ModulePublic.colorMax)
            {
                _pColor = ModulePublic.pColor[399];
            }
            else if (_value <= ModulePublic.colorMin)
            {
                _pColor = ModulePublic.pColor[0];
            }
            else
            {
                // The index scales linearly. With colorMin 0 and colorMax 4000, a value of 1000
                // gives 1000*400/4000 = 100. The cast truncates, and because the value is strictly
                // below colorMax the index stays below 400.
                _pColor = ModulePublic.pColor[(int)((_value - ModulePublic.colorMin) * 400.0 / (ModulePublic.colorMax - ModulePublic.colorMin))];
            }
            return _pColor;
        }
        // *******************************************************
        // *******************************************************
        // *******************************************************
        public void iniColor()
        {
            // The palette is eight linear ramps of 50 entries. Each ramp adds its total change
            // times (i - start)/50 to a starting colour.
            int i;
            //400个颜色值
            for (i = 0; i <= 49; i++)
            {
                // The first ramp starts from ColorArray entries 0 to 2 and rises by 55, 205 and
                // 29. FromArgb throws if a component leaves 0 to 255, so ColorArray must keep
                // these sums in range.
                ModulePublic.pColor[i] = System.Drawing.Color.FromArgb(Convert.ToInt32(ModulePublic.ColorArray[0] + (55.0 * i / 50.0)), Convert.ToInt32(ModulePublic.ColorArray[1] + (205.0 * i / 50.0)), Convert.ToInt32(ModulePublic.ColorArray[2] + (29.0 * i / 50.0)));
            }
            for (i = 50; i <= 99; i++)
            {
                // Only the red start comes from ColorArray here. Green and blue start at fixed
                // values, and they reach 231 and 30 where the next ramp begins.
                ModulePublic.pColor[i] = System.Drawing.Color.FromArgb(Convert.ToInt32(ModulePublic.ColorArray[3] + ((i - 50.0) * 8.0 / 50.0)), Convert.ToInt32(205.0 + ((i - 50.0) * 26.0 / 50.0)), Convert.ToInt32(219.0 - ((i - 50.0) * 189.0 / 50.0)));
            }
            for (i = 100; i <= 149; i++)
            {
                // From this ramp on, each ramp starts at the colour the previous one would reach
                // at its next index, so the colours have no jumps. This ramp ends at 198, 250, 17
                // at i = 150, where the next one begins.
                ModulePublic.pColor[i] = System.Drawing.Color.FromArgb(Convert.ToInt32(63.0 + ((i - 100.0) * 135.0 / 50.0)), Convert.ToInt32(231.0 + ((i - 100.0) * 19.0 / 50.0)), Convert.ToInt32(30.0 - ((i - 100.0) * 13.0 / 50.0)));
            }
            for (i = 150; i <= 199; i++)
            {
                ModulePublic.pColor[i] = System.Drawing.Color.FromArgb(Convert.ToInt32(198.0 + ((i - 150.0) * 53.0 / 50.0)), Convert.ToInt32(250.0 - ((i - 150.0) * 66.0 / 50.0)), Convert.ToInt32(17.0 + ((i - 150.0) * 1.0 / 50.0)));
            }
            for (i = 200; i <= 249; i++)
            {
                ModulePublic.pColor[i] = System.Drawing.Color.FromArgb(Convert.ToInt32(251.0 - ((i - 200.0) * 4.0 / 50.0)), Convert.ToInt32(184.0 - ((i - 200.0) * 108.0 / 50.0)), Convert.ToInt32(18.0 - ((i - 200.0) * 8.0 / 50.0)));
            }
            for (i = 250; i <= 299; i++)
            {
                ModulePublic.pColor[i] = System.Drawing.Color.FromArgb(Convert.ToInt32(247.0 - ((i - 250.0) * 13.0 / 50.0)), Convert.ToInt32(76.0 - ((i - 250.0) * 61.0 / 50.0)), Convert.ToInt32(10.0 + ((i - 250.0) * 9.0 / 50.0)));
            }
            for (i = 300; i <= 349; i++)
            {
                ModulePublic.pColor[i] = System.Drawing.Color.FromArgb(Convert.ToInt32(234.0 - ((i - 300.0) * 80.0 / 50.0)), Convert.ToInt32(15.0 - ((i - 300.0) * 10.0 / 50.0)), Convert.ToInt32(19.0 + ((i - 300.0) * 86.0 / 50.0)));
            }

            for (i = 350; i <= 399; i++)
            {
                // After rounding, the last entry at i = 399 is 80, 23, 67. That colour is used for
                // every value at or above colorMax.
                ModulePublic.pColor[i] = System.Drawing.Color.FromArgb(Convert.ToInt32(154.0 - ((i - 350.0) * 76.0 / 50.0)), Convert.ToInt32(5.0 + ((i - 350.0) * 18.0 / 50.0)), Convert.ToInt32(105.0 - ((i - 350.0) * 39.0 / 50.0)));
            }
        }
        #endregion
        /// <summary>
        /// Static, so one value is shared by all clsCloud instances.
        /// </summary>
        public static bool bAnalysising = false;
        public static int progressBarAnalysisMaxValue = 20 * 10;
        public static int progressBarAnalysisValue = 0;
        public int timeHeight = 50;
        // 0 原始数据云图，1 压力归一化云图 ，2形态云图
        public static int iShowMode = 0;
        /// <summary>
        /// Set only by Initiazation and read by CreateCloudBmp. They stay 0 until Initiazation
        /// runs.
        /// </summary>
        public int bmpHeight;
        public int bmpWidth;



        //*******************************************************
        //*******************************************************
        //*******************************************************
        /// <param name="iCanvasWidth">画布宽度</param>
        /// <param name="iCanvasHeight">画布高度</param>
        /// <param name="iMarkHeight">区域背景标记宽度</param>
        /// <param name="iTimeHeight">时间时标宽度</param>
        public static void DrawBackground(System.Drawing.Graphics g, int iCanvasWidth, int iCanvasHeight, int iMarkHeight, int iTimeHeight)
        {

            float _distance = (float)(iCanvasHeight - iTimeHeight - iMarkHeight) / (float)(ModulePublic.Impedance_channel_number - 1);


            //绘制标记区
            System.Drawing.SolidBrush brush1 = new System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(16, 62, 198));
            // The top band, iMarkHeight tall and the full canvas width, is filled blue.
            System.Drawing.Rectangle rec1 = new System.Drawing.Rectangle(0, 0, iCanvasWidth, iMarkHeight);
            g.FillRectangle(brush1, rec1);

            //绘制时间区
            System.Drawing.SolidBrush brush3 = new System.Drawing.SolidBrush(System.Drawing.Color.White);
            // The bottom band starts at iCanvasHeight - iTimeHeight, so a 600-high canvas with a
            // time height of 50 gets rows 550 to 599 in white. The area between the two bands is
            // not painted here.
            System.Drawing.Rectangle rec3 = new System.Drawing.Rectangle(0, iCanvasHeight - iTimeHeight, iCanvasWidth, iTimeHeight);
            g.FillRectangle(brush3, rec3);
        }
    }
    //-----------------------------------------------------
    //消融时波形检测数据结构
    //1 导管上电极总数
    //2 导管上阻抗电极数量
    //3 导管上压力电极数量
    //4 阻抗数据
    //5 压力数据
    //6 阻抗方向角
    //7 电极名称
    //8 有效电极长度
    public class ModuleStructure
    {
        public struct DrawTimeLine
        {
            public int type;//类型：0，短标识线；1，长标识线。
            public int start_x;//起点-水平坐标
            public int end_x;//终点-水平坐标
        }
        // **********************************************
        // 消融期间导管遥测波形数据结构
        public struct PICatheter
        {
            public int INumber;  //导管上电极总数
            public int IPotNumber; //导管电极数量
            public int PNumber;  //导管上压力电极数量
            /// <summary>
            /// A default PICatheter has these arrays set to null. Copying the struct copies only
            /// the array references, so both copies share the same arrays.
            /// </summary>
            public float[] ZPot; //阻抗数据
            public float[] PPot;  //压力数据
            public float[] ZDirect;//阻抗方向角
            public string[] IChanCode; //检测到的电极名称
            public float ValidLength; //当前检测到的有效电极长度
            public float[] fRealValue; //相对保护电极的赋值
        }
        public struct ToolDisplay
        {
            public bool bpot; //是否显示蓝色虚线
            public bool bphBar;  //是否显示饼状图
            public bool bImpedanceLine;//是否显示阻抗散点图
        }
        // 前端待展示的事件数据结构
        public struct EventArray
        {
            public long index;  //前端事件序号，用于 MouserInBarcode事件传参数
            public int event_id; //事件编号
            public int iday;  //事件产生相对手术开始的天数
            public string sDaytime; //事件产生的实际时间
            public string sEventName; // 主界面显示的事件内容_事件名称
        }
    }
}
