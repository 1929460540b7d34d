using System.Windows.Forms;

namespace Impedance
{
	public partial class pHDisplayForm : DevExpress.XtraEditors.XtraForm
	{
		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer. Do not modify it using the code editor.
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(pHDisplayForm));
			barManager1 = new DevExpress.XtraBars.BarManager(components);
			barTool = new DevExpress.XtraBars.Bar();
			btnOpenFile = new DevExpress.XtraBars.BarLargeButtonItem();
			btnSaveAs = new DevExpress.XtraBars.BarLargeButtonItem();
			btnShowMode = new DevExpress.XtraBars.BarLargeButtonItem();
			btnPH = new DevExpress.XtraBars.BarLargeButtonItem();
			btnLastView = new DevExpress.XtraBars.BarLargeButtonItem();
			btnToggleView = new DevExpress.XtraBars.BarLargeButtonItem();
			btnMean = new DevExpress.XtraBars.BarLargeButtonItem();
			btnCursor = new DevExpress.XtraBars.BarLargeButtonItem();
			pmCorsor = new DevExpress.XtraBars.PopupMenu(components);
			btnStaticCorsor = new DevExpress.XtraBars.BarButtonItem();
			btnDynamicCorsor = new DevExpress.XtraBars.BarButtonItem();
			btnPSPWCorsor = new DevExpress.XtraBars.BarButtonItem();
			btnReluxLeft = new DevExpress.XtraBars.BarLargeButtonItem();
			btnReluxRight = new DevExpress.XtraBars.BarLargeButtonItem();
			btnFlagSelect = new DevExpress.XtraBars.BarLargeButtonItem();
			pmFlag = new DevExpress.XtraBars.PopupMenu(components);
			AllRelux = new DevExpress.XtraBars.BarButtonItem();
			LQRelux = new DevExpress.XtraBars.BarButtonItem();
			btnMixRelux = new DevExpress.XtraBars.BarButtonItem();
			btnPHRelux = new DevExpress.XtraBars.BarButtonItem();
			btnEventFlag = new DevExpress.XtraBars.BarButtonItem();
			btnTurnPage = new DevExpress.XtraBars.BarButtonItem();
			btnLarge = new DevExpress.XtraBars.BarLargeButtonItem();
			btnSmall = new DevExpress.XtraBars.BarLargeButtonItem();
			btn100 = new DevExpress.XtraBars.BarLargeButtonItem();
			btnCompress = new DevExpress.XtraBars.BarLargeButtonItem();
			pmRate = new DevExpress.XtraBars.PopupMenu(components);
			barButtonItem_ALL = new DevExpress.XtraBars.BarButtonItem();
			barButtonItem_30s = new DevExpress.XtraBars.BarButtonItem();
			barButtonItem_1min = new DevExpress.XtraBars.BarButtonItem();
			barButtonItem_2min = new DevExpress.XtraBars.BarButtonItem();
			barButtonItem_5min = new DevExpress.XtraBars.BarButtonItem();
			barButtonItem_10min = new DevExpress.XtraBars.BarButtonItem();
			barButtonItem_15min = new DevExpress.XtraBars.BarButtonItem();
			barButtonItem_30min = new DevExpress.XtraBars.BarButtonItem();
			barButtonItem_1hour = new DevExpress.XtraBars.BarButtonItem();
			barButtonItem_4hour = new DevExpress.XtraBars.BarButtonItem();
			btn_DeleteLargeButton = new DevExpress.XtraBars.BarLargeButtonItem();
			btnEvent = new DevExpress.XtraBars.BarLargeButtonItem();
			btnAnalyse = new DevExpress.XtraBars.BarLargeButtonItem();
			btnPictureCut = new DevExpress.XtraBars.BarLargeButtonItem();
			btnCreateReport = new DevExpress.XtraBars.BarLargeButtonItem();
			btnPrint = new DevExpress.XtraBars.BarLargeButtonItem();
			btnExit = new DevExpress.XtraBars.BarLargeButtonItem();
			barMenu = new DevExpress.XtraBars.Bar();
			barmenuFile = new DevExpress.XtraBars.BarSubItem();
			submenuOpen = new DevExpress.XtraBars.BarButtonItem();
			submenuSaveAs = new DevExpress.XtraBars.BarButtonItem();
			barExportExcel = new DevExpress.XtraBars.BarButtonItem();
			submenuExport = new DevExpress.XtraBars.BarButtonItem();
			btnFileVersions = new DevExpress.XtraBars.BarButtonItem();
			submenuExit = new DevExpress.XtraBars.BarButtonItem();
			barmenuEdit = new DevExpress.XtraBars.BarSubItem();
			tspMenuPot = new DevExpress.XtraBars.BarButtonItem();
			tspMenupHclr = new DevExpress.XtraBars.BarButtonItem();
			tspMenuImpedanceLine = new DevExpress.XtraBars.BarButtonItem();
			btnCloud = new DevExpress.XtraBars.BarButtonItem();
			barSubItem1 = new DevExpress.XtraBars.BarSubItem();
			btnItemAnalyseSet = new DevExpress.XtraBars.BarButtonItem();
			btnItemAutoAnalyse = new DevExpress.XtraBars.BarButtonItem();
			barSubItem5 = new DevExpress.XtraBars.BarSubItem();
			barBtnInputPicture = new DevExpress.XtraBars.BarButtonItem();
			barBtnDelPicture = new DevExpress.XtraBars.BarButtonItem();
			barSubItem2 = new DevExpress.XtraBars.BarSubItem();
			btnItemAnalyseResult = new DevExpress.XtraBars.BarButtonItem();
			btnItemDiagnosis = new DevExpress.XtraBars.BarButtonItem();
			btnItemRegurgitation = new DevExpress.XtraBars.BarButtonItem();
			barSubItem3 = new DevExpress.XtraBars.BarSubItem();
			btnItemPrint = new DevExpress.XtraBars.BarButtonItem();
			btnItemPrintSet = new DevExpress.XtraBars.BarButtonItem();
			barSubItem4 = new DevExpress.XtraBars.BarSubItem();
			btnHelp = new DevExpress.XtraBars.BarButtonItem();
			btnItemAbout = new DevExpress.XtraBars.BarButtonItem();
			barStatus = new DevExpress.XtraBars.Bar();
			PatientInformation = new DevExpress.XtraBars.BarStaticItem();
			FilePath = new DevExpress.XtraBars.BarStaticItem();
			barStaticItemDay = new DevExpress.XtraBars.BarStaticItem();
			barStaticItemTemperature = new DevExpress.XtraBars.BarStaticItem();
			barStaticItem2 = new DevExpress.XtraBars.BarStaticItem();
			tspStatusLabelTest = new DevExpress.XtraBars.BarStaticItem();
			barDockControlTop = new DevExpress.XtraBars.BarDockControl();
			barDockControlBottom = new DevExpress.XtraBars.BarDockControl();
			barDockControlLeft = new DevExpress.XtraBars.BarDockControl();
			barDockControlRight = new DevExpress.XtraBars.BarDockControl();
			toolbarLink = new DevExpress.XtraBars.BarButtonItem();
			barmenuOperate = new DevExpress.XtraBars.BarSubItem();
			barButtonItem1 = new DevExpress.XtraBars.BarButtonItem();
			barButtonItem2 = new DevExpress.XtraBars.BarButtonItem();
			barButtonItem3 = new DevExpress.XtraBars.BarButtonItem();
			barButtonItem4 = new DevExpress.XtraBars.BarButtonItem();
			barButtonItem5 = new DevExpress.XtraBars.BarButtonItem();
			barButtonItem6 = new DevExpress.XtraBars.BarButtonItem();
			barmenuSystem = new DevExpress.XtraBars.BarSubItem();
			barButtonItem9 = new DevExpress.XtraBars.BarButtonItem();
			barButtonItem10 = new DevExpress.XtraBars.BarButtonItem();
			barButtonItem11 = new DevExpress.XtraBars.BarButtonItem();
			barButtonItem12 = new DevExpress.XtraBars.BarButtonItem();
			barButtonItem13 = new DevExpress.XtraBars.BarButtonItem();
			barButtonItem14 = new DevExpress.XtraBars.BarButtonItem();
			barButtonItem15 = new DevExpress.XtraBars.BarButtonItem();
			barButtonItem16 = new DevExpress.XtraBars.BarButtonItem();
			barButtonItem17 = new DevExpress.XtraBars.BarButtonItem();
			barButtonItem18 = new DevExpress.XtraBars.BarButtonItem();
			barButtonItem19 = new DevExpress.XtraBars.BarButtonItem();
			barmenuHelp = new DevExpress.XtraBars.BarSubItem();
			barButtonItem7 = new DevExpress.XtraBars.BarButtonItem();
			barButtonItem8 = new DevExpress.XtraBars.BarButtonItem();
			barStaticItem1 = new DevExpress.XtraBars.BarStaticItem();
			btnItemManualAnalyse = new DevExpress.XtraBars.BarButtonItem();
			btnPSPW = new DevExpress.XtraBars.BarLargeButtonItem();
			barSubItemRate = new DevExpress.XtraBars.BarSubItem();
			barCheckItem1 = new DevExpress.XtraBars.BarCheckItem();
			pnlData = new DevExpress.XtraEditors.PanelControl();
			Panel2 = new System.Windows.Forms.Panel();
			label8 = new System.Windows.Forms.Label();
			Label2 = new System.Windows.Forms.Label();
			NumericX = new System.Windows.Forms.NumericUpDown();
			Label1 = new System.Windows.Forms.Label();
			Button2 = new System.Windows.Forms.Button();
			label4 = new System.Windows.Forms.Label();
			label3 = new System.Windows.Forms.Label();
			PictureWave = new System.Windows.Forms.PictureBox();
			cmsInput = new System.Windows.Forms.ContextMenuStrip(components);
			InputPicture = new System.Windows.Forms.ToolStripMenuItem();
			DeletePicture = new System.Windows.Forms.ToolStripMenuItem();
			toolStripMenuItem1 = new System.Windows.Forms.ToolStripSeparator();
			插入日志ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			AddDailyNote = new System.Windows.Forms.ToolStripMenuItem();
			卧位ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			进餐ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			喝水ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			吃药ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			恶心ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			嗳气ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			咽部不适ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			咳嗽ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			反酸ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			自定义ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			delEvent = new System.Windows.Forms.ToolStripMenuItem();
			toolStripMenuItem2 = new System.Windows.Forms.ToolStripSeparator();
			tspDeleteCurrentData = new System.Windows.Forms.ToolStripMenuItem();
			tspDeleteCurrentDataCancel = new System.Windows.Forms.ToolStripMenuItem();
			toolStripMenuItem3 = new System.Windows.Forms.ToolStripSeparator();
			btnAddPspw = new System.Windows.Forms.ToolStripMenuItem();
			btnDelPspw = new System.Windows.Forms.ToolStripMenuItem();
			toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
			tsbBaselineChange = new System.Windows.Forms.ToolStripMenuItem();
			tsbMoveFilter = new System.Windows.Forms.ToolStripMenuItem();
			HScrollBar1 = new System.Windows.Forms.HScrollBar();
			Panel1 = new System.Windows.Forms.Panel();
			PicturePH = new System.Windows.Forms.PictureBox();
			Panel3 = new System.Windows.Forms.Panel();
			Label7 = new System.Windows.Forms.Label();
			Label6 = new System.Windows.Forms.Label();
			Label5 = new System.Windows.Forms.Label();
			TrackBar1 = new System.Windows.Forms.TrackBar();
			btnRun = new System.Windows.Forms.Button();
			Timer1 = new System.Windows.Forms.Timer(components);
			Timer2 = new System.Windows.Forms.Timer(components);
			THScrollBar_Add = new System.Windows.Forms.Timer(components);
			Timer3 = new System.Windows.Forms.Timer(components);
			barStaticItem4 = new DevExpress.XtraBars.BarStaticItem();
			ToolTip1 = new System.Windows.Forms.ToolTip(components);
			barLargeButtonItem2 = new DevExpress.XtraBars.BarLargeButtonItem();
			tm_event = new System.Windows.Forms.Timer(components);
			((System.ComponentModel.ISupportInitialize)barManager1).BeginInit();
			((System.ComponentModel.ISupportInitialize)pmCorsor).BeginInit();
			((System.ComponentModel.ISupportInitialize)pmFlag).BeginInit();
			((System.ComponentModel.ISupportInitialize)pmRate).BeginInit();
			((System.ComponentModel.ISupportInitialize)pnlData).BeginInit();
			pnlData.SuspendLayout();
			Panel2.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)NumericX).BeginInit();
			((System.ComponentModel.ISupportInitialize)PictureWave).BeginInit();
			cmsInput.SuspendLayout();
			Panel1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)PicturePH).BeginInit();
			Panel3.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)TrackBar1).BeginInit();
			SuspendLayout();
			// 
			// barManager1
			// 
			barManager1.AllowCustomization = false;
			barManager1.AllowMoveBarOnToolbar = false;
			barManager1.AllowQuickCustomization = false;
			barManager1.AllowShowToolbarsPopup = false;
			barManager1.Bars.AddRange(new DevExpress.XtraBars.Bar[] { barTool, barMenu, barStatus });
			barManager1.DockControls.Add(barDockControlTop);
			barManager1.DockControls.Add(barDockControlBottom);
			barManager1.DockControls.Add(barDockControlLeft);
			barManager1.DockControls.Add(barDockControlRight);
			barManager1.Form = this;
			barManager1.Items.AddRange(new DevExpress.XtraBars.BarItem[] { toolbarLink, barmenuEdit, barmenuOperate, barmenuSystem, barmenuHelp, barmenuFile, submenuOpen, submenuSaveAs, submenuExport, submenuExit, tspMenupHclr, tspMenuPot, tspMenuImpedanceLine, barButtonItem1, barButtonItem2, barButtonItem3, barButtonItem4, barButtonItem5, barButtonItem6, PatientInformation, FilePath, barButtonItem7, barButtonItem8, barButtonItem9, barButtonItem10, barButtonItem11, barButtonItem12, barButtonItem13, barButtonItem14, barButtonItem15, barButtonItem16, barButtonItem17, barButtonItem18, barButtonItem19, barStaticItem1, btnOpenFile, btnSaveAs, btnExit, btnAnalyse, btnEvent, btnPH, btnLarge, btnSmall, btn100, btnCompress, btnCreateReport, btnPrint, barSubItem1, barSubItem2, barSubItem3, barSubItem4, btnItemAnalyseSet, btnItemAutoAnalyse, btnItemManualAnalyse, btnItemAnalyseResult, btnItemDiagnosis, btnItemRegurgitation, btnItemPrint, btnItemPrintSet, btnHelp, btnItemAbout, barStaticItem2, tspStatusLabelTest, btnCloud, barSubItem5, barBtnInputPicture, barBtnDelPicture, barStaticItemDay, barStaticItemTemperature, btnPSPW, btnPictureCut, btn_DeleteLargeButton, barSubItemRate, barButtonItem_1min, barButtonItem_30s, barButtonItem_5min, barButtonItem_ALL, barButtonItem_2min, barButtonItem_10min, barButtonItem_15min, barButtonItem_30min, barButtonItem_1hour, barButtonItem_4hour, btnFlagSelect, btnReluxLeft, btnReluxRight, LQRelux, btnMixRelux, btnPHRelux, AllRelux, btnLastView, btnToggleView, btnShowMode, barCheckItem1, btnEventFlag, btnTurnPage, btnStaticCorsor, btnDynamicCorsor, btnCursor, btnFileVersions, btnMean, btnPSPWCorsor, barExportExcel });
			barManager1.MainMenu = barMenu;
			barManager1.MaxItemId = 145;
			barManager1.OptionsStubGlyphs.AllowStubGlyphs = DevExpress.Utils.DefaultBoolean.False;
			barManager1.StatusBar = barStatus;
			// 
			// barTool
			// 
			barTool.BarName = "Tools";
			barTool.DockCol = 0;
			barTool.DockRow = 1;
			barTool.DockStyle = DevExpress.XtraBars.BarDockStyle.Top;
			barTool.FloatLocation = new System.Drawing.Point(323, 175);
			barTool.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] { new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, btnOpenFile, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, btnPH, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, btnSaveAs, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), new DevExpress.XtraBars.LinkPersistInfo(btnShowMode), new DevExpress.XtraBars.LinkPersistInfo(btnLastView), new DevExpress.XtraBars.LinkPersistInfo(btnToggleView), new DevExpress.XtraBars.LinkPersistInfo(btnMean), new DevExpress.XtraBars.LinkPersistInfo(btnCursor), new DevExpress.XtraBars.LinkPersistInfo(btnReluxLeft), new DevExpress.XtraBars.LinkPersistInfo(btnReluxRight), new DevExpress.XtraBars.LinkPersistInfo(btnFlagSelect), new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, btnLarge, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, btnSmall, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, btn100, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, btnCompress, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), new DevExpress.XtraBars.LinkPersistInfo(btn_DeleteLargeButton), new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, btnEvent, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, btnAnalyse, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), new DevExpress.XtraBars.LinkPersistInfo(btnPictureCut), new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, btnCreateReport, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, btnPrint, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, btnExit, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph) });
			barTool.OptionsBar.AllowQuickCustomization = false;
			barTool.OptionsBar.DisableClose = true;
			barTool.OptionsBar.DisableCustomization = true;
			barTool.OptionsBar.DrawDragBorder = false;
			barTool.OptionsBar.UseWholeRow = true;
			barTool.Text = "Tools";
			// 
			// btnOpenFile
			// 
			btnOpenFile.Caption = "打开";
			btnOpenFile.Id = 70;
			btnOpenFile.ImageOptions.Image = (System.Drawing.Image)resources.GetObject("btnOpenFile.ImageOptions.Image");
			btnOpenFile.ImageOptions.LargeImage = (System.Drawing.Image)resources.GetObject("btnOpenFile.ImageOptions.LargeImage");
			btnOpenFile.Name = "btnOpenFile";
			btnOpenFile.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnOpenFile_ItemClick);
			// 
			// btnSaveAs
			// 
			btnSaveAs.AllowHtmlText = DevExpress.Utils.DefaultBoolean.False;
			btnSaveAs.Border = DevExpress.XtraEditors.Controls.BorderStyles.Default;
			btnSaveAs.Caption = "保存";
			btnSaveAs.Id = 71;
			btnSaveAs.ImageOptions.Image = (System.Drawing.Image)resources.GetObject("btnSaveAs.ImageOptions.Image");
			btnSaveAs.ImageOptions.LargeImage = (System.Drawing.Image)resources.GetObject("btnSaveAs.ImageOptions.LargeImage");
			btnSaveAs.Name = "btnSaveAs";
			btnSaveAs.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnSaveAs_ItemClick);
			// 
			// btnShowMode
			// 
			btnShowMode.Caption = "云图";
			btnShowMode.Id = 132;
			btnShowMode.ImageOptions.Image = (System.Drawing.Image)resources.GetObject("btnShowMode.ImageOptions.Image");
			btnShowMode.ImageOptions.LargeImage = (System.Drawing.Image)resources.GetObject("btnShowMode.ImageOptions.LargeImage");
			btnShowMode.Name = "btnShowMode";
			btnShowMode.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnShowMode_ItemClick);
			// 
			// btnPH
			// 
			btnPH.Border = DevExpress.XtraEditors.Controls.BorderStyles.Default;
			btnPH.Caption = "pH图";
			btnPH.Id = 75;
			btnPH.ImageOptions.Image = (System.Drawing.Image)resources.GetObject("btnPH.ImageOptions.Image");
			btnPH.ImageOptions.LargeImage = (System.Drawing.Image)resources.GetObject("btnPH.ImageOptions.LargeImage");
			btnPH.Name = "btnPH";
			btnPH.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnPH_ItemClick);
			// 
			// btnLastView
			// 
			btnLastView.Caption = "上一页";
			btnLastView.Id = 130;
			btnLastView.ImageOptions.Image = (System.Drawing.Image)resources.GetObject("btnLastView.ImageOptions.Image");
			btnLastView.ImageOptions.LargeImage = (System.Drawing.Image)resources.GetObject("btnLastView.ImageOptions.LargeImage");
			btnLastView.Name = "btnLastView";
			btnLastView.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnLastView_ItemClick);
			// 
			// btnToggleView
			// 
			btnToggleView.Border = DevExpress.XtraEditors.Controls.BorderStyles.Default;
			btnToggleView.Caption = "视图切换";
			btnToggleView.Id = 131;
			btnToggleView.ImageOptions.Image = (System.Drawing.Image)resources.GetObject("btnToggleView.ImageOptions.Image");
			btnToggleView.ImageOptions.LargeImage = (System.Drawing.Image)resources.GetObject("btnToggleView.ImageOptions.LargeImage");
			btnToggleView.Name = "btnToggleView";
			btnToggleView.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnToggleView_ItemClick);
			// 
			// btnMean
			// 
			btnMean.Caption = "标尺测量";
			btnMean.Id = 142;
			btnMean.ImageOptions.Image = (System.Drawing.Image)resources.GetObject("btnMean.ImageOptions.Image");
			btnMean.ImageOptions.LargeImage = (System.Drawing.Image)resources.GetObject("btnMean.ImageOptions.LargeImage");
			btnMean.Name = "btnMean";
			btnMean.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnMean_ItemClick);
			// 
			// btnCursor
			// 
			btnCursor.ActAsDropDown = true;
			btnCursor.Border = DevExpress.XtraEditors.Controls.BorderStyles.Default;
			btnCursor.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.DropDown;
			btnCursor.Caption = "静态游标";
			btnCursor.DropDownControl = pmCorsor;
			btnCursor.Id = 140;
			btnCursor.ImageOptions.Image = (System.Drawing.Image)resources.GetObject("btnCursor.ImageOptions.Image");
			btnCursor.ImageOptions.LargeImage = (System.Drawing.Image)resources.GetObject("btnCursor.ImageOptions.LargeImage");
			btnCursor.Name = "btnCursor";
			// 
			// pmCorsor
			// 
			pmCorsor.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] { new DevExpress.XtraBars.LinkPersistInfo(btnStaticCorsor), new DevExpress.XtraBars.LinkPersistInfo(btnDynamicCorsor), new DevExpress.XtraBars.LinkPersistInfo(btnPSPWCorsor) });
			pmCorsor.Manager = barManager1;
			pmCorsor.Name = "pmCorsor";
			// 
			// btnStaticCorsor
			// 
			btnStaticCorsor.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check;
			btnStaticCorsor.Caption = "静态游标";
			btnStaticCorsor.Down = true;
			btnStaticCorsor.Id = 138;
			btnStaticCorsor.Name = "btnStaticCorsor";
			btnStaticCorsor.Tag = "0";
			btnStaticCorsor.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnCursor_ItemClick);
			// 
			// btnDynamicCorsor
			// 
			btnDynamicCorsor.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check;
			btnDynamicCorsor.Caption = "动态游标";
			btnDynamicCorsor.Id = 139;
			btnDynamicCorsor.Name = "btnDynamicCorsor";
			btnDynamicCorsor.Tag = "1";
			btnDynamicCorsor.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnCursor_ItemClick);
			// 
			// btnPSPWCorsor
			// 
			btnPSPWCorsor.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check;
			btnPSPWCorsor.Caption = "PSPW游标";
			btnPSPWCorsor.Id = 143;
			btnPSPWCorsor.Name = "btnPSPWCorsor";
			btnPSPWCorsor.Tag = "2";
			btnPSPWCorsor.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnCursor_ItemClick);
			// 
			// btnReluxLeft
			// 
			btnReluxLeft.Caption = "向左";
			btnReluxLeft.Id = 124;
			btnReluxLeft.ImageOptions.Image = (System.Drawing.Image)resources.GetObject("btnReluxLeft.ImageOptions.Image");
			btnReluxLeft.ImageOptions.LargeImage = (System.Drawing.Image)resources.GetObject("btnReluxLeft.ImageOptions.LargeImage");
			btnReluxLeft.Name = "btnReluxLeft";
			btnReluxLeft.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnReluxLeft_ItemClick);
			// 
			// btnReluxRight
			// 
			btnReluxRight.Caption = "向右";
			btnReluxRight.Id = 125;
			btnReluxRight.ImageOptions.Image = (System.Drawing.Image)resources.GetObject("btnReluxRight.ImageOptions.Image");
			btnReluxRight.ImageOptions.LargeImage = (System.Drawing.Image)resources.GetObject("btnReluxRight.ImageOptions.LargeImage");
			btnReluxRight.Name = "btnReluxRight";
			btnReluxRight.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnReluxRight_ItemClick);
			// 
			// btnFlagSelect
			// 
			btnFlagSelect.ActAsDropDown = true;
			btnFlagSelect.Border = DevExpress.XtraEditors.Controls.BorderStyles.Default;
			btnFlagSelect.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.DropDown;
			btnFlagSelect.Caption = "全部反流";
			btnFlagSelect.DropDownControl = pmFlag;
			btnFlagSelect.Id = 123;
			btnFlagSelect.ImageOptions.Image = (System.Drawing.Image)resources.GetObject("btnFlagSelect.ImageOptions.Image");
			btnFlagSelect.ImageOptions.LargeImage = (System.Drawing.Image)resources.GetObject("btnFlagSelect.ImageOptions.LargeImage");
			btnFlagSelect.Name = "btnFlagSelect";
			// 
			// pmFlag
			// 
			pmFlag.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] { new DevExpress.XtraBars.LinkPersistInfo(AllRelux), new DevExpress.XtraBars.LinkPersistInfo(LQRelux), new DevExpress.XtraBars.LinkPersistInfo(btnMixRelux), new DevExpress.XtraBars.LinkPersistInfo(btnPHRelux), new DevExpress.XtraBars.LinkPersistInfo(btnEventFlag), new DevExpress.XtraBars.LinkPersistInfo(btnTurnPage) });
			pmFlag.Manager = barManager1;
			pmFlag.Name = "pmFlag";
			// 
			// AllRelux
			// 
			AllRelux.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check;
			AllRelux.Caption = "全部反流";
			AllRelux.Down = true;
			AllRelux.Id = 129;
			AllRelux.Name = "AllRelux";
			AllRelux.Tag = "0";
			AllRelux.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(AllRelux_ItemClick);
			// 
			// LQRelux
			// 
			LQRelux.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check;
			LQRelux.Caption = "液体反流";
			LQRelux.Id = 126;
			LQRelux.Name = "LQRelux";
			LQRelux.Tag = "1";
			LQRelux.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(AllRelux_ItemClick);
			// 
			// btnMixRelux
			// 
			btnMixRelux.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check;
			btnMixRelux.Caption = "混合反流";
			btnMixRelux.Id = 127;
			btnMixRelux.Name = "btnMixRelux";
			btnMixRelux.Tag = "3";
			btnMixRelux.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(AllRelux_ItemClick);
			// 
			// btnPHRelux
			// 
			btnPHRelux.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check;
			btnPHRelux.Caption = "pH酸反流";
			btnPHRelux.Id = 128;
			btnPHRelux.Name = "btnPHRelux";
			btnPHRelux.Tag = "4";
			btnPHRelux.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(AllRelux_ItemClick);
			// 
			// btnEventFlag
			// 
			btnEventFlag.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check;
			btnEventFlag.Caption = "事件标记";
			btnEventFlag.Id = 135;
			btnEventFlag.Name = "btnEventFlag";
			btnEventFlag.Tag = "5";
			btnEventFlag.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(AllRelux_ItemClick);
			// 
			// btnTurnPage
			// 
			btnTurnPage.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check;
			btnTurnPage.Caption = "翻页";
			btnTurnPage.Id = 136;
			btnTurnPage.Name = "btnTurnPage";
			btnTurnPage.Tag = "6";
			btnTurnPage.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(AllRelux_ItemClick);
			// 
			// btnLarge
			// 
			btnLarge.Caption = "放大";
			btnLarge.Id = 76;
			btnLarge.ImageOptions.Image = (System.Drawing.Image)resources.GetObject("btnLarge.ImageOptions.Image");
			btnLarge.ImageOptions.LargeImage = (System.Drawing.Image)resources.GetObject("btnLarge.ImageOptions.LargeImage");
			btnLarge.Name = "btnLarge";
			btnLarge.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnLarge_ItemClick);
			// 
			// btnSmall
			// 
			btnSmall.Caption = "缩小";
			btnSmall.Id = 77;
			btnSmall.ImageOptions.Image = (System.Drawing.Image)resources.GetObject("btnSmall.ImageOptions.Image");
			btnSmall.ImageOptions.LargeImage = (System.Drawing.Image)resources.GetObject("btnSmall.ImageOptions.LargeImage");
			btnSmall.Name = "btnSmall";
			btnSmall.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnSmall_ItemClick);
			// 
			// btn100
			// 
			btn100.Caption = "100%";
			btn100.Id = 78;
			btn100.ImageOptions.Image = (System.Drawing.Image)resources.GetObject("btn100.ImageOptions.Image");
			btn100.ImageOptions.LargeImage = (System.Drawing.Image)resources.GetObject("btn100.ImageOptions.LargeImage");
			btn100.Name = "btn100";
			btn100.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btn100_ItemClick);
			// 
			// btnCompress
			// 
			btnCompress.ActAsDropDown = true;
			btnCompress.Border = DevExpress.XtraEditors.Controls.BorderStyles.Default;
			btnCompress.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.DropDown;
			btnCompress.Caption = "其他比例";
			btnCompress.DropDownControl = pmRate;
			btnCompress.Id = 79;
			btnCompress.ImageOptions.Image = (System.Drawing.Image)resources.GetObject("btnCompress.ImageOptions.Image");
			btnCompress.ImageOptions.LargeImage = (System.Drawing.Image)resources.GetObject("btnCompress.ImageOptions.LargeImage");
			btnCompress.Name = "btnCompress";
			btnCompress.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnCompress_ItemClick);
			// 
			// pmRate
			// 
			pmRate.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] { new DevExpress.XtraBars.LinkPersistInfo(barButtonItem_ALL), new DevExpress.XtraBars.LinkPersistInfo(barButtonItem_30s), new DevExpress.XtraBars.LinkPersistInfo(barButtonItem_1min), new DevExpress.XtraBars.LinkPersistInfo(barButtonItem_2min), new DevExpress.XtraBars.LinkPersistInfo(barButtonItem_5min), new DevExpress.XtraBars.LinkPersistInfo(barButtonItem_10min), new DevExpress.XtraBars.LinkPersistInfo(barButtonItem_15min), new DevExpress.XtraBars.LinkPersistInfo(barButtonItem_30min), new DevExpress.XtraBars.LinkPersistInfo(barButtonItem_1hour), new DevExpress.XtraBars.LinkPersistInfo(barButtonItem_4hour) });
			pmRate.Manager = barManager1;
			pmRate.Name = "pmRate";
			// 
			// barButtonItem_ALL
			// 
			barButtonItem_ALL.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check;
			barButtonItem_ALL.Caption = "All";
			barButtonItem_ALL.Id = 115;
			barButtonItem_ALL.Name = "barButtonItem_ALL";
			barButtonItem_ALL.Tag = "All";
			barButtonItem_ALL.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnCompress_ItemClick);
			// 
			// barButtonItem_30s
			// 
			barButtonItem_30s.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check;
			barButtonItem_30s.Caption = "30s";
			barButtonItem_30s.Id = 113;
			barButtonItem_30s.Name = "barButtonItem_30s";
			barButtonItem_30s.Tag = "30s";
			barButtonItem_30s.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnCompress_ItemClick);
			// 
			// barButtonItem_1min
			// 
			barButtonItem_1min.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check;
			barButtonItem_1min.Caption = "1min";
			barButtonItem_1min.Id = 112;
			barButtonItem_1min.Name = "barButtonItem_1min";
			barButtonItem_1min.Tag = "1min";
			barButtonItem_1min.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnCompress_ItemClick);
			// 
			// barButtonItem_2min
			// 
			barButtonItem_2min.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check;
			barButtonItem_2min.Caption = "2min";
			barButtonItem_2min.Id = 116;
			barButtonItem_2min.Name = "barButtonItem_2min";
			barButtonItem_2min.Tag = "2min";
			barButtonItem_2min.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnCompress_ItemClick);
			// 
			// barButtonItem_5min
			// 
			barButtonItem_5min.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check;
			barButtonItem_5min.Caption = "5min";
			barButtonItem_5min.Id = 114;
			barButtonItem_5min.Name = "barButtonItem_5min";
			barButtonItem_5min.Tag = "5min";
			barButtonItem_5min.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnCompress_ItemClick);
			// 
			// barButtonItem_10min
			// 
			barButtonItem_10min.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check;
			barButtonItem_10min.Caption = "10min";
			barButtonItem_10min.Id = 117;
			barButtonItem_10min.Name = "barButtonItem_10min";
			barButtonItem_10min.Tag = "10min";
			barButtonItem_10min.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnCompress_ItemClick);
			// 
			// barButtonItem_15min
			// 
			barButtonItem_15min.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check;
			barButtonItem_15min.Caption = "15min";
			barButtonItem_15min.Id = 118;
			barButtonItem_15min.Name = "barButtonItem_15min";
			barButtonItem_15min.Tag = "15min";
			barButtonItem_15min.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnCompress_ItemClick);
			// 
			// barButtonItem_30min
			// 
			barButtonItem_30min.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check;
			barButtonItem_30min.Caption = "30min";
			barButtonItem_30min.Id = 119;
			barButtonItem_30min.Name = "barButtonItem_30min";
			barButtonItem_30min.Tag = "30min";
			barButtonItem_30min.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnCompress_ItemClick);
			// 
			// barButtonItem_1hour
			// 
			barButtonItem_1hour.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check;
			barButtonItem_1hour.Caption = "1hour";
			barButtonItem_1hour.Id = 120;
			barButtonItem_1hour.Name = "barButtonItem_1hour";
			barButtonItem_1hour.Tag = "1hour";
			barButtonItem_1hour.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnCompress_ItemClick);
			// 
			// barButtonItem_4hour
			// 
			barButtonItem_4hour.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check;
			barButtonItem_4hour.Caption = "4hour";
			barButtonItem_4hour.Id = 121;
			barButtonItem_4hour.Name = "barButtonItem_4hour";
			barButtonItem_4hour.Tag = "4hour";
			barButtonItem_4hour.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnCompress_ItemClick);
			// 
			// btn_DeleteLargeButton
			// 
			btn_DeleteLargeButton.Caption = "排除数据";
			btn_DeleteLargeButton.Id = 106;
			btn_DeleteLargeButton.ImageOptions.Image = (System.Drawing.Image)resources.GetObject("btn_DeleteLargeButton.ImageOptions.Image");
			btn_DeleteLargeButton.ImageOptions.LargeImage = (System.Drawing.Image)resources.GetObject("btn_DeleteLargeButton.ImageOptions.LargeImage");
			btn_DeleteLargeButton.Name = "btn_DeleteLargeButton";
			btn_DeleteLargeButton.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btn_DeleteLargeButton_ItemClick);
			// 
			// btnEvent
			// 
			btnEvent.Caption = "日志";
			btnEvent.Id = 74;
			btnEvent.ImageOptions.Image = (System.Drawing.Image)resources.GetObject("btnEvent.ImageOptions.Image");
			btnEvent.ImageOptions.LargeImage = (System.Drawing.Image)resources.GetObject("btnEvent.ImageOptions.LargeImage");
			btnEvent.Name = "btnEvent";
			btnEvent.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnEvent_ItemClick);
			// 
			// btnAnalyse
			// 
			btnAnalyse.Caption = "分析";
			btnAnalyse.Id = 73;
			btnAnalyse.ImageOptions.Image = (System.Drawing.Image)resources.GetObject("btnAnalyse.ImageOptions.Image");
			btnAnalyse.ImageOptions.LargeImage = (System.Drawing.Image)resources.GetObject("btnAnalyse.ImageOptions.LargeImage");
			btnAnalyse.Name = "btnAnalyse";
			btnAnalyse.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnAnalyse_ItemClick);
			// 
			// btnPictureCut
			// 
			btnPictureCut.Caption = "截图";
			btnPictureCut.Id = 105;
			btnPictureCut.ImageOptions.Image = (System.Drawing.Image)resources.GetObject("btnPictureCut.ImageOptions.Image");
			btnPictureCut.ImageOptions.LargeImage = (System.Drawing.Image)resources.GetObject("btnPictureCut.ImageOptions.LargeImage");
			btnPictureCut.Name = "btnPictureCut";
			btnPictureCut.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnPictureCut_ItemClick);
			// 
			// btnCreateReport
			// 
			btnCreateReport.Border = DevExpress.XtraEditors.Controls.BorderStyles.Default;
			btnCreateReport.Caption = "创建报告";
			btnCreateReport.Id = 80;
			btnCreateReport.ImageOptions.Image = (System.Drawing.Image)resources.GetObject("btnCreateReport.ImageOptions.Image");
			btnCreateReport.ImageOptions.LargeImage = (System.Drawing.Image)resources.GetObject("btnCreateReport.ImageOptions.LargeImage");
			btnCreateReport.Name = "btnCreateReport";
			btnCreateReport.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnPrint_ItemClick);
			// 
			// btnPrint
			// 
			btnPrint.Border = DevExpress.XtraEditors.Controls.BorderStyles.Default;
			btnPrint.Caption = "打印";
			btnPrint.Id = 81;
			btnPrint.ImageOptions.Image = (System.Drawing.Image)resources.GetObject("btnPrint.ImageOptions.Image");
			btnPrint.ImageOptions.LargeImage = (System.Drawing.Image)resources.GetObject("btnPrint.ImageOptions.LargeImage");
			btnPrint.Name = "btnPrint";
			btnPrint.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
			btnPrint.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnPrint_ItemClick);
			// 
			// btnExit
			// 
			btnExit.Caption = "退出";
			btnExit.Id = 72;
			btnExit.ImageOptions.Image = (System.Drawing.Image)resources.GetObject("btnExit.ImageOptions.Image");
			btnExit.ImageOptions.LargeImage = (System.Drawing.Image)resources.GetObject("btnExit.ImageOptions.LargeImage");
			btnExit.Name = "btnExit";
			btnExit.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnExit_ItemClick);
			// 
			// barMenu
			// 
			barMenu.BarName = "Main menu";
			barMenu.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Top;
			barMenu.DockCol = 0;
			barMenu.DockRow = 0;
			barMenu.DockStyle = DevExpress.XtraBars.BarDockStyle.Top;
			barMenu.FloatLocation = new System.Drawing.Point(409, 216);
			barMenu.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] { new DevExpress.XtraBars.LinkPersistInfo(barmenuFile), new DevExpress.XtraBars.LinkPersistInfo(barmenuEdit), new DevExpress.XtraBars.LinkPersistInfo(barSubItem1), new DevExpress.XtraBars.LinkPersistInfo(barSubItem2), new DevExpress.XtraBars.LinkPersistInfo(barSubItem3), new DevExpress.XtraBars.LinkPersistInfo(barSubItem4) });
			barMenu.OptionsBar.AllowCollapse = true;
			barMenu.OptionsBar.AllowQuickCustomization = false;
			barMenu.OptionsBar.DisableClose = true;
			barMenu.OptionsBar.DisableCustomization = true;
			barMenu.OptionsBar.DrawDragBorder = false;
			barMenu.OptionsBar.UseWholeRow = true;
			barMenu.Text = "Main menu";
			// 
			// barmenuFile
			// 
			barmenuFile.Caption = "文件(&F)";
			barmenuFile.Id = 35;
			barmenuFile.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] { new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, submenuOpen, "",  true,  true,  true,  0, null, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, submenuSaveAs, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), new DevExpress.XtraBars.LinkPersistInfo(barExportExcel), new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, submenuExport, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), new DevExpress.XtraBars.LinkPersistInfo(btnFileVersions, true), new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, submenuExit, "",  true,  true,  true,  0, null, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph) });
			barmenuFile.Name = "barmenuFile";
			// 
			// submenuOpen
			// 
			submenuOpen.Caption = "打开(&O)";
			submenuOpen.Id = 38;
			submenuOpen.Name = "submenuOpen";
			submenuOpen.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(submenuOpen_ItemClick);
			// 
			// submenuSaveAs
			// 
			submenuSaveAs.Caption = "另存为(&S)";
			submenuSaveAs.Id = 39;
			submenuSaveAs.Name = "submenuSaveAs";
			submenuSaveAs.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(submenuSaveAs_ItemClick);
			// 
			// barExportExcel
			// 
			barExportExcel.Caption = "数据导出至Excel(&T)";
			barExportExcel.Id = 144;
			barExportExcel.Name = "barExportExcel";
			barExportExcel.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(barExportExcel_ItemClick);
			// 
			// submenuExport
			// 
			submenuExport.Caption = "数据导出至文档(&E)";
			submenuExport.Id = 40;
			submenuExport.Name = "submenuExport";
			submenuExport.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(submenuExport_ItemClick);
			// 
			// btnFileVersions
			// 
			btnFileVersions.Caption = "文件版本信息(&F)";
			btnFileVersions.Id = 141;
			btnFileVersions.Name = "btnFileVersions";
			btnFileVersions.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnFileVersions_ItemClick);
			// 
			// submenuExit
			// 
			submenuExit.Caption = "退出(&X)";
			submenuExit.Id = 41;
			submenuExit.Name = "submenuExit";
			submenuExit.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(submenuExit_ItemClick);
			// 
			// barmenuEdit
			// 
			barmenuEdit.Caption = "显示(&D)";
			barmenuEdit.Id = 26;
			barmenuEdit.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] { new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, tspMenuPot, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, tspMenupHclr, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, tspMenuImpedanceLine, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, btnCloud, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph) });
			barmenuEdit.Name = "barmenuEdit";
			// 
			// tspMenuPot
			// 
			tspMenuPot.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check;
			tspMenuPot.Caption = "电极图";
			tspMenuPot.Down = true;
			tspMenuPot.Id = 43;
			tspMenuPot.Name = "tspMenuPot";
			tspMenuPot.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(tspMenuPot_ItemClick);
			// 
			// tspMenupHclr
			// 
			tspMenupHclr.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check;
			tspMenupHclr.Caption = "pH色带";
			tspMenupHclr.Down = true;
			tspMenupHclr.Id = 42;
			tspMenupHclr.Name = "tspMenupHclr";
			tspMenupHclr.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(tspMenupHclr_ItemClick);
			// 
			// tspMenuImpedanceLine
			// 
			tspMenuImpedanceLine.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check;
			tspMenuImpedanceLine.Caption = "阻抗曲线";
			tspMenuImpedanceLine.Id = 44;
			tspMenuImpedanceLine.Name = "tspMenuImpedanceLine";
			tspMenuImpedanceLine.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(tspMenuImpedanceLine_ItemClick);
			// 
			// btnCloud
			// 
			btnCloud.Caption = "云图";
			btnCloud.Id = 98;
			btnCloud.Name = "btnCloud";
			btnCloud.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnCloud_ItemClick);
			// 
			// barSubItem1
			// 
			barSubItem1.Caption = "分析(&C)";
			barSubItem1.Id = 82;
			barSubItem1.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] { new DevExpress.XtraBars.LinkPersistInfo(btnItemAnalyseSet), new DevExpress.XtraBars.LinkPersistInfo(btnItemAutoAnalyse), new DevExpress.XtraBars.LinkPersistInfo(barSubItem5) });
			barSubItem1.Name = "barSubItem1";
			// 
			// btnItemAnalyseSet
			// 
			btnItemAnalyseSet.Caption = "设置";
			btnItemAnalyseSet.Id = 86;
			btnItemAnalyseSet.Name = "btnItemAnalyseSet";
			btnItemAnalyseSet.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnItemAnalyseSet_ItemClick);
			// 
			// btnItemAutoAnalyse
			// 
			btnItemAutoAnalyse.Caption = "自动分析(&A)";
			btnItemAutoAnalyse.Id = 87;
			btnItemAutoAnalyse.Name = "btnItemAutoAnalyse";
			btnItemAutoAnalyse.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnItemAutoAnalyse_ItemClick);
			// 
			// barSubItem5
			// 
			barSubItem5.Caption = "人工分析(&M)";
			barSubItem5.Id = 99;
			barSubItem5.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] { new DevExpress.XtraBars.LinkPersistInfo(barBtnInputPicture), new DevExpress.XtraBars.LinkPersistInfo(barBtnDelPicture) });
			barSubItem5.Name = "barSubItem5";
			barSubItem5.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
			// 
			// barBtnInputPicture
			// 
			barBtnInputPicture.Caption = "插入绘图";
			barBtnInputPicture.Id = 100;
			barBtnInputPicture.Name = "barBtnInputPicture";
			barBtnInputPicture.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(barBtnInputPicture_ItemClick);
			// 
			// barBtnDelPicture
			// 
			barBtnDelPicture.Caption = "删除选中";
			barBtnDelPicture.Id = 101;
			barBtnDelPicture.Name = "barBtnDelPicture";
			barBtnDelPicture.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(barBtnDelPicture_ItemClick);
			// 
			// barSubItem2
			// 
			barSubItem2.Caption = "结果(&R)";
			barSubItem2.Id = 83;
			barSubItem2.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] { new DevExpress.XtraBars.LinkPersistInfo(btnItemAnalyseResult), new DevExpress.XtraBars.LinkPersistInfo(btnItemDiagnosis), new DevExpress.XtraBars.LinkPersistInfo(btnItemRegurgitation) });
			barSubItem2.Name = "barSubItem2";
			// 
			// btnItemAnalyseResult
			// 
			btnItemAnalyseResult.Caption = "分析结果(&C)";
			btnItemAnalyseResult.Id = 89;
			btnItemAnalyseResult.Name = "btnItemAnalyseResult";
			btnItemAnalyseResult.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnItemAnalyseResult_ItemClick);
			// 
			// btnItemDiagnosis
			// 
			btnItemDiagnosis.Caption = "诊断结果(&D)";
			btnItemDiagnosis.Id = 90;
			btnItemDiagnosis.Name = "btnItemDiagnosis";
			btnItemDiagnosis.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnItemDiagnosis_ItemClick);
			// 
			// btnItemRegurgitation
			// 
			btnItemRegurgitation.Caption = "查看反流特性";
			btnItemRegurgitation.Id = 91;
			btnItemRegurgitation.Name = "btnItemRegurgitation";
			btnItemRegurgitation.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnItemRegurgitation_ItemClick);
			// 
			// barSubItem3
			// 
			barSubItem3.Caption = "打印(&P)";
			barSubItem3.Id = 84;
			barSubItem3.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] { new DevExpress.XtraBars.LinkPersistInfo(btnItemPrint), new DevExpress.XtraBars.LinkPersistInfo(btnItemPrintSet) });
			barSubItem3.Name = "barSubItem3";
			// 
			// btnItemPrint
			// 
			btnItemPrint.Caption = "报告打印(&R)";
			btnItemPrint.Id = 92;
			btnItemPrint.Name = "btnItemPrint";
			btnItemPrint.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnItemPrint_ItemClick);
			// 
			// btnItemPrintSet
			// 
			btnItemPrintSet.Caption = "报告设置(&S)";
			btnItemPrintSet.Id = 93;
			btnItemPrintSet.Name = "btnItemPrintSet";
			btnItemPrintSet.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnItemPrintSet_ItemClick);
			// 
			// barSubItem4
			// 
			barSubItem4.Caption = "帮助(&H)";
			barSubItem4.Id = 85;
			barSubItem4.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] { new DevExpress.XtraBars.LinkPersistInfo(btnHelp), new DevExpress.XtraBars.LinkPersistInfo(btnItemAbout) });
			barSubItem4.Name = "barSubItem4";
			// 
			// btnHelp
			// 
			btnHelp.Caption = "帮助(&H)";
			btnHelp.Id = 94;
			btnHelp.Name = "btnHelp";
			btnHelp.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnHelp_ItemClick);
			// 
			// btnItemAbout
			// 
			btnItemAbout.Caption = "关于(&A)";
			btnItemAbout.Id = 95;
			btnItemAbout.Name = "btnItemAbout";
			btnItemAbout.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnItemAbout_ItemClick);
			// 
			// barStatus
			// 
			barStatus.BarName = "Status bar";
			barStatus.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Bottom;
			barStatus.DockCol = 0;
			barStatus.DockRow = 0;
			barStatus.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom;
			barStatus.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] { new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Caption, PatientInformation, "设备信息:"), new DevExpress.XtraBars.LinkPersistInfo(FilePath), new DevExpress.XtraBars.LinkPersistInfo(barStaticItemDay), new DevExpress.XtraBars.LinkPersistInfo(barStaticItemTemperature), new DevExpress.XtraBars.LinkPersistInfo(barStaticItem2), new DevExpress.XtraBars.LinkPersistInfo(tspStatusLabelTest) });
			barStatus.OptionsBar.AllowQuickCustomization = false;
			barStatus.OptionsBar.DrawDragBorder = false;
			barStatus.OptionsBar.UseWholeRow = true;
			barStatus.Text = "Status bar";
			// 
			// PatientInformation
			// 
			PatientInformation.Border = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
			PatientInformation.Caption = "病人编号：";
			PatientInformation.Id = 51;
			PatientInformation.Name = "PatientInformation";
			// 
			// FilePath
			// 
			FilePath.Caption = "文件路径：";
			FilePath.Id = 52;
			FilePath.Name = "FilePath";
			// 
			// barStaticItemDay
			// 
			barStaticItemDay.Caption = "检查日期：";
			barStaticItemDay.Id = 102;
			barStaticItemDay.Name = "barStaticItemDay";
			// 
			// barStaticItemTemperature
			// 
			barStaticItemTemperature.Caption = "温度:20℃";
			barStaticItemTemperature.Id = 103;
			barStaticItemTemperature.Name = "barStaticItemTemperature";
			barStaticItemTemperature.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
			// 
			// barStaticItem2
			// 
			barStaticItem2.Border = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
			barStaticItem2.Caption = "鼠标滚轮：";
			barStaticItem2.Id = 96;
			barStaticItem2.Name = "barStaticItem2";
			barStaticItem2.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
			// 
			// tspStatusLabelTest
			// 
			tspStatusLabelTest.Caption = "tspStatusLabelTest";
			tspStatusLabelTest.Id = 97;
			tspStatusLabelTest.Name = "tspStatusLabelTest";
			// 
			// barDockControlTop
			// 
			barDockControlTop.CausesValidation = false;
			barDockControlTop.Dock = DockStyle.Top;
			barDockControlTop.Location = new System.Drawing.Point(0, 0);
			barDockControlTop.Manager = barManager1;
			barDockControlTop.Size = new System.Drawing.Size(1279, 91);
			// 
			// barDockControlBottom
			// 
			barDockControlBottom.CausesValidation = false;
			barDockControlBottom.Dock = DockStyle.Bottom;
			barDockControlBottom.Location = new System.Drawing.Point(0, 689);
			barDockControlBottom.Manager = barManager1;
			barDockControlBottom.Size = new System.Drawing.Size(1279, 27);
			// 
			// barDockControlLeft
			// 
			barDockControlLeft.CausesValidation = false;
			barDockControlLeft.Dock = DockStyle.Left;
			barDockControlLeft.Location = new System.Drawing.Point(0, 91);
			barDockControlLeft.Manager = barManager1;
			barDockControlLeft.Size = new System.Drawing.Size(0, 598);
			// 
			// barDockControlRight
			// 
			barDockControlRight.CausesValidation = false;
			barDockControlRight.Dock = DockStyle.Right;
			barDockControlRight.Location = new System.Drawing.Point(1279, 91);
			barDockControlRight.Manager = barManager1;
			barDockControlRight.Size = new System.Drawing.Size(0, 598);
			// 
			// toolbarLink
			// 
			toolbarLink.Border = DevExpress.XtraEditors.Controls.BorderStyles.Default;
			toolbarLink.Caption = "连接设备  ";
			toolbarLink.Id = 4;
			toolbarLink.ImageOptions.LargeImage = (System.Drawing.Image)resources.GetObject("toolbarLink.ImageOptions.LargeImage");
			toolbarLink.ImageOptions.LargeImageIndex = 0;
			toolbarLink.Name = "toolbarLink";
			toolbarLink.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph;
			// 
			// barmenuOperate
			// 
			barmenuOperate.Caption = "操作(&O)";
			barmenuOperate.Id = 27;
			barmenuOperate.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] { new DevExpress.XtraBars.LinkPersistInfo(barButtonItem1), new DevExpress.XtraBars.LinkPersistInfo(barButtonItem2), new DevExpress.XtraBars.LinkPersistInfo(barButtonItem3), new DevExpress.XtraBars.LinkPersistInfo(barButtonItem4), new DevExpress.XtraBars.LinkPersistInfo(barButtonItem5), new DevExpress.XtraBars.LinkPersistInfo(barButtonItem6) });
			barmenuOperate.Name = "barmenuOperate";
			// 
			// barButtonItem1
			// 
			barButtonItem1.Caption = "PH校准(&C)";
			barButtonItem1.Id = 45;
			barButtonItem1.Name = "barButtonItem1";
			// 
			// barButtonItem2
			// 
			barButtonItem2.Caption = "下载(&D)";
			barButtonItem2.Id = 46;
			barButtonItem2.Name = "barButtonItem2";
			// 
			// barButtonItem3
			// 
			barButtonItem3.Caption = "事件录入(&R)";
			barButtonItem3.Id = 47;
			barButtonItem3.Name = "barButtonItem3";
			// 
			// barButtonItem4
			// 
			barButtonItem4.Caption = "数据分析(&A)";
			barButtonItem4.Id = 48;
			barButtonItem4.Name = "barButtonItem4";
			// 
			// barButtonItem5
			// 
			barButtonItem5.Caption = "打印患者日志(&P)";
			barButtonItem5.Id = 49;
			barButtonItem5.Name = "barButtonItem5";
			// 
			// barButtonItem6
			// 
			barButtonItem6.Caption = "查看设备信息(&L)";
			barButtonItem6.Id = 50;
			barButtonItem6.Name = "barButtonItem6";
			// 
			// barmenuSystem
			// 
			barmenuSystem.Caption = "系统(&S)";
			barmenuSystem.Id = 28;
			barmenuSystem.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] { new DevExpress.XtraBars.LinkPersistInfo(barButtonItem9), new DevExpress.XtraBars.LinkPersistInfo(barButtonItem10), new DevExpress.XtraBars.LinkPersistInfo(barButtonItem11, true), new DevExpress.XtraBars.LinkPersistInfo(barButtonItem12), new DevExpress.XtraBars.LinkPersistInfo(barButtonItem13), new DevExpress.XtraBars.LinkPersistInfo(barButtonItem14), new DevExpress.XtraBars.LinkPersistInfo(barButtonItem15), new DevExpress.XtraBars.LinkPersistInfo(barButtonItem16), new DevExpress.XtraBars.LinkPersistInfo(barButtonItem17), new DevExpress.XtraBars.LinkPersistInfo(barButtonItem18), new DevExpress.XtraBars.LinkPersistInfo(barButtonItem19) });
			barmenuSystem.Name = "barmenuSystem";
			// 
			// barButtonItem9
			// 
			barButtonItem9.Caption = "系统硬件诊断(&W)";
			barButtonItem9.Id = 55;
			barButtonItem9.Name = "barButtonItem9";
			// 
			// barButtonItem10
			// 
			barButtonItem10.Caption = "校准参数设置(&P)";
			barButtonItem10.Id = 56;
			barButtonItem10.Name = "barButtonItem10";
			// 
			// barButtonItem11
			// 
			barButtonItem11.Caption = "时间校准(&C)";
			barButtonItem11.Id = 57;
			barButtonItem11.Name = "barButtonItem11";
			// 
			// barButtonItem12
			// 
			barButtonItem12.Caption = "采样时间设定(&T)";
			barButtonItem12.Id = 58;
			barButtonItem12.Name = "barButtonItem12";
			// 
			// barButtonItem13
			// 
			barButtonItem13.Caption = "数据擦除(&E)";
			barButtonItem13.Id = 59;
			barButtonItem13.Name = "barButtonItem13";
			// 
			// barButtonItem14
			// 
			barButtonItem14.Caption = "连接设备(&L)";
			barButtonItem14.Id = 60;
			barButtonItem14.Name = "barButtonItem14";
			// 
			// barButtonItem15
			// 
			barButtonItem15.Caption = "导管配置(&V)";
			barButtonItem15.Id = 61;
			barButtonItem15.Name = "barButtonItem15";
			// 
			// barButtonItem16
			// 
			barButtonItem16.Caption = "读取当前环境温度(&R)";
			barButtonItem16.Id = 62;
			barButtonItem16.Name = "barButtonItem16";
			// 
			// barButtonItem17
			// 
			barButtonItem17.Caption = "设备信息(&I)";
			barButtonItem17.Id = 63;
			barButtonItem17.Name = "barButtonItem17";
			// 
			// barButtonItem18
			// 
			barButtonItem18.Caption = "查看计算机盘符(&D)";
			barButtonItem18.Id = 64;
			barButtonItem18.Name = "barButtonItem18";
			// 
			// barButtonItem19
			// 
			barButtonItem19.Caption = "设备管理器(&M)";
			barButtonItem19.Id = 65;
			barButtonItem19.Name = "barButtonItem19";
			// 
			// barmenuHelp
			// 
			barmenuHelp.Caption = "帮助(&H)";
			barmenuHelp.Id = 29;
			barmenuHelp.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] { new DevExpress.XtraBars.LinkPersistInfo(barButtonItem7), new DevExpress.XtraBars.LinkPersistInfo(barButtonItem8) });
			barmenuHelp.Name = "barmenuHelp";
			// 
			// barButtonItem7
			// 
			barButtonItem7.Caption = "帮助(&H)";
			barButtonItem7.Id = 53;
			barButtonItem7.Name = "barButtonItem7";
			// 
			// barButtonItem8
			// 
			barButtonItem8.Caption = "关于(&A)";
			barButtonItem8.Id = 54;
			barButtonItem8.Name = "barButtonItem8";
			// 
			// barStaticItem1
			// 
			barStaticItem1.Border = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
			barStaticItem1.Id = 69;
			barStaticItem1.ImageOptions.Image = (System.Drawing.Image)resources.GetObject("barStaticItem1.ImageOptions.Image");
			barStaticItem1.Name = "barStaticItem1";
			// 
			// btnItemManualAnalyse
			// 
			btnItemManualAnalyse.Caption = "人工分析(&M)";
			btnItemManualAnalyse.Id = 88;
			btnItemManualAnalyse.Name = "btnItemManualAnalyse";
			btnItemManualAnalyse.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(btnItemManualAnalyse_ItemClick);
			// 
			// btnPSPW
			// 
			btnPSPW.Id = 104;
			btnPSPW.Name = "btnPSPW";
			// 
			// barSubItemRate
			// 
			barSubItemRate.Caption = "时间";
			barSubItemRate.Id = 108;
			barSubItemRate.ImageOptions.Image = (System.Drawing.Image)resources.GetObject("barSubItemRate.ImageOptions.Image");
			barSubItemRate.ImageOptions.LargeImage = (System.Drawing.Image)resources.GetObject("barSubItemRate.ImageOptions.LargeImage");
			barSubItemRate.Name = "barSubItemRate";
			// 
			// barCheckItem1
			// 
			barCheckItem1.Caption = "barCheckItem1";
			barCheckItem1.Id = 134;
			barCheckItem1.Name = "barCheckItem1";
			// 
			// pnlData
			// 
			pnlData.Controls.Add(Panel2);
			pnlData.Controls.Add(Panel1);
			pnlData.Dock = DockStyle.Fill;
			pnlData.Location = new System.Drawing.Point(0, 91);
			pnlData.Name = "pnlData";
			pnlData.Size = new System.Drawing.Size(1279, 598);
			pnlData.TabIndex = 4;
			// 
			// Panel2
			// 
			Panel2.BorderStyle = BorderStyle.FixedSingle;
			Panel2.Controls.Add(label8);
			Panel2.Controls.Add(Label2);
			Panel2.Controls.Add(NumericX);
			Panel2.Controls.Add(Label1);
			Panel2.Controls.Add(Button2);
			Panel2.Controls.Add(label4);
			Panel2.Controls.Add(label3);
			Panel2.Controls.Add(PictureWave);
			Panel2.Controls.Add(HScrollBar1);
			Panel2.Dock = DockStyle.Fill;
			Panel2.Location = new System.Drawing.Point(2, 2);
			Panel2.Name = "Panel2";
			Panel2.Size = new System.Drawing.Size(1049, 594);
			Panel2.TabIndex = 5;
			// 
			// label8
			// 
			label8.AutoSize = true;
			label8.Location = new System.Drawing.Point(715, 458);
			label8.Name = "label8";
			label8.Size = new System.Drawing.Size(38, 14);
			label8.TabIndex = 6;
			label8.Text = "label8";
			label8.Visible = false;
			// 
			// Label2
			// 
			Label2.AutoSize = true;
			Label2.Font = new System.Drawing.Font("宋体", 15.0f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			Label2.Location = new System.Drawing.Point(549, 216);
			Label2.Margin = new Padding(4, 0, 4, 0);
			Label2.Name = "Label2";
			Label2.Size = new System.Drawing.Size(31, 20);
			Label2.TabIndex = 16;
			Label2.Text = "X:";
			Label2.Visible = false;
			// 
			// NumericX
			// 
			NumericX.Font = new System.Drawing.Font("宋体", 12.0f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
			NumericX.Location = new System.Drawing.Point(587, 217);
			NumericX.Name = "NumericX";
			NumericX.Size = new System.Drawing.Size(79, 26);
			NumericX.TabIndex = 17;
			NumericX.TextAlign = HorizontalAlignment.Center;
			NumericX.Visible = false;
			NumericX.ValueChanged += NumericX_ValueChanged;
			// 
			// Label1
			// 
			Label1.AutoSize = true;
			Label1.Location = new System.Drawing.Point(539, 184);
			Label1.Name = "Label1";
			Label1.Size = new System.Drawing.Size(42, 14);
			Label1.TabIndex = 23;
			Label1.Text = "Label1";
			Label1.Visible = false;
			// 
			// Button2
			// 
			Button2.Location = new System.Drawing.Point(587, 180);
			Button2.Name = "Button2";
			Button2.Size = new System.Drawing.Size(75, 23);
			Button2.TabIndex = 18;
			Button2.Text = "Button2";
			Button2.UseVisualStyleBackColor = true;
			Button2.Visible = false;
			Button2.Click += Button2_Click;
			// 
			// label4
			// 
			label4.AutoSize = true;
			label4.Location = new System.Drawing.Point(715, 418);
			label4.Name = "label4";
			label4.Size = new System.Drawing.Size(38, 14);
			label4.TabIndex = 5;
			label4.Text = "label4";
			label4.Visible = false;
			// 
			// label3
			// 
			label3.AutoSize = true;
			label3.Location = new System.Drawing.Point(715, 368);
			label3.Name = "label3";
			label3.Size = new System.Drawing.Size(38, 14);
			label3.TabIndex = 4;
			label3.Text = "label3";
			label3.Visible = false;
			// 
			// PictureWave
			// 
			PictureWave.BackgroundImageLayout = ImageLayout.None;
			PictureWave.ContextMenuStrip = cmsInput;
			PictureWave.Cursor = Cursors.Hand;
			PictureWave.Dock = DockStyle.Fill;
			PictureWave.Location = new System.Drawing.Point(0, 0);
			PictureWave.Name = "PictureWave";
			PictureWave.Size = new System.Drawing.Size(1047, 575);
			PictureWave.TabIndex = 2;
			PictureWave.TabStop = false;
			PictureWave.DoubleClick += PictureWave_DoubleClick;
			PictureWave.MouseClick += PictureWave_MouseClick;
			PictureWave.MouseDown += PictureWave_MouseDown;
			PictureWave.MouseHover += PictureWave_MouseHover;
			PictureWave.MouseMove += PictureWave_MouseMove;
			PictureWave.MouseUp += PictureWave_MouseUp;
			PictureWave.MouseWheel += PictureWave_MouseWheel;
			// 
			// cmsInput
			// 
			cmsInput.ImageScalingSize = new System.Drawing.Size(20, 20);
			cmsInput.Items.AddRange(new ToolStripItem[] { InputPicture, DeletePicture, toolStripMenuItem1, 插入日志ToolStripMenuItem, delEvent, toolStripMenuItem2, tspDeleteCurrentData, tspDeleteCurrentDataCancel, toolStripMenuItem3, btnAddPspw, btnDelPspw, toolStripSeparator1, tsbBaselineChange, tsbMoveFilter });
			cmsInput.Name = "ContextMenuStrip1";
			cmsInput.Size = new System.Drawing.Size(173, 248);
			cmsInput.Opening += cmsInput_Opening;
			// 
			// InputPicture
			// 
			InputPicture.Name = "InputPicture";
			InputPicture.Size = new System.Drawing.Size(172, 22);
			InputPicture.Text = "插入分析标记";
			InputPicture.Click += InputPicture_Click;
			// 
			// DeletePicture
			// 
			DeletePicture.Name = "DeletePicture";
			DeletePicture.Size = new System.Drawing.Size(172, 22);
			DeletePicture.Text = "删除当前分析标记";
			DeletePicture.Click += DeletePicture_Click;
			// 
			// toolStripMenuItem1
			// 
			toolStripMenuItem1.Name = "toolStripMenuItem1";
			toolStripMenuItem1.Size = new System.Drawing.Size(169, 6);
			// 
			// 插入日志ToolStripMenuItem
			// 
			插入日志ToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[] { AddDailyNote, 卧位ToolStripMenuItem, 进餐ToolStripMenuItem, 喝水ToolStripMenuItem, 吃药ToolStripMenuItem, 恶心ToolStripMenuItem, 嗳气ToolStripMenuItem, 咽部不适ToolStripMenuItem, 咳嗽ToolStripMenuItem, 反酸ToolStripMenuItem, 自定义ToolStripMenuItem });
			插入日志ToolStripMenuItem.Name = "插入日志ToolStripMenuItem";
			插入日志ToolStripMenuItem.Size = new System.Drawing.Size(172, 22);
			插入日志ToolStripMenuItem.Text = "添加日志";
			// 
			// AddDailyNote
			// 
			AddDailyNote.Name = "AddDailyNote";
			AddDailyNote.Size = new System.Drawing.Size(124, 22);
			AddDailyNote.Tag = "1006";
			AddDailyNote.Text = "烧心";
			AddDailyNote.Click += AddDailyNote_Click;
			// 
			// 卧位ToolStripMenuItem
			// 
			卧位ToolStripMenuItem.Name = "卧位ToolStripMenuItem";
			卧位ToolStripMenuItem.Size = new System.Drawing.Size(124, 22);
			卧位ToolStripMenuItem.Tag = "1001";
			卧位ToolStripMenuItem.Text = "卧位";
			卧位ToolStripMenuItem.Click += AddDailyNote_Click;
			// 
			// 进餐ToolStripMenuItem
			// 
			进餐ToolStripMenuItem.Name = "进餐ToolStripMenuItem";
			进餐ToolStripMenuItem.Size = new System.Drawing.Size(124, 22);
			进餐ToolStripMenuItem.Tag = "1003";
			进餐ToolStripMenuItem.Text = "进餐";
			进餐ToolStripMenuItem.Click += AddDailyNote_Click;
			// 
			// 喝水ToolStripMenuItem
			// 
			喝水ToolStripMenuItem.Name = "喝水ToolStripMenuItem";
			喝水ToolStripMenuItem.Size = new System.Drawing.Size(124, 22);
			喝水ToolStripMenuItem.Tag = "1103";
			喝水ToolStripMenuItem.Text = "喝水";
			喝水ToolStripMenuItem.Click += AddDailyNote_Click;
			// 
			// 吃药ToolStripMenuItem
			// 
			吃药ToolStripMenuItem.Name = "吃药ToolStripMenuItem";
			吃药ToolStripMenuItem.Size = new System.Drawing.Size(124, 22);
			吃药ToolStripMenuItem.Tag = "1009";
			吃药ToolStripMenuItem.Text = "吃药";
			吃药ToolStripMenuItem.Click += AddDailyNote_Click;
			// 
			// 恶心ToolStripMenuItem
			// 
			恶心ToolStripMenuItem.Name = "恶心ToolStripMenuItem";
			恶心ToolStripMenuItem.Size = new System.Drawing.Size(124, 22);
			恶心ToolStripMenuItem.Tag = "1200";
			恶心ToolStripMenuItem.Text = "恶心";
			恶心ToolStripMenuItem.Click += AddDailyNote_Click;
			// 
			// 嗳气ToolStripMenuItem
			// 
			嗳气ToolStripMenuItem.Name = "嗳气ToolStripMenuItem";
			嗳气ToolStripMenuItem.Size = new System.Drawing.Size(124, 22);
			嗳气ToolStripMenuItem.Tag = "1300";
			嗳气ToolStripMenuItem.Text = "嗳气";
			嗳气ToolStripMenuItem.Click += AddDailyNote_Click;
			// 
			// 咽部不适ToolStripMenuItem
			// 
			咽部不适ToolStripMenuItem.Name = "咽部不适ToolStripMenuItem";
			咽部不适ToolStripMenuItem.Size = new System.Drawing.Size(124, 22);
			咽部不适ToolStripMenuItem.Tag = "1400";
			咽部不适ToolStripMenuItem.Text = "咽部不适";
			咽部不适ToolStripMenuItem.Click += AddDailyNote_Click;
			// 
			// 咳嗽ToolStripMenuItem
			// 
			咳嗽ToolStripMenuItem.Name = "咳嗽ToolStripMenuItem";
			咳嗽ToolStripMenuItem.Size = new System.Drawing.Size(124, 22);
			咳嗽ToolStripMenuItem.Tag = "1500";
			咳嗽ToolStripMenuItem.Text = "咳嗽";
			咳嗽ToolStripMenuItem.Click += AddDailyNote_Click;
			// 
			// 反酸ToolStripMenuItem
			// 
			反酸ToolStripMenuItem.Name = "反酸ToolStripMenuItem";
			反酸ToolStripMenuItem.Size = new System.Drawing.Size(124, 22);
			反酸ToolStripMenuItem.Tag = "1600";
			反酸ToolStripMenuItem.Text = "反酸";
			反酸ToolStripMenuItem.Click += AddDailyNote_Click;
			// 
			// 自定义ToolStripMenuItem
			// 
			自定义ToolStripMenuItem.Name = "自定义ToolStripMenuItem";
			自定义ToolStripMenuItem.Size = new System.Drawing.Size(124, 22);
			自定义ToolStripMenuItem.Tag = "1010";
			自定义ToolStripMenuItem.Text = "自定义";
			自定义ToolStripMenuItem.Click += AddDailyNote_Click;
			// 
			// delEvent
			// 
			delEvent.Name = "delEvent";
			delEvent.Size = new System.Drawing.Size(172, 22);
			delEvent.Text = "删除日志";
			delEvent.Click += delEvent_Click;
			// 
			// toolStripMenuItem2
			// 
			toolStripMenuItem2.Name = "toolStripMenuItem2";
			toolStripMenuItem2.Size = new System.Drawing.Size(169, 6);
			// 
			// tspDeleteCurrentData
			// 
			tspDeleteCurrentData.Name = "tspDeleteCurrentData";
			tspDeleteCurrentData.Size = new System.Drawing.Size(172, 22);
			tspDeleteCurrentData.Text = "排除数据";
			tspDeleteCurrentData.Click += tspDeleteCurrentData_Click;
			// 
			// tspDeleteCurrentDataCancel
			// 
			tspDeleteCurrentDataCancel.Name = "tspDeleteCurrentDataCancel";
			tspDeleteCurrentDataCancel.Size = new System.Drawing.Size(172, 22);
			tspDeleteCurrentDataCancel.Text = "撤销排除";
			tspDeleteCurrentDataCancel.Click += tspDeleteCurrentDataCancel_Click;
			// 
			// toolStripMenuItem3
			// 
			toolStripMenuItem3.Name = "toolStripMenuItem3";
			toolStripMenuItem3.Size = new System.Drawing.Size(169, 6);
			// 
			// btnAddPspw
			// 
			btnAddPspw.Name = "btnAddPspw";
			btnAddPspw.Size = new System.Drawing.Size(172, 22);
			btnAddPspw.Text = "添加PSPW";
			btnAddPspw.Click += btnAddPspw_Click;
			// 
			// btnDelPspw
			// 
			btnDelPspw.Name = "btnDelPspw";
			btnDelPspw.Size = new System.Drawing.Size(172, 22);
			btnDelPspw.Text = "删除PSPW";
			btnDelPspw.Click += btnDelPspw_Click;
			// 
			// toolStripSeparator1
			// 
			toolStripSeparator1.Name = "toolStripSeparator1";
			toolStripSeparator1.Size = new System.Drawing.Size(169, 6);
			// 
			// tsbBaselineChange
			// 
			tsbBaselineChange.Name = "tsbBaselineChange";
			tsbBaselineChange.Size = new System.Drawing.Size(172, 22);
			tsbBaselineChange.Text = "基线调整";
			tsbBaselineChange.Click += BaselineChange_Click;
			// 
			// tsbMoveFilter
			// 
			tsbMoveFilter.Name = "tsbMoveFilter";
			tsbMoveFilter.Size = new System.Drawing.Size(172, 22);
			tsbMoveFilter.Text = "滑动滤波";
			tsbMoveFilter.Visible = false;
			tsbMoveFilter.Click += tsbMoveFilter_Click;
			// 
			// HScrollBar1
			// 
			HScrollBar1.Dock = DockStyle.Bottom;
			HScrollBar1.Location = new System.Drawing.Point(0, 575);
			HScrollBar1.Name = "HScrollBar1";
			HScrollBar1.Size = new System.Drawing.Size(1047, 17);
			HScrollBar1.SmallChange = 2;
			HScrollBar1.TabIndex = 3;
			HScrollBar1.Scroll += HScrollBar1_Scroll;
			// 
			// Panel1
			// 
			Panel1.Controls.Add(PicturePH);
			Panel1.Controls.Add(Panel3);
			Panel1.Dock = DockStyle.Right;
			Panel1.Location = new System.Drawing.Point(1051, 2);
			Panel1.Name = "Panel1";
			Panel1.Size = new System.Drawing.Size(226, 594);
			Panel1.TabIndex = 4;
			// 
			// PicturePH
			// 
			PicturePH.Dock = DockStyle.Fill;
			PicturePH.Image = (System.Drawing.Image)resources.GetObject("PicturePH.Image");
			PicturePH.Location = new System.Drawing.Point(0, 0);
			PicturePH.Name = "PicturePH";
			PicturePH.Size = new System.Drawing.Size(226, 524);
			PicturePH.TabIndex = 0;
			PicturePH.TabStop = false;
			// 
			// Panel3
			// 
			Panel3.BorderStyle = BorderStyle.FixedSingle;
			Panel3.Controls.Add(Label7);
			Panel3.Controls.Add(Label6);
			Panel3.Controls.Add(Label5);
			Panel3.Controls.Add(TrackBar1);
			Panel3.Controls.Add(btnRun);
			Panel3.Dock = DockStyle.Bottom;
			Panel3.Location = new System.Drawing.Point(0, 524);
			Panel3.Name = "Panel3";
			Panel3.Size = new System.Drawing.Size(226, 70);
			Panel3.TabIndex = 1;
			// 
			// Label7
			// 
			Label7.AutoSize = true;
			Label7.Location = new System.Drawing.Point(188, 52);
			Label7.Name = "Label7";
			Label7.Size = new System.Drawing.Size(29, 14);
			Label7.TabIndex = 7;
			Label7.Text = "Fast";
			// 
			// Label6
			// 
			Label6.AutoSize = true;
			Label6.Location = new System.Drawing.Point(118, 52);
			Label6.Name = "Label6";
			Label6.Size = new System.Drawing.Size(44, 14);
			Label6.TabIndex = 6;
			Label6.Text = "Normal";
			// 
			// Label5
			// 
			Label5.AutoSize = true;
			Label5.Location = new System.Drawing.Point(55, 52);
			Label5.Name = "Label5";
			Label5.Size = new System.Drawing.Size(33, 14);
			Label5.TabIndex = 5;
			Label5.Text = "Slow";
			// 
			// TrackBar1
			// 
			TrackBar1.AccessibleRole = AccessibleRole.Sound;
			TrackBar1.AutoSize = false;
			TrackBar1.Location = new System.Drawing.Point(53, 15);
			TrackBar1.Maximum = 6;
			TrackBar1.Name = "TrackBar1";
			TrackBar1.Size = new System.Drawing.Size(160, 35);
			TrackBar1.TabIndex = 2;
			TrackBar1.Value = 3;
			// 
			// btnRun
			// 
			btnRun.Image = (System.Drawing.Image)resources.GetObject("btnRun.Image");
			btnRun.Location = new System.Drawing.Point(17, 15);
			btnRun.Name = "btnRun";
			btnRun.Size = new System.Drawing.Size(36, 35);
			btnRun.TabIndex = 0;
			btnRun.UseVisualStyleBackColor = true;
			btnRun.Click += btnRun_Click;
			// 
			// Timer1
			// 
			Timer1.Interval = 200;
			Timer1.Tick += Timer1_Tick;
			// 
			// Timer2
			// 
			Timer2.Interval = 500;
			Timer2.Tick += Timer2_Tick;
			// 
			// THScrollBar_Add
			// 
			THScrollBar_Add.Interval = 500;
			THScrollBar_Add.Tick += THScrollBar_Add_Tick;
			// 
			// Timer3
			// 
			Timer3.Interval = 500;
			Timer3.Tick += Timer3_Tick;
			// 
			// barStaticItem4
			// 
			barStaticItem4.Border = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
			barStaticItem4.Caption = "病人编号：";
			barStaticItem4.Id = 51;
			barStaticItem4.Name = "barStaticItem4";
			// 
			// barLargeButtonItem2
			// 
			barLargeButtonItem2.Border = DevExpress.XtraEditors.Controls.BorderStyles.Default;
			barLargeButtonItem2.Caption = "打印";
			barLargeButtonItem2.Id = 81;
			barLargeButtonItem2.ImageOptions.Image = (System.Drawing.Image)resources.GetObject("barLargeButtonItem2.ImageOptions.Image");
			barLargeButtonItem2.ImageOptions.LargeImage = (System.Drawing.Image)resources.GetObject("barLargeButtonItem2.ImageOptions.LargeImage");
			barLargeButtonItem2.Name = "barLargeButtonItem2";
			barLargeButtonItem2.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
			// 
			// tm_event
			// 
			tm_event.Interval = 500;
			tm_event.Tick += tm_event_Tick;
			// 
			// pHDisplayForm
			// 
			AutoScaleDimensions = new System.Drawing.SizeF(7.0f, 14.0f);
			AutoScaleMode = AutoScaleMode.Font;
			ClientSize = new System.Drawing.Size(1279, 716);
			Controls.Add(pnlData);
			Controls.Add(barDockControlLeft);
			Controls.Add(barDockControlRight);
			Controls.Add(barDockControlBottom);
			Controls.Add(barDockControlTop);
			Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
			Name = "pHDisplayForm";
			ShowInTaskbar = false;
			StartPosition = FormStartPosition.CenterScreen;
			Text = "酸碱度检测分析软件";
			FormClosing += pHDisplayForm_FormClosing;
			Load += pHDisplayForm_Load;
			Resize += pHDisplayForm_Resize;
			((System.ComponentModel.ISupportInitialize)barManager1).EndInit();
			((System.ComponentModel.ISupportInitialize)pmCorsor).EndInit();
			((System.ComponentModel.ISupportInitialize)pmFlag).EndInit();
			((System.ComponentModel.ISupportInitialize)pmRate).EndInit();
			((System.ComponentModel.ISupportInitialize)pnlData).EndInit();
			pnlData.ResumeLayout(false);
			Panel2.ResumeLayout(false);
			Panel2.PerformLayout();
			((System.ComponentModel.ISupportInitialize)NumericX).EndInit();
			((System.ComponentModel.ISupportInitialize)PictureWave).EndInit();
			cmsInput.ResumeLayout(false);
			Panel1.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)PicturePH).EndInit();
			Panel3.ResumeLayout(false);
			Panel3.PerformLayout();
			((System.ComponentModel.ISupportInitialize)TrackBar1).EndInit();
			ResumeLayout(false);
			PerformLayout();

		}
	}
}
