/*
 * Runs a hardware diagnosis on recording data already held in ModulePublic, and exports the raw
 * signals to Excel. Load creates the ClsData instance. The diagnose button may first ask the user
 * for a time span, when startTime is set. It then calls HardwareParameterAnalyse and, on success,
 * writes a timing summary and per-channel maximum, minimum and average lines into rich text boxes.
 * The signal-export button copies the impedance and pH series into a new workbook, saves it beside
 * the executable and reopens it in a visible Excel window. All measurement data and counts come
 * from ModulePublic's static fields, so they must be filled before either button is used.
 */
using ImpedanceBusiness;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Excel = Microsoft.Office.Interop.Excel;
using DevExpress.XtraEditors;

namespace Impedance
{
    /// <summary>
    /// Designer-built dialog. Its layout comes from InitializeComponent and its behaviour from the
    /// handlers wired there: Load, the diagnose button, signal export, report export and close.
    /// </summary>
    [DesignerGenerated()]
    public class hardwareDiagnoseForm : XtraForm
    {
        // Form 重写 Dispose，以清理组件列表。
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            // The finally block lets base.Dispose release the form's own handles and child
            // controls even if disposing the component container throws.
            try
            {
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        // Windows 窗体设计器所必需的
        private System.ComponentModel.Container components = null;

        // 注意: 以下过程是 Windows 窗体设计器所必需的
        // 可以使用 Windows 窗体设计器修改它。
        // 不要使用代码编辑器修改它。
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            var resources = new ComponentResourceManager(typeof(hardwareDiagnoseForm));
            Panel3 = new Panel();
            Panel4 = new Panel();
            TabControl1 = new TabControl();
            TabPage1 = new TabPage();
            panel6 = new Panel();
            GroupBox2 = new GroupBox();
            RichTextBox4 = new RichTextBox();
            GroupBox3 = new GroupBox();
            RichTextBox1 = new RichTextBox();
            TextBox2 = new TextBox();
            Label2 = new Label();
            TextBox1 = new TextBox();
            Label1 = new Label();
            GroupBox4 = new GroupBox();
            RichTextBox2 = new RichTextBox();
            Panel2 = new Panel();
            lblTime = new Label();
            btnClose = new SimpleButton();
            SignalOutput = new SimpleButton();
            ReportOutput = new SimpleButton();
            Button2 = new SimpleButton();
            Panel1 = new Panel();
            panel5 = new Panel();
            RichTextBox3 = new RichTextBox();
            Panel3.SuspendLayout();
            TabControl1.SuspendLayout();
            TabPage1.SuspendLayout();
            panel6.SuspendLayout();
            GroupBox2.SuspendLayout();
            GroupBox3.SuspendLayout();
            GroupBox4.SuspendLayout();
            Panel2.SuspendLayout();
            Panel1.SuspendLayout();
            panel5.SuspendLayout();
            SuspendLayout();
            // 
            // Panel3
            // 
            Panel3.Controls.Add(Panel4);
            Panel3.Controls.Add(TabControl1);
            Panel3.Dock = DockStyle.Fill;
            Panel3.Location = new Point(0, 0);
            Panel3.Name = "Panel3";
            Panel3.Size = new Size(898, 606);
            Panel3.TabIndex = 45;
            // 
            // Panel4
            // 
            Panel4.Dock = DockStyle.Fill;
            Panel4.Location = new Point(0, 0);
            Panel4.Name = "Panel4";
            Panel4.Size = new Size(898, 134);
            Panel4.TabIndex = 12;
            // 
            // TabControl1
            // 
            TabControl1.Controls.Add(TabPage1);
            TabControl1.Dock = DockStyle.Bottom;
            TabControl1.Font = new Font("宋体", 12F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(134)));
            TabControl1.Location = new Point(0, 134);
            TabControl1.Multiline = true;
            TabControl1.Name = "TabControl1";
            TabControl1.SelectedIndex = 0;
            TabControl1.Size = new Size(898, 472);
            TabControl1.TabIndex = 41;
            // 
            // TabPage1
            // 
            TabPage1.Controls.Add(panel6);
            TabPage1.Controls.Add(TextBox2);
            TabPage1.Controls.Add(Label2);
            TabPage1.Controls.Add(TextBox1);
            TabPage1.Controls.Add(Label1);
            TabPage1.Controls.Add(GroupBox4);
            TabPage1.Location = new Point(4, 26);
            TabPage1.Name = "TabPage1";
            TabPage1.Padding = new Padding(3);
            TabPage1.Size = new Size(890, 442);
            TabPage1.TabIndex = 0;
            TabPage1.Text = "检测结果";
            TabPage1.UseVisualStyleBackColor = true;
            // 
            // panel6
            // 
            panel6.Controls.Add(GroupBox2);
            panel6.Controls.Add(GroupBox3);
            panel6.Location = new Point(0, 3);
            panel6.Name = "panel6";
            panel6.Size = new Size(884, 365);
            panel6.TabIndex = 17;
            // 
            // GroupBox2
            // 
            GroupBox2.Controls.Add(RichTextBox4);
            GroupBox2.Dock = DockStyle.Fill;
            GroupBox2.Font = new Font("宋体", 12F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(134)));
            GroupBox2.Location = new Point(317, 0);
            GroupBox2.Name = "GroupBox2";
            GroupBox2.Size = new Size(567, 365);
            GroupBox2.TabIndex = 14;
            GroupBox2.TabStop = false;
            // 
            // RichTextBox4
            // 
            RichTextBox4.BackColor = SystemColors.Control;
            RichTextBox4.BorderStyle = BorderStyle.None;
            RichTextBox4.Dock = DockStyle.Fill;
            RichTextBox4.Font = new Font("宋体", 11F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(134)));
            RichTextBox4.Location = new Point(3, 22);
            RichTextBox4.Name = "RichTextBox4";
            RichTextBox4.ReadOnly = true;
            RichTextBox4.Size = new Size(561, 340);
            RichTextBox4.TabIndex = 2;
            RichTextBox4.Text = "";
            // 
            // GroupBox3
            // 
            GroupBox3.Controls.Add(RichTextBox1);
            GroupBox3.Dock = DockStyle.Left;
            GroupBox3.Font = new Font("宋体", 12F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(134)));
            GroupBox3.Location = new Point(0, 0);
            GroupBox3.Name = "GroupBox3";
            GroupBox3.Size = new Size(317, 365);
            GroupBox3.TabIndex = 13;
            GroupBox3.TabStop = false;
            GroupBox3.Visible = false;
            // 
            // RichTextBox1
            // 
            RichTextBox1.BorderStyle = BorderStyle.None;
            RichTextBox1.Dock = DockStyle.Fill;
            RichTextBox1.Font = new Font("宋体", 11F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(134)));
            RichTextBox1.Location = new Point(3, 22);
            RichTextBox1.Name = "RichTextBox1";
            RichTextBox1.ReadOnly = true;
            RichTextBox1.Size = new Size(311, 340);
            RichTextBox1.TabIndex = 0;
            RichTextBox1.Text = "";
            // 
            // TextBox2
            // 
            TextBox2.Location = new Point(1196, 36);
            TextBox2.Name = "TextBox2";
            TextBox2.Size = new Size(117, 26);
            TextBox2.TabIndex = 16;
            TextBox2.Visible = false;
            // 
            // Label2
            // 
            Label2.AutoSize = true;
            Label2.Location = new Point(1044, 39);
            Label2.Name = "Label2";
            Label2.Size = new Size(136, 16);
            Label2.TabIndex = 15;
            Label2.Text = "标准阻抗值(Ω)：";
            Label2.Visible = false;
            // 
            // TextBox1
            // 
            TextBox1.Location = new Point(1144, 6);
            TextBox1.Name = "TextBox1";
            TextBox1.Size = new Size(117, 26);
            TextBox1.TabIndex = 14;
            TextBox1.Visible = false;
            // 
            // Label1
            // 
            Label1.AutoSize = true;
            Label1.Location = new Point(1048, 9);
            Label1.Name = "Label1";
            Label1.Size = new Size(88, 16);
            Label1.TabIndex = 13;
            Label1.Text = "标准pH值：";
            Label1.Visible = false;
            // 
            // GroupBox4
            // 
            GroupBox4.Controls.Add(RichTextBox2);
            GroupBox4.Font = new Font("宋体", 12F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(134)));
            GroupBox4.Location = new Point(1057, 68);
            GroupBox4.Name = "GroupBox4";
            GroupBox4.Size = new Size(302, 293);
            GroupBox4.TabIndex = 11;
            GroupBox4.TabStop = false;
            GroupBox4.Text = "稳定度结论";
            GroupBox4.Visible = false;
            // 
            // RichTextBox2
            // 
            RichTextBox2.BorderStyle = BorderStyle.None;
            RichTextBox2.Font = new Font("宋体", 11F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(134)));
            RichTextBox2.Location = new Point(7, 29);
            RichTextBox2.Name = "RichTextBox2";
            RichTextBox2.ReadOnly = true;
            RichTextBox2.Size = new Size(289, 257);
            RichTextBox2.TabIndex = 1;
            RichTextBox2.Text = "";
            // 
            // Panel2
            // 
            Panel2.Controls.Add(lblTime);
            Panel2.Controls.Add(btnClose);
            Panel2.Controls.Add(SignalOutput);
            Panel2.Controls.Add(ReportOutput);
            Panel2.Controls.Add(Button2);
            Panel2.Dock = DockStyle.Bottom;
            Panel2.Location = new Point(0, 534);
            Panel2.Name = "Panel2";
            Panel2.Size = new Size(898, 72);
            Panel2.TabIndex = 46;
            // 
            // lblTime
            // 
            lblTime.AutoSize = true;
            lblTime.ForeColor = SystemColors.Highlight;
            lblTime.Location = new Point(12, 27);
            lblTime.Name = "lblTime";
            lblTime.Size = new Size(79, 14);
            lblTime.TabIndex = 45;
            lblTime.Text = "选择时间段：";
            lblTime.Visible = false;
            // 
            // btnClose
            // 
            btnClose.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Right);
            btnClose.Appearance.Font = new Font("宋体", 14F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(134)));
            btnClose.Appearance.Options.UseFont = true;
            btnClose.Location = new Point(748, 15);
            btnClose.Name = "btnClose";
            btnClose.ShowFocusRectangle = DevExpress.Utils.DefaultBoolean.True;
            btnClose.Size = new Size(126, 35);
            btnClose.TabIndex = 44;
            btnClose.Text = "关闭";
            btnClose.Click += btnClose_Click;
            // 
            // SignalOutput
            // 
            SignalOutput.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Right);
            SignalOutput.Appearance.Font = new Font("宋体", 14F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(134)));
            SignalOutput.Appearance.Options.UseFont = true;
            SignalOutput.Location = new Point(480, 15);
            SignalOutput.Name = "SignalOutput";
            SignalOutput.ShowFocusRectangle = DevExpress.Utils.DefaultBoolean.True;
            SignalOutput.Size = new Size(126, 35);
            SignalOutput.TabIndex = 43;
            SignalOutput.Text = "信号导出";
            SignalOutput.Visible = false;
            SignalOutput.Click += SignalOutput_Click;
            // 
            // ReportOutput
            // 
            ReportOutput.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Right);
            ReportOutput.Appearance.Font = new Font("宋体", 14F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(134)));
            ReportOutput.Appearance.Options.UseFont = true;
            ReportOutput.Enabled = false;
            ReportOutput.Location = new Point(346, 15);
            ReportOutput.Name = "ReportOutput";
            ReportOutput.ShowFocusRectangle = DevExpress.Utils.DefaultBoolean.True;
            ReportOutput.Size = new Size(126, 35);
            ReportOutput.TabIndex = 42;
            ReportOutput.Text = "报告导出";
            ReportOutput.Visible = false;
            ReportOutput.Click += ReportOutput_Click;
            // 
            // Button2
            // 
            Button2.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Right);
            Button2.Appearance.Font = new Font("宋体", 14F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(134)));
            Button2.Appearance.Options.UseFont = true;
            Button2.Location = new Point(614, 15);
            Button2.Name = "Button2";
            Button2.ShowFocusRectangle = DevExpress.Utils.DefaultBoolean.True;
            Button2.Size = new Size(126, 35);
            Button2.TabIndex = 41;
            Button2.Text = "开始诊断";
            Button2.Click += Button2_Click;
            // 
            // Panel1
            // 
            Panel1.Controls.Add(panel5);
            Panel1.Dock = DockStyle.Top;
            Panel1.Location = new Point(0, 0);
            Panel1.Name = "Panel1";
            Panel1.Size = new Size(898, 134);
            Panel1.TabIndex = 47;
            // 
            // panel5
            // 
            panel5.BackgroundImage = (Image)resources.GetObject("panel5.BackgroundImage");
            panel5.Controls.Add(RichTextBox3);
            panel5.Dock = DockStyle.Top;
            panel5.Location = new Point(0, 0);
            panel5.Name = "panel5";
            panel5.Size = new Size(898, 133);
            panel5.TabIndex = 48;
            // 
            // RichTextBox3
            // 
            RichTextBox3.BackColor = SystemColors.Window;
            RichTextBox3.BorderStyle = BorderStyle.None;
            RichTextBox3.Font = new Font("微软雅黑", 12F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(134)));
            RichTextBox3.ForeColor = Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(64)))), ((int)(((byte)(64)))));
            RichTextBox3.Location = new Point(12, 6);
            RichTextBox3.Name = "RichTextBox3";
            RichTextBox3.Size = new Size(875, 121);
            RichTextBox3.TabIndex = 3;
            RichTextBox3.Text = "操作说明：\n    1.首先下载仪器数据，并选中检测记录，然后打开此窗口。\n    2.选择\"开始诊断\"按钮软件将计算各检测结果。\n    3.结论必须按照第1、2步操作得到其结果才正确。";
            // 
            // hardwareDiagnoseForm
            // 
            AutoScaleDimensions = new SizeF(7.0F, 14.0F);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(898, 606);
            Controls.Add(Panel1);
            Controls.Add(Panel2);
            Controls.Add(Panel3);
            FormBorderStyle = FormBorderStyle.FixedSingle;
            Icon = (Icon)resources.GetObject("$this.Icon");
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "hardwareDiagnoseForm";
            StartPosition = FormStartPosition.CenterParent;
            Text = "系统硬件诊断";
            Load += frmHardwareDiagnose_Load;
            Panel3.ResumeLayout(false);
            TabControl1.ResumeLayout(false);
            TabPage1.ResumeLayout(false);
            TabPage1.PerformLayout();
            panel6.ResumeLayout(false);
            GroupBox2.ResumeLayout(false);
            GroupBox3.ResumeLayout(false);
            GroupBox4.ResumeLayout(false);
            Panel2.ResumeLayout(false);
            Panel2.PerformLayout();
            Panel1.ResumeLayout(false);
            panel5.ResumeLayout(false);
            ResumeLayout(false);
        }

        internal Panel Panel3;
        internal Panel Panel4;
        internal TabControl TabControl1;
        internal Panel Panel2;
        internal SimpleButton Button2;
        internal Panel Panel1;
        internal SimpleButton ReportOutput;
        internal SimpleButton SignalOutput;
        internal Panel panel5;
        internal RichTextBox RichTextBox3;
        internal SimpleButton btnClose;
        /// <summary>
        /// Hidden at design time and shown only after the user has picked a time span, which it
        /// then displays.
        /// </summary>
        private Label lblTime;
        internal TabPage TabPage1;
        private Panel panel6;
        internal GroupBox GroupBox2;
        /// <summary>
        /// Receives one line per pH channel and one per impedance channel on each successful
        /// diagnosis; it fills the visible group box.
        /// </summary>
        internal RichTextBox RichTextBox4;
        internal GroupBox GroupBox3;
        /// <summary>
        /// Receives the timing and sample-rate summary. Its group box GroupBox3 is set invisible at
        /// design time, so this text is not shown unless that is changed.
        /// </summary>
        internal RichTextBox RichTextBox1;
        internal TextBox TextBox2;
        internal Label Label2;
        internal TextBox TextBox1;
        internal Label Label1;
        internal GroupBox GroupBox4;
        /// <summary>
        /// Cleared on each diagnosis; it lies in GroupBox4, which is hidden at design time.
        /// </summary>
        internal RichTextBox RichTextBox2;

        /// <summary>
        /// Created in the Load handler; Button2_Click calls HardwareParameterAnalyse on it.
        /// </summary>
        private ClsData clsClass1;
        /// <summary>
        /// Set by the caller before the diagnosis is started. Null or empty skips the span dialog,
        /// so the analysis runs unrestricted.
        /// </summary>
        public string startTime;
        /// <summary>
        /// Sized for four channels.
        /// </summary>
        private bool[] channels_select = new[] { false, false, false, false };
        private float[] DiscrepancyValue = new float[4];
        private float[] average = new float[4];
        private float[] AmplitudeValidity = new float[4];
        /// <summary>
        /// Cleared at the start of every diagnosis run.
        /// </summary>
        private System.Windows.Forms.ToolTip _VerifyInfo = new System.Windows.Forms.ToolTip();
        /// <summary>
        /// Three seconds.
        /// </summary>
        private int duration = 3000;
        /// <summary>
        /// Builds only the controls; the analysis object is created later, when the form loads.
        /// </summary>
        public hardwareDiagnoseForm()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Wired to the form's Load event in InitializeComponent, so it runs once before the user
        /// can press any button.
        /// </summary>
        public void frmHardwareDiagnose_Load(object sender, EventArgs e)
        {
            // 初始化数据类
            clsClass1 = new ClsData();
        }

        /// <summary>
        /// Diagnosis handler. It builds a start date from startTime and optionally narrows the
        /// range through seltimeForm. It then runs the analysis and, only when that returns true,
        /// rewrites both result boxes from ModulePublic. A false result leaves the previous text in
        /// place.
        /// </summary>
        public void Button2_Click(object sender, EventArgs e)
        {
            // 按钮点击事件：系统硬件诊断
            try
            {
                _VerifyInfo.RemoveAll();
                // 初始化变量
                DateTime date1 = DateTime.Now, date2 = DateTime.Now, Date_common = DateTime.Now;
                // Stays false unless a span was chosen; it is passed on to the analysis and also
                // switches the summary to span-based figures.
                bool flag = false;
                if (!string.IsNullOrEmpty(startTime))
                {
                    // startTime must hold at least 14 digits laid out as yyyyMMddHHmmss; shorter
                    // input throws and is reported as a diagnosis failure. A seconds field above
                    // 59 is clamped to 59 so the string still parses, e.g. "20240101120075"
                    // becomes 12:00:59.
                    string tmp = startTime.Substring(0, 4) + "-" + startTime.Substring(4, 2) + "-" + startTime.Substring(6, 2) + " " + startTime.Substring(8, 2) + ":" + startTime.Substring(10, 2) + ":" +
                        (Convert.ToInt32(startTime.Substring(12, 2)) > 59 ? "59" : startTime.Substring(12, 2));
                    // Parsing follows the current culture. Month, day, hour or minute fields out
                    // of range, e.g. month 13, are not clamped and throw into the generic catch.
                    Date_common = Convert.ToDateTime(tmp);
                    seltimeForm selTime = new seltimeForm();
                    selTime.date1 = Date_common;
                    // The dialog opens on the whole session, from the start time through start
                    // plus ModulePublic.collection_time seconds; whatever span the user leaves is
                    // read back after the dialog closes.
                    selTime.date2 = Date_common.AddSeconds(ModulePublic.collection_time);
                    // Modal. The dialog result is ignored, so the dates are read back however the
                    // dialog is closed.
                    selTime.ShowDialog();
                    date1 = selTime.date1;
                    date2 = selTime.date2;
                    // The dates have been copied out before the dialog is disposed.
                    selTime.Dispose();
                    // flag tells HardwareParameterAnalyse to restrict itself to date1..date2 and
                    // makes the summary below report the chosen span rather than the whole
                    // recording.
                    flag = true;
                    var format = "yyyy-MM-dd HH:mm:ss";
                    // The label shows the span as read back from the dialog, in the same format
                    // for both ends.
                    lblTime.Text = "选择时间段：" + date1.ToString(format) + "至" + date2.ToString(format);
                    lblTime.Visible = true;
                }

                // Without a startTime the analysis still runs, with flag false and all three dates
                // set to now.
                if (clsClass1.HardwareParameterAnalyse((int)ModulePublic.pH_data_length, flag, Date_common, date1, date2))
                {
                    // Cleared first so repeated diagnoses do not pile up text.
                    RichTextBox1.Text = "";
                    // Guards the sample-rate division; with zero collection time the timing
                    // summary is skipped and only the channel statistics are written.
                    if (ModulePublic.collection_time != 0)
                    {
                        // Rates are whole samples per collection-time unit; Convert.ToInt32 rounds
                        // before the *100/100, which then changes nothing. Example: 2000 pH points
                        // over 1000 s gives 2.
                        int ph_sample_rate = Convert.ToInt32((double)ModulePublic.ph_Index / (double)ModulePublic.collection_time) * 100 / 100;
                        int horizon_sample_rate = Convert.ToInt32((double)ModulePublic.Impedance_data_length / (double)ModulePublic.collection_time) * 100 / 100;
                        // Defaults describe the whole recording; the branch below replaces them
                        // only when a span was chosen.
                        long total_collectTime = ModulePublic.collection_time;
                        string end_collectTime = ModulePublic.End_collection_time;
                        long total_ph_data_length = ModulePublic.ph_Index;
                        long total_impedance_data_length = ModulePublic.Impedance_data_length;
                        if (flag)
                        {
                            // For a chosen span the counts are estimated as seconds times rate,
                            // not counted from data, e.g. 600 s at rate 2 shows 1200 pH points.
                            total_collectTime = (long)(date2 - date1).TotalSeconds;
                            // Only the time of day is shown, so a span crossing midnight gives no
                            // date.
                            end_collectTime = date2.ToString("HH:mm:ss");
                            total_ph_data_length = total_collectTime * ph_sample_rate;
                            total_impedance_data_length = total_collectTime * horizon_sample_rate;
                        }
                        RichTextBox1.Text = RichTextBox1.Text + "采集结束时间：" + end_collectTime + "\n";
                        RichTextBox1.Text = RichTextBox1.Text + "总采集时间(秒)：" + total_collectTime + "\n";
                        RichTextBox1.Text = RichTextBox1.Text + "pH总采集数据量(个)：" + total_ph_data_length + "\n";
                        RichTextBox1.Text = RichTextBox1.Text + "pH采样率(Hz)：" + ph_sample_rate + "\n";
                        RichTextBox1.Text = RichTextBox1.Text + "阻抗总采集数据量(个)：" + total_impedance_data_length + "\n";
                        RichTextBox1.Text = RichTextBox1.Text + "阻抗采样率(Hz)：" + horizon_sample_rate + "\n";
                    }

                    // Both boxes are emptied before the per-channel lines are appended, so each
                    // run replaces the earlier output.
                    RichTextBox2.Text = "";
                    RichTextBox4.Text = "";
                    string channel1_content = "";
                    string channel2_content = "";
                    // max_hard, min_hard and average_hard hold pH channels first, then impedance
                    // channels, so they need at least pH_channel_number + Impedance_channel_number
                    // entries.
                    for (int i = 0; i <= ModulePublic.pH_channel_number + ModulePublic.Impedance_channel_number - 1; i++)
                    {
                        // Indices below pH_channel_number are pH channels; with 2 pH channels and
                        // 6 impedance channels, i runs 0..7 and i = 2 prints impedance channel 1.
                        if (i < ModulePublic.pH_channel_number)
                        {
                            // pH values are shown to one decimal; impedance values below use
                            // default formatting.
                            RichTextBox4.Text = RichTextBox4.Text + "第" + (i + 1) + "道pH：最大值" + ModulePublic.max_hard[i].ToString("0.0") + "；最小值" + ModulePublic.min_hard[i].ToString("0.0") + "；平均值" + ModulePublic.average_hard[i].ToString("0.0") + "\n";
                        }
                        else
                        {
                            // Impedance channels are numbered from 1 again by subtracting the pH
                            // channel count.
                            RichTextBox4.Text = RichTextBox4.Text + "第" + ((i - ModulePublic.pH_channel_number) + 1) + "道阻抗：最大值" + ModulePublic.max_hard[i] + "；最小值" + ModulePublic.min_hard[i] + "；平均值" + ModulePublic.average_hard[i] + "\n";
                        }
                    }
                    RichTextBox2.Text = RichTextBox2.Text + channel1_content;
                    RichTextBox4.Text = RichTextBox4.Text + channel2_content;
                }
            }
            catch (Exception)
            {
                // Any failure, including a badly formed startTime, ends up here with one generic
                // message.
                MessageBox.Show("诊断异常！");
            }
        }

        /// <summary>
        /// Export handler; the button is hidden at design time. Every export overwrites the same
        /// workbook file, and the export loop fills it one cell at a time through COM.
        /// </summary>
        public void SignalOutput_Click(object sender, EventArgs e)
        {
            // 按钮点击事件：信号导出
            Excel.Application excel = null;
            Excel.Workbook workbook = null;
            Excel.Worksheet worksheet = null;
            try
            {
                // Starts Excel through its automation library's Application class.
                excel = new Excel.Application();
                excel.Visible = false;
                workbook = excel.Workbooks.Add(Type.Missing);
                // Excel collections are 1-based, so Sheets[1] is the first worksheet of the new
                // workbook.
                worksheet = (Excel.Worksheet)(workbook.Sheets[1]);

                // 给数据表添加数据
                progressbarForm progressForm = null;
                // Shown modeless so the loop below can keep running and updating it.
                progressForm = new progressbarForm();
                // Row count follows pH_data_length, so all six Impedance_data series and the pH
                // series must have at least that many points.
                progressForm.progressBar.Maximum = (int)ModulePublic.pH_data_length;
                progressForm.Show();
                // Rows are 1-based in Excel, hence i + 1; sample 0 lands in row 1.
                for (int i = 0; i <= ModulePublic.pH_data_length - 1; i++)
                {
                    // Channels go into odd columns 1 to 11 for impedance and 13 (and 15) for pH,
                    // leaving the even columns blank.
                    worksheet.Cells[i + 1, 1] = ModulePublic.Impedance_data[0][i];
                    worksheet.Cells[i + 1, 3] = ModulePublic.Impedance_data[1][i];
                    worksheet.Cells[i + 1, 5] = ModulePublic.Impedance_data[2][i];
                    worksheet.Cells[i + 1, 7] = ModulePublic.Impedance_data[3][i];
                    worksheet.Cells[i + 1, 9] = ModulePublic.Impedance_data[4][i];
                    worksheet.Cells[i + 1, 11] = ModulePublic.Impedance_data[5][i];
                    worksheet.Cells[i + 1, 13] = ModulePublic.pH_data[0][i];
                    // A second pH column is written only when exactly two pH channels are
                    // configured.
                    if (ModulePublic.pH_channel_number == 2)
                    {
                        worksheet.Cells[i + 1, 15] = ModulePublic.pH_data[1][i];
                    }
                    // Value goes from 0 to pH_data_length - 1, one step below Maximum on the last
                    // row.
                    progressForm.progressBar.Value = i;
                    // When pH_data_length is 1 the divisor is zero and the percentage becomes a
                    // meaningless value.
                    progressForm.Text = "数据正在导出，请稍等..." + ((int)(((double)i / (double)Convert.ToInt32(ModulePublic.pH_data_length - 1)) * 100)).ToString() + "%";
                }
                // The workbook is saved as an .xls beside the executable, replacing the file each
                // time, then closed.
                progressForm.Close();
                ((Excel._Workbook)workbook).SaveAs(System.Windows.Forms.Application.StartupPath + "\\原始信号数据.xls", Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Excel.XlSaveAsAccessMode.xlExclusive, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing);
                ((Excel._Workbook)workbook).Close(Type.Missing, Type.Missing, Type.Missing);
                // Shuts down the hidden instance after the workbook is closed; the reopening step
                // below starts a new one.
                excel.Quit();

                try
                {
                    // A second, visible Excel instance reopens the saved file for the user;
                    // failure here only shows the error text, since the file is already saved.
                    excel = new Excel.Application();
                    excel.Visible = true;
                    workbook = excel.Workbooks.Open(System.Windows.Forms.Application.StartupPath + "\\原始信号数据.xls", Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing, Type.Missing);
                    worksheet = (Excel.Worksheet)(workbook.Sheets[1]);
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message.ToString());
                }
            }
            catch (Exception ex)
            {
                // DisplayAlerts is turned off so Quit does not stop on a save prompt for the
                // unsaved workbook. Errors from the cleanup itself are swallowed so the export
                // error is still shown.
                if (excel != null)
                {
                    try { excel.DisplayAlerts = false; excel.Quit(); } catch (Exception) { }
                }
                CommonHelper.ShowMessage("导出错误：" + ex.Message, "信息提示");
            }
        }

        /// <summary>
        /// No body; its button is both disabled and hidden at design time, so it cannot be clicked
        /// as designed.
        /// </summary>
        public void ReportOutput_Click(object sender, EventArgs e)
        {
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            // Close raises the form's closing events; handles are released later through Dispose.
            Close();
        }
    }
}
