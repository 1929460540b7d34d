/*
 * Builds the impedance cloud image, a bitmap in which each channel occupies a horizontal band and
 * color encodes impedance over time. RefreshDataBufferShowImpedance thins the raw per-channel
 * arrays into dataBufferShowImpedance, one float[] per kept sample. GetImageData copies a window
 * of that list into show_BufferImpedance, right-aligned, and records the shift in
 * iLastShowBufferIndex and iCurrentShowBufferIndex. DrawCloundImage sets bytes, then
 * getRGBImpedance fills rgbValuesImpedance by interpolating between neighboring channels and
 * coloring through ClsColorBar.getcolorImpedance. It repaints everything when the size changes and
 * otherwise shifts pixels and repaints only the edge columns. ImageOverlapping lays the result
 * over the waveform bitmap, and all state is static and shared.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Imaging;
namespace Impedance
{
    public class ClsShowCloundImage
    {
        public static Bitmap bitmap;
        public static Bitmap bitmapImpedance;
        public static int pColor_len = 0;//颜色数组的长度
        /// <summary>
        /// Byte size of the locked bitmap, Stride × height; DrawCloundImage sets it before each
        /// fill, and it is compared with rgbValuesImpedance.Length to choose between a full and an
        /// incremental repaint.
        /// </summary>
        public static int bytes;
        public static int BitmapStride;
        //color[]中每四个表示一组BGRA
        public static byte[] rgbValuesImpedance;
        /// <summary>
        /// Indexed [channel, column]; GetImageData writes the newest data to the rightmost columns,
        /// and getRGBImpedance reads column m for pixel column m.
        /// </summary>
        public static float[,] show_BufferImpedance;
        public static int IMAXCHANNELCOUNT = 24;
        public static long iLastDataShowIndex = 0;
        private static int lineLength = 10;
        public const int IMAXCHANNELIMPEDANCECOUNT = 12;
        public const int IMAXCHANNELTEMPERTURECOUNT = 3;
        public static float fEachChannelHeight;
        public static float[] fCurrentRealtimeValue;
       /// <summary>
       /// One entry per kept sample, each holding one value per channel, in arrival order.
       /// </summary>
       public static List<float[]> dataBufferShowImpedance;
       /// <summary>
       /// GetImageData sets these to the window's start and end in dataBufferShowImpedance; their
       /// difference is the number of pixel columns getRGBImpedance shifts and repaints.
       /// </summary>
       public static long iLastShowBufferIndex =0;
       public static long iCurrentShowBufferIndex = 0;

        public static void getRGBImpedance(int picWidth, int picHeight, int iChanCount, int iTimeHeight)
        {
            //当有显示数据的时候才会进行云图的颜色绘制
            if (show_BufferImpedance == null)
                return;
            int pr = 0;
            int ps = 1;
            int k = 0; ;
            int s = 0;
            // h is the band height per channel: picHeight 330, iTimeHeight 0 and 12 channels give
            // h = 30, so channel pr covers rows 30·pr to 30·pr + 29.
            double h = (float)(picHeight - iTimeHeight) / (iChanCount - 1);
            // The first call paints everything. Later calls reuse this buffer while bytes keeps
            // the same size.
            if (rgbValuesImpedance == null || rgbValuesImpedance.Length == 0 || rgbValuesImpedance.Length != bytes)
            {
                //显示数据第一次初始化换成
                rgbValuesImpedance = new byte[bytes];

                for (int i = 0; i < iChanCount; i++)
                {
                    pr = i;// 第 i 路开始
                    int g = 1;
                    ps = pr + g;//第 i+g 路结束
                    // Within a band, row j moves linearly from channel pr's value toward channel
                    // pr + 1's value. The last channel has no neighbor, so X2 stays 0 and its band
                    // is flat. Example: values 1000 and 2000 with h = 30 give 1500 at j = 15.
                    for (int j = 0; j < h * g; j++)//h * g线性拟合画图的厚度决定矩形条的分隔数量
                    {
                        for (int m = 0; m < picWidth; m++)//一行所有长度的点
                        {
                            // The iChanCount bands of h rows together are taller than the bitmap,
                            // so this check stops a row once its pixel would land past the buffer
                            // end, skipping the rest of that row.
                            if ((int)(((int)(pr * h + j) * picWidth + m)) * 4 + 3 >= rgbValuesImpedance.Length)
                            {
                                break;
                            }
                            float X1 = 0;
                            if (ps > pr)
                                X1 = show_BufferImpedance[pr, m];

                            float X2 = 0;
                            if (ps < iChanCount && ps > pr)
                                X2 = show_BufferImpedance[ps, m] - show_BufferImpedance[pr, m];

                            double X = X1 + X2 / ((int)(h) * g) * j;

                            Color cl = ClsColorBar.getcolorImpedance((float)X);
                            // Pixels are written in B, G, R, A byte order, the layout of
                            // Format32bppArgb, at offset (row × picWidth + column) × 4.
                            rgbValuesImpedance[((int)(pr * h + j) * picWidth + m) * 4] = cl.B;
                            rgbValuesImpedance[((int)(pr * h + j) * picWidth + m) * 4 + 1] = cl.G;
                            rgbValuesImpedance[((int)(pr * h + j) * picWidth + m) * 4 + 2] = cl.R;
                            rgbValuesImpedance[((int)(pr * h + j) * picWidth + m) * 4 + 3] = cl.A;
                        }
                    }
                }
            }
            else
            {
                if (show_BufferImpedance == null) return;
                // Incremental repaint: iXidIndex is the last column of show_BufferImpedance, where
                // the newest data sits.
                int iXidIndex = show_BufferImpedance.GetLength(1) - 1;

                if (iCurrentShowBufferIndex >= iLastShowBufferIndex)
                {
                    //* 这里是说绘制时采集的数据变多了，数据的长度变长了
                    long moveLength = iCurrentShowBufferIndex - iLastShowBufferIndex;
                    if (moveLength <= 0) return;
                    // Shifting the flat buffer left by moveLength pixels moves every row left. The
                    // loop below then repaints columns iXidIndex − moveLength + 1 through
                    // iXidIndex, so a moveLength of 3 repaints the last 3 columns.
                    Array.Copy(rgbValuesImpedance, 4 * moveLength, rgbValuesImpedance, 0, rgbValuesImpedance.Length - 4 * moveLength);
                    pr = 0; ; ps = 1;
                    for (int k1 = (int)moveLength - 1; k1 >= 0; k1--)//迁移的点数
                    {
                        for (int i = 0; i < iChanCount; i++)
                        {
                            pr = i;//第几通道开始
                            int g = 1;
                            ps = pr + g;//第几通道结束
                            for (float j = 0; j < h * g; j++)//h*g为需要填充点的个数
                            {
                                if ((((int)(pr * h + j) * picWidth + iXidIndex - k1) * 4 + 3) >= rgbValuesImpedance.Length)
                                {
                                    break;
                                }
                                float X1 = 0;
                                if (pr < ps)
                                    X1 = show_BufferImpedance[pr, iXidIndex - k1];

                                float X2 = 0;
                                if (ps < iChanCount && ps > pr)
                                    X2 = show_BufferImpedance[ps, iXidIndex - k1] - show_BufferImpedance[pr, iXidIndex - k1];

                                double X = X1 + X2 / (h * g) * j;

                                Color cl = ClsColorBar.getcolorImpedance((float)X);
                                rgbValuesImpedance[((int)(pr * h + j) * picWidth + iXidIndex - k1) * 4] = cl.B;
                                rgbValuesImpedance[((int)(pr * h + j) * picWidth + iXidIndex - k1) * 4 + 1] = cl.G;
                                rgbValuesImpedance[((int)(pr * h + j) * picWidth + iXidIndex - k1) * 4 + 2] = cl.R;
                                rgbValuesImpedance[((int)(pr * h + j) * picWidth + iXidIndex - k1) * 4 + 3] = cl.A;
                            }
                        }
                    }
                }
                else  //*又向后移动了，相当于导联片向左边伸长了
                {

                    // When the window moved backward, the buffer shifts right by moveLength pixels
                    // instead, and the loop below repaints the leftmost moveLength columns from
                    // show_BufferImpedance columns 0 to moveLength − 1.
                    long moveLength = iLastShowBufferIndex - iCurrentShowBufferIndex;
                    if (moveLength <= 0) return;
                    Array.Copy(rgbValuesImpedance, 0, rgbValuesImpedance, 4 * moveLength, rgbValuesImpedance.Length - 4 * moveLength);//数据拷贝  原数组：rgbValues  拷贝数据：iCurrentShowBufferIndex-iLastShowBufferIndex  目标数组：rgbValues+(iCurrentShowBufferIndex-iLastShowBufferIndex)*4  要复制的长度：rgbValues-(iCurrentShowBufferIndex-iLastShowBufferIndex)*4      
                    // 将rgbValues数组中从下标为0开始的元素复制到下标为4 * moveLength的位置，共计被复制的元素数量为rgbValues.Length - 4 * moveLength。
                    //rgbValue数组在覆盖后失去后 4 * moveLength个元素。（因为 4 * moveLength个元素将被覆盖）

                    for (int k1 = 0; k1 < moveLength; k1++) //一列一列的水平赋值，每次复制一列
                    {
                        for (int i = 0; i < iChanCount; i++)
                        {
                            pr = i;
                            int g = 1;
                            ps = pr + g;
                            for (int j = 0; j < h * g; j++)
                            {
                                if ((int)(((int)(pr * h + j) * picWidth + k1)) * 4 + 3 > rgbValuesImpedance.Length)
                                {
                                    break;
                                }

                                float X1 = 0;
                                if (pr <= ps)
                                    X1 = show_BufferImpedance[pr, k1];

                                float X2 = 0;
                                if (ps < iChanCount && ps > pr)
                                    X2 = show_BufferImpedance[ps, k1] - show_BufferImpedance[pr, k1];

                                double X = X1 + X2 / (h * g) * j;

                                Color cl = ClsColorBar.getcolorImpedance((float)X);
                                rgbValuesImpedance[((int)(pr * h + j) * picWidth + k1) * 4] = cl.B;
                                rgbValuesImpedance[((int)(pr * h + j) * picWidth + k1) * 4 + 1] = cl.G;
                                rgbValuesImpedance[((int)(pr * h + j) * picWidth + k1) * 4 + 2] = cl.R;
                                rgbValuesImpedance[((int)(pr * h + j) * picWidth + k1) * 4 + 3] = cl.A;
                            }
                        }
                    }
                }
            }



        }
        //绘制云中图
        public static Bitmap DrawCloundImage(int picWidth, int picHeight, int iTimeHeight)
        {
            // The bitmap is 1.5 × iTimeHeight shorter than picHeight, and null is returned when
            // picHeight is below that amount. Example: picHeight 400 and iTimeHeight 40 give a
            // 340-pixel image.
            if (picHeight < (iTimeHeight * 3 / 2))
                return null;
            Bitmap bitmap = new Bitmap(picWidth, picHeight - (iTimeHeight * 3 / 2));
            //规定了读取的矩形区域大小，指定读取位图数据的图像位置，访问模式（可读可写），读取该位图像素数据的像素格式
            BitmapData bmp_data = bitmap.LockBits(new Rectangle(0, 0, bitmap.Width, bitmap.Height), ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb);

            //云图的位图宽度一般都为显示的宽度（波形窗位图宽度），高度和显示的数据无关
            IntPtr ptr = bmp_data.Scan0;
            BitmapStride = Math.Abs(bmp_data.Stride);
            // bytes is set before getRGBImpedance runs, so a resized bitmap fails its length check
            // and triggers a full repaint.
            bytes = BitmapStride * bitmap.Height;//全局变量来记录大小
            /*填充数据*/

            getRGBImpedance(picWidth, picHeight, ModulePublic.Impedance_channel_number, 0);

            // Copies the whole buffer into the locked pixels; at 32 bits per pixel the stride is
            // picWidth × 4, matching the offsets getRGBImpedance uses.
            System.Runtime.InteropServices.Marshal.Copy(rgbValuesImpedance, 0, ptr, bytes);
            bitmap.UnlockBits(bmp_data);
            return bitmap;
        }

        /// <summary>
        /// 阻抗云图和波形进行叠加
        /// </summary>
        /// <param name="background">布局的信号图</param>
        /// <param name="fontground">当前的云图</param>
        /// <returns></returns>
        public static Bitmap ImageOverlapping(Bitmap background, Bitmap fontground)
        {
            // The foreground is drawn onto background itself, so the returned bitmap is the same
            // object that was passed in, now altered.
            if (background.Size != fontground.Size)
                throw new ArgumentException("background size != fontground size");
            //* 创建一个可绘图的界面
            using (Graphics g = Graphics.FromImage(background))
            {
                g.DrawImage(fontground, new Point(0, 0));  //波形和云图在（0，0）合并打印       
            }
            return background;
        }
       

        /// <param name="iCanvasWidth">波形窗的位图宽度()</param>
        /// <param name="iDataStartIndex">-1则表示波形图预读满，0则数据是从当前读取的位置开始绘制数据的 </param>
        /// <param name="iDataLength">实际的数据长度</param>
        /// <param name="r_index">当前索引的数据在波形窗中能够画的点（x轴的坐标点）</param>
        /// <returns> 根据实际情况，索引对应的像素点，绘制在位图的x轴坐标</returns>
        private static float GetShowXIndex(int iCanvasWidth, long iDataStartIndex, long iDataLength, long r_index)
        {
            //* 这里是获取波形窗中索引的坐标点xIndex，和当前位图宽度相关
            float xIndex = 0;
            //可能会是负数
            if (iDataStartIndex >= 0)
            {
                // 0是实时绘图完成，实际数据长度目前小于窗口长度
                float ixIndexLength = iDataLength - iDataStartIndex;
                // Capping the span at iCanvasWidth means that once data fills the window, x is
                // simply the offset from iDataStartIndex.
                if (ixIndexLength > iCanvasWidth)//数据的长度已经填满了整个显示波形窗
                    ixIndexLength = iCanvasWidth;

                xIndex = ((r_index - iDataStartIndex) / (float)(ixIndexLength)) * iCanvasWidth;
                //比如： 
                //iCanvasWidth    =5000
                //iDataStartIndex  =0
                //iDataLength  = 1000 
                //r_index = 500
                //那么xIndex = (500 - 0)/（1000 - 0) * 5000  = 2500点在在波形中间
            }
            else
            {
                //-1则表示预备联片数据
                xIndex = iCanvasWidth - iDataLength + r_index; //要绘制的数据长度 小于 总的数组长度
                //靠近左边开始绘制波形（因为最初始没有完全填满iCanvasWidth的总数据长度）
            }
            // In the −1 case the data is right-aligned: width 5000 and length 1000 map index 0 to
            // 4000 and index 999 to 4999.
            return xIndex;
        }

        /// <summary>
        /// 将数据按指定数据显示长度进行抽取
        /// </summary>
        /// <param name="r_startIndex">显示的起点位置</param>
        public static void GetImageData(int r_startIndex, int disp_with, long fdisplayDatalength)
        {
            // Requires show_BufferImpedance to be allocated with at least Impedance_channel_number
            // rows and dataBufferShowImpedance to be non-null, since both are dereferenced below.
            if (ModulePublic.Impedance_channel_number == 0
                || ModulePublic.P_data == null)
                return;
            double ftimepix = fdisplayDatalength / (double)disp_with; //当前绘制一个单位的云图所含点数，可能不是整数

            // ftimepix converts the raw start position into an index of the thinned list: 10000
            // points over 1000 pixels gives 10, so r_startIndex 250 becomes 25.
            int startIndex = (int)((float)r_startIndex / ftimepix);  //对上面标注随机起点分配位置
            int iCurrentTotal = dataBufferShowImpedance.Count - 1;//减1改成从边沿按少一个像素向中间填去
            int iLength = show_BufferImpedance.GetLength(1);//默认绘制相应长度数据

            // The window length is what remains after startIndex, minus one, capped at the buffer
            // width. Example: 301 kept samples, startIndex 25 and width 500 give 275.
            int iEndIndex = iCurrentTotal - startIndex; //是否要绘制完全部数据
            if (iEndIndex <= 0)
                return;
            if (iEndIndex > iLength)
            {
                iEndIndex = iLength;
            }
            iLastShowBufferIndex = startIndex;
            iCurrentShowBufferIndex = startIndex + iEndIndex;

            float[,] lastshow_buffer = new float[ModulePublic.Impedance_channel_number, iEndIndex];
            for (int j = 0; j < ModulePublic.Impedance_channel_number; j++)
            {
                for (long i = 0; i < iEndIndex; i++)
                {
                    if (dataBufferShowImpedance != null)
                    {
                        lastshow_buffer[j, i] = dataBufferShowImpedance[(int)(i + startIndex)][j];
                    }
                }
            }
            for (int j = 0; j < ModulePublic.Impedance_channel_number; j++)
            {
                // Array.Copy treats both 2-D arrays as flat row-major data, so row j of the window
                // lands in row j of show_BufferImpedance at columns iLength − iEndIndex to iLength
                // − 1. In the example above that is columns 225 to 499, and the columns to the
                // left keep their earlier values.
                Array.Copy(lastshow_buffer, j * iEndIndex, show_BufferImpedance, j * iLength + (iLength - iEndIndex), iEndIndex);
            }
        }

        /// <summary>
        /// 按显示宽度抽取各通道数据
        /// </summary>
        /// <param name="dataBuffer">通道数据的实际值</param>
        /// <param name="disp_width">波形的绘制宽度</param>
        /// <param name="fdisplayDatalength">要显示的数据总长度</param>
        /// <param name="refreshBuffer">是否清空以前的显示数据</param>
        public static void RefreshDataBufferShowImpedance(int chann_high, float[][] dataBuffer, int disp_width, long fdisplayDatalength, bool refreshBuffer = true)
        {
            // Reads channels 0 to Impedance_channel_number − 1 of dataBuffer and iterates over the
            // length of channel 0, so each of those arrays must be at least that long.
            if (ModulePublic.Impedance_channel_number == 0 ||
                dataBuffer == null)
                return;
            double ftimepix = fdisplayDatalength / (double)disp_width;//距离转换，线性拉伸系数,当前所有通道要绘制的总共长度/波形窗体的宽度

            if (dataBufferShowImpedance == null)
            {
                //数据缓存还没有初始化
                dataBufferShowImpedance = new List<float[]>();
            }
            else
            {
                //初始化了数据
                if (refreshBuffer)
                {
                    dataBufferShowImpedance.Clear();
                }
            }

            int iChannelCount = ModulePublic.Impedance_channel_number;
            //每个引联高度 
            double iImpedanceBarHeight = chann_high;
            long m_index = 0;
            int iPrev = 0;
            int k = 0;
            for (int i = 0; i < dataBuffer[0].Length; i++)
            {
               
                {
                    // A sample is kept when the integer part of m_index mod ftimepix is 0.
                    // Example: ftimepix 2.5 keeps indices 0, 3, 5, 8 and 10, about one per 2.5.
                    // With ftimepix at or below 1, every sample is kept.
                    if ((int)(m_index % ftimepix) == 0)//进行信号时间轴的拉伸
                    {
                        float[] fChannelSum = new float[iChannelCount];
                        for (int n = 0; n < iChannelCount; n++)//各通道电阻数据
                        {
                            iPrev = k;
                            k = iPrev + 1;

                            fChannelSum[n] = (dataBuffer[n][i]);
                            if (k > 0 && k < iChannelCount && k > iPrev)//对恢复时电阻无数据的进行插点修复
                            {
                                float fStep = (float)((fChannelSum[k] - fChannelSum[iPrev]) / iImpedanceBarHeight);//求出插值坡度（线性填点）
                                for (int m = 1; m < k - iPrev; m++)
                                {
                                    fChannelSum[iPrev + m] = fChannelSum[iPrev] + fStep * m;
                                }

                            }
                        }
                        // Each kept sample becomes one array holding every channel's value at
                        // index i.
                        dataBufferShowImpedance.Add(fChannelSum);

                    }
                }
                m_index++;
                

            }
        }

    }
}
