/*
 * Runs a four-step pH electrode calibration against a USB recorder opened through ModulFtd2XX.
 * Each step clears the buffers and arms a 200 ms timer that parses incoming records into readings
 * until the step's time has passed. EndStep averages the newest readings of the two
 * buffer-solution steps into drawCanvas, then waits for Next. After the last step, CalculateResult
 * fits a line per channel, sets CalibrationSuccess and closes the link.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors;

namespace Impedance
{
    /// <summary>
    /// pH 电极校准：经USB连接记录仪，依次把电极放入蒸馏水、pH 7.01、蒸馏水、pH 4.01，
    /// 每步按计时读取电极电压，由两种标准液的读数算出每个pH通道的斜率和偏移。
    /// 清洗步骤计时 coll_time1 秒，标准液步骤计时 coll_time2 秒，取最后 coll_time1 秒读数的平均值。
    /// </summary>
    public partial class calibrationForm : XtraForm
    {
        //步骤：提示、图片、标准液pH（0为蒸馏水清洗）
        private static readonly string[] StepText = { "请将电极放入蒸馏水中清洗", "请将电极放入pH 7.01标准液中", "请将电极放入蒸馏水中清洗", "请将电极放入pH 4.01标准液中" };
        /// <summary>
        /// A zero marks a rinse step: it gets the shorter coll_time1 timer and no readings are kept
        /// from it.
        /// </summary>
        private static readonly float[] StepPH = { 0f, 7.01f, 0f, 4.01f };

        private Model.CalibrationControl calControl;
        private Model.DrawCanvasStruct drawCanvas;
        private int iStep = 0;
        //每条记录：温度、各pH通道电压
        private List<float[]> readings = new List<float[]>();
        /// <summary>
        /// Bytes received but not yet part of a complete record; the unfinished tail of one tick's
        /// data waits here for the next tick.
        /// </summary>
        private List<byte> rxBytes = new List<byte>();
        private int phChannels = 0;
        private float[] fSlope = new float[0];
        private float[] fOffset = new float[0];
        private string szDeviceName = ClsPublic.GetSettingString("Device_description");

        internal PictureBox picStep;
        internal PictureBox picSolution;
        internal Label lblStep;
        internal Label lblTime;
        internal Label lblReading;
        internal Label lblResult;
        internal ProgressBarControl proStep;
        internal SimpleButton btnStart;
        internal SimpleButton btnNext;
        internal SimpleButton btnClose;
        internal Timer tmCalibration;

        public calibrationForm()
        {
            InitializeComponent();
            ShowStep();
        }

        private void ShowStep()
        {
            // Rinse steps share one picture; steps 1 and 3 each get their own step and solution
            // pictures, and picSolution is empty while rinsing.
            picStep.Image = StepPH[iStep] == 0f ? Properties.Resources.放入蒸馏水 : (iStep == 1 ? Properties.Resources.放入碱性溶液 : Properties.Resources.放入酸性溶液);
            picSolution.Image = iStep == 1 ? Properties.Resources.pH7_01 : (iStep == 3 ? Properties.Resources.pH4_01 : null);
            lblStep.Text = "第" + (iStep + 1).ToString() + "步：" + StepText[iStep];
        }

        private void btnStart_Click(object sender, EventArgs e)
        {
            //每次校准重新连接记录仪
            CloseLink();
            // Any previous handle is closed first, so every calibration opens a fresh link to the
            // device named in the Device_description setting.
            ModulFtd2XX.bLinkDevice = ModulFtd2XX.Linkdevice_FT245(szDeviceName);
            if (!ModulFtd2XX.bLinkDevice)
            {
                CommonHelper.ShowMessage("未连接记录仪，请连接记录仪后再校准！", "信息提示");
                return;
            }
            ModulePublic.CalibrationSuccess = false;
            drawCanvas = new Model.DrawCanvasStruct();
            lblResult.Text = "";
            iStep = 0;
            ShowStep();
            StartStep();
        }

        private void btnNext_Click(object sender, EventArgs e)
        {
            StartStep();
        }

        /// <summary>
        /// 电极已放入本步的溶液：清掉之前收到的数据，开始计时
        /// </summary>
        private void StartStep()
        {
            // Purging both device buffers and clearing readings and rxBytes drops anything
            // received before the electrode was placed in this step's liquid.
            ModulFtd2XX.FT_Purge(ModulFtd2XX.FT_Handle, (int)(ModuleEnums.FT_PURGE_.FT_PURGE_RX | ModuleEnums.FT_PURGE_.FT_PURGE_TX));
            readings.Clear();
            rxBytes.Clear();
            calControl.dStartTime = DateTime.Now;
            calControl.dCurrentTime = calControl.dStartTime;
            calControl.ivalue = 0;
            // Duration in seconds: coll_time1 for rinse steps and coll_time2 for buffer solutions.
            // It is also the progress bar maximum.
            calControl.lLastime = StepPH[iStep] == 0f ? ModulePublic.coll_time1 : ModulePublic.coll_time2;
            calControl.IsWork = true;
            proStep.Properties.Maximum = (int)calControl.lLastime;
            proStep.Position = 0;
            btnStart.Enabled = false;
            btnNext.Enabled = false;
            tmCalibration.Enabled = true;
        }

        private void tmCalibration_Tick(object sender, EventArgs e)
        {
            if (!calControl.IsWork)
                return;
            byte[] buffer = new byte[0];
            int iReturned = 0;
            // Data is parsed first. The link flag is checked afterwards, and if it has become
            // false the step is aborted without calling EndStep.
            if (ModulFtd2XX.fReceiveUSBBuffer(ref buffer, ref iReturned))
            {
                ReadRecords(buffer, iReturned);
            }
            if (!ModulFtd2XX.bLinkDevice)
            {
                StopCalibration();
                CommonHelper.ShowMessage("记录仪连接已断开，校准中止！", "信息提示");
                return;
            }
            calControl.dCurrentTime = DateTime.Now;
            calControl.ivalue = (int)(calControl.dCurrentTime - calControl.dStartTime).TotalSeconds;
            proStep.Position = (int)Math.Min(calControl.ivalue, calControl.lLastime);
            lblTime.Text = "剩余时间：" + Math.Max(0, calControl.lLastime - calControl.ivalue).ToString() + "秒";
            if (calControl.ivalue >= calControl.lLastime)
            {
                EndStep();
            }
        }

        /// <summary>
        /// 按下载数据的记录格式拆分收到的数据：7 pH通道数，8 阻抗通道数，9-10 温度(0.1℃)，14起每个pH通道电压2字节、pH值2字节
        /// </summary>
        private void ReadRecords(byte[] buffer, int iLength)
        {
            for (int i = 0; i < iLength; i++)
                rxBytes.Add(buffer[i]);
            // More than 9 bytes are needed before bytes 7 and 8, which give the channel counts,
            // can be read. No start marker is checked, so a record is taken to begin at index 0 of
            // rxBytes.
            while (rxBytes.Count > 9)
            {
                int nPh = rxBytes[7];
                // Record length from the header: with 2 pH channels and 0 impedance channels it is
                // 15 + 8 + 0 = 23 bytes, and a shorter buffer waits for more data.
                int ilen = 15 + 4 * nPh + 2 * rxBytes[8] * ModulePublic.Impedance_fz;
                if (rxBytes.Count < ilen)
                    break;
                float[] item = new float[nPh + 1];
                // Temperature is big-endian in tenths of a degree: bytes 0x01 and 0x0E give 270,
                // so 27.0 ℃.
                item[0] = (rxBytes[9] * 256 + rxBytes[10]) / 10f;
                for (int c = 0; c < nPh; c++)
                {
                    // Each pH channel takes 4 bytes from offset 14, and only the first two (the
                    // big-endian voltage) are read, so channel 2 uses bytes 18 and 19.
                    item[c + 1] = rxBytes[14 + 4 * c] * 256 + rxBytes[15 + 4 * c];
                }
                phChannels = nPh;
                readings.Add(item);
                rxBytes.RemoveRange(0, ilen);
            }
            if (readings.Count > 0)
            {
                float[] last = readings[readings.Count - 1];
                string s = "温度：" + last[0].ToString("0.0") + "℃";
                for (int c = 1; c < last.Length; c++)
                    s += "    通道" + c.ToString() + "：" + last[c].ToString("0") + "mV";
                lblReading.Text = s;
            }
        }

        private void EndStep()
        {
            // The timer stops first, so no tick can add readings or call EndStep again while the
            // average is taken.
            StopCalibration();
            if (StepPH[iStep] != 0f)
            {
                // n counts records, not seconds: the last coll_time1 records are averaged, or all
                // of them if fewer arrived. With none, the step is left without advancing and
                // Start must be pressed again.
                int n = Math.Min(ModulePublic.coll_time1, readings.Count);
                if (n == 0)
                {
                    CommonHelper.ShowMessage("未收到电极数据，请检查记录仪后重新校准！", "信息提示");
                    return;
                }
                float[] mean = new float[readings[0].Length];
                // Each value is divided by n as it is added, so readings 100 and 104 with n = 2
                // give 50 + 52 = 102. Index 0 averages the temperature the same way.
                for (int i = readings.Count - n; i < readings.Count; i++)
                    for (int c = 0; c < mean.Length; c++)
                        mean[c] += readings[i][c] / n;
                if (iStep == 1)
                {
                    drawCanvas.fCalSolutionValue1 = StepPH[iStep];
                    drawCanvas.fTemperatureValue1 = mean[0];
                    drawCanvas.fOutputVoltageValue1 = mean[1];
                    drawCanvas.fOutputVoltageValue12 = mean.Length > 2 ? mean[2] : 0f;
                }
                else
                {
                    drawCanvas.fCalSolutionValue2 = StepPH[iStep];
                    drawCanvas.fTemperatureValue2 = mean[0];
                    drawCanvas.fOutputVoltageValue2 = mean[1];
                    drawCanvas.fOutputVoltageValue22 = mean.Length > 2 ? mean[2] : 0f;
                }
            }
            // After the last step the result is computed instead of advancing. Otherwise the user
            // must press Next, which gives time to move the electrode first.
            if (iStep == StepText.Length - 1)
            {
                CalculateResult();
                return;
            }
            iStep++;
            ShowStep();
            btnNext.Enabled = true;
        }

        /// <summary>
        /// 电压 = 偏移 + 斜率 × pH，由两种标准液的读数求出
        /// </summary>
        private void CalculateResult()
        {
            float[] v1 = { drawCanvas.fOutputVoltageValue1, drawCanvas.fOutputVoltageValue12 };
            float[] v2 = { drawCanvas.fOutputVoltageValue2, drawCanvas.fOutputVoltageValue22 };
            fSlope = new float[phChannels];
            fOffset = new float[phChannels];
            string s = "校准结果（" + drawCanvas.fTemperatureValue1.ToString("0.0") + "℃ / " + drawCanvas.fTemperatureValue2.ToString("0.0") + "℃）";
            for (int c = 0; c < phChannels; c++)
            {
                // Two-point line through (pH, mV): with 0 mV at 7.01 and 177 mV at 4.01, the slope
                // is -177 / 3 = -59 mV/pH and the offset is 0 + 59 × 7.01 = 413.59 mV.
                fSlope[c] = (v1[c] - v2[c]) / (drawCanvas.fCalSolutionValue1 - drawCanvas.fCalSolutionValue2);
                fOffset[c] = v1[c] - fSlope[c] * drawCanvas.fCalSolutionValue1;
                s += "\r\n通道" + (c + 1).ToString() + "：斜率 " + fSlope[c].ToString("0.00") + " mV/pH，偏移 " + fOffset[c].ToString("0.0") + " mV";
            }
            lblResult.Text = s;
            // Set only here, after every channel has a slope and offset.
            ModulePublic.CalibrationSuccess = true;
            CloseLink();
            btnStart.Enabled = true;
            iStep = 0;
            CommonHelper.ShowMessage("校准完成！", "信息提示");
        }

        private void StopCalibration()
        {
            tmCalibration.Enabled = false;
            calControl.IsWork = false;
            btnStart.Enabled = true;
        }

        private void CloseLink()
        {
            if (ModulFtd2XX.bLinkDevice)
            {
                ModulFtd2XX.FT_Close(ModulFtd2XX.FT_Handle);
                ModulFtd2XX.bLinkDevice = false;
            }
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void calibrationForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Closing mid-step stops the timer and closes the device link.
            StopCalibration();
            CloseLink();
        }

        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            picStep = new PictureBox();
            picSolution = new PictureBox();
            lblStep = new Label();
            lblTime = new Label();
            lblReading = new Label();
            lblResult = new Label();
            proStep = new ProgressBarControl();
            btnStart = new SimpleButton();
            btnNext = new SimpleButton();
            btnClose = new SimpleButton();
            tmCalibration = new Timer(components);
            SuspendLayout();
            // 
            // picStep
            // 
            picStep.BorderStyle = BorderStyle.FixedSingle;
            picStep.Location = new Point(20, 20);
            picStep.Name = "picStep";
            picStep.Size = new Size(300, 200);
            picStep.SizeMode = PictureBoxSizeMode.Zoom;
            // 
            // picSolution
            // 
            picSolution.BorderStyle = BorderStyle.FixedSingle;
            picSolution.Location = new Point(340, 20);
            picSolution.Name = "picSolution";
            picSolution.Size = new Size(300, 200);
            picSolution.SizeMode = PictureBoxSizeMode.Zoom;
            // 
            // lblStep
            // 
            lblStep.Location = new Point(20, 235);
            lblStep.Name = "lblStep";
            lblStep.Size = new Size(620, 22);
            lblStep.Font = new Font(Font.FontFamily, 11f, FontStyle.Bold);
            // 
            // proStep
            // 
            proStep.Location = new Point(20, 262);
            proStep.Name = "proStep";
            proStep.Size = new Size(480, 20);
            // 
            // lblTime
            // 
            lblTime.Location = new Point(510, 264);
            lblTime.Name = "lblTime";
            lblTime.Size = new Size(130, 20);
            // 
            // lblReading
            // 
            lblReading.Location = new Point(20, 292);
            lblReading.Name = "lblReading";
            lblReading.Size = new Size(620, 20);
            // 
            // lblResult
            // 
            lblResult.Location = new Point(20, 318);
            lblResult.Name = "lblResult";
            lblResult.Size = new Size(620, 60);
            // 
            // btnStart
            // 
            btnStart.Location = new Point(320, 390);
            btnStart.Name = "btnStart";
            btnStart.Size = new Size(100, 28);
            btnStart.Text = "开始校准";
            btnStart.Click += new EventHandler(btnStart_Click);
            // 
            // btnNext
            // 
            btnNext.Enabled = false;
            btnNext.Location = new Point(430, 390);
            btnNext.Name = "btnNext";
            btnNext.Size = new Size(100, 28);
            btnNext.Text = "下一步";
            btnNext.Click += new EventHandler(btnNext_Click);
            // 
            // btnClose
            // 
            btnClose.Location = new Point(540, 390);
            btnClose.Name = "btnClose";
            btnClose.Size = new Size(100, 28);
            btnClose.Text = "关闭";
            btnClose.Click += new EventHandler(btnClose_Click);
            // 
            // tmCalibration
            // 
            tmCalibration.Interval = 200;
            tmCalibration.Tick += new EventHandler(tmCalibration_Tick);
            // 
            // calibrationForm
            // 
            ClientSize = new Size(660, 435);
            Controls.Add(picStep);
            Controls.Add(picSolution);
            Controls.Add(lblStep);
            Controls.Add(proStep);
            Controls.Add(lblTime);
            Controls.Add(lblReading);
            Controls.Add(lblResult);
            Controls.Add(btnStart);
            Controls.Add(btnNext);
            Controls.Add(btnClose);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "calibrationForm";
            StartPosition = FormStartPosition.CenterParent;
            Text = "校准";
            FormClosing += new FormClosingEventHandler(calibrationForm_FormClosing);
            ResumeLayout(false);
        }

        private System.ComponentModel.IContainer components = null;
    }
}
