/*
 * Defines the layout half of the settings form: it declares every control, the bSaved and
 * instclass fields, and Dispose. InitializeComponent runs from the constructor before Load. It
 * nests three group boxes in panel4, puts the buttons in panel5 docked at the bottom, and wires
 * the Load, Click, Leave, TextChanged and CheckedChanged handlers to methods in the other half.
 * Many inputs start disabled here (the four cycle boxes, acid and weakly acid thresholds,
 * after-meal, symptom, exclusion and total-time boxes), and nothing shown enables them again.
 */
using System;
using System.Drawing;
using System.Diagnostics;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace Impedance
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    partial class frmAnalyseSet : DevExpress.XtraEditors.XtraForm
    {
        /// <summary>
        /// Starts false and becomes true only when Bt_OK_Click completes; it is public so code that
        /// opens the form can read it afterwards.
        /// </summary>
        public bool bSaved = false;
        /// <summary>
        /// Created in frmAnalyseSet_Load and reused by Bt_OK_Click.
        /// </summary>
        ClsData instclass;
        
        //Form 重写 Dispose，以清理组件列表。
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            // The finally block makes base.Dispose run even if disposing the component container
            // throws.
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

        //Windows 窗体设计器所必需的
        private System.ComponentModel.IContainer components;

        //注意: 以下过程是 Windows 窗体设计器所必需的
        //可以使用 Windows 窗体设计器修改此过程。
        //不要使用代码编辑器修改它。
        internal System.Windows.Forms.Label Label1;
        /// <summary>
        /// Disabled in InitializeComponent, so these cycle values change only through Load or the
        /// defaults button.
        /// </summary>
        internal System.Windows.Forms.TextBox TBRegurgitationCircle;
        internal System.Windows.Forms.CheckBox chkSection;
        internal DevExpress.XtraEditors.SimpleButton Button1;
        internal DevExpress.XtraEditors.SimpleButton Bt_OK;
        internal System.Windows.Forms.TextBox TBRegurgitationCirclePeriod;
        internal System.Windows.Forms.Label Label2;
        internal System.Windows.Forms.Label Label5;
        internal System.Windows.Forms.Label Label4;
        internal System.Windows.Forms.Label Label3;
        internal System.Windows.Forms.TextBox txtOther;
        internal System.Windows.Forms.TextBox txtFaintlyAcid;
        internal System.Windows.Forms.TextBox txtAcidity;
        internal System.Windows.Forms.ToolTip ToolTip1;
        internal System.Windows.Forms.TextBox txtAftermeal;
        internal System.Windows.Forms.Label label8;
        internal System.Windows.Forms.TextBox txtSymptomRelatePeriod;
        internal System.Windows.Forms.Label label6;
        internal System.Windows.Forms.TextBox TBRefluxCirclePeriod;
        internal System.Windows.Forms.TextBox TBRefluxCircle;
        internal System.Windows.Forms.Label label7;

        internal System.Windows.Forms.Label label9;
        internal System.Windows.Forms.TextBox txtAnalysisAllTimes;
        private System.Windows.Forms.CheckBox chboxAnalysisAllTimes;
        internal System.Windows.Forms.TextBox txtImpendanceCorrectionValue;
        internal System.Windows.Forms.Label label10;
        private System.Windows.Forms.CheckBox chkDeleteDate;
        private System.Windows.Forms.TextBox txtFilterWindowLength;
        private System.Windows.Forms.CheckBox chkFilterWindowLength;
        private System.Windows.Forms.TextBox txtMNBI;
        private System.Windows.Forms.CheckBox chkMNBI;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.CheckBox ckbShowVoltage;
        internal System.Windows.Forms.TextBox txtInvalidTime;
        internal System.Windows.Forms.Label label11;
        internal System.Windows.Forms.Label label12;
        internal System.Windows.Forms.TextBox txtPHCorrectionValue;
        internal DevExpress.XtraEditors.SimpleButton btnDefault;
        /// <summary>
        /// Because both radio buttons sit in this group box, WinForms treats them as one group, and
        /// checking one clears the other.
        /// </summary>
        private System.Windows.Forms.GroupBox 诊断标准;
        private System.Windows.Forms.RadioButton rbLyon;
        private System.Windows.Forms.RadioButton rbTradition;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.Panel panel5;
        private System.Windows.Forms.GroupBox GroupBox1;
        private System.Windows.Forms.GroupBox GroupBox2;
        private System.Windows.Forms.GroupBox GroupBoxOther;
        /// <summary>
        /// Hidden by default; Load makes it visible when productType is positive. Its three text
        /// boxes start at "0" and are not read by the form's code.
        /// </summary>
        private System.Windows.Forms.Panel pnlPHDeal;
        private System.Windows.Forms.Label label13;
        private System.Windows.Forms.TextBox txtPHend;
        private System.Windows.Forms.TextBox txtPHstart;
        private System.Windows.Forms.TextBox txtPHvalue;
        private System.Windows.Forms.CheckBox ckbBaselineChange;
        private System.Windows.Forms.GroupBox groupBox3;
        internal System.Windows.Forms.Label label14;
        internal System.Windows.Forms.TextBox txtPHMaxValue;

        /// <summary>
        /// The Text values set here (such as "2291" and "100") are overwritten in Load by the
        /// ModulePublic values. Only the pH index boxes keep their designer text.
        /// </summary>
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmAnalyseSet));
            this.Label1 = new System.Windows.Forms.Label();
            this.TBRegurgitationCircle = new System.Windows.Forms.TextBox();
            this.chkSection = new System.Windows.Forms.CheckBox();
            this.Button1 = new DevExpress.XtraEditors.SimpleButton();
            this.TBRegurgitationCirclePeriod = new System.Windows.Forms.TextBox();
            this.Label2 = new System.Windows.Forms.Label();
            this.GroupBox1 = new System.Windows.Forms.GroupBox();
            this.label7 = new System.Windows.Forms.Label();
            this.panel1 = new System.Windows.Forms.Panel();
            this.pnlPHDeal = new System.Windows.Forms.Panel();
            this.txtPHvalue = new System.Windows.Forms.TextBox();
            this.label13 = new System.Windows.Forms.Label();
            this.txtPHend = new System.Windows.Forms.TextBox();
            this.txtPHstart = new System.Windows.Forms.TextBox();
            this.TBRefluxCirclePeriod = new System.Windows.Forms.TextBox();
            this.TBRefluxCircle = new System.Windows.Forms.TextBox();
            this.label9 = new System.Windows.Forms.Label();
            this.GroupBox2 = new System.Windows.Forms.GroupBox();
            this.Label5 = new System.Windows.Forms.Label();
            this.Label4 = new System.Windows.Forms.Label();
            this.Label3 = new System.Windows.Forms.Label();
            this.panel2 = new System.Windows.Forms.Panel();
            this.txtOther = new System.Windows.Forms.TextBox();
            this.txtAcidity = new System.Windows.Forms.TextBox();
            this.txtFaintlyAcid = new System.Windows.Forms.TextBox();
            this.ToolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.Bt_OK = new DevExpress.XtraEditors.SimpleButton();
            this.GroupBoxOther = new System.Windows.Forms.GroupBox();
            this.label14 = new System.Windows.Forms.Label();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.ckbBaselineChange = new System.Windows.Forms.CheckBox();
            this.诊断标准 = new System.Windows.Forms.GroupBox();
            this.rbLyon = new System.Windows.Forms.RadioButton();
            this.rbTradition = new System.Windows.Forms.RadioButton();
            this.chkFilterWindowLength = new System.Windows.Forms.CheckBox();
            this.label12 = new System.Windows.Forms.Label();
            this.label11 = new System.Windows.Forms.Label();
            this.ckbShowVoltage = new System.Windows.Forms.CheckBox();
            this.chkMNBI = new System.Windows.Forms.CheckBox();
            this.chkDeleteDate = new System.Windows.Forms.CheckBox();
            this.label10 = new System.Windows.Forms.Label();
            this.chboxAnalysisAllTimes = new System.Windows.Forms.CheckBox();
            this.label6 = new System.Windows.Forms.Label();
            this.label8 = new System.Windows.Forms.Label();
            this.panel3 = new System.Windows.Forms.Panel();
            this.txtPHMaxValue = new System.Windows.Forms.TextBox();
            this.txtPHCorrectionValue = new System.Windows.Forms.TextBox();
            this.txtInvalidTime = new System.Windows.Forms.TextBox();
            this.txtAftermeal = new System.Windows.Forms.TextBox();
            this.txtMNBI = new System.Windows.Forms.TextBox();
            this.txtSymptomRelatePeriod = new System.Windows.Forms.TextBox();
            this.txtFilterWindowLength = new System.Windows.Forms.TextBox();
            this.txtAnalysisAllTimes = new System.Windows.Forms.TextBox();
            this.txtImpendanceCorrectionValue = new System.Windows.Forms.TextBox();
            this.btnDefault = new DevExpress.XtraEditors.SimpleButton();
            this.panel4 = new System.Windows.Forms.Panel();
            this.panel5 = new System.Windows.Forms.Panel();
            this.GroupBox1.SuspendLayout();
            this.panel1.SuspendLayout();
            this.pnlPHDeal.SuspendLayout();
            this.GroupBox2.SuspendLayout();
            this.panel2.SuspendLayout();
            this.GroupBoxOther.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.诊断标准.SuspendLayout();
            this.panel3.SuspendLayout();
            this.panel4.SuspendLayout();
            this.panel5.SuspendLayout();
            this.SuspendLayout();
            // 
            // Label1
            // 
            this.Label1.AutoSize = true;
            this.Label1.Location = new System.Drawing.Point(25, 22);
            this.Label1.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.Label1.Name = "Label1";
            this.Label1.Size = new System.Drawing.Size(168, 16);
            this.Label1.TabIndex = 0;
            this.Label1.Text = "反流周期定义(秒)≥：";
            // 
            // TBRegurgitationCircle
            // 
            this.TBRegurgitationCircle.Enabled = false;
            this.TBRegurgitationCircle.Location = new System.Drawing.Point(3, 9);
            this.TBRegurgitationCircle.Name = "TBRegurgitationCircle";
            this.TBRegurgitationCircle.Size = new System.Drawing.Size(78, 26);
            this.TBRegurgitationCircle.TabIndex = 1;
            // 
            // chkSection
            // 
            this.chkSection.AutoSize = true;
            this.chkSection.Location = new System.Drawing.Point(28, 154);
            this.chkSection.Name = "chkSection";
            this.chkSection.Size = new System.Drawing.Size(155, 20);
            this.chkSection.TabIndex = 2;
            this.chkSection.Text = "允许分段周期计算";
            this.chkSection.UseVisualStyleBackColor = true;
            // 
            // Button1
            // 
            this.Button1.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.Button1.Location = new System.Drawing.Point(471, 7);
            this.Button1.Name = "Button1";
            this.Button1.ShowFocusRectangle = DevExpress.Utils.DefaultBoolean.True;
            this.Button1.Size = new System.Drawing.Size(94, 36);
            this.Button1.TabIndex = 4;
            this.Button1.Text = "关闭";
            this.Button1.Click += new System.EventHandler(this.Button1_Click);
            // 
            // TBRegurgitationCirclePeriod
            // 
            this.TBRegurgitationCirclePeriod.Enabled = false;
            this.TBRegurgitationCirclePeriod.Location = new System.Drawing.Point(3, 41);
            this.TBRegurgitationCirclePeriod.Name = "TBRegurgitationCirclePeriod";
            this.TBRegurgitationCirclePeriod.Size = new System.Drawing.Size(78, 26);
            this.TBRegurgitationCirclePeriod.TabIndex = 6;
            // 
            // Label2
            // 
            this.Label2.AutoSize = true;
            this.Label2.Location = new System.Drawing.Point(25, 54);
            this.Label2.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.Label2.Name = "Label2";
            this.Label2.Size = new System.Drawing.Size(168, 16);
            this.Label2.TabIndex = 5;
            this.Label2.Text = "反流周期间隔(秒)≥：";
            // 
            // GroupBox1
            // 
            this.GroupBox1.Controls.Add(this.label7);
            this.GroupBox1.Controls.Add(this.panel1);
            this.GroupBox1.Controls.Add(this.label9);
            this.GroupBox1.Controls.Add(this.chkSection);
            this.GroupBox1.Controls.Add(this.Label1);
            this.GroupBox1.Controls.Add(this.Label2);
            this.GroupBox1.Location = new System.Drawing.Point(3, 3);
            this.GroupBox1.Name = "GroupBox1";
            this.GroupBox1.Size = new System.Drawing.Size(559, 174);
            this.GroupBox1.TabIndex = 7;
            this.GroupBox1.TabStop = false;
            this.GroupBox1.Text = "反酸/反流参数设置";
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(25, 90);
            this.label7.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(168, 16);
            this.label7.TabIndex = 7;
            this.label7.Text = "反酸周期定义(秒)≥：";
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.pnlPHDeal);
            this.panel1.Controls.Add(this.TBRefluxCirclePeriod);
            this.panel1.Controls.Add(this.TBRegurgitationCircle);
            this.panel1.Controls.Add(this.TBRefluxCircle);
            this.panel1.Controls.Add(this.TBRegurgitationCirclePeriod);
            this.panel1.Location = new System.Drawing.Point(201, 10);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(326, 139);
            this.panel1.TabIndex = 11;
            // 
            // pnlPHDeal
            // 
            this.pnlPHDeal.Controls.Add(this.txtPHvalue);
            this.pnlPHDeal.Controls.Add(this.label13);
            this.pnlPHDeal.Controls.Add(this.txtPHend);
            this.pnlPHDeal.Controls.Add(this.txtPHstart);
            this.pnlPHDeal.Location = new System.Drawing.Point(149, 9);
            this.pnlPHDeal.Name = "pnlPHDeal";
            this.pnlPHDeal.Size = new System.Drawing.Size(155, 126);
            this.pnlPHDeal.TabIndex = 7;
            this.pnlPHDeal.Visible = false;
            // 
            // txtPHvalue
            // 
            this.txtPHvalue.Location = new System.Drawing.Point(32, 93);
            this.txtPHvalue.Name = "txtPHvalue";
            this.txtPHvalue.Size = new System.Drawing.Size(79, 26);
            this.txtPHvalue.TabIndex = 3;
            this.txtPHvalue.Text = "0";
            // 
            // label13
            // 
            this.label13.AutoSize = true;
            this.label13.Location = new System.Drawing.Point(3, 13);
            this.label13.Name = "label13";
            this.label13.Size = new System.Drawing.Size(136, 16);
            this.label13.TabIndex = 2;
            this.label13.Text = "PH处理索引范围：";
            // 
            // txtPHend
            // 
            this.txtPHend.Location = new System.Drawing.Point(32, 61);
            this.txtPHend.Name = "txtPHend";
            this.txtPHend.Size = new System.Drawing.Size(79, 26);
            this.txtPHend.TabIndex = 1;
            this.txtPHend.Text = "0";
            // 
            // txtPHstart
            // 
            this.txtPHstart.Location = new System.Drawing.Point(32, 32);
            this.txtPHstart.Name = "txtPHstart";
            this.txtPHstart.Size = new System.Drawing.Size(79, 26);
            this.txtPHstart.TabIndex = 0;
            this.txtPHstart.Text = "0";
            // 
            // TBRefluxCirclePeriod
            // 
            this.TBRefluxCirclePeriod.Enabled = false;
            this.TBRefluxCirclePeriod.Location = new System.Drawing.Point(3, 109);
            this.TBRefluxCirclePeriod.Name = "TBRefluxCirclePeriod";
            this.TBRefluxCirclePeriod.Size = new System.Drawing.Size(78, 26);
            this.TBRefluxCirclePeriod.TabIndex = 10;
            // 
            // TBRefluxCircle
            // 
            this.TBRefluxCircle.Enabled = false;
            this.TBRefluxCircle.Location = new System.Drawing.Point(3, 77);
            this.TBRefluxCircle.Name = "TBRefluxCircle";
            this.TBRefluxCircle.Size = new System.Drawing.Size(78, 26);
            this.TBRefluxCircle.TabIndex = 8;
            // 
            // label9
            // 
            this.label9.AutoSize = true;
            this.label9.Location = new System.Drawing.Point(25, 122);
            this.label9.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(168, 16);
            this.label9.TabIndex = 9;
            this.label9.Text = "反酸周期间隔(秒)≥：";
            // 
            // GroupBox2
            // 
            this.GroupBox2.Controls.Add(this.Label5);
            this.GroupBox2.Controls.Add(this.Label4);
            this.GroupBox2.Controls.Add(this.Label3);
            this.GroupBox2.Controls.Add(this.panel2);
            this.GroupBox2.Location = new System.Drawing.Point(3, 183);
            this.GroupBox2.Name = "GroupBox2";
            this.GroupBox2.Size = new System.Drawing.Size(559, 119);
            this.GroupBox2.TabIndex = 8;
            this.GroupBox2.TabStop = false;
            this.GroupBox2.Text = "反流类型定义";
            // 
            // Label5
            // 
            this.Label5.AutoSize = true;
            this.Label5.Location = new System.Drawing.Point(28, 92);
            this.Label5.Name = "Label5";
            this.Label5.Size = new System.Drawing.Size(128, 16);
            this.Label5.TabIndex = 2;
            this.Label5.Text = "其它反流(＞pH):";
            // 
            // Label4
            // 
            this.Label4.AutoSize = true;
            this.Label4.Location = new System.Drawing.Point(12, 60);
            this.Label4.Name = "Label4";
            this.Label4.Size = new System.Drawing.Size(144, 16);
            this.Label4.TabIndex = 1;
            this.Label4.Text = "弱酸性反流(≤pH):";
            // 
            // Label3
            // 
            this.Label3.AutoSize = true;
            this.Label3.Location = new System.Drawing.Point(28, 28);
            this.Label3.Name = "Label3";
            this.Label3.Size = new System.Drawing.Size(120, 16);
            this.Label3.TabIndex = 0;
            this.Label3.Text = "酸性反流(<pH):";
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.txtOther);
            this.panel2.Controls.Add(this.txtAcidity);
            this.panel2.Controls.Add(this.txtFaintlyAcid);
            this.panel2.Location = new System.Drawing.Point(187, 15);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(200, 97);
            this.panel2.TabIndex = 6;
            // 
            // txtOther
            // 
            this.txtOther.Location = new System.Drawing.Point(14, 67);
            this.txtOther.Name = "txtOther";
            this.txtOther.Size = new System.Drawing.Size(153, 26);
            this.txtOther.TabIndex = 5;
            this.txtOther.Text = "7.0";
            // 
            // txtAcidity
            // 
            this.txtAcidity.Enabled = false;
            this.txtAcidity.Location = new System.Drawing.Point(14, 3);
            this.txtAcidity.Name = "txtAcidity";
            this.txtAcidity.Size = new System.Drawing.Size(153, 26);
            this.txtAcidity.TabIndex = 3;
            this.txtAcidity.Text = "4.0";
            this.txtAcidity.Leave += new System.EventHandler(this.TextBox2_Leave);
            // 
            // txtFaintlyAcid
            // 
            this.txtFaintlyAcid.Enabled = false;
            this.txtFaintlyAcid.Location = new System.Drawing.Point(14, 35);
            this.txtFaintlyAcid.Name = "txtFaintlyAcid";
            this.txtFaintlyAcid.Size = new System.Drawing.Size(153, 26);
            this.txtFaintlyAcid.TabIndex = 4;
            this.txtFaintlyAcid.Text = "7.0";
            this.txtFaintlyAcid.Leave += new System.EventHandler(this.TextBox3_Leave);
            // 
            // Bt_OK
            // 
            this.Bt_OK.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
            this.Bt_OK.Location = new System.Drawing.Point(370, 7);
            this.Bt_OK.Name = "Bt_OK";
            this.Bt_OK.ShowFocusRectangle = DevExpress.Utils.DefaultBoolean.True;
            this.Bt_OK.Size = new System.Drawing.Size(94, 36);
            this.Bt_OK.TabIndex = 9;
            this.Bt_OK.Text = "确  定";
            this.Bt_OK.Click += new System.EventHandler(this.Bt_OK_Click);
            // 
            // GroupBoxOther
            // 
            this.GroupBoxOther.Controls.Add(this.label14);
            this.GroupBoxOther.Controls.Add(this.groupBox3);
            this.GroupBoxOther.Controls.Add(this.诊断标准);
            this.GroupBoxOther.Controls.Add(this.chkFilterWindowLength);
            this.GroupBoxOther.Controls.Add(this.label12);
            this.GroupBoxOther.Controls.Add(this.label11);
            this.GroupBoxOther.Controls.Add(this.ckbShowVoltage);
            this.GroupBoxOther.Controls.Add(this.chkMNBI);
            this.GroupBoxOther.Controls.Add(this.chkDeleteDate);
            this.GroupBoxOther.Controls.Add(this.label10);
            this.GroupBoxOther.Controls.Add(this.chboxAnalysisAllTimes);
            this.GroupBoxOther.Controls.Add(this.label6);
            this.GroupBoxOther.Controls.Add(this.label8);
            this.GroupBoxOther.Controls.Add(this.panel3);
            this.GroupBoxOther.Location = new System.Drawing.Point(3, 316);
            this.GroupBoxOther.Name = "GroupBoxOther";
            this.GroupBoxOther.Size = new System.Drawing.Size(559, 362);
            this.GroupBoxOther.TabIndex = 10;
            this.GroupBoxOther.TabStop = false;
            this.GroupBoxOther.Text = "其他参数定义";
            // 
            // label14
            // 
            this.label14.Location = new System.Drawing.Point(28, 208);
            this.label14.Name = "label14";
            this.label14.Size = new System.Drawing.Size(206, 20);
            this.label14.TabIndex = 23;
            this.label14.Text = "pH最大值限制:";
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.ckbBaselineChange);
            this.groupBox3.Location = new System.Drawing.Point(285, 302);
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.Size = new System.Drawing.Size(254, 54);
            this.groupBox3.TabIndex = 22;
            this.groupBox3.TabStop = false;
            this.groupBox3.Text = "其他设置";
            // 
            // ckbBaselineChange
            // 
            this.ckbBaselineChange.AutoSize = true;
            this.ckbBaselineChange.Location = new System.Drawing.Point(10, 23);
            this.ckbBaselineChange.Name = "ckbBaselineChange";
            this.ckbBaselineChange.Size = new System.Drawing.Size(107, 20);
            this.ckbBaselineChange.TabIndex = 21;
            this.ckbBaselineChange.Text = "pH基线调整";
            this.ckbBaselineChange.UseVisualStyleBackColor = true;
            // 
            // 诊断标准
            // 
            this.诊断标准.Controls.Add(this.rbLyon);
            this.诊断标准.Controls.Add(this.rbTradition);
            this.诊断标准.Location = new System.Drawing.Point(31, 302);
            this.诊断标准.Name = "诊断标准";
            this.诊断标准.Size = new System.Drawing.Size(248, 54);
            this.诊断标准.TabIndex = 20;
            this.诊断标准.TabStop = false;
            this.诊断标准.Text = "诊断标准";
            // 
            // rbLyon
            // 
            this.rbLyon.AutoSize = true;
            this.rbLyon.Location = new System.Drawing.Point(145, 25);
            this.rbLyon.Name = "rbLyon";
            this.rbLyon.Size = new System.Drawing.Size(90, 20);
            this.rbLyon.TabIndex = 1;
            this.rbLyon.Text = "里昂共识";
            this.rbLyon.UseVisualStyleBackColor = true;
            // 
            // rbTradition
            // 
            this.rbTradition.AutoSize = true;
            this.rbTradition.Checked = true;
            this.rbTradition.Location = new System.Drawing.Point(20, 25);
            this.rbTradition.Name = "rbTradition";
            this.rbTradition.Size = new System.Drawing.Size(90, 20);
            this.rbTradition.TabIndex = 0;
            this.rbTradition.TabStop = true;
            this.rbTradition.Text = "传统标准";
            this.rbTradition.UseVisualStyleBackColor = true;
            // 
            // chkFilterWindowLength
            // 
            this.chkFilterWindowLength.AutoSize = true;
            this.chkFilterWindowLength.Location = new System.Drawing.Point(28, 276);
            this.chkFilterWindowLength.Name = "chkFilterWindowLength";
            this.chkFilterWindowLength.Size = new System.Drawing.Size(171, 20);
            this.chkFilterWindowLength.TabIndex = 11;
            this.chkFilterWindowLength.Text = "滑动滤波窗口长度：";
            this.chkFilterWindowLength.UseVisualStyleBackColor = true;
            this.chkFilterWindowLength.CheckedChanged += new System.EventHandler(this.chkFilterWindowLength_CheckedChanged);
            // 
            // label12
            // 
            this.label12.Location = new System.Drawing.Point(28, 178);
            this.label12.Name = "label12";
            this.label12.Size = new System.Drawing.Size(187, 20);
            this.label12.TabIndex = 19;
            this.label12.Text = "pH修正值:";
            // 
            // label11
            // 
            this.label11.Location = new System.Drawing.Point(28, 88);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(243, 20);
            this.label11.TabIndex = 18;
            this.label11.Text = "分析默认排除时长(前几分钟)：";
            // 
            // ckbShowVoltage
            // 
            this.ckbShowVoltage.AutoSize = true;
            this.ckbShowVoltage.Location = new System.Drawing.Point(28, 336);
            this.ckbShowVoltage.Name = "ckbShowVoltage";
            this.ckbShowVoltage.Size = new System.Drawing.Size(235, 20);
            this.ckbShowVoltage.TabIndex = 16;
            this.ckbShowVoltage.Text = "显示当前温度、电量、pH电压";
            this.ckbShowVoltage.UseVisualStyleBackColor = true;
            // 
            // chkMNBI
            // 
            this.chkMNBI.AutoSize = true;
            this.chkMNBI.Location = new System.Drawing.Point(28, 306);
            this.chkMNBI.Name = "chkMNBI";
            this.chkMNBI.Size = new System.Drawing.Size(243, 20);
            this.chkMNBI.TabIndex = 14;
            this.chkMNBI.Text = "夜间平均基线阻抗正常值(Ω):";
            this.chkMNBI.UseVisualStyleBackColor = true;
            // 
            // chkDeleteDate
            // 
            this.chkDeleteDate.AutoSize = true;
            this.chkDeleteDate.Location = new System.Drawing.Point(28, 246);
            this.chkDeleteDate.Name = "chkDeleteDate";
            this.chkDeleteDate.Size = new System.Drawing.Size(187, 20);
            this.chkDeleteDate.TabIndex = 10;
            this.chkDeleteDate.Text = "下载并清空记录仪数据";
            this.chkDeleteDate.UseVisualStyleBackColor = true;
            // 
            // label10
            // 
            this.label10.Location = new System.Drawing.Point(28, 148);
            this.label10.Name = "label10";
            this.label10.Size = new System.Drawing.Size(219, 20);
            this.label10.TabIndex = 8;
            this.label10.Text = "阻抗修正值(%):";
            // 
            // chboxAnalysisAllTimes
            // 
            this.chboxAnalysisAllTimes.AutoSize = true;
            this.chboxAnalysisAllTimes.Location = new System.Drawing.Point(28, 118);
            this.chboxAnalysisAllTimes.Name = "chboxAnalysisAllTimes";
            this.chboxAnalysisAllTimes.Size = new System.Drawing.Size(251, 20);
            this.chboxAnalysisAllTimes.TabIndex = 6;
            this.chboxAnalysisAllTimes.Text = "允许有效分析总时长(小时)≥：";
            this.chboxAnalysisAllTimes.UseVisualStyleBackColor = true;
            // 
            // label6
            // 
            this.label6.Location = new System.Drawing.Point(28, 58);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(219, 20);
            this.label6.TabIndex = 4;
            this.label6.Text = "症状关联时间(秒):";
            // 
            // label8
            // 
            this.label8.Location = new System.Drawing.Point(28, 28);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(206, 20);
            this.label8.TabIndex = 0;
            this.label8.Text = "餐后时间(分钟):";
            // 
            // panel3
            // 
            this.panel3.Controls.Add(this.txtPHMaxValue);
            this.panel3.Controls.Add(this.txtPHCorrectionValue);
            this.panel3.Controls.Add(this.txtInvalidTime);
            this.panel3.Controls.Add(this.txtAftermeal);
            this.panel3.Controls.Add(this.txtMNBI);
            this.panel3.Controls.Add(this.txtSymptomRelatePeriod);
            this.panel3.Controls.Add(this.txtFilterWindowLength);
            this.panel3.Controls.Add(this.txtAnalysisAllTimes);
            this.panel3.Controls.Add(this.txtImpendanceCorrectionValue);
            this.panel3.Location = new System.Drawing.Point(277, 13);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(200, 343);
            this.panel3.TabIndex = 15;
            // 
            // txtPHMaxValue
            // 
            this.txtPHMaxValue.Location = new System.Drawing.Point(15, 191);
            this.txtPHMaxValue.Name = "txtPHMaxValue";
            this.txtPHMaxValue.Size = new System.Drawing.Size(153, 26);
            this.txtPHMaxValue.TabIndex = 16;
            this.txtPHMaxValue.Text = "9.0";
            // 
            // txtPHCorrectionValue
            // 
            this.txtPHCorrectionValue.Location = new System.Drawing.Point(15, 160);
            this.txtPHCorrectionValue.Name = "txtPHCorrectionValue";
            this.txtPHCorrectionValue.Size = new System.Drawing.Size(153, 26);
            this.txtPHCorrectionValue.TabIndex = 15;
            this.txtPHCorrectionValue.Text = "0";
            // 
            // txtInvalidTime
            // 
            this.txtInvalidTime.Enabled = false;
            this.txtInvalidTime.Location = new System.Drawing.Point(15, 67);
            this.txtInvalidTime.Name = "txtInvalidTime";
            this.txtInvalidTime.Size = new System.Drawing.Size(153, 26);
            this.txtInvalidTime.TabIndex = 14;
            this.txtInvalidTime.Text = "30";
            // 
            // txtAftermeal
            // 
            this.txtAftermeal.Enabled = false;
            this.txtAftermeal.Location = new System.Drawing.Point(15, 5);
            this.txtAftermeal.Name = "txtAftermeal";
            this.txtAftermeal.Size = new System.Drawing.Size(153, 26);
            this.txtAftermeal.TabIndex = 3;
            this.txtAftermeal.Text = "60";
            this.txtAftermeal.TextChanged += new System.EventHandler(this.txtAftermeal_TextChanged);
            // 
            // txtMNBI
            // 
            this.txtMNBI.Location = new System.Drawing.Point(15, 283);
            this.txtMNBI.Name = "txtMNBI";
            this.txtMNBI.Size = new System.Drawing.Size(153, 26);
            this.txtMNBI.TabIndex = 13;
            this.txtMNBI.Text = "2291";
            // 
            // txtSymptomRelatePeriod
            // 
            this.txtSymptomRelatePeriod.Enabled = false;
            this.txtSymptomRelatePeriod.Location = new System.Drawing.Point(15, 36);
            this.txtSymptomRelatePeriod.Name = "txtSymptomRelatePeriod";
            this.txtSymptomRelatePeriod.Size = new System.Drawing.Size(153, 26);
            this.txtSymptomRelatePeriod.TabIndex = 5;
            this.txtSymptomRelatePeriod.Text = "120";
            this.txtSymptomRelatePeriod.TextChanged += new System.EventHandler(this.txtSymptomRelatePeriod_TextChanged);
            // 
            // txtFilterWindowLength
            // 
            this.txtFilterWindowLength.Location = new System.Drawing.Point(15, 252);
            this.txtFilterWindowLength.Name = "txtFilterWindowLength";
            this.txtFilterWindowLength.Size = new System.Drawing.Size(153, 26);
            this.txtFilterWindowLength.TabIndex = 12;
            this.txtFilterWindowLength.TextChanged += new System.EventHandler(this.txtFilterWindowLength_TextChanged);
            // 
            // txtAnalysisAllTimes
            // 
            this.txtAnalysisAllTimes.Enabled = false;
            this.txtAnalysisAllTimes.Location = new System.Drawing.Point(15, 98);
            this.txtAnalysisAllTimes.Name = "txtAnalysisAllTimes";
            this.txtAnalysisAllTimes.Size = new System.Drawing.Size(153, 26);
            this.txtAnalysisAllTimes.TabIndex = 7;
            this.txtAnalysisAllTimes.Text = "16";
            this.txtAnalysisAllTimes.TextChanged += new System.EventHandler(this.txtAnalysisAllTimes_TextChanged);
            // 
            // txtImpendanceCorrectionValue
            // 
            this.txtImpendanceCorrectionValue.Location = new System.Drawing.Point(15, 129);
            this.txtImpendanceCorrectionValue.Name = "txtImpendanceCorrectionValue";
            this.txtImpendanceCorrectionValue.Size = new System.Drawing.Size(153, 26);
            this.txtImpendanceCorrectionValue.TabIndex = 9;
            this.txtImpendanceCorrectionValue.Text = "100";
            // 
            // btnDefault
            // 
            this.btnDefault.Location = new System.Drawing.Point(18, 7);
            this.btnDefault.Name = "btnDefault";
            this.btnDefault.ShowFocusRectangle = DevExpress.Utils.DefaultBoolean.True;
            this.btnDefault.Size = new System.Drawing.Size(94, 36);
            this.btnDefault.TabIndex = 11;
            this.btnDefault.Text = "默认值";
            this.btnDefault.Click += new System.EventHandler(this.btnDefault_Click);
            // 
            // panel4
            // 
            this.panel4.Controls.Add(this.GroupBox1);
            this.panel4.Controls.Add(this.GroupBox2);
            this.panel4.Controls.Add(this.GroupBoxOther);
            this.panel4.Location = new System.Drawing.Point(11, 12);
            this.panel4.Name = "panel4";
            this.panel4.Size = new System.Drawing.Size(565, 747);
            this.panel4.TabIndex = 12;
            // 
            // panel5
            // 
            this.panel5.Controls.Add(this.btnDefault);
            this.panel5.Controls.Add(this.Bt_OK);
            this.panel5.Controls.Add(this.Button1);
            this.panel5.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel5.Location = new System.Drawing.Point(0, 696);
            this.panel5.Name = "panel5";
            this.panel5.Size = new System.Drawing.Size(580, 55);
            this.panel5.TabIndex = 13;
            // 
            // frmAnalyseSet
            // 
            this.Appearance.Options.UseFont = true;
            this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 16F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(580, 751);
            this.Controls.Add(this.panel5);
            this.Controls.Add(this.panel4);
            this.Font = new System.Drawing.Font("宋体", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Margin = new System.Windows.Forms.Padding(4);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmAnalyseSet";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "分析参数设置";
            this.Load += new System.EventHandler(this.frmAnalyseSet_Load);
            this.GroupBox1.ResumeLayout(false);
            this.GroupBox1.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.pnlPHDeal.ResumeLayout(false);
            this.pnlPHDeal.PerformLayout();
            this.GroupBox2.ResumeLayout(false);
            this.GroupBox2.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.GroupBoxOther.ResumeLayout(false);
            this.GroupBoxOther.PerformLayout();
            this.groupBox3.ResumeLayout(false);
            this.groupBox3.PerformLayout();
            this.诊断标准.ResumeLayout(false);
            this.诊断标准.PerformLayout();
            this.panel3.ResumeLayout(false);
            this.panel3.PerformLayout();
            this.panel4.ResumeLayout(false);
            this.panel5.ResumeLayout(false);
            this.ResumeLayout(false);

        }
    }
}
