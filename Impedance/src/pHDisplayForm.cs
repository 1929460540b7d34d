/*
 * Sets up and draws the main viewer for a pH and impedance recording. Most of the state lives in
 * the static ModulePublic, so channel counts, data arrays and analysis flags set here are read by
 * every other part of the program. The constructor sizes the shared result tables and builds the
 * controls. Load then calls initData, which creates the pens and bitmaps, derives the plot width,
 * scroll range and zoom divisor, and fills in the status bar. After that, Load starts Timer2 and a
 * background reflux calculation, picks a zoom and updates the impedance buttons. Once initData
 * enables Timer1, each tick runs WaveDrawPic, which rebuilds display_bmp and copies it onto
 * PictureWave.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors;

namespace Impedance
{
    /// <summary>
    /// 酸碱度检测分析软件主窗体
    /// </summary>
    public partial class pHDisplayForm : DevExpress.XtraEditors.XtraForm
    {

        private meanForm frmMean = null;
        /// <summary>
        /// 工具栏显示
        /// </summary>
        private ModuleStructure.ToolDisplay sToolDisplay;

        /// <summary>
        /// 上次创建日志的标志 为空为无日志 1 为添加 2 为修改
        /// </summary>
        private string sLastDailyNoteFlag;
        /// <summary>
        /// 创建日志的标志 为空为无日志 1 为添加 2 为修改
        /// </summary>
        private string sDailyNoteFlag;

        /// <summary>
        /// 创建数据处理类
        /// </summary>
        private ClsData clsClass1;

        /// <summary>
        /// 创建云图类
        /// </summary>
        private clsCloud clsCloud1;

        /// <summary>
        /// 图像距左边框的尺度
        /// </summary>
        private int r_left = 100;

        /// <summary>
        /// 图像距右边框的尺度
        /// </summary>
        private int r_right = 50;

        /// <summary>
        /// 图像距上边框的尺度
        /// </summary>
        private int r_up = 1;


        /// <summary>
        /// 图像距下边框的尺度
        /// </summary>
        private int r_down = 100;

        /// <summary>
        /// 作为显示用的bitmap对象
        /// </summary>
        private Bitmap display_bmp;

        /// <summary>
        ///波形屏宽    
        /// </summary>
        private int iWave_w;

        /// <summary>
        /// 波形屏高
        /// </summary>
        private int iWave_h;

        /// <summary>
        /// 波形显示区域矩形
        /// </summary>
        private Rectangle rect;

        /// <summary>
        /// 波形窗口绘图对象
        /// </summary>
        public Graphics g;

        /// <summary>
        /// y轴每个波形通道点之间的距离 
        /// </summary>
        private float chan_h;

        /// <summary>
        /// 通道波形放大系数
        /// </summary>
        private float chan_k;

        /// <summary>
        /// 0线画笔
        /// </summary>
        private Pen  chan_pan;

        /// <summary>
        /// 分隔线画笔
        /// </summary>
        private Pen chan_pan2;

        /// <summary>
        /// 标尺X坐标
        /// </summary>
        private float reticle_x;

        /// <summary>
        /// 标尺Y坐标
        /// </summary>
        private float reticle_y;

        /// <summary>
        /// 标尺宽度
        /// </summary>
        private float reticle_width;

        /// <summary>
        /// 标尺高度
        /// </summary>
        private float reticle_high;

        /// <summary>
        /// 减小显示时间范围时画矩形的刷子
        /// </summary>
        private SolidBrush bSelectBrush;



        /// <summary>
        /// pH图像的bitmap对象
        /// </summary>
        private Bitmap display_pH;
        /// <summary>
        /// pH显示区域矩形
        /// </summary>
        private Rectangle rect2;
        /// <summary>
        /// pH窗口绘图对象
        /// </summary>
        public Graphics pH_g;

        /// <summary>
        /// 垂直每个参考值之间的距离
        /// </summary>
        private float avg_pH_pix;

        /// <summary>
        ///     pH通道1当前值指示线
        /// </summary>
        private float pH1_currentvalue;

        /// <summary>
        ///     pH通道2当前值指示线
        /// </summary>
        private float pH2_currentvalue;


        /// <summary>
        ///     餐后事件
        /// </summary>
        private int draw_evert;

        /// <summary>
        /// 餐后事件画笔
        /// </summary>
        private Pen draw_eat_evert_pen;
        /// <summary>
        /// 卧位事件事件
        /// </summary>
        private Pen draw_sleep_event_pen;

        //折线图Panel的宽
        private int rect_w;
        //折线图Panel的高
        private int rect_h;

        /// <summary>
        /// 折线图背景
        /// </summary>
        private Rectangle rect_back;

        /// <summary>
        /// 材质坐标1
        /// </summary>
        private Point point1;

        /// <summary>
        /// 材质坐标2
        /// </summary>
        private Point point2;

        /// <summary>
        /// 折线图背景色
        /// </summary>
        System.Drawing.Drawing2D.LinearGradientBrush brushd;

        /// <summary>
        /// 笔
        /// </summary>
        Pen newpen;
        /// <summary>
        /// pH通道0线画笔
        /// </summary>
        private Pen pPhBgLine;

        /// <summary>
        /// pH通道1线画笔
        /// </summary>
        private Pen pPhBgLine7;

        /// <summary>
        /// pH通道字体
        /// </summary>
        private Font fPhFont;

        /// <summary>
        /// 字体画刷
        /// </summary>
        private SolidBrush bshPhBrush;



        private frmAnalyseSet instfrmAnalyseSet;


        //pH通道波形值
        private float[] pH_currentvalue;

        /// <summary>
        ///阻抗通道波形值
        /// </summary>
        private float[] Impedance_currentvalue;
        //当前萤幕中值  
        private Point pScreenDown;

        private float[] fBaseLineValue;
        /// <summary>
        /// Created in initData; its Get_ChildrenState result there decides between the adult and
        /// child scoring settings.
        /// </summary>
        MedPHAnalysis CMedPHAnalysis;
        private System.Drawing.Rectangle[] AcidRefluxRect;
        private int[] iAcidRefluxIndex;

        private CurrentEventMark[] eventMark;


        /// <summary>
        /// 多通道反流日志反流事件开始时刻
        /// </summary>
        private long[] RlStart;
        /// <summary>
        /// 多通道反流日志反流事件结束时刻
        /// </summary>
        private long[] RlEnd;

        /// <summary>
        /// 阻抗通道反流起始点
        /// </summary>
        private long[] RlStart2;
        /// <summary>
        /// 阻抗通道反流结束点
        /// </summary>
        private long[] RlEnd2;
        private int ii;
        private int jj;
        private int type;
        private int x_num;

        private double x_fpix;
        private int xx_start;
        private int xx_end;
        private int mousedown_x;
        private int mousedown_y;
        private int mousedown_x1;
        private int mousedown_y1;
        private int mouseup_x;
        private int mouseup_y;
        private int ret_x;
        private int ret_y;
        private float shuBiao_x;
        private float shuBiao_y;
        private float select_x;
        private float select_y;

        private Rectangle rectMove;

        private Cursor zoomInCursor;
        private Cursor zoomOutCursor;

        /// <summary>
        /// Read in initData. When it is not empty it must hold at least eight characters, because
        /// characters 0–3, 4–5 and 6–7 are cut out and joined with hyphens for the status bar.
        /// </summary>
        public string sTreatmentDate;

        private long iDeStartIndex;
        private long iDeEndIndex;
        private long iFlagStartIndex;
        private long iFlagEndIndex;

        /// <summary>
        /// 基线迁移起始点
        /// </summary>
        private long iBaselineChangeStartIndex;
        /// <summary>
        /// 基线迁移按下的时候距离起始点的距离
        /// </summary>
        private int iBaselineChangeMoveLength;
        private int iBaselineY;

        /// <summary>
        /// Field initializers such as nCol = 1 and nRow = 5 run before this body, so the tables
        /// below already use those values: 2 rows for each symptom table and 6 rows for the reflux
        /// result, log and property tables.
        /// </summary>
        public pHDisplayForm()
        {
            newpen = new Pen(Color.Gray, 3f);
            // These tables are static in ModulePublic, so building another form allocates them
            // again and replaces whatever an earlier instance held.
            ModulePublic.szRefluxSymptomCommon = new string[nCol + 1, 6];
            ModulePublic.szRefluxSymptomSI = new string[nCol + 1, 4];
            ModulePublic.szRefluxSymptomSSI = new string[nCol + 1, 4];
            ModulePublic.szRefluxSymptomSAP = new string[nCol + 1, 4];
            ModulePublic.szImpedanceRefluxResult = new string[nRow + 1, 10];
            ModulePublic.PatientLogs = new string[nRow + 1, 6];
            ModulePublic.szRefluxProperty = new string[nRow + 1, 8];
            // The controls exist only after this call. For that reason, everything that reads
            // PictureWave or PicturePH sizes waits until initData, which runs from Load.
            InitializeComponent();
        }

        #region "事件代码"

        #region "窗体初始化"

        /// <summary>
        /// 根据阻抗通道数显示或隐藏阻抗相关按钮
        /// </summary>
        private void ShowImpedanceButton()
        {
            // Bar items take a BarItemVisibility value, while ToolStrip menu items take a bool
            // Visible, so the same yes/no decision is kept in both forms.
            DevExpress.XtraBars.BarItemVisibility visibility;
            bool bVisible = false;
            // Only a count of exactly zero hides the impedance controls; any other count shows
            // them. Load calls this after initData, so the count is the one iniVartable copied
            // from the catheter.
            if (ModulePublic.Impedance_channel_number == 0)
            {
                visibility = DevExpress.XtraBars.BarItemVisibility.Never;
                bVisible = false;
            }
            else
            {
                visibility = DevExpress.XtraBars.BarItemVisibility.Always;
                bVisible = true;
            }
            btnShowMode.Visibility = visibility;
            LQRelux.Visibility = visibility;
            btnMixRelux.Visibility = visibility;
            btnPSPWCorsor.Visibility = visibility;
            btnAddPspw.Visible = bVisible;
            btnDelPspw.Visible = bVisible;
            toolStripMenuItem3.Visible = bVisible;
        }

        /// <summary>
        /// 初始化通道参数和状态栏信息
        /// </summary>
        private void iniVartable(string Pid, string PName, string _Path)
        {
            // Without pH data the scroll range is left alone. Otherwise the second argument is
            // data length minus display_x, which initData has already set to disp_width. For
            // example, 86400 samples and a 1050-pixel plot pass 85400.
            if (ModulePublic.pH_data[0] != null)
            {
                clsClass1.SetHScrollBar(HScrollBar1, Convert.ToInt32(ModulePublic.pH_data[0].Length - ModulePublic.display_x), 0, 1);
            }
            // Resets the view to the first sample, and sets the move step to one screen width.
            ModulePublic.r_dataStart = 0;
            HScrollBar1.Value = 0;
            movelength = disp_width;
            // Channel counts come from the catheter description and are kept in ModulePublic.
            // RunChannels is the pH count plus the impedance count, and initData checks that same
            // sum later.
            ModulePublic.pH_channel_number = ModulePublic.MedPICatheter.PNumber;
            ModulePublic.Impedance_sensor_number = ModulePublic.MedPICatheter.IPotNumber;
            ModulePublic.Impedance_channel_number = ModulePublic.MedPICatheter.INumber;
            ModulePublic.RunChannels = ModulePublic.pH_channel_number + ModulePublic.Impedance_channel_number;
            PatientInformation.Caption = "| 病人编号：" + Pid + "  病人姓名：" + PName;
            FilePath.Caption = "| 文件路径：" + _Path;
        }

        private void pHDisplayForm_Load(object sender, EventArgs e)
        {
            // btnShowMode is forced visible here, but ShowImpedanceButton at the end of Load can
            // hide it again.
            this.WindowState = FormWindowState.Maximized;
            this.KeyPreview = true;
            btnShowMode.Visibility = DevExpress.XtraBars.BarItemVisibility.Always;
            initData();
            // initData has already enabled Timer1 by this point, so the redraw timer runs even
            // when Load returns early here for missing data.
            if (ModulePublic.pH_data[0] == null)
            {
                return;
            }
            // One row per impedance channel and one column per plot pixel. Both sizes come from
            // values initData has just set.
            ClsShowCloundImage.show_BufferImpedance = new float[ModulePublic.Impedance_channel_number, disp_width];
            ClsShowCloundImage.rgbValuesImpedance = null;
            Timer2.Enabled = true;
            // The reflux calculation runs on its own thread, so Load goes on to set the zoom and
            // parameters while it works. IniCalReflux does nothing unless
            // ModulePublic.bCalBaseLine is set.
            System.Threading.Thread calRefluxThread = new System.Threading.Thread(IniCalReflux);
            calRefluxThread.Start();
            //数据少于30分钟时按1分钟显示
            if (ModulePublic.pH_data[0].Length / ModulePublic.Impedance_fz / 60 < 30)
            {
                btnCompress.Caption = "1min";
                ChangeDisplayZoom(btnCompress.Caption);
            }
            else
            {
                ChangeDisplayZoom("Zoom100");
            }
            xmlParamLoad();
            // Runs last so it sees the channel counts set during initData.
            ShowImpedanceButton();
        }

        private void IniCalReflux()
        {
            // Calls the click handler directly with null sender and args, on the thread started in
            // Load.
            if (ModulePublic.bCalBaseLine)
            {
                tspbtnCalReflux_Click(null, null);
            }
        }

        /// <summary>
        /// 初始化绘图对象和分析参数
        /// </summary>
        public void initData()
        {
            // The helper objects are created fresh on each call, so results from a previous load
            // are not carried over.
            clsClass1 = new ClsData();
            clsCloud1 = new clsCloud();
            CMedPHAnalysis = new MedPHAnalysis();
            sToolDisplay.bphBar = true;
            sToolDisplay.bpot = true;
            sToolDisplay.bImpedanceLine = false;
            clsClass1.IniEventDraw();
            ModulePublic.TotalEvent_sum = 0;

            chan_pan = new Pen(Color.Black, 1f);
            chan_pan.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom;
            chan_pan2 = new Pen(Color.Red, 1f);
            chan_pan2.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash;
            pPhBgLine7 = new Pen(Color.Gray, 1f);
            pPhBgLine7.DashStyle = System.Drawing.Drawing2D.DashStyle.DashDot;
            pPhBgLine = new Pen(Color.Aqua, 1f);
            fPhFont = new Font("宋体", 10f, FontStyle.Regular);
            bshPhBrush = new SolidBrush(Color.Gray);
            draw_eat_evert_pen = new Pen(Color.Red, 3f);
            draw_sleep_event_pen = new Pen(Color.Green, 3f);

            // The bitmaps take the picture boxes' sizes at this moment. WaveDrawPic later
            // refreshes the width values but keeps drawing into this same display_bmp.
            iWave_w = PictureWave.Width;
            iWave_h = PictureWave.Height;
            rect = new Rectangle(0, 0, iWave_w, iWave_h);
            display_bmp = new Bitmap(rect.Width, rect.Height);
            rect2 = new Rectangle(0, 0, PicturePH.Width, PicturePH.Height);
            display_pH = new Bitmap(rect2.Width, rect2.Height);
            bSelectBrush = new SolidBrush(Color.FromArgb(255, Color.Red));
            Timer1.Enabled = true;

            // Plot width is the box width minus r_right minus 100. For example, a 1200-pixel box
            // gives 1200 − 50 − 100 = 1050. WaveDrawPic recomputes it the same way on every tick.
            disp_width = PictureWave.Width - r_right - 100;
            NumericX.Maximum = ModulePublic.pH_data_length;
            // Minimum is set before Value, so a plot narrower than at the last load still fits;
            // the maximum is the total data length.
            NumericX.Minimum = disp_width;
            NumericX.Value = disp_width;
            // Each arrow step on NumericX moves by one plot width.
            NumericX.Increment = disp_width;
            ModulePublic.display_x = disp_width;

            // Places the reticle at the middle of the plot plus a 100-pixel offset; for a
            // 1050-pixel plot that is 525 + 100 = 625. Its height leaves 100 pixels at the bottom.
            reticle_x = (float)(disp_width / 2.0 + 100.0);
            reticle_y = 1f;
            reticle_width = 1f;
            reticle_high = iWave_h - 100;
            bCalReflux = false;

            // Picks the divisor from the record length: under 43200 samples gives 1, up to and
            // including 86400 gives 5, and anything longer gives 10. For example, 86400 gives 5
            // and 86401 gives 10.
            if (ModulePublic.pH_data_length < 43200)
            {
                div = 1f;
            }
            else if (ModulePublic.pH_data_length <= 86400)
            {
                div = 5f;
            }
            else
            {
                div = 10f;
            }

            // When isOpenFile is true, Open_datapath is used as a full path. Otherwise it is
            // treated as a name under the phfiles folder next to the executable.
            iniVartable(ModulePublic.current_patient.ID, ModulePublic.current_patient.PatientName,
                isOpenFile ? ModulePublic.Open_datapath : Application.StartupPath + "\\phfiles\\" + ModulePublic.Open_datapath);

            point1 = new Point(0, 0);
            // The gradient runs from the top of PicturePH down to 40 pixels above its bottom edge,
            // fading from MidnightBlue to Red.
            point2 = new Point(0, PicturePH.Height - 40);
            brushd = new System.Drawing.Drawing2D.LinearGradientBrush(point1, point2, Color.MidnightBlue, Color.Red);
            ModulePublic.select_event_num = 0;
            ModulePublic.modification = false;

            // The channel count checked here is the one iniVartable has just copied from the
            // catheter.
            if (ModulePublic.pH_channel_number + ModulePublic.Impedance_channel_number < 1)
            {
                ShowMessage("通道数不符合本仪器要求");
                this.Close();
            }
            clsClass1.biaochi();
            // Must follow the creation of display_bmp, because the cloud view is set up on that
            // bitmap.
            clsCloud1.Initiazation(display_bmp);
            // IniSetHScrollBar runs after iniVartable, so the scroll range it sets replaces the
            // one set there.
            if (!IniSetHScrollBar())
            {
                this.Close();
            }
            SetCursor();
            // When the stored analysis parameters cannot be applied, the analysis settings dialog
            // is opened instead.
            if (!clsClass1.SetAnalyseParameter(true))
            {
                AnalysisSetting_Click();
            }

            if (!string.IsNullOrEmpty(sTreatmentDate))
            {
                // For example, a value of "ABCDEFGH" is shown as "ABCD-EF-GH".
                barStaticItemDay.Caption = "检测时间：" + sTreatmentDate.Substring(0, 4) + "-" + sTreatmentDate.Substring(4, 2) + "-" + sTreatmentDate.Substring(6, 2);
                barStaticItemDay.Visibility = DevExpress.XtraBars.BarItemVisibility.Always;
            }
            else
            {
                barStaticItemDay.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
            }

            // When adjustment parameters are unavailable, both flags are cleared.
            // CalculatedPeakRange needs both flags set before it recomputes channel ranges.
            if (!clsClass1.SetAdjustOhmsParameter(true))
            {
                ModulePublic.bAutoAdjust = false;
                ModulePublic.bAllChannle = false;
            }

            // Clears the start, maximum and step of every stored view, so navigation starts fresh
            // for the new file.
            for (int i = 0; i < ModulePublic.showView.Length; i++)
            {
                ModulePublic.showView[i].iStartIndex = 0;
                ModulePublic.showView[i].iMax = 0;
                ModulePublic.showView[i].iStep = 0;
            }
            bIsStaticCursor = true;
            IniParameters();

            //成人或儿童
            ModulePublic.iAdultOrChild = CMedPHAnalysis.Get_ChildrenState(ModulePublic.MedPICatheter.sCatheterType) ? 1 : 0;
            if (ModulePublic.iAdultOrChild == 1 && ModulePublic.MedPICatheter.sCatheterType == "MS-p1-01" && ModulePublic.current_patient.Age > 10)
            {
                ModulePublic.iAdultOrChild = 0;
            }
            if (ModulePublic.iAdultOrChild == 0)
            {
                ModulePublic.fDeMeesterString = "Demeester评分";
                ModulePublic.fDeMeesterNomal = 14.72f;
            }
            else
            {
                ModulePublic.fDeMeesterString = "Boir-Ochoa评分";
                ModulePublic.fDeMeesterNomal = 11.99f;
            }
            ModulePublic.bRefluxState = false;

            // An empty type, or one that matches this literal after trimming, is replaced with the
            // first entry of szPH_CatheterSpec.
            if (string.IsNullOrEmpty(ModulePublic.MedPICatheter.sCatheterType) || ModulePublic.MedPICatheter.sCatheterType.Trim() == "UNK. **********")
            {
                ModulePublic.MedPICatheter.sCatheterType = ModulePublic.szPH_CatheterSpec[0];
            }

            // ShowImpedanceButton repeats most of this at the end of Load. toolStripSeparator1 is
            // handled only here.
            if (ModulePublic.Impedance_channel_number == 0)
            {
                btnPSPWCorsor.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
                btnAddPspw.Visible = false;
                btnDelPspw.Visible = false;
                toolStripSeparator1.Visible = false;
            }
            else
            {
                btnPSPWCorsor.Visibility = DevExpress.XtraBars.BarItemVisibility.Always;
                btnAddPspw.Visible = true;
                btnDelPspw.Visible = true;
                toolStripSeparator1.Visible = true;
            }
            // Clears the move-filter flag and all four reflux boundary arrays, so nothing from an
            // earlier initData call remains.
            bMoveFiltered = false;
            RlStart = null;
            RlEnd = null;
            RlStart2 = null;
            RlEnd2 = null;
        }

        /// <summary>
        /// 初始化诊断参数
        /// </summary>
        private void IniParameters()
        {
            // MNBI starts as not analysed, with its value set to -1. The diagnosis texts start
            // empty.
            ModulePublic.bMNBIAnalysis = false;
            ModulePublic.fMNBI = -1f;
            ModulePublic.diagnose_Description = "";
            ModulePublic.diagnose_result = "";
            ModulePublic.doctor_advice = "";
        }

        /// <summary>
        /// 初始化滚动条
        /// </summary>
        private bool IniSetHScrollBar()
        {
            // Returning false makes initData close the form.
            if (ModulePublic.pH_data[0] == null)
            {
                ShowMessage("pH检测数据为空", "信息提示");
                return false;
            }
            // The minimum length in samples is the configured minutes × 60 × pH_fz. For example, 2
            // minutes at 50 Hz needs 6000 samples; anything shorter is rejected with a message.
            if (ModulePublic.pH_data[0].Length < ModulePublic.fInvalidAnalysisBeforeTimes * 60f * ModulePublic.pH_fz)
            {
                ShowMessage("数据长度小于" + ModulePublic.fInvalidAnalysisBeforeTimes.ToString() + "分钟，无法打开", "信息提示");
                return false;
            }
            // fdisplayDatalength starts at 64. It falls back to the plot width only if it has been
            // set to zero or below.
            if (fdisplayDatalength <= 0)
            {
                fdisplayDatalength = disp_width;
            }
            // The second argument is the data length minus the displayed length minus 10. For
            // example, 86400 samples with 1050 displayed gives 85340.
            clsClass1.SetHScrollBar(HScrollBar1, Convert.ToInt32(ModulePublic.pH_data[0].Length - fdisplayDatalength - 10), 0, 1);
            return true;
        }

        #endregion

        #region "窗体绘制"

        /// <summary>
        /// Each tick rebuilds the whole frame; there is no partial redraw.
        /// </summary>
        private void Timer1_Tick(object sender, EventArgs e)
        {
            WaveDrawPic();
        }

        /// <summary>
        /// 绘制背景波形  生成bmp
        /// </summary>
        private void WaveDrawPic()
        {
            //绘背景 
            if (disp_width < 0)
            {
                return;
            }
            g = Graphics.FromImage(display_bmp);
            g.PixelOffsetMode = System.Drawing.Drawing2D.PixelOffsetMode.Half;//抗锯齿设置，为了提高性能
            g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighSpeed;
            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.SystemDefault;
            // The bitmap is cleared to white before either drawing mode paints over it.
            g.FillRectangle(Brushes.White, rect);
            // For a box 10 pixels wide or less, only the white clear is done, and nothing is
            // copied to the screen.
            if (PictureWave.Width <= 10)
            {
                g.Dispose();
                return;
            }
            //当参数设置更改时，进行更新                   
            disp_width = PictureWave.Width - r_right - 100;
            iWave_w = PictureWave.Width;
            iWave_h = PictureWave.Height;

            // Either the coordinate and wave view or the cloud image is drawn. The cloud image
            // uses the scroll bar value as its start position.
            if (!ModulePublic.bCloudDisplay)
            {
                ZuobiaoXY(g);
            }
            else
            {
                clsCloud1.CreateCloudBmp(display_bmp, 6, HScrollBar1.Value, display_bmp.Width, ref display_bmp);
            }
            // Drawing goes straight onto the control's surface rather than through its Paint
            // event. A repaint of the control can therefore wipe it until the next timer tick
            // draws it again.
            Graphics newg = PictureWave.CreateGraphics();
            newg.DrawImage(display_bmp, 0, 0);
            newg.Dispose();
        }

        /// <summary>
        /// 计算波形图中的最高值与最低值
        /// </summary>
        /// <param name="istart">计算最高值与最低值的起始位置</param>
        /// <param name="iEnd">计算最高值与最低值的结束位置</param>
        private void CalculatedPeakRange(int istart, int iEnd)
        {
            // An empty or reversed range returns without touching either label.
            if (iEnd <= istart)
            {
                return;
            }
            string str = "";
            // Ranges are recomputed only when both the all-channel flag and the auto-adjust flag
            // are set. Otherwise only label8 is updated.
            if (ModulePublic.bAllChannle && ModulePublic.bAutoAdjust)
            {
                // One buffer is shared by all channels. The inner loop fills all of it for each
                // channel before sorting, so no values from one channel carry into the next.
                double[] noNaNNumArray = new double[(iEnd - istart)];
                int k;
                for (int i = 0; i < ModulePublic.Impedance_channel_number; i++)
                {
                    int n = 0;
                    for (k = istart; k < iEnd; k++)
                    {
                        noNaNNumArray[n] = ModulePublic.P_data[i][k];
                        n++;
                    }
                    // After sorting, the last element is the maximum and the first is the minimum,
                    // and both are cut down to int. For example, [3.7, 1.2, 5.9] sorts to [1.2,
                    // 3.7, 5.9], which gives Max 5 and Min 1.
                    Array.Sort(noNaNNumArray);
                    ModulePublic.BRect[i].MaxValue = (int)noNaNNumArray[noNaNNumArray.Length - 1];
                    ModulePublic.BRect[i].MinValue = (int)noNaNNumArray[0];
                    // label3 collects "max,min; " for each impedance channel in channel order.
                    str = str + ModulePublic.BRect[i].MaxValue.ToString() + "," + ModulePublic.BRect[i].MinValue.ToString() + "; ";
                }
                this.label3.Text = str;
            }
            this.label8.Text = istart.ToString() + "  " + iEnd.ToString();

        }

        #endregion

        #region"绘制好的窗体寻找起始点的参数"

        private long mouse_hover_event = -1;
        private long data_index = 0;
        private bool mouse_down = false;

        /// <summary>
        /// Replaced in initData by 1, 5 or 10, depending on the record length.
        /// </summary>
        private float div = 1;
        private int mouse_x = 0;
        private int mouse_y = 0;
        /// <summary>
        /// Set from the PictureWave width in initData and WaveDrawPic. A negative value stops
        /// WaveDrawPic.
        /// </summary>
        private int disp_width = 0;

        private int room_n = 2;
        private int movelength = 0;

        //rate 参数
        private int iAmp = 1;
        private int ihz = 1;
        #endregion

      
        /// <summary>
        /// 萤幕移动
        /// </summary>
        private int iScreenMove = 0;
        /// <summary>
        /// 滑动模式
        /// </summary>
        private bool bScreenMoveMouseDown = false;



        /// <summary>
        /// 判断要读取文件是否是事件标记
        /// </summary>
        private bool bReadAcidRefluxMark = false;

        /// <summary>
        /// 光标选择
        /// </summary>
        private bool bIsStaticCursor = true;
        /// <summary>
        /// PSPW光标对齐选择
        /// </summary>
        private bool bIsPSPWCursor = false;
        /// <summary>
        /// A separate ClsData object from clsClass1, which initData creates anew on each call.
        /// </summary>
        private ClsData clsData = new ClsData();
        /// <summary>
        /// 判断是否加载好数据
        /// </summary>
        public bool isOpenFile = false;
        /// <summary>
        /// 是否移动滤波处理过了
        /// </summary>
        public bool bMoveFiltered = false;
        private int maxEatLastTime = 0;
        /// <summary>
        /// 是否计算反流和反流性食管炎结论标志
        /// </summary>
        private bool bCalReflux = false;
        private int reluxFlagSelect = 0;
        #region"多通道窗体"
        /** 多通道窗体begin***/
        private int nCol = 1;
        /// <summary>
        /// Read by the constructor body. Because field initializers run first, nRow + 1 = 6 rows
        /// and nCol + 1 = 2 rows are used there.
        /// </summary>
        private int nRow = 5;

        private string[] allPatientInfo = new string[16];

        /// <summary>
        /// Starts at 64. IniSetHScrollBar uses it to shorten the scroll range.
        /// </summary>
        private long fdisplayDatalength = 64;//显示数据长度 

        private long presentIndex = 0;//当前索引 

        /// <summary>
        /// Seven rows, each indexed by channel. The inner arrays stay null until they are assigned.
        /// </summary>
        private int[][] ret_start = new int[7][];//反流起始点start[通道][序号] 
        private int[][] ret_end = new int[7][];//反流终止点end[通道][序号] 
        private int[][] ret_length = new int[7][];//反流长度length[通道][序号] 
        private bool shortDown = false;//按钮下降按下 

        /// <summary>
        /// Both start at -1 before any reflux position is chosen.
        /// </summary>
        private int ret_i = -1;//反流位置下标 i[？] 
        private int ret_l = -1;//第i通道第l个反流位置 
      


        private bool DeleteSelect = false;

        private bool CancelDelete = false;

        private bool hhh = true;

        /// <summary>
        ///  反流性食管病炎标志
        /// </summary>
        private bool bViewAcidRfProperty = false;

        public bool IsClick = false;
        /***多通道窗体end***/

        bool zoomState = false;

        /// <summary>
        /// 删除数据处理
        /// </summary>
        private bool bDeleteDataMark = false;

        private int iDeleteDataMarkMoveLength = 0;
        /// <summary>
        /// 删除数据的起始点
        /// </summary>
        private int iDeleteStartIndex = 0;
        #endregion

        /// <summary>
        /// 50：50压缩
        /// </summary>
        bool bIsCompress = false;

        /// <summary>
        /// 基线迁移模式是否打开
        /// </summary>
        private bool bBaselineChangeMark = false;

        //pspw 光标 滑动模式
        private int ipspwposition = 0;
        private bool bpspwpositionLeft = false;
        private bool bpspwpositionRight = false;
        private bool bpspwdown = false;

        #endregion

        #region"pH_Report"

        /// <summary>
        /// These report forms are built by field initializers, so they exist as soon as this form
        /// is constructed, before InitializeComponent runs.
        /// </summary>
        private PH_Report.FrmMain rptMaindll = new PH_Report.FrmMain();
        private PH_Report.FrmPatientLog rptDiagnosisdll = new PH_Report.FrmPatientLog();
        private PH_Report.FrmAcidReflux rptAcidRefluxdll = new PH_Report.FrmAcidReflux();
        private PH_Report.FormDataAnalysis rptDataAnalysisdll = new PH_Report.FormDataAnalysis();

        private ImpedanceBusiness.PatientBusiness patientBusiness = new ImpedanceBusiness.PatientBusiness();

        private bool bAnalysing = false;
        #endregion
        #region"批量处理"

        private bool RbImpedanceBool = false;


        #endregion

        #region "窗体控件"

        /// <summary>
        /// Container for the designer-created components of this form.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private DevExpress.XtraBars.BarManager barManager1;
        private DevExpress.XtraBars.Bar barTool;
        private DevExpress.XtraBars.BarStaticItem barStaticItem1;
        private DevExpress.XtraBars.BarButtonItem toolbarLink;
        private DevExpress.XtraBars.Bar barMenu;
        private DevExpress.XtraBars.BarSubItem barmenuFile;
        private DevExpress.XtraBars.BarButtonItem submenuOpen;
        private DevExpress.XtraBars.BarButtonItem submenuSaveAs;
        private DevExpress.XtraBars.BarButtonItem submenuExport;
        private DevExpress.XtraBars.BarButtonItem submenuExit;
        private DevExpress.XtraBars.BarSubItem barmenuEdit;
        private DevExpress.XtraBars.BarButtonItem tspMenupHclr;
        private DevExpress.XtraBars.BarButtonItem tspMenuPot;
        private DevExpress.XtraBars.BarButtonItem tspMenuImpedanceLine;
        private DevExpress.XtraBars.BarSubItem barmenuOperate;
        private DevExpress.XtraBars.BarButtonItem barButtonItem1;
        private DevExpress.XtraBars.BarButtonItem barButtonItem2;
        private DevExpress.XtraBars.BarButtonItem barButtonItem3;
        private DevExpress.XtraBars.BarButtonItem barButtonItem4;
        private DevExpress.XtraBars.BarButtonItem barButtonItem5;
        private DevExpress.XtraBars.BarButtonItem barButtonItem6;
        private DevExpress.XtraBars.BarSubItem barmenuSystem;
        private DevExpress.XtraBars.BarButtonItem barButtonItem9;
        private DevExpress.XtraBars.BarButtonItem barButtonItem10;
        private DevExpress.XtraBars.BarButtonItem barButtonItem11;
        private DevExpress.XtraBars.BarButtonItem barButtonItem12;
        private DevExpress.XtraBars.BarButtonItem barButtonItem13;
        private DevExpress.XtraBars.BarButtonItem barButtonItem14;
        private DevExpress.XtraBars.BarButtonItem barButtonItem15;
        private DevExpress.XtraBars.BarButtonItem barButtonItem16;
        private DevExpress.XtraBars.BarButtonItem barButtonItem17;
        private DevExpress.XtraBars.BarButtonItem barButtonItem18;
        private DevExpress.XtraBars.BarButtonItem barButtonItem19;
        private DevExpress.XtraBars.BarSubItem barmenuHelp;
        private DevExpress.XtraBars.BarButtonItem barButtonItem7;
        private DevExpress.XtraBars.BarButtonItem barButtonItem8;
        private DevExpress.XtraBars.Bar barStatus;
        private DevExpress.XtraBars.BarStaticItem PatientInformation;
        private DevExpress.XtraBars.BarStaticItem FilePath;
        private DevExpress.XtraBars.BarDockControl barDockControlTop;
        private DevExpress.XtraBars.BarDockControl barDockControlBottom;
        private DevExpress.XtraBars.BarDockControl barDockControlLeft;
        private DevExpress.XtraBars.BarDockControl barDockControlRight;
        private DevExpress.XtraEditors.PanelControl pnlData;
        internal System.Windows.Forms.Panel Panel2;
        /// <summary>
        /// Its size sets display_bmp, disp_width and the reticle in initData, and it receives each
        /// frame that WaveDrawPic copies.
        /// </summary>
        internal System.Windows.Forms.PictureBox PictureWave;
        /// <summary>
        /// Its range is set by SetHScrollBar in iniVartable and then in IniSetHScrollBar. Its value
        /// is the start position for the cloud image.
        /// </summary>
        internal System.Windows.Forms.HScrollBar HScrollBar1;
        internal System.Windows.Forms.Panel Panel1;
        /// <summary>
        /// Its size sets the display_pH bitmap and the gradient end point in initData.
        /// </summary>
        internal System.Windows.Forms.PictureBox PicturePH;
        internal System.Windows.Forms.Panel Panel3;
        internal System.Windows.Forms.Label Label7;
        internal System.Windows.Forms.Label Label6;
        internal System.Windows.Forms.Label Label5;
        internal System.Windows.Forms.TrackBar TrackBar1;
        internal System.Windows.Forms.Button btnRun;
        private DevExpress.XtraBars.BarLargeButtonItem btnOpenFile;
        private DevExpress.XtraBars.BarLargeButtonItem btnSaveAs;
        private DevExpress.XtraBars.BarLargeButtonItem btnExit;
        private DevExpress.XtraBars.BarLargeButtonItem btnAnalyse;
        private DevExpress.XtraBars.BarLargeButtonItem btnEvent;
        private DevExpress.XtraBars.BarLargeButtonItem btnPH;
        private DevExpress.XtraBars.BarLargeButtonItem btnLarge;
        private DevExpress.XtraBars.BarLargeButtonItem btnSmall;
        private DevExpress.XtraBars.BarLargeButtonItem btn100;
        private DevExpress.XtraBars.BarLargeButtonItem btnCompress;
        private DevExpress.XtraBars.BarLargeButtonItem btnCreateReport;
        private DevExpress.XtraBars.BarLargeButtonItem btnPrint;
        /// <summary>
        /// Enabled at the end of the drawing setup in initData; each tick redraws the wave view.
        /// </summary>
        internal System.Windows.Forms.Timer Timer1;
        /// <summary>
        /// Its maximum is the total data length, and its minimum, value and step are all the plot
        /// width.
        /// </summary>
        internal System.Windows.Forms.NumericUpDown NumericX;
        internal System.Windows.Forms.Button Button2;
        internal System.Windows.Forms.Label Label2;
        /// <summary>
        /// Enabled in Load only after pH data has been found.
        /// </summary>
        internal System.Windows.Forms.Timer Timer2;
        internal System.Windows.Forms.Timer THScrollBar_Add;
        internal System.Windows.Forms.Timer Timer3;
        internal System.Windows.Forms.ContextMenuStrip cmsInput;
        internal System.Windows.Forms.ToolStripMenuItem InputPicture;
        internal System.Windows.Forms.ToolStripMenuItem DeletePicture;
        private DevExpress.XtraBars.BarSubItem barSubItem1;
        private DevExpress.XtraBars.BarButtonItem btnItemAnalyseSet;
        private DevExpress.XtraBars.BarButtonItem btnItemAutoAnalyse;
        private DevExpress.XtraBars.BarButtonItem btnItemManualAnalyse;
        private DevExpress.XtraBars.BarSubItem barSubItem2;
        private DevExpress.XtraBars.BarButtonItem btnItemAnalyseResult;
        private DevExpress.XtraBars.BarButtonItem btnItemDiagnosis;
        private DevExpress.XtraBars.BarButtonItem btnItemRegurgitation;
        private DevExpress.XtraBars.BarSubItem barSubItem3;
        private DevExpress.XtraBars.BarButtonItem btnItemPrint;
        private DevExpress.XtraBars.BarButtonItem btnItemPrintSet;
        private DevExpress.XtraBars.BarSubItem barSubItem4;
        private DevExpress.XtraBars.BarButtonItem btnHelp;
        private DevExpress.XtraBars.BarButtonItem btnItemAbout;
        private DevExpress.XtraBars.BarStaticItem barStaticItem2;
        private DevExpress.XtraBars.BarStaticItem tspStatusLabelTest;
        private DevExpress.XtraBars.BarStaticItem barStaticItem4;
        internal System.Windows.Forms.ToolTip ToolTip1;
        internal System.Windows.Forms.Label Label1;
        private DevExpress.XtraBars.BarButtonItem btnCloud;
        private DevExpress.XtraBars.BarSubItem barSubItem5;
        private DevExpress.XtraBars.BarButtonItem barBtnInputPicture;
        private DevExpress.XtraBars.BarButtonItem barBtnDelPicture;
        /// <summary>
        /// Shown only when sTreatmentDate is not empty.
        /// </summary>
        private DevExpress.XtraBars.BarStaticItem barStaticItemDay;
        private DevExpress.XtraBars.BarStaticItem barStaticItemTemperature;
        private DevExpress.XtraBars.BarLargeButtonItem btnPictureCut;
        private DevExpress.XtraBars.BarLargeButtonItem btnPSPW;
        private DevExpress.XtraBars.BarLargeButtonItem barLargeButtonItem2;
        private DevExpress.XtraBars.BarLargeButtonItem btn_DeleteLargeButton;
        private System.Windows.Forms.ToolStripMenuItem tspDeleteCurrentData;
        private System.Windows.Forms.ToolStripSeparator toolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem 插入日志ToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem AddDailyNote;
        private System.Windows.Forms.ToolStripMenuItem 进餐ToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem 卧位ToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem 吃药ToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem 恶心ToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem 嗳气ToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem 咽部不适ToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem 咳嗽ToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem 反酸ToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem 自定义ToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator toolStripMenuItem2;
        private System.Windows.Forms.ToolStripMenuItem delEvent;
        internal System.Windows.Forms.Timer tm_event;
        private DevExpress.XtraBars.BarSubItem barSubItemRate;
        private DevExpress.XtraBars.PopupMenu pmRate;
        private DevExpress.XtraBars.BarButtonItem barButtonItem_1min;
        private DevExpress.XtraBars.BarButtonItem barButtonItem_30s;
        private DevExpress.XtraBars.BarButtonItem barButtonItem_5min;
        private DevExpress.XtraBars.BarButtonItem barButtonItem_ALL;
        private DevExpress.XtraBars.BarButtonItem barButtonItem_2min;
        private DevExpress.XtraBars.BarButtonItem barButtonItem_10min;
        private DevExpress.XtraBars.BarButtonItem barButtonItem_15min;
        private DevExpress.XtraBars.BarButtonItem barButtonItem_30min;
        private DevExpress.XtraBars.BarButtonItem barButtonItem_1hour;
        private DevExpress.XtraBars.BarButtonItem barButtonItem_4hour;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label8;
        private DevExpress.XtraBars.BarLargeButtonItem btnFlagSelect;
        private DevExpress.XtraBars.BarLargeButtonItem btnReluxLeft;
        private DevExpress.XtraBars.BarLargeButtonItem btnReluxRight;
        private DevExpress.XtraBars.PopupMenu pmFlag;
        private DevExpress.XtraBars.BarButtonItem LQRelux;
        private DevExpress.XtraBars.BarButtonItem btnMixRelux;
        private DevExpress.XtraBars.BarButtonItem btnPHRelux;
        private DevExpress.XtraBars.BarButtonItem AllRelux;
        private DevExpress.XtraBars.BarLargeButtonItem btnLastView;
        private DevExpress.XtraBars.BarLargeButtonItem btnToggleView;
        private DevExpress.XtraBars.BarLargeButtonItem btnShowMode;
        private DevExpress.XtraBars.BarButtonItem btnEventFlag;
        private DevExpress.XtraBars.BarCheckItem barCheckItem1;
        private DevExpress.XtraBars.BarButtonItem btnTurnPage;
        private DevExpress.XtraBars.PopupMenu pmCorsor;
        private DevExpress.XtraBars.BarButtonItem btnStaticCorsor;
        private DevExpress.XtraBars.BarButtonItem btnDynamicCorsor;
        private DevExpress.XtraBars.BarLargeButtonItem btnCursor;
        private DevExpress.XtraBars.BarButtonItem btnFileVersions;
        private System.Windows.Forms.ToolStripMenuItem tspDeleteCurrentDataCancel;
        private DevExpress.XtraBars.BarLargeButtonItem btnMean;
        private System.Windows.Forms.ToolStripMenuItem 喝水ToolStripMenuItem;
        private DevExpress.XtraBars.BarButtonItem btnPSPWCorsor;
        private System.Windows.Forms.ToolStripSeparator toolStripMenuItem3;
        private System.Windows.Forms.ToolStripMenuItem btnAddPspw;
        private System.Windows.Forms.ToolStripMenuItem btnDelPspw;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripMenuItem tsbBaselineChange;
        private System.Windows.Forms.ToolStripMenuItem tsbMoveFilter;
        private DevExpress.XtraBars.BarButtonItem barExportExcel;

        #endregion

    }
}
