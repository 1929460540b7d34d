/*
 * Runs the main window: a paged, filtered patient list, the studies of the selected patient,
 * doctor and operator pickers, and menu and toolbar actions that open modal dialogs. Load sets a
 * twelve-month date filter, checks the schema, registers the .phm file association and starts a
 * timer. The timer's first tick loads page one, fills the pickers and opens any .phm file given on
 * the command line. LoadData reads the page number from the navigator box and writes the clamped
 * result back to it. Selecting a patient row copies its fields into ModulePublic.current_patient
 * and reloads the studies, so later actions work on that patient.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using Microsoft.Win32;
using Model;
using System.IO;
using ImpedanceBusiness;
using System.Data.OleDb;

namespace Impedance
{
    public partial class mainForm : XtraForm
    {
        /// <summary>
        /// Rows asked for per page from GetPatientByKey; the page count comes back from the
        /// business layer and is not computed here.
        /// </summary>
        private const int  iPageSize=100; //每页的数据量
        private BarManager barManager1;
        private Bar barTool;
        private Bar barStatus;
        private BarDockControl barDockControlTop;
        private BarDockControl barDockControlBottom;
        private BarDockControl barDockControlLeft;
        private BarDockControl barDockControlRight;
        private BarButtonItem toolbarLink;
        private BarButtonItem toolbarPatient;
        private BarButtonItem toolbarDoctor;
        private BarButtonItem toolbarCalibration;
        private BarButtonItem toolbarDownload;
        private BarButtonItem toolbarAnalysis;
        private BarButtonItem toolbarEvententry;
        private BarButtonItem toolbarReport;
        private Bar barMenu;
        private BarButtonItem toolbarExit;
        private BarSubItem barmenuEdit;
        private BarSubItem barmenuOperate;
        private BarSubItem barmenuSystem;
        private BarSubItem barmenuHelp;
        private BarSubItem barSubItem2;
        private BarStaticItem toolbarLogo;
        private BarSubItem barmenuFile;
        private BarButtonItem submenuOpen;
        private BarButtonItem submenuExport;
        private BarButtonItem submenuPrint;
        private BarButtonItem submenuExit;
        private BarButtonItem submenuHospital;
        private BarButtonItem submenuPatient;
        private BarButtonItem submenuDoctor;
        private BarButtonItem barCalibration;
        private BarButtonItem barDownload;
        private BarButtonItem barButtonItem3;
        private BarButtonItem barAnalysis;
        private BarButtonItem btnPrintLog;
        private BarButtonItem btnDeviceSetInfo;
        private BarStaticItem statusbarLabel;
        private BarStaticItem tspLabel_device;
        private BarButtonItem barHardCheck;
        private BarButtonItem barCalibrationSet;
        private BarButtonItem barComputer;
        private BarButtonItem barButtonItem11;
        private BarButtonItem barButtonItem12;
        private BarButtonItem barButtonItem13;
        private BarButtonItem barButtonItem14;
        private BarButtonItem barButtonItem15;
        private BarButtonItem barButtonItem16;
        private BarButtonItem barDeviceInfo;
        private BarButtonItem barDeviceManager;
        private BarButtonItem barHelp;
        private BarButtonItem btnAbout;
        internal Panel Panel3;
        internal Panel Panel6;
        internal GroupBox GroupBox2;
        internal Splitter Splitter1;
        internal Panel Panel1;
        internal GroupBox GroupBox3;
        internal Splitter Splitter2;
        internal GroupBox GroupBox1;
        internal RichTextBox RichTextBox1;
        internal PictureBox PictureBox1;
        internal Label LabBeizhu;
        internal Label LabPhone;
        internal Label LabM;
        internal Label LabAge;
        internal Label LabGender;
        internal Label LabName;
        internal Label LabID;
        internal Label Label7;
        internal Label Label6;
        internal Label Label5;
        internal Label Label4;
        internal Label Label3;
        internal Label Label2;
        internal Label Label1;
        internal PanelControl Panel2;
        internal Panel Panel7;
        internal Label Label12;
        internal Panel Panel5;
        internal Label Label8;
        internal Label Label9;
        internal Label Label10;
        internal Panel Panel4;
        internal Label lbPatientName;
        internal Label lbPatientID;
        internal Label Label11;
        private SimpleButton simpleButton1;
        private ComboBoxEdit cmbDoctor;
        private ComboBoxEdit cmbOperator;
        private SimpleButton btnDownload;
        private SimpleButton simpleButton3;
        private SimpleButton simpleButton5;
        private SimpleButton simpleButton4;
        private BarStaticItem barStaticItem1;
        private PanelControl pnlPatient;
        private PanelControl pnlPatientData;
        private DevExpress.XtraGrid.GridControl gridPatient;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView1;
        private PanelControl pnlPatientPage;
        private PanelControl pnlPatientTop;
        private DevExpress.XtraGrid.Columns.GridColumn colCode;
        private DevExpress.XtraGrid.Columns.GridColumn colName;
        private DevExpress.XtraGrid.Columns.GridColumn colGender;
        private DevExpress.XtraGrid.Columns.GridColumn colAge;
        private DevExpress.XtraGrid.Columns.GridColumn colHeight;
        private DevExpress.XtraGrid.Columns.GridColumn colWeight;
        private DevExpress.XtraGrid.Columns.GridColumn colMarriage;
        private DevExpress.XtraGrid.Columns.GridColumn colBirthday;
        private DevExpress.XtraGrid.Columns.GridColumn colContact;
        private DevExpress.XtraGrid.Columns.GridColumn colAddress;
        private DevExpress.XtraGrid.Columns.GridColumn colSymptom;
        private DevExpress.XtraGrid.Columns.GridColumn colHospitalNumber;
        private DevExpress.XtraGrid.Columns.GridColumn colDiagnosis;
        private DevExpress.XtraGrid.Columns.GridColumn colMedication;
        private DevExpress.XtraGrid.Columns.GridColumn colRegistrationDate;
        private DevExpress.XtraGrid.Columns.GridColumn colRemark;
        private DevExpress.XtraGrid.GridControl gridData;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView2;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn1;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn2;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn3;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn4;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn5;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn6;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn7;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn8;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn9;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn10;
        private SimpleButton btnSearch;
        private TextEdit edtCode;
        private DateEdit edtDate2;
        private DateEdit edtDate1;
        internal Label label16;
        internal Label label15;
        private TextEdit edtHostpitalNumber;
        internal Label label14;
        private TextEdit edtName;
        internal Label label13;
        internal Label label17;
        private BindingSource bdsPatient;
        private BindingNavigator bdnPatient;
        private ToolStripLabel bindingNavigatorCountItem;
        private ToolStripButton bindingNavigatorMoveFirstItem;
        private ToolStripButton bindingNavigatorMovePreviousItem;
        private ToolStripSeparator bindingNavigatorSeparator;
        private ToolStripTextBox bindingNavigatorPositionItem;
        private ToolStripSeparator bindingNavigatorSeparator1;
        private ToolStripButton bindingNavigatorMoveNextItem;
        private ToolStripButton bindingNavigatorMoveLastItem;
        private ToolStripSeparator bindingNavigatorSeparator2;
        private ToolStripButton bindingNavigatorAddNewItem;
        private ToolStripButton bindingNavigatorDeleteItem;
        private System.Windows.Forms.Timer tmRefresh;
        internal Label lblName;
        internal Label lblCode;
        private BindingSource bdsStudy;
        private BarStaticItem btnChangePassword;
        private BarSubItem barSubItem1;
        private BarButtonItem barButtonItem1;
        private System.Windows.Forms.Timer tm_timeout;
        private BarButtonItem btnLock;
        private DevExpress.XtraGrid.Columns.GridColumn colPatientID;
        private BarButtonItem btnPatientImport;
        private BarButtonItem btnPatientImportModel;
        private BarButtonItem btnDataBak;
        private BarButtonItem barButtonItem4;
        private DevExpress.XtraGrid.Columns.GridColumn colDepartment;
        private DevExpress.XtraGrid.Columns.GridColumn colMedicalNo;
        private DevExpress.XtraGrid.Columns.GridColumn colConsultationNo;
        private DevExpress.XtraGrid.Columns.GridColumn colCardID;
        private DevExpress.XtraGrid.Columns.GridColumn colApplyNo;
        private DevExpress.XtraGrid.Columns.GridColumn colBedNo;
        private DevExpress.XtraGrid.Columns.GridColumn colQueueNo;
        private DevExpress.XtraGrid.Columns.GridColumn colExcuteState;
        private DevExpress.XtraGrid.Columns.GridColumn colApplyDate;
        private DevExpress.XtraGrid.Columns.GridColumn colMedicalCount;
        private DevExpress.XtraGrid.Columns.GridColumn colReportNo;
        private DevExpress.XtraGrid.Columns.GridColumn colReportPath;
        private DevExpress.XtraGrid.Columns.GridColumn colReportDate;
        private DevExpress.XtraGrid.Columns.GridColumn colReportState;
        private DevExpress.XtraGrid.Columns.GridColumn colStudyApplyNo;
        private DevExpress.XtraGrid.Columns.GridColumn colCatheterNo;
        private ContextMenuStrip contextMenuStrip_GridData;
        private ToolStripMenuItem ToolStripMenuItem_Export;
        private ToolStripMenuItem ToolStripMenuItem_MoveTo;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn11;
        private progressbarForm instfrmHardProgressbar = null;
        private PersonBusiness personBusiness = new PersonBusiness();
        private PatientBusiness patientBusiness = new PatientBusiness();
        private ClsData clsData = new ClsData();
        private List<PatientEntity> patientList = new List<PatientEntity>();
        /// <summary>
        /// Only LoadData sets iPages and iPageCurrent, so they describe the last query that ran,
        /// not whatever is typed in the page box; the navigator handlers compare against them.
        /// </summary>
        private int iPages = 0;   //病人总页数
        private int iPageCurrent = 0;  //当前页数
        private bool bDownloadDeviceLink = false;
        private bool bSDSystemRead = false;

        /// <summary>
        /// If either flag is set, FormClosing skips the exit prompt, so a close for restart or lock
        /// is not held up by the question; both are public so code outside the form can set them.
        /// </summary>
        public bool bRestart = false;
        public bool bLock = false;
        private int iLoginTimeOut = 30;
        private System.ComponentModel.IContainer components = null;

        public mainForm()
        {
            InitializeComponent();
        }

        /// <summary>
        /// ShowDialog blocks until the dialog closes, so Dispose runs only after that; the other
        /// dialog handlers here follow the same pattern.
        /// </summary>
        private void toolbarCalibration_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            calibrationForm frm = new calibrationForm();
            frm.ShowDialog();
            frm.Dispose();
        }

        private void toolbarExit_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            this.Close();   
        }

        /// <summary>
        /// toolbarExit and the window's close box both end up here; setting e.Cancel keeps the form
        /// open when the user does not press OK.
        /// </summary>
        private void mainForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (!bRestart && !bLock)
            {
                if (CommonHelper.MessageDilog("确认要退出系统吗?", "操作提示", MessageBoxButtons.OKCancel) != DialogResult.OK)
                {
                    e.Cancel = true;
                    return;
                }
            }

        }

        

        private void btnSearch_Click(object sender, EventArgs e)
        {
            // A new search starts at its first page.
            bindingNavigatorPositionItem.Text = "1";
            LoadData();
        }

       
        /// <summary>
        /// 取得医生列表
        /// </summary>
        private void GetPerson()
        {
            //医生
            System.Data.Common.DbDataReader reader = personBusiness.GetPerson("医师");
            // A null reader skips that picker entirely. A reader with no rows still gets closed,
            // but the picker is not cleared, so it keeps its earlier items.
            if (reader != null)
            {
                if (reader.HasRows)
                {
                    cmbDoctor.Properties.Items.Clear();
                    while (reader.Read())
                    {
                        cmbDoctor.Properties.Items.Add(reader["医生姓名"].ToString());
                    }
                    // Preselecting the first name makes Text non-empty, which the download and
                    // analysis actions require before they go on.
                    cmbDoctor.SelectedIndex = 0;
                }
                reader.Close();
            }
            //操作者
            System.Data.Common.DbDataReader reader1 = personBusiness.GetPerson("操作者");
            if (reader1 != null)
            {
                if (reader1.HasRows)
                {
                    cmbOperator.Properties.Items.Clear();
                    while (reader1.Read())
                    {
                        cmbOperator.Properties.Items.Add(reader1["医生姓名"].ToString());
                    }
                    cmbOperator.SelectedIndex = 0;
                }
                reader1.Close();
            }
        }

     


        /// <summary>
        /// 加载数据
        /// </summary>
        private void LoadData()
        {
           
            // Called for a new search, for paging, after the patient dialog, and from getLoadData.
            // Convert.ToInt32 expects the page box to hold an integer, which the TextChanged
            // handler enforces.
            PatientBusiness business = new PatientBusiness();
            iPageCurrent = Convert.ToInt32(bindingNavigatorPositionItem.Text); //当前第几页
            
            // Needed after an empty result. iPages is then 0, so when a search writes "1" the
            // TextChanged handler clamps it to "0". This line raises it back to 1 so the query
            // still asks for the first page.
            if (iPageCurrent <= 0) iPageCurrent = 1;

            Page page_patient = business.GetPatientByKey(edtCode.Text, edtName.Text,edtHostpitalNumber.Text,edtDate1.Text, edtDate2.Text, iPageCurrent, iPageSize);

            if (page_patient != null)
            {
                // Replacing the DataSource moves the current row, which raises CurrentChanged and
                // so RefreshData for the new first patient.
                bdsPatient.DataSource = page_patient.data;
                iPages = page_patient.pageCount;
                // No matching rows: page and count are reset to 0, so the navigator shows "0" and
                // "/0", and the study list is cleared by querying with an empty patient ID.
                if (page_patient.data.Rows.Count == 0)
                {
                    iPageCurrent = 0;
                    iPages = 0;
                    GetStudyData("");
                }
                
            }
            else
            {
                bdsPatient.DataSource = null;
                iPages = 0;
                iPageCurrent = 0;
            }
            // Writing the box raises TextChanged, but the value now lies between 0 and iPages, so
            // the handler leaves it unchanged.
            bindingNavigatorPositionItem.Text = iPageCurrent.ToString();
            bindingNavigatorCountItem.Text = "/" + iPages.ToString();
            // The navigator is usable only when there is more than one page; with a single page it
            // stays disabled.
            bdnPatient.Enabled = iPages > 1;
            if (iPages <= 0)
            {
               lblCode.Text ="无";
               lblName.Text ="无";           
            }
         
        }

        /// <summary>
        /// Depends on ModulePublic.bMedHIS, which GetMedHIS sets, so Load calls GetMedHIS first.
        /// When the flag is false the extra columns keep the visibility set in the designer.
        /// </summary>
        private void SetMedHIS()
        {
            if (!ModulePublic.bMedHIS) return; 
 
            colDepartment.Visible = true;//科室
            colMedicalNo.Visible = true;//住院号
            colConsultationNo.Visible = true;//门诊号
            colCardID.Visible = true;//卡号
            colApplyNo.Visible = true;//请检号
            colBedNo.Visible = true;//床位号
            colQueueNo.Visible = true;//队列呈现号
            colExcuteState.Visible = true;//执行状态
            colApplyDate.Visible = true;//申请日期
            colMedicalCount.Visible = true;//就诊次数
            colReportNo.Visible = true;//报告号
            colReportPath.Visible = true;//报告路径
            colReportDate.Visible = true;//报告日期
            colReportState.Visible = true;//状态
            colStudyApplyNo.Visible = true;//检查申请单号
        }

        /// <summary>
        /// Links a file extension to this executable under HKEY_CLASSES_ROOT. If the fileType key
        /// already holds a value named fileType equal to the quoted executable path, nothing is
        /// written. Otherwise the key tree is deleted and rebuilt as fileType\Shell\Open\Command,
        /// and the extension key's default value is pointed at fileType.
        /// </summary>
        private void RegistSubKey(string fileExtension, string fileType)
        {
            string keyName = fileType;
            string keyValue;
            RegistryKey Key = null;
            bool resetRegister = true;

            // The path is quoted so a path with spaces stays one argument; the "%1" added later
            // becomes the opened file's path, which tmRefresh_Tick reads as args[1].
            string applicationString = "\"" + Application.ExecutablePath + "\""; //doubleclick routine

            try
            {
                Key = Registry.ClassesRoot.OpenSubKey(keyName);
                if (Key == null)
                {
                    resetRegister = true;
                }
                else
                {
                    if (Key.GetValue(fileType) != null && Key.GetValue(fileType).ToString() == applicationString)
                    {
                        resetRegister = false;
                    }
                    else
                    {
                        Registry.ClassesRoot.DeleteSubKeyTree(keyName);
                        resetRegister = true;
                    }
                }
            }
            catch (Exception)
            {
                // Any error while checking, such as a missing permission, falls through to another
                // registration attempt instead of stopping startup.
                resetRegister = true;
            }

            if (resetRegister)
            {
                // Writing under HKEY_CLASSES_ROOT usually needs elevated rights; failures are
                // swallowed so the form still loads without the association.
                try
                {
                    RegistryKey rk = Registry.ClassesRoot.CreateSubKey(keyName);
                    rk = rk.CreateSubKey("Shell");
                    rk = rk.CreateSubKey("Open");
                    rk = rk.CreateSubKey("Command");
                    rk.SetValue("", applicationString + " \"%1\"");

                    //关联
                    keyName = fileExtension;
                    keyValue = fileType;
                    rk = Registry.ClassesRoot.CreateSubKey(keyName);
                    rk.SetValue("", keyValue); //关联文件名称              
                }
                catch (Exception)
                {
                    //创建注册表失败
                }
            }        
        }

 
        private void bdnPatient_ItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            // The buttons are told apart by their display text, so these strings must match the
            // navigator item captions exactly. Every branch checks the bounds, then puts the new
            // page into the page box, which LoadData reads, and reloads the same filtered query.
            if (e.ClickedItem.Text == "上一页")
            {
               
                if (iPageCurrent <= 1)
                {
                    CommonHelper.ShowMessage("已经是第一页了", "信息提示");
                }
                else
                {
                    bindingNavigatorPositionItem.Text = (iPageCurrent - 1).ToString();
                    LoadData();
                }
            }

            if (e.ClickedItem.Text == "下一页")
            {
                if (iPageCurrent >= iPages)
                {
                    CommonHelper.ShowMessage("已经是最后一页了", "信息提示");
                }
                else
                {
                    bindingNavigatorPositionItem.Text = (iPageCurrent + 1).ToString();
                    LoadData();
                }
            }

            if (e.ClickedItem.Text == "第一页")
            {
                if (iPageCurrent <= 1)
                {                  
                    CommonHelper.ShowMessage("已经是第一页了", "信息提示");
                   
                }
                else
                {
                    bindingNavigatorPositionItem.Text = "1";
                    LoadData();
                }
            }

            if (e.ClickedItem.Text == "最后一页")
            {
                if (iPageCurrent >= iPages)
                {
                    CommonHelper.ShowMessage("已经是最后一页了", "信息提示");
                }
                else
                {
                    bindingNavigatorPositionItem.Text = iPages.ToString();
                    LoadData();
                }
            }

           

        }

        /// <summary>
        /// Keeps the page box within 0..iPages. With iPages = 3, typing "abc" or "-2" becomes "1"
        /// and typing "7" becomes "3". With iPages = 0, any value becomes "0". Setting Text raises
        /// this handler again, and that second pass finds the value valid.
        /// </summary>
        private void bindingNavigatorPositionItem_TextChanged(object sender, EventArgs e)
        {
            // Only the first check runs before Convert, so non-numeric text never reaches it.
            if (!CommonHelper.IsIntNumber(bindingNavigatorPositionItem.Text) || Convert.ToInt32(bindingNavigatorPositionItem.Text) < 1)
            {
                if (iPages > 0)
                {
                    bindingNavigatorPositionItem.Text = "1";
                  
                }
                else
                {
                    bindingNavigatorPositionItem.Text = "0";
                }
            }
            // Runs after the first check, so a value just set to "1" while iPages is 0 is then
            // clamped down to "0".
            if (CommonHelper.IsIntNumber(bindingNavigatorPositionItem.Text) && Convert.ToInt32(bindingNavigatorPositionItem.Text) > iPages)
            {
                bindingNavigatorPositionItem.Text = iPages.ToString();
            }
        }

        private void bindingNavigatorPositionItem_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Enter (key code 13) in the page box loads the typed page.
            if (e.KeyChar == 13)
            {
                LoadData();
            }
        }

        /// <summary>
        /// The order matters. The date filter must be set before the timer's first LoadData.
        /// GetMedHIS must run before SetMedHIS. Enabling the timer defers the loading until the
        /// form is shown and this handler has finished.
        /// </summary>
        private void mainForm_Load(object sender, EventArgs e)
        {
            this.Text = this.Text + ClsPublic.GetVersionName();
            // The default range runs from the same day one year back up to today, in yyyy-MM-dd
            // text, which GetPatientByKey receives as is.
            this.edtDate1.Text = System.DateTime.Now.AddMonths(-12).ToString("yyyy-MM-dd");
            this.edtDate2.Text = System.DateTime.Now.ToString("yyyy-MM-dd");
            tmRefresh.Enabled = true;
            this.WindowState = FormWindowState.Maximized;//最大化
            clsData.NewCatheter();//加载导管型号
            clsData.SetAnalyseParameter(true);
            getLoginTimeOut();  //超时时间
            DoDatabaseUpdate();
            RegistSubKey(".phm", "phmFile");
            GetMedHIS();
            SetMedHIS();
          
        }

        /// <summary>
        /// Reads an install path from the registry and asks MedHisBusiness whether a named project
        /// is selected there; the result decides whether SetMedHIS shows the extra columns.
        /// </summary>
        private void GetMedHIS()
        {
            try
            {
                string medhisDir = RegistryHelper.ReadRegistryValue(@"SOFTWARE\MEDHIS", "StartupPath");
                    
                MedHisBusiness medHisBusiness = new MedHisBusiness();
                ModulePublic.bMedHIS = medHisBusiness.ExistsProjectSelected(medhisDir, "MED00300", "酸碱度检测仪");

            }
            catch
            {

            }

        }

        /// <summary>
        /// Schema upgrade run at every start. Each step first reads the current state and changes
        /// it only when needed, so running it again on an upgraded database does nothing.
        /// </summary>
        private void DoDatabaseUpdate()
        {
            //逐步添加数据库更新方式

            //1  更改字段类型
            string table = "DiagnoseReport";
            string field = "诊断结论";
            string type = ImpedanceBusiness.SystemBusiness.GetTableFieldType(table, field);
            // DBTYPE_WLONGVARCHAR is the OLE DB type reported for a long text column; any other
            // type means the column is converted to Memo.
            if (type != "DBTYPE_WLONGVARCHAR")
            {
                ImpedanceBusiness.SystemBusiness.SetTableFieldType(table, field, "Memo");
             }
        }


        private void tmRefresh_Tick(object sender, EventArgs e)
        {
            
            // Disabled first so the tick runs once, as deferred startup work, even though the
            // timer was enabled in Load.
            tmRefresh.Enabled = false;
            LoadData();
            GetPerson();

            // Element 0 is the executable path, so a file opened through the shell association
            // arrives as element 1.
            string[] args = System.Environment.GetCommandLineArgs();//接收命令行参数

            if (args.Length >= 2)
            {
                // Lower-cased before the check so a file ending in .PHM is also accepted.
                if (args[1].ToLower().EndsWith(".phm"))//当该软件注册成能打开phm后缀的文件后
                {
                    DoubleOpenAnalysispHdata(args[1]);
                }
            }
            
        }

        private void bdsPatient_CurrentChanged(object sender, EventArgs e)
        {
            RefreshData();
        }

        /// <summary>
        /// Shows a shortened code and name: a 12-character code shows its first 10 characters plus
        /// "...", and a 7-character name its first 5 plus "...". It loads that patient's studies
        /// and copies the row into ModulePublic.current_patient for later actions.
        /// </summary>
        private void RefreshData()
        {
            if (bdsPatient != null && bdsPatient.Current != null)
            {
                DataRowView rcd = (DataRowView)bdsPatient.Current;
                string code = rcd.Row["病人编号"].ToString();
                string name = rcd.Row["病人名称"].ToString();
                string gender = rcd.Row["性别"].ToString();
                string age = rcd.Row["年龄"].ToString();
                string symptom = rcd.Row["主要症状"].ToString(); 
                lblCode.Text = code.Length > 10 ? code.Substring(0,10) + "..." : code;
                lblName.Text = name.Length > 5 ? name.Substring(0,5) + "..." : name;

                GetStudyData(code);
                //保存病人信息
                ModulePublic.current_patient.ID = code;
                ModulePublic.current_patient.PatientName = name;
                ModulePublic.current_patient.Gender = gender;
                // A blank age becomes 0; any other value must parse as an integer.
                ModulePublic.current_patient.Age = string.IsNullOrWhiteSpace(age) ? 0 : Convert.ToInt32(age);

                ModulePublic.current_patient.p_high = rcd.Row["身高"].ToString();
                ModulePublic.current_patient.p_Bar = rcd.Row["体重"].ToString();
                ModulePublic.current_patient.p_Mariage = rcd.Row["婚否"].ToString();
                ModulePublic.current_patient.p_Birthday = rcd.Row["出生年月"].ToString();
                ModulePublic.current_patient.p_movePhone = rcd.Row["联系方式"].ToString(); 
                ModulePublic.current_patient.p_Address = rcd.Row["住址"].ToString();
                ModulePublic.current_patient.p_symptom = symptom;
                ModulePublic.current_patient.p_remark = rcd.Row["备注"].ToString();


            }
            else
            {
                // With no current row, only ID and PatientName are reset; the other
                // current_patient fields keep the values of the last patient selected.
                lblCode.Text = "无"; lblName.Text = "无";

                GetStudyData("");
                //保存病人信息
                ModulePublic.current_patient.ID = "";
                ModulePublic.current_patient.PatientName = "";
            }
        }

        /// <summary>
        /// An empty ID is used throughout this form to clear the study list.
        /// </summary>
        private void GetStudyData(string ptID)
        {
            StudyBusiness business = new StudyBusiness();
            bdsStudy.DataSource = business.GetStudyByPID(ptID);
        }

        private void toolbarDoctor_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            personForm frm = new personForm();
            frm.ShowDialog();
            frm.Dispose();
            GetPerson();
        }

        /// <summary>
        /// After the patient dialog closes, the list is reloaded with the current filters and page,
        /// so added or edited patients show up.
        /// </summary>
        private void toolbarPatient_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            patientForm frmpatient = new patientForm();
            frmpatient.Owner = this;
            frmpatient.ShowDialog();
            frmpatient.Dispose();

            LoadData();
        }

        /// <summary>
        /// Public way for code outside this form to reload the patient list with the current
        /// filters and page.
        /// </summary>
        public void getLoadData()
        {
            LoadData();
        }

        private void submenuHospital_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            hospitalForm frm = new hospitalForm();
            frm.ShowDialog();
            frm.Dispose();
        }

        /// <summary>
        /// The menu items forward to the toolbar buttons through PerformClick, so each action has a
        /// single handler.
        /// </summary>
        private void submenuPatient_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            toolbarPatient.PerformClick();
        }

        private void submenuDoctor_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            toolbarDoctor.PerformClick();
        }

        /// <summary>
        /// Needs a selected patient and both a doctor and an operator. It stores their names and
        /// their IDs, looked up by name and role, in ModulePublic, then checks for the device.
        /// After confirmation it runs the download dialog.
        /// </summary>
        private void toolbarDownload_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            string drive="";
            string driveTitle="";
          
            //病人
            DataRowView rcd_patient = (DataRowView)bdsPatient.Current;
            if (rcd_patient == null)
            {
                CommonHelper.ShowMessage("请先选择病人", "信息提示");
                return;
            }
            if (cmbDoctor.Text == "" || cmbOperator.Text == "")
            {
                CommonHelper.ShowMessage("请先选择医生和操作者", "信息提示");
                return;
            }
            ModulePublic.DoctorName = cmbDoctor.Text;
            ModulePublic.OptionName = cmbOperator.Text;
            ModulePublic.CurrentlyDoctorId = personBusiness.GetPersonID(cmbDoctor.Text, "医师");
            ModulePublic.CurrentlyOptionId = personBusiness.GetPersonID(cmbOperator.Text, "操作者");

            //检查PH仪是否连接
            bool bSucceed = clsData.GetDrivesFile(ref drive, ref driveTitle);
            // On failure GetDrivesFile fills driveTitle with the text that is shown to the user.
            if (!bSucceed) //没找到仪器
            {
                CommonHelper.ShowMessage(driveTitle, toolbarDownload.Caption);
                bDownloadDeviceLink = false;
            }
            else
            {
                string showInfo = "当前病人编号：" + rcd_patient.Row["病人编号"].ToString() + "，病人名称：" + rcd_patient.Row["病人名称"].ToString() + "，将要传输数据！" + Environment.NewLine + "请把设备调至数据传输模式并检查是否提示'电脑已连接'。";

                if (CommonHelper.MessageDilog(showInfo, "操作提示", MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    dataDownloadForm frm = new dataDownloadForm();
                    frm.ShowDialog();
                    // The patient row was captured before the dialog, so the study list is
                    // reloaded for the same patient even if the selection changed meanwhile.
                    if (ModulePublic.Download_Succeed)  //下载成功，刷新列表
                    {
                        string ptID = rcd_patient.Row["病人编号"].ToString(); 
                        GetStudyData(ptID);
                    }
                }
            }
        }

        /// <summary>
        /// Opens the current study's data file for event entry. The stored path is relative and is
        /// placed under the phfiles folder next to the executable. An empty path shows nothing. Any
        /// exception is shown as a message instead of ending the program.
        /// </summary>
        private void toolbarEvententry_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // Reset before anything else, so the flag starts out false for every attempt.
                ModulePublic.bfrmEventEnter = false;
                if (bdsStudy != null && bdsStudy.Count > 0)
                {
                    DataRowView rcd = (DataRowView)bdsStudy.Current;
                    string path = rcd.Row["数据路径"].ToString();//检查数据路径
                    if (!string.IsNullOrEmpty(path))
                    {
                        string strPath = Application.StartupPath + "\\phfiles\\" + path;
                        if (File.Exists(strPath))
                        {
                            ModulePublic.Open_datapath = path;
                           
                            // The file is read first and its parameters stored next; the && skips
                            // storing when the read fails, and either failure leads to the message
                            // below.
                            if (clsData.SolmenoRead_DataV14(strPath) && clsData.InsertDataphmFile(ModulePublic.pH_fz, ModulePublic.Impedance_fz)) //加载数据
                            {
                               
                                eventEnterForm frm = new eventEnterForm();
                                frm.ShowDialog();
                                // 事件保存后写回数据文件
                                if (frm.save_success)
                                    clsData.SolmenoWrite_DataV14(ModulePublic.CurrentlyFileOptionTime, "", "SaveAs", File.Open(strPath, FileMode.Create));
                            }
                            else
                            {
                                ModulePublic.Open_databool = false;
                                CommonHelper.ShowMessage("文件打开失败！", "信息提示");
                            }

                        }
                        else { CommonHelper.ShowMessage("未找到数据文件！", "信息提示"); }
                    }
                }
                else
                {
                    CommonHelper.ShowMessage("此病人没有检测记录", "信息提示");
                }
            }
            catch (Exception err)
            {
                CommonHelper.ShowMessage(err.Message.ToString(), "信息提示");
            }
        }

        /// <summary>
        /// Same checks and the same ModulePublic setup as the download action, then hands over to
        /// AnalysispHdata.
        /// </summary>
        private void toolbarAnalysis_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            DataRowView rcd_patient = (DataRowView)bdsPatient.Current;
            if (rcd_patient == null)
            {
                CommonHelper.ShowMessage("请先选择病人", "信息提示");
                return;
            }
            if (cmbDoctor.Text == "" || cmbOperator.Text == "")
            {
                CommonHelper.ShowMessage("请先选择医生和操作者", "信息提示");
                return;
            }
            ModulePublic.DoctorName = cmbDoctor.Text;
            ModulePublic.OptionName = cmbOperator.Text;
            ModulePublic.CurrentlyDoctorId = personBusiness.GetPersonID(cmbDoctor.Text, "医师");
            ModulePublic.CurrentlyOptionId = personBusiness.GetPersonID(cmbOperator.Text, "操作者");

                AnalysispHdata();

        }
      

        /// <summary>
        /// 双击打开分析数据 文件名
        /// </summary>
        /// <param name="fileName"></param>
        private void DoubleOpenAnalysispHdata(string fileName)
        {
            ModulePublic.Open_datapath = fileName;

            // Cleared before the read so the display starts without a baseline flag from an
            // earlier file.
            ModulePublic.bCalBaseLine = false;
            //读取数据
            if (clsData.SolmenoRead_DataV14(ModulePublic.Open_datapath)) //加载数据
            {
                //保存采集时间等参数到phm文件
                if (!clsData.InsertDataphmFile(ModulePublic.pH_fz, ModulePublic.Impedance_fz))
                {
                    // If storing the parameters fails, the method returns with no message and no
                    // display.
                    return;
                }

                //查找病人信息
                FindPatientinfo();
                pHDisplayForm frm = new pHDisplayForm();
                frm.isOpenFile = true;
                frm.ShowDialog();
                frm.Dispose();

            }
            else
            {
                // Only a failed read marks the open as failed; a failure while storing parameters
                // returns earlier and leaves this flag untouched.
                ModulePublic.Open_databool = false;
            }

        }

    }
}
