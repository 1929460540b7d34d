using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using DevExpress.XtraGrid.Columns;
using System.Windows.Forms;

namespace Impedance
{
    public partial class mainForm
    {
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.barManager1 = new BarManager(this.components);
            this.barMenu = new Bar();
            this.barTool = new Bar();
            this.barStatus = new Bar();
            this.barDockControlTop = new BarDockControl();
            this.barDockControlBottom = new BarDockControl();
            this.barDockControlLeft = new BarDockControl();
            this.barDockControlRight = new BarDockControl();
            this.toolbarLogo = new BarStaticItem();
            this.toolbarPatient = new BarButtonItem();
            this.toolbarDoctor = new BarButtonItem();
            this.toolbarCalibration = new BarButtonItem();
            this.toolbarDownload = new BarButtonItem();
            this.toolbarAnalysis = new BarButtonItem();
            this.toolbarEvententry = new BarButtonItem();
            this.toolbarReport = new BarButtonItem();
            this.toolbarLink = new BarButtonItem();
            this.toolbarExit = new BarButtonItem();
            this.barmenuFile = new BarSubItem();
            this.submenuOpen = new BarButtonItem();
            this.submenuExport = new BarButtonItem();
            this.submenuPrint = new BarButtonItem();
            this.submenuExit = new BarButtonItem();
            this.barmenuEdit = new BarSubItem();
            this.submenuPatient = new BarButtonItem();
            this.submenuDoctor = new BarButtonItem();
            this.submenuHospital = new BarButtonItem();
            this.barSubItem2 = new BarSubItem();
            this.btnPatientImport = new BarButtonItem();
            this.btnPatientImportModel = new BarButtonItem();
            this.barmenuOperate = new BarSubItem();
            this.barCalibration = new BarButtonItem();
            this.barDownload = new BarButtonItem();
            this.barAnalysis = new BarButtonItem();
            this.barHardCheck = new BarButtonItem();
            this.barmenuSystem = new BarSubItem();
            this.barComputer = new BarButtonItem();
            this.barDeviceInfo = new BarButtonItem();
            this.btnDeviceSetInfo = new BarButtonItem();
            this.barDeviceManager = new BarButtonItem();
            this.barSubItem1 = new BarSubItem();
            this.btnChangePassword = new BarStaticItem();
            this.btnLock = new BarButtonItem();
            this.btnDataBak = new BarButtonItem();
            this.barmenuHelp = new BarSubItem();
            this.barHelp = new BarButtonItem();
            this.btnPrintLog = new BarButtonItem();
            this.btnAbout = new BarButtonItem();
            this.statusbarLabel = new BarStaticItem();
            this.tspLabel_device = new BarStaticItem();
            this.barStaticItem1 = new BarStaticItem();
            this.barButtonItem1 = new BarButtonItem();
            this.barButtonItem3 = new BarButtonItem();
            this.barButtonItem4 = new BarButtonItem();
            this.barButtonItem11 = new BarButtonItem();
            this.barButtonItem12 = new BarButtonItem();
            this.barButtonItem13 = new BarButtonItem();
            this.barButtonItem14 = new BarButtonItem();
            this.barButtonItem15 = new BarButtonItem();
            this.barButtonItem16 = new BarButtonItem();
            this.barCalibrationSet = new BarButtonItem();
            this.Panel2 = new PanelControl();
            this.pnlPatient = new PanelControl();
            this.pnlPatientData = new PanelControl();
            this.pnlPatientPage = new PanelControl();
            this.pnlPatientTop = new PanelControl();
            this.Panel3 = new Panel();
            this.Splitter1 = new Splitter();
            this.Splitter2 = new Splitter();
            this.GroupBox3 = new GroupBox();
            this.Label11 = new Label();
            this.Label8 = new Label();
            this.Label9 = new Label();
            this.Label10 = new Label();
            this.Label12 = new Label();
            this.lblCode = new Label();
            this.lblName = new Label();
            this.cmbDoctor = new ComboBoxEdit();
            this.cmbOperator = new ComboBoxEdit();
            this.btnDownload = new SimpleButton();
            this.btnSearch = new SimpleButton();
            this.label13 = new Label();
            this.edtCode = new TextEdit();
            this.label14 = new Label();
            this.edtName = new TextEdit();
            this.label15 = new Label();
            this.edtHostpitalNumber = new TextEdit();
            this.label16 = new Label();
            this.edtDate1 = new DateEdit();
            this.label17 = new Label();
            this.edtDate2 = new DateEdit();
            this.gridPatient = new DevExpress.XtraGrid.GridControl();
            this.gridView1 = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.gridData = new DevExpress.XtraGrid.GridControl();
            this.gridView2 = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.colCode = new GridColumn();
            this.colName = new GridColumn();
            this.colGender = new GridColumn();
            this.colAge = new GridColumn();
            this.colHeight = new GridColumn();
            this.colWeight = new GridColumn();
            this.colMarriage = new GridColumn();
            this.colBirthday = new GridColumn();
            this.colContact = new GridColumn();
            this.colAddress = new GridColumn();
            this.colSymptom = new GridColumn();
            this.colHospitalNumber = new GridColumn();
            this.colDiagnosis = new GridColumn();
            this.colMedication = new GridColumn();
            this.colRegistrationDate = new GridColumn();
            this.colRemark = new GridColumn();
            this.colPatientID = new GridColumn();
            this.colDepartment = new GridColumn();
            this.colMedicalNo = new GridColumn();
            this.colConsultationNo = new GridColumn();
            this.colCardID = new GridColumn();
            this.colApplyNo = new GridColumn();
            this.colBedNo = new GridColumn();
            this.colQueueNo = new GridColumn();
            this.colExcuteState = new GridColumn();
            this.colApplyDate = new GridColumn();
            this.colMedicalCount = new GridColumn();
            this.colReportNo = new GridColumn();
            this.colReportPath = new GridColumn();
            this.colReportDate = new GridColumn();
            this.colReportState = new GridColumn();
            this.gridColumn1 = new GridColumn();
            this.gridColumn2 = new GridColumn();
            this.gridColumn3 = new GridColumn();
            this.gridColumn4 = new GridColumn();
            this.gridColumn5 = new GridColumn();
            this.gridColumn6 = new GridColumn();
            this.gridColumn7 = new GridColumn();
            this.gridColumn8 = new GridColumn();
            this.gridColumn9 = new GridColumn();
            this.gridColumn10 = new GridColumn();
            this.gridColumn11 = new GridColumn();
            this.colStudyApplyNo = new GridColumn();
            this.colCatheterNo = new GridColumn();
            this.bdsPatient = new BindingSource(this.components);
            this.bdsStudy = new BindingSource(this.components);
            this.bdnPatient = new BindingNavigator(this.components);
            this.bindingNavigatorMoveFirstItem = new ToolStripButton();
            this.bindingNavigatorMovePreviousItem = new ToolStripButton();
            this.bindingNavigatorSeparator = new ToolStripSeparator();
            this.bindingNavigatorPositionItem = new ToolStripTextBox();
            this.bindingNavigatorCountItem = new ToolStripLabel();
            this.bindingNavigatorSeparator1 = new ToolStripSeparator();
            this.bindingNavigatorMoveNextItem = new ToolStripButton();
            this.bindingNavigatorMoveLastItem = new ToolStripButton();
            this.bindingNavigatorSeparator2 = new ToolStripSeparator();
            this.bindingNavigatorAddNewItem = new ToolStripButton();
            this.bindingNavigatorDeleteItem = new ToolStripButton();
            this.tmRefresh = new Timer(this.components);
            this.tm_timeout = new Timer(this.components);
            this.contextMenuStrip_GridData = new ContextMenuStrip(this.components);
            this.ToolStripMenuItem_Export = new ToolStripMenuItem();
            this.ToolStripMenuItem_MoveTo = new ToolStripMenuItem();
            ((System.ComponentModel.ISupportInitialize)(this.barManager1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridPatient)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridData)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView2)).BeginInit();
            this.SuspendLayout();
            //
            // barManager1
            //
            this.barManager1.Bars.AddRange(new Bar[] { this.barMenu, this.barTool, this.barStatus });
            this.barManager1.DockControls.Add(this.barDockControlTop);
            this.barManager1.DockControls.Add(this.barDockControlBottom);
            this.barManager1.DockControls.Add(this.barDockControlLeft);
            this.barManager1.DockControls.Add(this.barDockControlRight);
            this.barManager1.Form = this;
            this.barManager1.Items.AddRange(new BarItem[] { this.toolbarLogo, this.toolbarPatient, this.toolbarDoctor, this.toolbarCalibration, this.toolbarDownload, this.toolbarAnalysis, this.toolbarEvententry, this.toolbarReport, this.toolbarLink, this.toolbarExit, this.barmenuFile, this.submenuOpen, this.submenuExport, this.submenuPrint, this.submenuExit, this.barmenuEdit, this.submenuPatient, this.submenuDoctor, this.submenuHospital, this.barSubItem2, this.btnPatientImport, this.btnPatientImportModel, this.barmenuOperate, this.barCalibration, this.barDownload, this.barAnalysis, this.barHardCheck, this.barmenuSystem, this.barComputer, this.barDeviceInfo, this.btnDeviceSetInfo, this.barDeviceManager, this.barSubItem1, this.btnChangePassword, this.btnLock, this.btnDataBak, this.barmenuHelp, this.barHelp, this.btnPrintLog, this.btnAbout, this.statusbarLabel, this.tspLabel_device, this.barStaticItem1, this.barButtonItem1, this.barButtonItem3, this.barButtonItem4, this.barButtonItem11, this.barButtonItem12, this.barButtonItem13, this.barButtonItem14, this.barButtonItem15, this.barButtonItem16, this.barCalibrationSet });
            this.barManager1.MainMenu = this.barMenu;
            this.barManager1.StatusBar = this.barStatus;
            //
            // barMenu
            //
            this.barMenu.BarName = "Main menu";
            this.barMenu.DockCol = 0;
            this.barMenu.DockRow = 0;
            this.barMenu.DockStyle = BarDockStyle.Top;
            this.barMenu.LinksPersistInfo.AddRange(new LinkPersistInfo[] { new LinkPersistInfo(this.barmenuFile), new LinkPersistInfo(this.barmenuEdit), new LinkPersistInfo(this.barmenuOperate), new LinkPersistInfo(this.barmenuSystem), new LinkPersistInfo(this.barmenuHelp) });
            this.barMenu.OptionsBar.UseWholeRow = true;
            this.barMenu.Text = "Main menu";
            //
            // barTool
            //
            this.barTool.BarName = "Tools";
            this.barTool.DockCol = 0;
            this.barTool.DockRow = 1;
            this.barTool.DockStyle = BarDockStyle.Top;
            this.barTool.LinksPersistInfo.AddRange(new LinkPersistInfo[] { new LinkPersistInfo(this.toolbarLogo), new LinkPersistInfo(this.toolbarPatient), new LinkPersistInfo(this.toolbarDoctor), new LinkPersistInfo(this.toolbarCalibration), new LinkPersistInfo(this.toolbarDownload), new LinkPersistInfo(this.toolbarAnalysis), new LinkPersistInfo(this.toolbarEvententry), new LinkPersistInfo(this.toolbarReport), new LinkPersistInfo(this.toolbarLink), new LinkPersistInfo(this.toolbarExit) });
            this.barTool.OptionsBar.UseWholeRow = true;
            this.barTool.Text = "Tools";
            //
            // barStatus
            //
            this.barStatus.BarName = "Status bar";
            this.barStatus.DockCol = 0;
            this.barStatus.DockRow = 0;
            this.barStatus.DockStyle = BarDockStyle.Bottom;
            this.barStatus.LinksPersistInfo.AddRange(new LinkPersistInfo[] { new LinkPersistInfo(this.statusbarLabel), new LinkPersistInfo(this.tspLabel_device), new LinkPersistInfo(this.barStaticItem1) });
            this.barStatus.OptionsBar.UseWholeRow = true;
            this.barStatus.Text = "Status bar";
            //
            // toolbarLogo
            //
            this.toolbarLogo.Caption = "";
            this.toolbarLogo.Id = 0;
            this.toolbarLogo.Name = "toolbarLogo";
            //
            // toolbarPatient
            //
            this.toolbarPatient.Caption = "病人管理";
            this.toolbarPatient.Id = 1;
            this.toolbarPatient.Name = "toolbarPatient";
            this.toolbarPatient.ItemClick += new ItemClickEventHandler(this.toolbarPatient_ItemClick);
            //
            // toolbarDoctor
            //
            this.toolbarDoctor.Caption = "医生管理";
            this.toolbarDoctor.Id = 2;
            this.toolbarDoctor.Name = "toolbarDoctor";
            this.toolbarDoctor.ItemClick += new ItemClickEventHandler(this.toolbarDoctor_ItemClick);
            //
            // toolbarCalibration
            //
            this.toolbarCalibration.Caption = "校准";
            this.toolbarCalibration.Id = 3;
            this.toolbarCalibration.Name = "toolbarCalibration";
            this.toolbarCalibration.ItemClick += new ItemClickEventHandler(this.toolbarCalibration_ItemClick);
            //
            // toolbarDownload
            //
            this.toolbarDownload.Caption = "数据下载";
            this.toolbarDownload.Id = 4;
            this.toolbarDownload.Name = "toolbarDownload";
            this.toolbarDownload.ItemClick += new ItemClickEventHandler(this.toolbarDownload_ItemClick);
            //
            // toolbarAnalysis
            //
            this.toolbarAnalysis.Caption = "数据分析";
            this.toolbarAnalysis.Id = 5;
            this.toolbarAnalysis.Name = "toolbarAnalysis";
            this.toolbarAnalysis.ItemClick += new ItemClickEventHandler(this.toolbarAnalysis_ItemClick);
            //
            // toolbarEvententry
            //
            this.toolbarEvententry.Caption = "事件录入";
            this.toolbarEvententry.Id = 6;
            this.toolbarEvententry.Name = "toolbarEvententry";
            this.toolbarEvententry.ItemClick += new ItemClickEventHandler(this.toolbarEvententry_ItemClick);
            //
            // toolbarReport
            //
            this.toolbarReport.Caption = "报告";
            this.toolbarReport.Id = 7;
            this.toolbarReport.Name = "toolbarReport";
            this.toolbarReport.ItemClick += new ItemClickEventHandler(this.toolbarReport_ItemClick);
            //
            // toolbarLink
            //
            this.toolbarLink.Caption = "连接";
            this.toolbarLink.Id = 8;
            this.toolbarLink.Name = "toolbarLink";
            this.toolbarLink.ItemClick += new ItemClickEventHandler(this.toolbarLink_ItemClick);
            //
            // toolbarExit
            //
            this.toolbarExit.Caption = "退出";
            this.toolbarExit.Id = 9;
            this.toolbarExit.Name = "toolbarExit";
            this.toolbarExit.ItemClick += new ItemClickEventHandler(this.toolbarExit_ItemClick);
            //
            // barmenuFile
            //
            this.barmenuFile.Caption = "文件(&F)";
            this.barmenuFile.Id = 10;
            this.barmenuFile.Name = "barmenuFile";
            this.barmenuFile.LinksPersistInfo.AddRange(new LinkPersistInfo[] { new LinkPersistInfo(this.submenuOpen), new LinkPersistInfo(this.submenuExport), new LinkPersistInfo(this.submenuPrint), new LinkPersistInfo(this.submenuExit, true) });
            //
            // submenuOpen
            //
            this.submenuOpen.Caption = "打开数据(&O)";
            this.submenuOpen.Id = 11;
            this.submenuOpen.Name = "submenuOpen";
            this.submenuOpen.ItemClick += new ItemClickEventHandler(this.submenuOpen_ItemClick);
            //
            // submenuExport
            //
            this.submenuExport.Caption = "导出(&E)";
            this.submenuExport.Id = 12;
            this.submenuExport.Name = "submenuExport";
            this.submenuExport.ItemClick += new ItemClickEventHandler(this.submenuExport_ItemClick);
            //
            // submenuPrint
            //
            this.submenuPrint.Caption = "打印(&P)";
            this.submenuPrint.Id = 13;
            this.submenuPrint.Name = "submenuPrint";
            this.submenuPrint.ItemClick += new ItemClickEventHandler(this.submenuPrint_ItemClick);
            //
            // submenuExit
            //
            this.submenuExit.Caption = "退出(&X)";
            this.submenuExit.Id = 14;
            this.submenuExit.Name = "submenuExit";
            this.submenuExit.ItemClick += new ItemClickEventHandler(this.toolbarExit_ItemClick);
            //
            // barmenuEdit
            //
            this.barmenuEdit.Caption = "编辑(&E)";
            this.barmenuEdit.Id = 15;
            this.barmenuEdit.Name = "barmenuEdit";
            this.barmenuEdit.LinksPersistInfo.AddRange(new LinkPersistInfo[] { new LinkPersistInfo(this.submenuPatient), new LinkPersistInfo(this.submenuDoctor), new LinkPersistInfo(this.submenuHospital), new LinkPersistInfo(this.barSubItem2, true) });
            //
            // submenuPatient
            //
            this.submenuPatient.Caption = "病人信息";
            this.submenuPatient.Id = 16;
            this.submenuPatient.Name = "submenuPatient";
            this.submenuPatient.ItemClick += new ItemClickEventHandler(this.submenuPatient_ItemClick);
            //
            // submenuDoctor
            //
            this.submenuDoctor.Caption = "医生和操作者";
            this.submenuDoctor.Id = 17;
            this.submenuDoctor.Name = "submenuDoctor";
            this.submenuDoctor.ItemClick += new ItemClickEventHandler(this.submenuDoctor_ItemClick);
            //
            // submenuHospital
            //
            this.submenuHospital.Caption = "医院信息";
            this.submenuHospital.Id = 18;
            this.submenuHospital.Name = "submenuHospital";
            this.submenuHospital.ItemClick += new ItemClickEventHandler(this.submenuHospital_ItemClick);
            //
            // barSubItem2
            //
            this.barSubItem2.Caption = "患者导入";
            this.barSubItem2.Id = 19;
            this.barSubItem2.Name = "barSubItem2";
            this.barSubItem2.LinksPersistInfo.AddRange(new LinkPersistInfo[] { new LinkPersistInfo(this.btnPatientImport), new LinkPersistInfo(this.btnPatientImportModel) });
            //
            // btnPatientImport
            //
            this.btnPatientImport.Caption = "导入患者信息";
            this.btnPatientImport.Id = 20;
            this.btnPatientImport.Name = "btnPatientImport";
            this.btnPatientImport.ItemClick += new ItemClickEventHandler(this.btnPatientImport_ItemClick);
            //
            // btnPatientImportModel
            //
            this.btnPatientImportModel.Caption = "导入模板";
            this.btnPatientImportModel.Id = 21;
            this.btnPatientImportModel.Name = "btnPatientImportModel";
            this.btnPatientImportModel.ItemClick += new ItemClickEventHandler(this.btnPatientImportModel_ItemClick);
            //
            // barmenuOperate
            //
            this.barmenuOperate.Caption = "操作(&O)";
            this.barmenuOperate.Id = 22;
            this.barmenuOperate.Name = "barmenuOperate";
            this.barmenuOperate.LinksPersistInfo.AddRange(new LinkPersistInfo[] { new LinkPersistInfo(this.barCalibration), new LinkPersistInfo(this.barDownload), new LinkPersistInfo(this.barAnalysis), new LinkPersistInfo(this.barHardCheck) });
            //
            // barCalibration
            //
            this.barCalibration.Caption = "校准";
            this.barCalibration.Id = 23;
            this.barCalibration.Name = "barCalibration";
            this.barCalibration.ItemClick += new ItemClickEventHandler(this.barCalibration_ItemClick);
            //
            // barDownload
            //
            this.barDownload.Caption = "数据下载";
            this.barDownload.Id = 24;
            this.barDownload.Name = "barDownload";
            this.barDownload.ItemClick += new ItemClickEventHandler(this.barDownload_ItemClick);
            //
            // barAnalysis
            //
            this.barAnalysis.Caption = "数据分析";
            this.barAnalysis.Id = 25;
            this.barAnalysis.Name = "barAnalysis";
            this.barAnalysis.ItemClick += new ItemClickEventHandler(this.barAnalysis_ItemClick);
            //
            // barHardCheck
            //
            this.barHardCheck.Caption = "硬件诊断";
            this.barHardCheck.Id = 26;
            this.barHardCheck.Name = "barHardCheck";
            this.barHardCheck.ItemClick += new ItemClickEventHandler(this.barHardCheck_ItemClick);
            //
            // barmenuSystem
            //
            this.barmenuSystem.Caption = "系统(&S)";
            this.barmenuSystem.Id = 27;
            this.barmenuSystem.Name = "barmenuSystem";
            this.barmenuSystem.LinksPersistInfo.AddRange(new LinkPersistInfo[] { new LinkPersistInfo(this.barComputer), new LinkPersistInfo(this.barDeviceInfo), new LinkPersistInfo(this.btnDeviceSetInfo), new LinkPersistInfo(this.barDeviceManager), new LinkPersistInfo(this.barSubItem1, true), new LinkPersistInfo(this.btnDataBak) });
            //
            // barComputer
            //
            this.barComputer.Caption = "驱动检测";
            this.barComputer.Id = 28;
            this.barComputer.Name = "barComputer";
            this.barComputer.ItemClick += new ItemClickEventHandler(this.barComputer_ItemClick);
            //
            // barDeviceInfo
            //
            this.barDeviceInfo.Caption = "设备信息";
            this.barDeviceInfo.Id = 29;
            this.barDeviceInfo.Name = "barDeviceInfo";
            this.barDeviceInfo.ItemClick += new ItemClickEventHandler(this.barDeviceInfo_ItemClick);
            //
            // btnDeviceSetInfo
            //
            this.btnDeviceSetInfo.Caption = "设备配置信息";
            this.btnDeviceSetInfo.Id = 30;
            this.btnDeviceSetInfo.Name = "btnDeviceSetInfo";
            this.btnDeviceSetInfo.ItemClick += new ItemClickEventHandler(this.btnDeviceSetInfo_ItemClick);
            //
            // barDeviceManager
            //
            this.barDeviceManager.Caption = "设备管理器";
            this.barDeviceManager.Id = 31;
            this.barDeviceManager.Name = "barDeviceManager";
            this.barDeviceManager.ItemClick += new ItemClickEventHandler(this.barDeviceManager_ItemClick);
            //
            // barSubItem1
            //
            this.barSubItem1.Caption = "用户";
            this.barSubItem1.Id = 32;
            this.barSubItem1.Name = "barSubItem1";
            this.barSubItem1.LinksPersistInfo.AddRange(new LinkPersistInfo[] { new LinkPersistInfo(this.btnChangePassword), new LinkPersistInfo(this.btnLock) });
            //
            // btnChangePassword
            //
            this.btnChangePassword.Caption = "修改密码";
            this.btnChangePassword.Id = 33;
            this.btnChangePassword.Name = "btnChangePassword";
            this.btnChangePassword.ItemClick += new ItemClickEventHandler(this.btnChangePassword_ItemClick);
            //
            // btnLock
            //
            this.btnLock.Caption = "锁定";
            this.btnLock.Id = 34;
            this.btnLock.Name = "btnLock";
            this.btnLock.ItemClick += new ItemClickEventHandler(this.btnLock_ItemClick);
            //
            // btnDataBak
            //
            this.btnDataBak.Caption = "数据备份";
            this.btnDataBak.Id = 35;
            this.btnDataBak.Name = "btnDataBak";
            this.btnDataBak.ItemClick += new ItemClickEventHandler(this.btnDataBak_ItemClick);
            //
            // barmenuHelp
            //
            this.barmenuHelp.Caption = "帮助(&H)";
            this.barmenuHelp.Id = 36;
            this.barmenuHelp.Name = "barmenuHelp";
            this.barmenuHelp.LinksPersistInfo.AddRange(new LinkPersistInfo[] { new LinkPersistInfo(this.barHelp), new LinkPersistInfo(this.btnPrintLog), new LinkPersistInfo(this.btnAbout, true) });
            //
            // barHelp
            //
            this.barHelp.Caption = "帮助文档";
            this.barHelp.Id = 37;
            this.barHelp.Name = "barHelp";
            this.barHelp.ItemClick += new ItemClickEventHandler(this.barButtonItem7_ItemClick);
            //
            // btnPrintLog
            //
            this.btnPrintLog.Caption = "患者日记";
            this.btnPrintLog.Id = 38;
            this.btnPrintLog.Name = "btnPrintLog";
            this.btnPrintLog.ItemClick += new ItemClickEventHandler(this.btnPrintLog_ItemClick);
            //
            // btnAbout
            //
            this.btnAbout.Caption = "关于";
            this.btnAbout.Id = 39;
            this.btnAbout.Name = "btnAbout";
            this.btnAbout.ItemClick += new ItemClickEventHandler(this.btnAbout_ItemClick);
            //
            // statusbarLabel
            //
            this.statusbarLabel.Caption = "就绪";
            this.statusbarLabel.Id = 40;
            this.statusbarLabel.Name = "statusbarLabel";
            //
            // tspLabel_device
            //
            this.tspLabel_device.Caption = "";
            this.tspLabel_device.Id = 41;
            this.tspLabel_device.Name = "tspLabel_device";
            //
            // barStaticItem1
            //
            this.barStaticItem1.Caption = "";
            this.barStaticItem1.Id = 42;
            this.barStaticItem1.Name = "barStaticItem1";
            this.barButtonItem1.Id = 43;
            this.barButtonItem1.Name = "barButtonItem1";
            this.barButtonItem3.Id = 44;
            this.barButtonItem3.Name = "barButtonItem3";
            this.barButtonItem4.Id = 45;
            this.barButtonItem4.Name = "barButtonItem4";
            this.barButtonItem11.Id = 46;
            this.barButtonItem11.Name = "barButtonItem11";
            this.barButtonItem12.Id = 47;
            this.barButtonItem12.Name = "barButtonItem12";
            this.barButtonItem13.Id = 48;
            this.barButtonItem13.Name = "barButtonItem13";
            this.barButtonItem14.Id = 49;
            this.barButtonItem14.Name = "barButtonItem14";
            this.barButtonItem15.Id = 50;
            this.barButtonItem15.Name = "barButtonItem15";
            this.barButtonItem16.Id = 51;
            this.barButtonItem16.Name = "barButtonItem16";
            this.barCalibrationSet.Id = 52;
            this.barCalibrationSet.Name = "barCalibrationSet";
            //
            // barDockControlTop
            //
            this.barDockControlTop.CausesValidation = false;
            this.barDockControlTop.Dock = DockStyle.Top;
            this.barDockControlTop.Manager = this.barManager1;
            //
            // barDockControlBottom
            //
            this.barDockControlBottom.CausesValidation = false;
            this.barDockControlBottom.Dock = DockStyle.Bottom;
            this.barDockControlBottom.Manager = this.barManager1;
            //
            // barDockControlLeft
            //
            this.barDockControlLeft.CausesValidation = false;
            this.barDockControlLeft.Dock = DockStyle.Left;
            this.barDockControlLeft.Manager = this.barManager1;
            //
            // barDockControlRight
            //
            this.barDockControlRight.CausesValidation = false;
            this.barDockControlRight.Dock = DockStyle.Right;
            this.barDockControlRight.Manager = this.barManager1;
            //
            // Panel3
            //
            this.Panel3.Controls.Add(this.Panel2);
            this.Panel3.Dock = DockStyle.Left;
            this.Panel3.Name = "Panel3";
            this.Panel3.Size = new System.Drawing.Size(230, 500);
            //
            // Panel2
            //
            this.Panel2.Controls.AddRange(new Control[] { this.Label11, this.Label8, this.Label9, this.Label10, this.Label12, this.lblCode, this.lblName, this.cmbDoctor, this.cmbOperator, this.btnDownload });
            this.Panel2.Dock = DockStyle.Fill;
            this.Panel2.Name = "Panel2";
            this.Label11.Location = new System.Drawing.Point(10, 13);
            this.Label11.Name = "Label11";
            this.Label11.Size = new System.Drawing.Size(200, 20);
            this.Label11.Text = "当前病人";
            this.Label8.Location = new System.Drawing.Point(10, 48);
            this.Label8.Name = "Label8";
            this.Label8.Size = new System.Drawing.Size(70, 20);
            this.Label8.Text = "病人编号:";
            this.lblCode.Location = new System.Drawing.Point(85, 45);
            this.lblCode.Name = "lblCode";
            this.lblCode.Size = new System.Drawing.Size(135, 21);
            this.lblCode.Text = "无";
            this.Label9.Location = new System.Drawing.Point(10, 83);
            this.Label9.Name = "Label9";
            this.Label9.Size = new System.Drawing.Size(70, 20);
            this.Label9.Text = "病人名称:";
            this.lblName.Location = new System.Drawing.Point(85, 80);
            this.lblName.Name = "lblName";
            this.lblName.Size = new System.Drawing.Size(135, 21);
            this.lblName.Text = "无";
            this.Label10.Location = new System.Drawing.Point(10, 118);
            this.Label10.Name = "Label10";
            this.Label10.Size = new System.Drawing.Size(70, 20);
            this.Label10.Text = "医    生:";
            this.cmbDoctor.Location = new System.Drawing.Point(85, 115);
            this.cmbDoctor.Name = "cmbDoctor";
            this.cmbDoctor.Size = new System.Drawing.Size(135, 21);
            this.Label12.Location = new System.Drawing.Point(10, 153);
            this.Label12.Name = "Label12";
            this.Label12.Size = new System.Drawing.Size(70, 20);
            this.Label12.Text = "操 作 者:";
            this.cmbOperator.Location = new System.Drawing.Point(85, 150);
            this.cmbOperator.Name = "cmbOperator";
            this.cmbOperator.Size = new System.Drawing.Size(135, 21);
            this.Label11.Font = new System.Drawing.Font("宋体", 10.5F, System.Drawing.FontStyle.Bold);
            this.btnDownload.Location = new System.Drawing.Point(85, 190);
            this.btnDownload.Name = "btnDownload";
            this.btnDownload.Size = new System.Drawing.Size(135, 30);
            this.btnDownload.Text = "数据下载";
            this.btnDownload.Click += new System.EventHandler(this.btnDownload_Click);
            //
            // Splitter1
            //
            this.Splitter1.Dock = DockStyle.Left;
            this.Splitter1.Name = "Splitter1";
            this.Splitter1.Size = new System.Drawing.Size(3, 500);
            //
            // GroupBox3
            //
            this.GroupBox3.Controls.Add(this.gridData);
            this.GroupBox3.Dock = DockStyle.Bottom;
            this.GroupBox3.Name = "GroupBox3";
            this.GroupBox3.Size = new System.Drawing.Size(800, 250);
            this.GroupBox3.Text = "检查记录";
            //
            // Splitter2
            //
            this.Splitter2.Dock = DockStyle.Bottom;
            this.Splitter2.Name = "Splitter2";
            this.Splitter2.Size = new System.Drawing.Size(800, 3);
            //
            // pnlPatient
            //
            this.pnlPatient.Controls.Add(this.pnlPatientData);
            this.pnlPatient.Controls.Add(this.pnlPatientPage);
            this.pnlPatient.Controls.Add(this.pnlPatientTop);
            this.pnlPatient.Dock = DockStyle.Fill;
            this.pnlPatient.Name = "pnlPatient";
            //
            // pnlPatientTop
            //
            this.pnlPatientTop.Controls.AddRange(new Control[] { this.label13, this.edtCode, this.label14, this.edtName, this.label15, this.edtHostpitalNumber, this.label16, this.edtDate1, this.label17, this.edtDate2, this.btnSearch });
            this.pnlPatientTop.Dock = DockStyle.Top;
            this.pnlPatientTop.Name = "pnlPatientTop";
            this.pnlPatientTop.Size = new System.Drawing.Size(800, 72);
            this.label13.Location = new System.Drawing.Point(10, 15);
            this.label13.Name = "label13";
            this.label13.Size = new System.Drawing.Size(65, 20);
            this.label13.Text = "病人编号:";
            this.edtCode.Location = new System.Drawing.Point(80, 12);
            this.edtCode.Name = "edtCode";
            this.edtCode.Size = new System.Drawing.Size(110, 21);
            this.label14.Location = new System.Drawing.Point(200, 15);
            this.label14.Name = "label14";
            this.label14.Size = new System.Drawing.Size(65, 20);
            this.label14.Text = "病人名称:";
            this.edtName.Location = new System.Drawing.Point(270, 12);
            this.edtName.Name = "edtName";
            this.edtName.Size = new System.Drawing.Size(110, 21);
            this.label15.Location = new System.Drawing.Point(390, 15);
            this.label15.Name = "label15";
            this.label15.Size = new System.Drawing.Size(65, 20);
            this.label15.Text = "住院号:";
            this.edtHostpitalNumber.Location = new System.Drawing.Point(460, 12);
            this.edtHostpitalNumber.Name = "edtHostpitalNumber";
            this.edtHostpitalNumber.Size = new System.Drawing.Size(110, 21);
            this.label16.Location = new System.Drawing.Point(10, 45);
            this.label16.Name = "label16";
            this.label16.Size = new System.Drawing.Size(65, 20);
            this.label16.Text = "登记日期:";
            this.edtDate1.Location = new System.Drawing.Point(80, 42);
            this.edtDate1.Name = "edtDate1";
            this.edtDate1.Size = new System.Drawing.Size(110, 21);
            this.label17.Location = new System.Drawing.Point(200, 45);
            this.label17.Name = "label17";
            this.label17.Size = new System.Drawing.Size(65, 20);
            this.label17.Text = "至";
            this.edtDate2.Location = new System.Drawing.Point(270, 42);
            this.edtDate2.Name = "edtDate2";
            this.edtDate2.Size = new System.Drawing.Size(110, 21);
            this.btnSearch.Location = new System.Drawing.Point(390, 40);
            this.btnSearch.Name = "btnSearch";
            this.btnSearch.Size = new System.Drawing.Size(90, 26);
            this.btnSearch.Text = "查询";
            this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
            //
            // pnlPatientPage
            //
            this.pnlPatientPage.Controls.Add(this.bdnPatient);
            this.pnlPatientPage.Dock = DockStyle.Bottom;
            this.pnlPatientPage.Name = "pnlPatientPage";
            this.pnlPatientPage.Size = new System.Drawing.Size(800, 30);
            //
            // bdnPatient
            //
            this.bdnPatient.Dock = DockStyle.Fill;
            this.bdnPatient.Items.AddRange(new ToolStripItem[] { this.bindingNavigatorMoveFirstItem, this.bindingNavigatorMovePreviousItem, this.bindingNavigatorSeparator, this.bindingNavigatorPositionItem, this.bindingNavigatorCountItem, this.bindingNavigatorSeparator1, this.bindingNavigatorMoveNextItem, this.bindingNavigatorMoveLastItem, this.bindingNavigatorSeparator2 });
            this.bdnPatient.Name = "bdnPatient";
            this.bdnPatient.ItemClicked += new ToolStripItemClickedEventHandler(this.bdnPatient_ItemClicked);
            this.bindingNavigatorMoveFirstItem.Name = "bindingNavigatorMoveFirstItem";
            this.bindingNavigatorMoveFirstItem.Text = "第一页";
            this.bindingNavigatorMoveFirstItem.DisplayStyle = ToolStripItemDisplayStyle.Text;
            this.bindingNavigatorMovePreviousItem.Name = "bindingNavigatorMovePreviousItem";
            this.bindingNavigatorMovePreviousItem.Text = "上一页";
            this.bindingNavigatorMovePreviousItem.DisplayStyle = ToolStripItemDisplayStyle.Text;
            this.bindingNavigatorSeparator.Name = "bindingNavigatorSeparator";
            this.bindingNavigatorPositionItem.Name = "bindingNavigatorPositionItem";
            this.bindingNavigatorPositionItem.Text = "0";
            this.bindingNavigatorCountItem.Name = "bindingNavigatorCountItem";
            this.bindingNavigatorCountItem.Text = "/0";
            this.bindingNavigatorSeparator1.Name = "bindingNavigatorSeparator1";
            this.bindingNavigatorMoveNextItem.Name = "bindingNavigatorMoveNextItem";
            this.bindingNavigatorMoveNextItem.Text = "下一页";
            this.bindingNavigatorMoveNextItem.DisplayStyle = ToolStripItemDisplayStyle.Text;
            this.bindingNavigatorMoveLastItem.Name = "bindingNavigatorMoveLastItem";
            this.bindingNavigatorMoveLastItem.Text = "最后一页";
            this.bindingNavigatorMoveLastItem.DisplayStyle = ToolStripItemDisplayStyle.Text;
            this.bindingNavigatorSeparator2.Name = "bindingNavigatorSeparator2";
            this.bindingNavigatorAddNewItem.Name = "bindingNavigatorAddNewItem";
            this.bindingNavigatorAddNewItem.Text = "新增";
            this.bindingNavigatorDeleteItem.Name = "bindingNavigatorDeleteItem";
            this.bindingNavigatorDeleteItem.Text = "删除";
            this.bindingNavigatorPositionItem.Size = new System.Drawing.Size(50, 25);
            this.bindingNavigatorPositionItem.TextChanged += new System.EventHandler(this.bindingNavigatorPositionItem_TextChanged);
            this.bindingNavigatorPositionItem.KeyPress += new KeyPressEventHandler(this.bindingNavigatorPositionItem_KeyPress);
            this.bdsPatient.CurrentChanged += new System.EventHandler(this.bdsPatient_CurrentChanged);
            //
            // gridPatient
            //
            this.gridPatient.DataSource = this.bdsPatient;
            this.gridPatient.Dock = DockStyle.Fill;
            this.gridPatient.MainView = this.gridView1;
            this.gridPatient.Name = "gridPatient";
            this.gridPatient.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] { this.gridView1 });
            //
            // gridView1
            //
            this.gridView1.Columns.AddRange(new GridColumn[] { this.colCode, this.colName, this.colGender, this.colAge, this.colHeight, this.colWeight, this.colMarriage, this.colBirthday, this.colContact, this.colAddress, this.colSymptom, this.colHospitalNumber, this.colDiagnosis, this.colMedication, this.colRegistrationDate, this.colRemark, this.colPatientID, this.colDepartment, this.colMedicalNo, this.colConsultationNo, this.colCardID, this.colApplyNo, this.colBedNo, this.colQueueNo, this.colExcuteState, this.colApplyDate, this.colMedicalCount, this.colReportNo, this.colReportPath, this.colReportDate, this.colReportState });
            this.gridView1.GridControl = this.gridPatient;
            this.gridView1.Name = "gridView1";
            this.gridView1.OptionsView.ShowGroupPanel = false;
            InitColumn(this.colCode, "colCode", "病人编号", 0);
            InitColumn(this.colName, "colName", "病人名称", 1);
            InitColumn(this.colGender, "colGender", "性别", 2);
            InitColumn(this.colAge, "colAge", "年龄", 3);
            InitColumn(this.colHeight, "colHeight", "身高", 4);
            InitColumn(this.colWeight, "colWeight", "体重", 5);
            InitColumn(this.colMarriage, "colMarriage", "婚否", 6);
            InitColumn(this.colBirthday, "colBirthday", "出生年月", 7);
            InitColumn(this.colContact, "colContact", "联系方式", 8);
            InitColumn(this.colAddress, "colAddress", "住址", 9);
            InitColumn(this.colSymptom, "colSymptom", "主要症状", 10);
            InitColumn(this.colHospitalNumber, "colHospitalNumber", "住院号", 11);
            InitColumn(this.colDiagnosis, "colDiagnosis", "临床诊断", 12);
            InitColumn(this.colMedication, "colMedication", "用药情况", 13);
            InitColumn(this.colRegistrationDate, "colRegistrationDate", "登记日期", 14);
            InitColumn(this.colRemark, "colRemark", "备注", 15);
            InitColumn(this.colPatientID, "colPatientID", "ID", -1);
            this.colPatientID.Caption = "患者ID";
            InitColumn(this.colDepartment, "colDepartment", "科室", -1);
            InitColumn(this.colMedicalNo, "colMedicalNo", "住院号", -1);
            InitColumn(this.colConsultationNo, "colConsultationNo", "门诊号", -1);
            InitColumn(this.colCardID, "colCardID", "卡号", -1);
            InitColumn(this.colApplyNo, "colApplyNo", "请检号", -1);
            InitColumn(this.colBedNo, "colBedNo", "床位号", -1);
            InitColumn(this.colQueueNo, "colQueueNo", "队列呈现号", -1);
            InitColumn(this.colExcuteState, "colExcuteState", "执行状态", -1);
            InitColumn(this.colApplyDate, "colApplyDate", "申请日期", -1);
            InitColumn(this.colMedicalCount, "colMedicalCount", "就诊次数", -1);
            InitColumn(this.colReportNo, "colReportNo", "报告号", -1);
            InitColumn(this.colReportPath, "colReportPath", "报告路径", -1);
            InitColumn(this.colReportDate, "colReportDate", "报告日期", -1);
            InitColumn(this.colReportState, "colReportState", "状态", -1);
            this.pnlPatientData.Controls.Add(this.gridPatient);
            this.pnlPatientData.Dock = DockStyle.Fill;
            this.pnlPatientData.Name = "pnlPatientData";
            //
            // gridData
            //
            this.gridData.DataSource = this.bdsStudy;
            this.gridData.Dock = DockStyle.Fill;
            this.gridData.MainView = this.gridView2;
            this.gridData.Name = "gridData";
            this.gridData.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] { this.gridView2 });
            //
            // gridView2
            //
            this.gridView2.Columns.AddRange(new GridColumn[] { this.gridColumn1, this.gridColumn2, this.gridColumn3, this.gridColumn4, this.gridColumn5, this.gridColumn6, this.gridColumn7, this.gridColumn8, this.gridColumn9, this.gridColumn10, this.gridColumn11, this.colStudyApplyNo, this.colCatheterNo });
            this.gridView2.GridControl = this.gridData;
            this.gridView2.Name = "gridView2";
            this.gridView2.OptionsView.ShowGroupPanel = false;
            InitColumn(this.gridColumn1, "gridColumn1", "操作编号", 0);
            InitColumn(this.gridColumn2, "gridColumn2", "治疗时间", 1);
            this.gridColumn2.Width = 140;
            InitColumn(this.gridColumn3, "gridColumn3", "操作类型", 2);
            InitColumn(this.gridColumn4, "gridColumn4", "医生", 3);
            InitColumn(this.gridColumn5, "gridColumn5", "操作者", 4);
            InitColumn(this.gridColumn6, "gridColumn6", "日期", 5);
            InitColumn(this.gridColumn7, "gridColumn7", "分析", 6);
            InitColumn(this.gridColumn8, "gridColumn8", "打印", 7);
            InitColumn(this.gridColumn9, "gridColumn9", "数据路径", 8);
            this.gridColumn9.Width = 200;
            InitColumn(this.gridColumn10, "gridColumn10", "病人编号", -1);
            InitColumn(this.gridColumn11, "gridColumn11", "开始时间", -1);
            InitColumn(this.colStudyApplyNo, "colStudyApplyNo", "申请单号", -1);
            InitColumn(this.colCatheterNo, "colCatheterNo", "导管序号", -1);
            this.gridData.ContextMenuStrip = this.contextMenuStrip_GridData;
            this.gridData.DoubleClick += new System.EventHandler(this.gridData_DoubleClick);
            //
            // contextMenuStrip_GridData
            //
            this.contextMenuStrip_GridData.Items.AddRange(new ToolStripItem[] { this.ToolStripMenuItem_Export, this.ToolStripMenuItem_MoveTo });
            this.contextMenuStrip_GridData.Name = "contextMenuStrip_GridData";
            this.ToolStripMenuItem_Export.Name = "ToolStripMenuItem_Export";
            this.ToolStripMenuItem_Export.Text = "导出数据";
            this.ToolStripMenuItem_Export.Click += new System.EventHandler(this.ToolStripMenuItem_Export_Click);
            this.ToolStripMenuItem_MoveTo.Name = "ToolStripMenuItem_MoveTo";
            this.ToolStripMenuItem_MoveTo.Text = "数据转移";
            this.ToolStripMenuItem_MoveTo.Click += new System.EventHandler(this.ToolStripMenuItem_MoveTo_Click);
            //
            // tmRefresh
            //
            this.tmRefresh.Interval = 100;
            this.tmRefresh.Tick += new System.EventHandler(this.tmRefresh_Tick);
            //
            // tm_timeout
            //
            this.tm_timeout.Interval = 1000;
            this.tm_timeout.Tick += new System.EventHandler(this.tm_timeout_Tick);
            //
            // mainForm
            //
            this.ClientSize = new System.Drawing.Size(1024, 700);
            this.Controls.Add(this.pnlPatient);
            this.Controls.Add(this.Splitter2);
            this.Controls.Add(this.GroupBox3);
            this.Controls.Add(this.Splitter1);
            this.Controls.Add(this.Panel3);
            this.Controls.Add(this.barDockControlLeft);
            this.Controls.Add(this.barDockControlRight);
            this.Controls.Add(this.barDockControlBottom);
            this.Controls.Add(this.barDockControlTop);
            this.Name = "mainForm";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "pH阻抗监测分析系统";
            this.FormClosing += new FormClosingEventHandler(this.mainForm_FormClosing);
            this.Load += new System.EventHandler(this.mainForm_Load);
            ((System.ComponentModel.ISupportInitialize)(this.gridPatient)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridData)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.barManager1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        /// <summary>
        /// 表格列：只读，VisibleIndex 为 -1 的列隐藏
        /// </summary>
        private static void InitColumn(GridColumn column, string name, string fieldName, int visibleIndex)
        {
            column.Caption = fieldName;
            column.FieldName = fieldName;
            column.Name = name;
            column.OptionsColumn.AllowEdit = false;
            column.Visible = visibleIndex >= 0;
            column.VisibleIndex = visibleIndex;
        }
    }
}
