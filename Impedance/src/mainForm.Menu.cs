/*
 * Menu and toolbar handlers for the main form. They open stored pH and impedance recordings,
 * import patients from Excel and export study lists to it, copy or move a recording to another
 * patient, read device settings from a drive, and lock the window after idle time. Most handlers
 * take the current row of bdsStudy and reduce its data path to a file under phfiles in the startup
 * folder. They load that file with clsData.SolmenoRead_DataV14 and then clsData.InsertDataphmFile,
 * fill ModulePublic.current_patient through FindPatientinfo, and show a modal form. The handlers
 * share state through static ModulePublic fields, so these steps must run in that order before a
 * display form opens.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using ImpedanceBusiness;
using Model;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using DevExpress.XtraGrid.Columns;
using System.Configuration;

namespace Impedance
{
    public partial class mainForm : DevExpress.XtraEditors.XtraForm
    {
        /// <summary>
        /// Opens the selected study's recording for analysis. Only the part after the last
        /// backslash of the stored path is used, so a stored "D:\old\a.phm" is read from
        /// "&lt;startup&gt;\phfiles\a.phm". A failed read clears Open_databool and shows nothing. A
        /// false result from InsertDataphmFile returns with no message.
        /// </summary>
        private void AnalysispHdata()
        {
            // Drawing events are reset and bfrmEventEnter is set before the row count is checked,
            // so both happen even when the message about no studies is shown.
            clsData.IniEventDraw();
            ModulePublic.bfrmEventEnter = true;
            if (this.bdsStudy.Count > 0)
            {
                DataRowView drview = (DataRowView)this.bdsStudy.Current;
                string openpath = "";
                if (drview != null)
                {
                    openpath = drview.Row["数据路径"].ToString();
                    if(ModulePublic.bMedHIS)
                    {
                        // A DBNull cell in the application-number column gives an empty ApplyID,
                        // not null.
                        ModulePublic.ApplyID = drview["申请单号"]?.ToString();
                    }
                    ModulePublic.current_patient.DateOfInspection = drview.Row["日期"].ToString();
                    int ilen;
                    // Split on an empty path gives one empty element, so sList[ilen - 1] cannot go
                    // out of range here. The empty case is caught by the check below instead.
                    string[] sList = openpath.Split('\\');
                    ilen = sList.Length;
                    string filename = sList[ilen - 1];
                    if (!string.IsNullOrEmpty(openpath))
                    {
                        ModulePublic.Open_datapath = filename;
                        if (clsData.SolmenoRead_DataV14(Application.StartupPath + "\\phfiles\\" + ModulePublic.Open_datapath))
                        {
                            ModulePublic.bCalBaseLine = false;
                            // This call must succeed before the patient lookup and the display
                            // form. On false the method returns with ModulePublic already holding
                            // the loaded file.
                            if (clsData.InsertDataphmFile(ModulePublic.pH_fz, ModulePublic.Impedance_fz) == false)
                                return;
                            // FindPatientinfo reads ModulePublic.p_PatientID, which this method
                            // does not set. It relies on the patient already chosen in the main
                            // form.
                            FindPatientinfo();
                            pHDisplayForm frm = new pHDisplayForm();
                            // A missing value comes back from the row as DBNull rather than null,
                            // so this branch runs and sTreatmentDate becomes an empty string.
                            if(drview.Row["开始时间"] != null)
                            {
                                frm.sTreatmentDate = drview.Row["开始时间"].ToString();
                            }
                            // studyId is set before ShowDialog so the display form can read it
                            // while it is open.
                            ModulePublic.current_patient.studyId = drview.Row["操作编号"].ToString();
                            frm.ShowDialog();
                            // A form shown with ShowDialog is not disposed when it closes, so it
                            // is disposed here.
                            frm.Dispose();
                        }
                        else
                        {
                            ModulePublic.Open_databool = false;
                        }
                    }
                }
            }
            else
            {
                MessageBox.Show("此病人没有检测记录", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }
        private void FindPatientinfo()
        {
            // Copies the database row for ModulePublic.p_PatientID into current_patient. If no row
            // comes back, current_patient keeps whatever it held before.
            DataTable dt = patientBusiness.GetPatientByID(ModulePublic.p_PatientID);
			if (dt != null && dt.Rows.Count > 0)
			{
				ModulePublic.current_patient.ID = ModulePublic.p_PatientID;
				ModulePublic.current_patient.PatientName = dt.Rows[0]["病人名称"].ToString();
				ModulePublic.current_patient.Gender = dt.Rows[0]["性别"].ToString();
				// The same DBNull rule applies to this check, so an age whose text is empty is
				// skipped before it reaches Convert.ToInt32.
				if (dt.Rows[0]["年龄"] != null && !string.IsNullOrEmpty(dt.Rows[0]["年龄"].ToString()))
				{
					// Text that is not a plain integer, such as "45.5", makes Convert.ToInt32
					// throw, and this method has no catch of its own.
					ModulePublic.current_patient.Age = Convert.ToInt32(dt.Rows[0]["年龄"].ToString());
				}
				ModulePublic.current_patient.p_high = dt.Rows[0]["身高"].ToString();
				ModulePublic.current_patient.p_Bar = dt.Rows[0]["体重"].ToString();
				ModulePublic.current_patient.p_Mariage = dt.Rows[0]["婚否"].ToString();
				ModulePublic.current_patient.p_Birthday = dt.Rows[0]["出生年月"].ToString();
				ModulePublic.current_patient.p_movePhone = dt.Rows[0]["联系方式"].ToString();
				ModulePublic.current_patient.p_Address = dt.Rows[0]["住址"].ToString();
				ModulePublic.current_patient.p_symptom = dt.Rows[0]["主要症状"].ToString();
				ModulePublic.current_patient.p_AdmissionNumber = dt.Rows[0]["住院号"].ToString();
				ModulePublic.current_patient.p_ClinicalDiagnosis = dt.Rows[0]["临床诊断"].ToString();
				ModulePublic.current_patient.p_MedicationSituation = dt.Rows[0]["用药情况"].ToString();
                ModulePublic.current_patient.p_remark = dt.Rows[0]["备注"].ToString();
				ModulePublic.current_patient.RegistrateDate = dt.Rows[0]["登记日期"].ToString();
                // Empty address, weight, height, symptom and remark are replaced by a single
                // space, so these five fields are never empty afterwards. Phone and the other
                // fields may still be empty.
                if (string.IsNullOrEmpty(ModulePublic.current_patient.p_Address))
                {
                    ModulePublic.current_patient.p_Address = " ";
                }
                if (string.IsNullOrEmpty(ModulePublic.current_patient.p_Bar))
                {
                    ModulePublic.current_patient.p_Bar = " ";
                }
                if (string.IsNullOrEmpty(ModulePublic.current_patient.p_high))
                {
                    ModulePublic.current_patient.p_high = " ";
                }
                if (string.IsNullOrEmpty(ModulePublic.current_patient.p_symptom))
                {
                    ModulePublic.current_patient.p_symptom = " ";
                }
                if (string.IsNullOrEmpty(ModulePublic.current_patient.p_remark))
                {
                    ModulePublic.current_patient.p_remark = " ";
                }
            }
        }
        private void FindDoctorinfo()
        {
        }

        private void btnPrintLog_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
			// The path is relative and starts with a backslash. OpenApplicationFun gets it with a
			// caption and false, the same pattern the import template button uses.
			string strPath = "\\Hlp\\24Diary.doc";
			clsData.OpenApplicationFun(strPath, "患者日志", false);
		}
        private void submenuExport_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // Both date edits are parsed first. Text that is not a date throws and ends in the
                // catch below, before any dialog opens.
                DateTime date1 = Convert.ToDateTime(edtDate1.Text);
                DateTime date2 = Convert.ToDateTime(edtDate2.Text);
                SaveFileDialog saveFileDialog1 = new SaveFileDialog();
                saveFileDialog1.Title = "检查列表导出";
                saveFileDialog1.Filter = "Excel files (*.xls)|*.xls";
                // The default name joins the two dates as yyyyMMdd with a hyphen, for example
                // "检查列表" + "20230101-20230131" + ".xls".
                saveFileDialog1.FileName = "检查列表" + date1.ToString("yyyyMMdd") + "-" + date2.ToString("yyyyMMdd") + ".xls";
                if (saveFileDialog1.ShowDialog() == DialogResult.OK)
                {
                    // The query runs only after a file is chosen, so cancelling does no database
                    // work. A null table means the query failed. An empty table is still written,
                    // with only the header row, and reported as 0 rows.
                    DataTable dt = new StudyBusiness().exportPatientStudy(date1, date2);
                    if (dt == null)
                    {
                        CommonHelper.ShowMessage("检查列表导出失败！", "信息提示");
                        return;
                    }
                    OutputExcel(dt, saveFileDialog1.FileName);
                    CommonHelper.ShowMessage("检查列表导出成功，共" + dt.Rows.Count.ToString() + "条！", "信息提示");
                }
            }
            catch (Exception ex)
            {
                CommonHelper.ShowMessage(ex.Message, "信息提示");
            }
        }

        private void barCalibration_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
			// The menu item clicks the toolbar button, so both run the same handler and the
			// calibration logic exists in one place.
			this.toolbarCalibration.PerformClick();

		}

        private void barDownload_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Forwards to the toolbar download button, as the calibration item does.
            this.toolbarDownload.PerformClick();
        }
        private void barAnalysis_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Forwards to the toolbar analysis button, the same handler that a double-click on the
            // grid reaches.
            this.toolbarAnalysis.PerformClick();
        }
        private void toolbarReport_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
        }
        private void toolbarLink_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
        }
        private void submenuOpen_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
			try
			{

				// Opens a .phm from any folder the user picks. Unlike the grid path, Open_datapath
				// holds the full chosen path, not a bare file name.
				OpenFileDialog openFileDialog1 = new OpenFileDialog();
				if (openFileDialog1.InitialDirectory == null)
				{
					openFileDialog1.InitialDirectory = Application.StartupPath + "\\phfiles";
				}

				openFileDialog1.Filter = "phm files (*.phm)|*.phm";
				openFileDialog1.FilterIndex = 2;
				openFileDialog1.RestoreDirectory = true;
                if (openFileDialog1.ShowDialog() == DialogResult.OK)
				{
					string str = "";
					str = openFileDialog1.FileName;
					ModulePublic.Open_datapath = str;
					// The check compares the last three characters and is case-sensitive. "x.phm"
					// passes, while "x.PHM" gets the invalid-data message below.
					string lOpenFileExt = openFileDialog1.FileName.Substring(openFileDialog1.FileName.Length - 3, 3);

					if (lOpenFileExt == "phm")
					{
						if (clsData.SolmenoRead_DataV14(ModulePublic.Open_datapath))
						{
                            // bRefluxState is cleared only on this path. The grid analysis path
                            // leaves it as it was.
                            ModulePublic.bRefluxState = false;
                            ModulePublic.bCalBaseLine = false;
                            if (clsData.InsertDataphmFile(ModulePublic.pH_fz, ModulePublic.Impedance_fz) == false)
								return;
							// The patient comes from ModulePublic.p_PatientID, not from the file,
							// so the display shows the patient currently selected in the main
							// form.
							FindPatientinfo();
							pHDisplayForm frmpHDisplayForm = new pHDisplayForm();
                            // isOpenFile tells the display form the data came from a file. No
                            // treatment date or studyId is set, unlike the grid path.
                            frmpHDisplayForm.isOpenFile = true;
                            frmpHDisplayForm.ShowDialog();
							frmpHDisplayForm.Dispose();
						}
						else
						{
							ModulePublic.Open_databool = false;
						}
					}
					else
					{
						CommonHelper.ShowMessage("该文件为非法数据，打开失败，请打开迈达pH数据！", "信息提示");
					}
				}
			}
			catch (Exception ex)
			{
				CommonHelper.ShowMessage(ex.Message, "信息提示");
			}
		}

        private void barHardCheck_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Loads the selected study's recording and opens the hardware diagnosis form with its
            // start time. The insert step and the patient lookup used for analysis are not run
            // here.
            if (this.bdsStudy.Count > 0)
            {
                DataRowView drview = (DataRowView)this.bdsStudy.Current;
                if (drview != null)
                {
                    string openpath = drview.Row["数据路径"].ToString();
                    string startTime = drview.Row["开始时间"].ToString();
                    string[] sList = openpath.Split('\\');
                    int ilen = sList.Length;
                    string filename = sList[ilen - 1];
                    // Nothing is shown if the phfiles folder is missing or the stored path is
                    // empty.
                    if (Directory.Exists(Application.StartupPath + "\\phfiles\\") && !string.IsNullOrEmpty(openpath))
                    {
                        // Here Open_datapath is a relative path with a leading backslash
                        // ("\phfiles\a.phm"), not the bare name stored by the analysis path. Code
                        // reading Open_datapath later sees either form.
                        ModulePublic.Open_datapath = "\\phfiles\\" + filename;
                        if (clsData.SolmenoRead_DataV14(Application.StartupPath + ModulePublic.Open_datapath))
                        {
                            hardwareDiagnoseForm hardCheckForm = new hardwareDiagnoseForm();
                            hardCheckForm.startTime = startTime;
                            hardCheckForm.ShowDialog();
                        }
                        else
                        {
                            ModulePublic.Open_databool = false;
                            CommonHelper.ShowMessage("文件打开失败！", "信息提示");
                        }
                    }
                }
            }
            else
            {
                CommonHelper.ShowMessage("此病人没有检测记录", "信息提示");
            }
        }

        private void btnDownload_Click(object sender, EventArgs e)
        {
            // A plain button that forwards to the toolbar download button.
            this.toolbarDownload.PerformClick();
        }

        private void barDeviceInfo_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            string driver = "";
            bool bExist = false;
            string strResult = "";
            // GetDrivesFile fills driver and strResult. On failure only strResult is shown, and
            // bDownloadDeviceLink is cleared.
            bExist = clsData.GetDrivesFile(ref driver,ref strResult);
            if (!bExist)
            {
                CommonHelper.ShowMessage(strResult, "信息提示");
				bDownloadDeviceLink = false;
                return;
            }
            else
            {
                // Searches every folder under the drive for *.conf. GetFiles throws on a folder it
                // cannot read, and this handler has no catch.
                string[] files = Directory.GetFiles(driver, "*.conf", SearchOption.AllDirectories);
                foreach(string File in files)
                {
                    Console.WriteLine(File);
                    // The first listed file that still exists goes into publicPath for
                    // deviceInfoForm, and the loop stops. A file that has gone is skipped with
                    // publicPath cleared. With no .conf files no form opens and publicPath is
                    // unchanged.
                    if (System.IO.File.Exists(File))
                    {
                        ModulePublic.publicPath = File;
                        deviceInfoForm devForm = null;
                        devForm = new deviceInfoForm();
                        devForm.ShowDialog();
                        break;
                    }
                    ModulePublic.publicPath = "";
                }
            }
        }

        private void barComputer_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            string driver = "";
            string strResult = "";
            // The result flag is ignored. strResult is shown whether or not a drive was found.
            clsData.GetDrivesFile(ref driver, ref strResult);
            CommonHelper.ShowMessage(strResult, "信息提示");
        }

        private void barDeviceManager_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            string strPath = "\\DevMgr.exe";
            // Same launcher as the help documents, but with true as the last argument.
            clsData.OpenApplicationFun(strPath, "设备管理器", true);
        }

        private void btnDeviceSetInfo_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            string driver = "";
            string strResult = "";
            char[] ReadStart = null;
            byte[] ReadData = null;
            // Reads system.conf from the drive that GetDrivesFile found and shows the text that
            // ExplainChars builds from it.
            if (clsData.GetDrivesFile(ref driver, ref strResult))
            {
                if (!string.IsNullOrEmpty(driver))
                {
                    // The name is appended with no separator, so a driver value of "E:\" gives
                    // "E:\system.conf".
                    driver += "system.conf";
                    // If the file cannot be read, nothing is shown and bSDSystemRead keeps its
                    // earlier value.
                    if (clsData.Read_SD_system(driver, ref ReadStart, ref ReadData))
                    {
                        string sMessage = "";
                        // The message is shown whether or not ExplainChars succeeds. bSDSystemRead
                        // only records that outcome.
                        if (clsData.ExplainChars(ReadStart, ReadData, ref sMessage))
                        {
                            bSDSystemRead = true;
                        }
                        else
                        {
                            bSDSystemRead = false;
                        }
                        MessageBox.Show(sMessage, "设备配置信息");
                    }
                }
            }
            else
            {
                // On failure the download button's caption is used as the message title.
                CommonHelper.ShowMessage(strResult, this.toolbarDownload.Caption);
            }
        }

        private void btnAbout_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // The about form is not disposed after ShowDialog; it is left to garbage collection.
            frmAbout about = new frmAbout();
            about.ShowDialog();
        }

        private void submenuPrint_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Forwards to the toolbar report button.
            this.toolbarReport.PerformClick();
        }

        private void barButtonItem7_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // The PDF opens through Process.Start, so the program associated with .pdf files opens
            // it.
            string strExePath = Application.StartupPath + "\\medhelpV1.pdf";
            if (!File.Exists(strExePath))
            {
                CommonHelper.ShowMessage("帮助文档不存在,请联系厂家", "信息提示");
                return;
            }
            System.Diagnostics.Process.Start(strExePath);
        }

        private void btnChangePassword_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            Forms.changePasswordForm frm = new Forms.changePasswordForm();
            frm.ShowDialog();
            // bRestart is read from the dialog before Dispose. When it is true, the main form
            // closes.
            bRestart = frm.bRestart;
            frm.Dispose();
            if (bRestart == true)
            {
                this.Close();
            }
        }
        //登录检测
        private void tm_timeout_Tick(object sender, EventArgs e)
        {
            // The idle count is divided by 1000 and then by 60. With millisecond ticks and
            // iLoginTimeOut of 30, the window locks once idle time reaches 1,800,000 ms.
            if (CommonHelper.GetIdleTick() / 1000.0f / 60.0f >= iLoginTimeOut)
            {
                lockForm();
            }
        }
        //锁定窗口
        private void lockForm()
        {
			// The timer is turned off during the lock dialog because Windows Forms timers keep
			// firing inside a modal dialog's message loop. Without this, ticks would stack further
			// lock windows while the user stays idle.
			tm_timeout.Enabled = false;
            bLock = true;
            Forms.loginLockForm frmLock = new Forms.loginLockForm();
            frmLock.ShowDialog();
            // bLock stays true unless the lock form reports a good login.
            this.bLock = !frmLock.bLoginOK;
            frmLock.Dispose();
			tm_timeout.Enabled = true;
		}
        private void getLoginTimeOut()
        {
            try
            {
                // Reads the idle timeout in minutes. A missing key leaves iLoginTimeOut unchanged.
                // A non-numeric value throws, and the catch sets 30. The timer is started in every
                // case.
                string iTimeOut = System.Configuration.ConfigurationManager.AppSettings["Login_time_out"];
                if (iTimeOut != null)
                {
                    iLoginTimeOut = Convert.ToInt32(iTimeOut.ToString());
                }
            }
            catch
            {
                iLoginTimeOut = 30;
            }
            tm_timeout.Enabled = true;
        }

        private void btnLock_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Locks at once, through the same path the idle timer uses.
            lockForm();
        }

        private void gridData_DoubleClick(object sender, EventArgs e)
        {
            // Double-clicking a grid row starts analysis through the toolbar button.
            this.toolbarAnalysis.PerformClick();
        }

        private void btnPatientImportModel_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            string strPath = "\\Hlp\\Patients_Import.xls";
            // Opens the import template shipped under Hlp.
            clsData.OpenApplicationFun(strPath, "患者信息", false);
        }

        private void btnDataBak_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Shows the backup form modally and disposes it afterwards.
            frmDataBak frm = new frmDataBak();
            frm.ShowDialog();
            frm.Dispose();
        }

        private void btnPatientImport_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // ImportExcel returns early on a bad row and leaves its progress window open, so that
            // window is closed here.
            ImportExcel();
            if (instfrmHardProgressbar != null)
            {
                instfrmHardProgressbar.Close();
            }
        }

        private void ImportExcel()
        {
            try
            {
                OpenFileDialog openFileDialog1 = new OpenFileDialog();
                bool beginImport = false;
                openFileDialog1.Filter = "Excel files (*.xls)|*.xls|(*.xlsx)|*.xlsx";
                openFileDialog1.FilterIndex = 1;
                openFileDialog1.RestoreDirectory = true;
                if (openFileDialog1.ShowDialog() == DialogResult.OK)
                {
                    // The list is cleared before each import so rows from an earlier import are
                    // not added again.
                    patientList.Clear();
                    string filepath = openFileDialog1.FileName;
                    System.Data.DataTable dt = InputExcel(filepath);
                    // A null table covers any read failure in InputExcel. An empty table means the
                    // sheet had no rows below its header row.
                    if (dt == null || dt.Rows.Count == 0)
                    {
                        MessageBox.Show("数据不存在", "信息提示");
                        return;
                    }
                    int iRow = 0;
                    instfrmHardProgressbar = new progressbarForm();
                    instfrmHardProgressbar.title = "正在导入，请稍等";
                    instfrmHardProgressbar.Show();
                    instfrmHardProgressbar.progressBar.Value = 0;
                    // The bar advances once per table row, including rows that are skipped.
                    instfrmHardProgressbar.progressBar.Maximum = dt.Rows.Count;
                    foreach (DataRow dr in dt.Rows)
                    {
                        instfrmHardProgressbar.progressBar.Value++;
                        iRow++;
                        // A row whose first 16 cells are all empty is skipped. The sheet needs at
                        // least 16 columns, or dr[15] throws and the general import error appears.
                        bool bTitle = true; 
                        for (int iColumns = 0; iColumns < 16; iColumns++)
                        {
                            if (!string.IsNullOrEmpty(dr[iColumns].ToString()))
                            {
                                bTitle = false;
                            }
                        }
                        if (bTitle)
                        {
                            continue;
                        }
                        // Rows are ignored until a header row is seen, recognised by its name,
                        // gender or birth column text. Only rows after it are imported, so notes
                        // above the header in the template are skipped.
                        if (((dr[1].ToString().Contains("患者姓名")) || (dr[2].ToString().Contains("性别"))) || (dr[7].ToString().Contains("出生年月")))
                        {
                            beginImport = true;
                        }
                        else if (beginImport)
                        {
                            PatientEntity patient = new PatientEntity();
                            if (string.IsNullOrEmpty(dr[0].ToString()))
                            {
                                // iRow counts table rows from 1. The sheet's first row became
                                // column names, so iRow 1 is sheet row 2. The first bad row stops
                                // the whole import.
                                MessageBox.Show("第" + iRow.ToString() + "行，患者编号为空", "信息提示");
                                return;
                            }
                            if (string.IsNullOrEmpty(dr[1].ToString()))
                            {
                                MessageBox.Show("第" + iRow.ToString() + "行，患者姓名为空", "信息提示");
                                return;
                            }
                            // Names longer than six characters are rejected.
                            if (dr[1].ToString().Length > 6)
                            {
                                MessageBox.Show("第" + iRow.ToString() + "行，患者姓名长度不能大于6", "信息提示");
                                return;
                            }
                            if (string.IsNullOrEmpty(dr[2].ToString()))
                            {
                                MessageBox.Show("第" + iRow.ToString() + "行，性别为空", "信息提示");
                                return;
                            }
                            if (string.IsNullOrEmpty(dr[3].ToString()))
                            {
                                MessageBox.Show("第" + iRow.ToString() + "行，年龄为空", "信息提示");
                                return;
                            }
                            // A numeric cell arrives as a double. 45.0 prints as "45" and passes
                            // this check, while 45.5 does not.
                            if (!CommonHelper.IsIntNumber(dr[3].ToString()))
                            {
                                MessageBox.Show("第" + iRow.ToString() + "行，年龄输入不规范", "信息提示");
                                return;
                            }
                            if (!string.IsNullOrEmpty(dr[4].ToString()))
                            {
                                if (!CommonHelper.IsIntNumber(dr[4].ToString()))
                                {
                                    MessageBox.Show("第" + iRow.ToString() + "行，身高输入不规范", "信息提示");
                                    return;
                                }
                            }
                            if (!string.IsNullOrEmpty(dr[5].ToString()))
                            {
                                if (!CommonHelper.IsIntNumber(dr[5].ToString()))
                                {
                                    MessageBox.Show("第" + iRow.ToString() + "行，体重输入不规范", "信息提示");
                                    return;
                                }
                            }
                            string strErrMessage = "";
                            if (!string.IsNullOrEmpty(dr[7].ToString()))
                            {
                                if (!CommonHelper.CheckBirthDay(dr[7].ToString(), ref strErrMessage))
                                {
                                    MessageBox.Show("第" + iRow.ToString() + "行，" + strErrMessage, "信息提示");
                                    return;
                                }
                            }
                            if (string.IsNullOrEmpty(dr[10].ToString()))
                            {
                                MessageBox.Show("第" + iRow.ToString() + "行，主要症状为空", "信息提示");
                                return;
                            }
                            patient.id = System.Guid.NewGuid().ToString();
                            patient.Code = dr[0].ToString();
                            patient.Name = dr[1].ToString();
                            patient.Gender = dr[2].ToString();
                            // Convert.ToInt32 accepts both the double and the text form of an age
                            // that passed the checks above.
                            patient.Age = Convert.ToInt32(dr[3]);
                            patient.High = dr[4].ToString();
                            patient.Weight = dr[5].ToString();
                            patient.Mariage = dr[6].ToString();
                            if (string.IsNullOrEmpty(patient.Mariage))
                            {
                                patient.Mariage = " ";
                            }
                            patient.BirthYear = dr[7].ToString();
                            patient.Phone = dr[8].ToString();
                            patient.Address = dr[9].ToString();
                            patient.MainStatue = dr[10].ToString();
                            patient.HospitalNo = dr[11].ToString();
                            patient.Diagnosis = dr[12].ToString();
                            patient.Medication = dr[13].ToString();
                            patient.ID = dr[14].ToString();
                            patient.Remark = dr[15].ToString();
                            // Only the database is checked. Two rows with the same code in one
                            // file both pass this test.
                            if (patientBusiness.ExistsPatient(patient.Code))
                            {
                                MessageBox.Show("第" + iRow.ToString() + "行，患者信息[" + patient.Code + "]已存在，请修改！", "信息提示");
                                return;
                            }
                            patientList.Add(patient);
                        }
                    }
                    // Nothing is written until every row has passed, so a rejected row leaves the
                    // database untouched. If AddPatient throws partway, rows added before it stay.
                    if (patientList.Count > 0)
                    {
                        foreach (var pt in patientList)
                        {
                            patientBusiness.AddPatient(pt);
                        }
                        LoadData();
                        if (instfrmHardProgressbar != null)
                        {
                            instfrmHardProgressbar.Close();
                        }
                        MessageBox.Show("患者信息导入成功！", "信息提示");
                    }
                    else
                    {
                        MessageBox.Show("患者信息导入数量为0！", "信息提示");
                        return;
                    }
                }
            }
            catch
            {
                // Any exception, including one from a missing column index, ends with this one
                // general message.
                MessageBox.Show("患者信息导入异常，请检查格式和数据是否输入规范！", "信息提示");
            }
        }
        public static System.Data.DataTable InputExcel(string Path)
        {
            System.Data.DataTable dt = null;
            try
            {
                // The first sheet is read as the Excel driver read it: its first row gives the
                // column names, so the header search above works on the rows after it. Numbers
                // come back as double, dates as yyyy-MM-dd text, other cells as text. If there is
                // no sheet, GetSheetAt throws and this method returns null.
                using (FileStream fs = File.OpenRead(Path))
                {
                    // Unlike ImportExcel, this method catches its own errors and gives no message.
                    NPOI.SS.UserModel.ISheet sheet = NPOI.SS.UserModel.WorkbookFactory.Create(fs).GetSheetAt(0);
                    dt = new System.Data.DataTable();
                    int iColumns = 0;
                    // The column count is the largest LastCellNum, one past the last cell index. A
                    // widest row using columns A to P gives 16.
                    for (int i = sheet.FirstRowNum; i <= sheet.LastRowNum; i++)
                    {
                        if (sheet.GetRow(i) != null)
                            iColumns = Math.Max(iColumns, (int)sheet.GetRow(i).LastCellNum);
                    }
                    NPOI.SS.UserModel.IRow header = sheet.GetRow(sheet.FirstRowNum);
                    for (int c = 0; c < iColumns; c++)
                    {
                        string name = header == null || header.GetCell(c) == null ? "" : header.GetCell(c).ToString();
                        // Blank or repeated header names become "F" plus the 1-based column
                        // number. A second "备注" in the fourth column is named "F4". Columns are
                        // typed object, so doubles, text and booleans fit together.
                        dt.Columns.Add(string.IsNullOrEmpty(name) || dt.Columns.Contains(name) ? "F" + (c + 1) : name, typeof(object));
                    }
                    for (int i = sheet.FirstRowNum + 1; i <= sheet.LastRowNum; i++)
                    {
                        DataRow dr = dt.NewRow();
                        NPOI.SS.UserModel.IRow row = sheet.GetRow(i);
                        // A row that NPOI returns as null is still added as an empty DataRow, so
                        // table row numbers stay aligned with sheet rows.
                        for (int c = 0; row != null && c < iColumns; c++)
                        {
                            NPOI.SS.UserModel.ICell cell = row.GetCell(c);
                            // Missing cells, and blank or error cells, stay DBNull. ToString then
                            // gives "", which is what the empty checks in ImportExcel depend on.
                            if (cell == null) continue;
                            // For formulas the cached result type is used, so the last computed
                            // value is read and nothing is evaluated again.
                            NPOI.SS.UserModel.CellType type = cell.CellType == NPOI.SS.UserModel.CellType.Formula ? cell.CachedFormulaResultType : cell.CellType;
                            if (type == NPOI.SS.UserModel.CellType.Numeric)
                                dr[c] = NPOI.SS.UserModel.DateUtil.IsCellDateFormatted(cell) ? (object)cell.DateCellValue.Value.ToString("yyyy-MM-dd") : cell.NumericCellValue;
                            else if (type == NPOI.SS.UserModel.CellType.String)
                                dr[c] = cell.StringCellValue;
                            else if (type == NPOI.SS.UserModel.CellType.Boolean)
                                dr[c] = cell.BooleanCellValue;
                        }
                        dt.Rows.Add(dr);
                    }
                }
            }
            catch (Exception)
            {

            }
            // If reading fails after the table was created, the rows read so far are returned
            // instead of null.
            return dt;
        }
        /// <summary>
        /// 表格写入Excel(.xls)，第一行为列名
        /// </summary>
        public static void OutputExcel(System.Data.DataTable dt, string Path)
        {
            // Every value is written as text through ToString, so numbers and dates become string
            // cells and DBNull becomes an empty cell. The .xls format holds at most 65,536 rows,
            // header included.
            NPOI.HSSF.UserModel.HSSFWorkbook book = new NPOI.HSSF.UserModel.HSSFWorkbook();
            NPOI.SS.UserModel.ISheet sheet = book.CreateSheet("Sheet1");
            NPOI.SS.UserModel.IRow header = sheet.CreateRow(0);
            for (int c = 0; c < dt.Columns.Count; c++)
            {
                header.CreateCell(c).SetCellValue(dt.Columns[c].ColumnName);
            }
            for (int i = 0; i < dt.Rows.Count; i++)
            {
                NPOI.SS.UserModel.IRow row = sheet.CreateRow(i + 1);
                for (int c = 0; c < dt.Columns.Count; c++)
                {
                    row.CreateCell(c).SetCellValue(dt.Rows[i][c].ToString());
                }
            }
            // File.Create overwrites an existing file at the chosen path.
            using (FileStream fs = File.Create(Path))
            {
                book.Write(fs);
            }
        }
        private void ToolStripMenuItem_Export_Click(object sender, EventArgs e)
        {
            string strFile = "";
            // Copies the raw .phm of the selected study. The stored data path is used whole here,
            // while the analysis path keeps only its last segment.
            string localdatapath = GetDataPath(ref strFile);
            if (localdatapath == "")
            {
                MessageBox.Show("此病人没有检测记录", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            else
            {
                SaveFileDialog saveFileDialog1 = new SaveFileDialog();
                saveFileDialog1.Title = "数据导出";
                saveFileDialog1.Filter  = "phm files (*.phm)|*.phm|All files (*.*)|*.*";
                // The suggested name is the stored data path exactly as stored.
                saveFileDialog1.FileName = strFile;
                if (saveFileDialog1.ShowDialog() == DialogResult.OK)
                {
                    string path = saveFileDialog1.FileName;
                    try
                    {
                        // The copy overwrites an existing target. Copy errors are shown instead of
                        // thrown.
                        File.Copy(localdatapath, path,true);
                        MessageBox.Show("数据导出成功！", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                    catch (Exception ex)
                    {
                        CommonHelper.ShowMessage(ex.Message, "信息提示");
                    }
                }
                else
                {
                    MessageBox.Show("取消数据导出！", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
		}
        private void ToolStripMenuItem_MoveTo_Click(object sender, EventArgs e)
        {
            try
            {
                string studyId = "";
                string patientID = "";
                string patientName = "";
                if (this.bdsStudy.Count > 0)
                {
                    DataRowView drview = (DataRowView)this.bdsStudy.Current;
                    string openpath = "";
                    if (drview != null)
                    {
                        // The source patient's name comes from current_patient, not from the row,
                        // so it is the last patient loaded.
                        patientID = drview.Row["病人编号"].ToString();
                        studyId = drview.Row["操作编号"].ToString();
                        openpath = drview.Row["数据路径"].ToString();
                        patientName = ModulePublic.current_patient.PatientName;

                        // The file check uses the whole stored path under phfiles.
                        if (!File.Exists(Application.StartupPath + "\\phfiles\\" + openpath))
                        {
                            MessageBox.Show("数据文件不存在！", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            return;
                        }
                    }
                    else
                    {
                        return;
                    }
                    //选择病人
                    Forms.PatientCheckForm PatientCheckFrm = new Forms.PatientCheckForm();
                    PatientCheckFrm.Owner = this;
                    PatientCheckFrm.sSourcePatientID = patientID;
                    PatientCheckFrm.ShowDialog();
                    // The selection overwrites p_PatientID and PatientName even if the user closes
                    // the picker. An empty name then stops the move below.
                    ModulePublic.p_PatientID = PatientCheckFrm.szpatientID;
                    ModulePublic.PatientName = PatientCheckFrm.szpatientName;
                    PatientCheckFrm.Dispose();
                    if (!string.IsNullOrEmpty(ModulePublic.PatientName))
                    {
                        string strMessage = "确定要将[" + patientID + "]" + patientName + "的数据转移给[" + ModulePublic.p_PatientID + "]" + ModulePublic.PatientName + "?";
                        if (CommonHelper.MessageDilog(strMessage, "操作提示", MessageBoxButtons.YesNo) == DialogResult.Yes)
                        {
                            // MovepHdata writes a new file for the target patient and returns its
                            // name, or "" if loading failed. The source file is left in place.
                            string filename = MovepHdata(ModulePublic.p_PatientID);
                            if (string.IsNullOrEmpty(filename))
                            {
                                return;
                            }
                            StudyBusiness studyBiz = new StudyBusiness();
                            DataTable dt = studyBiz.GetStudyByID(studyId);
                            if (dt != null && dt.Rows.Count > 0)
                            {
                                // The study row is repointed to the new patient and file only if
                                // it still exists. Otherwise the new file stays with no message.
                                studyBiz.UpdatePatientID(studyId, ModulePublic.p_PatientID, filename);
                                RefreshData();
                                MessageBox.Show("数据转移成功！", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                CommonHelper.ShowMessage(ex.Message, "信息提示");
            }
        }
        private string MovepHdata(string patientID)
        {
            // Loads the selected recording as the analysis path does, then saves it under a new
            // name for patientID. p_PatientID is set before FindPatientinfo so current_patient,
            // and the file name built from it, belong to the target patient.
            ModulePublic.bfrmEventEnter = true;
            if (this.bdsStudy.Count > 0)
            {
                DataRowView drview = (DataRowView)this.bdsStudy.Current;
                string openpath = "";
                if (drview != null)
                {
                    openpath = drview.Row["数据路径"].ToString();
                    if (ModulePublic.bMedHIS)
                    {
                        ModulePublic.ApplyID = drview["申请单号"]?.ToString();
                    }
                    ModulePublic.current_patient.DateOfInspection = drview.Row["日期"].ToString();
                    int ilen;
                    string[] sList = openpath.Split('\\');
                    ilen = sList.Length;
                    string filename = sList[ilen - 1];
                    if (!string.IsNullOrEmpty(openpath))
                    {
                        ModulePublic.Open_datapath = filename;
                        string srcPath = Application.StartupPath + "\\phfiles\\" + ModulePublic.Open_datapath;
                        if (clsData.SolmenoRead_DataV14(srcPath))
                        {
                            ModulePublic.bCalBaseLine = false;
                            // On a failed insert "" is returned, which the caller treats as "move
                            // nothing".
                            if (clsData.InsertDataphmFile(ModulePublic.pH_fz, ModulePublic.Impedance_fz) == false)
                                return "";
                            ModulePublic.p_PatientID = patientID;
                            FindPatientinfo();
                            
                            ModulePublic.current_patient.studyId = drview.Row["操作编号"].ToString();
                            // The new file name is the study id followed by the patient name, e.g.
                            // study "102" for a patient named "Li" gives "102Li.phm". Create
                            // truncates an existing file, so no old tail remains.
                            string fileName = ModulePublic.current_patient.studyId.ToString() + ModulePublic.current_patient.PatientName + ".phm";
                            FileStream phfs = System.IO.File.Open(Application.StartupPath + "\\phfiles\\" + fileName, FileMode.Create);
                            // The loaded data is written to the new stream in the "SaveAs" mode,
                            // with CurrentlyFileOptionTime.
                            clsData.SolmenoWrite_DataV14(ModulePublic.CurrentlyFileOptionTime, "", "SaveAs", phfs);
                            return fileName;
                        }
                        else
                        {
                            ModulePublic.Open_databool = false;
                            return "";
                        }
                    }
                }
            }
            else
            {
                // With no studies the message is shown and "" falls through to the final return.
                MessageBox.Show("此病人没有检测记录", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            return "";
        }
        private string GetDataPath(ref string fileName)
        {
            // Returns the full path under phfiles and sets fileName to the stored path. Both are
            // "" when there is no current row, and callers test for that.
            string openPath = "";
            fileName = "";
            if (this.bdsStudy.Count > 0)
            {
                DataRowView drview = (DataRowView)this.bdsStudy.Current;
                string path = "";
                if (drview != null)
                {
                    path = drview.Row["数据路径"].ToString();
                    openPath = Application.StartupPath + "\\phfiles\\" + path;
                    fileName = path;
                }
            }
            return openPath;
        }

        protected override void Dispose(bool disposing)
        {
            // components holds the designer-created components and is disposed only on an explicit
            // Dispose, not from a finalizer.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
