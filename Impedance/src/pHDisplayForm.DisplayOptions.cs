/*
 * Event handlers for the pH and impedance display form, sharing their state through static
 * ModulePublic fields and form fields. A timer pages the waveform forward, and toolbar toggles
 * switch drawing layers. Impedance reflux windows are computed per channel, and result tables are
 * turned into string arrays for the report dialogs. Event marks are placed and hidden by mapping a
 * mouse X position to a data index. AddDailyNote_Click arms a flag that the next AddDailyNoteKeyup
 * consumes, and AddView, btnLastView and btnToggleView keep a newest-first history of views in
 * ModulePublic.showView.
 */
using DevExpress.XtraEditors;
using Impedance;
using ImpedanceBusiness;
using Model;
using Newtonsoft.Json;
using PH_Report;
using System;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
namespace Impedance
{
	public partial class pHDisplayForm : DevExpress.XtraEditors.XtraForm
	{
		#region THScrollBar_Add_Tick
		/// <summary>
		/// Each tick moves the scroll bar forward by TrackBar1.Value and clamps at the last
		/// reachable position; once there, the next tick stops playback.
		/// </summary>
		private void THScrollBar_Add_Tick(System.Object sender, System.EventArgs e)
		{
			// A WinForms scroll bar can be dragged only to Maximum - LargeChange + 1; with Maximum
			// 1000 and LargeChange 100, IMax is 901.
			int IMax = HScrollBar1.Maximum + 1 - HScrollBar1.LargeChange;
			if (HScrollBar1.Value < IMax) {
				// Example: Value 880 with a step of 30 would pass 901, so Value is set to 901 and
				// the following tick takes the else branch.
				if (HScrollBar1.Value + TrackBar1.Value < IMax)
					HScrollBar1.Value = HScrollBar1.Value + TrackBar1.Value;
				else
					HScrollBar1.Value = IMax;
				// Setting Value in code does not raise the Scroll event, so the handler is called
				// directly, with null for both arguments, to redraw at the new position.
				HScrollBar1_Scroll(null, null);
			} else {
				// The image is the same one btnRun_Click shows when playback is off, and disabling
				// the timer lets the next btnRun click start it again.
				btnRun.Image = Image.FromFile(System.IO.Path.Combine(Application.StartupPath, "Images", "播放.JPG"));
				THScrollBar_Add.Enabled = false;
			}

		}

		#endregion

		#region 基线选项的方法
		/// <summary>
		/// fBaseLineValue gets one slot per impedance channel before the calculation runs.
		/// bCalBaseLine and IsClick are set only when CalEveryImpedanceChannel succeeds, and with
		/// zero channels the flag is cleared.
		/// </summary>
		public void tspbtnBaseLine_Click(System.Object sender, System.EventArgs e)
		{
			if (ModulePublic.Impedance_channel_number > 0) {
				fBaseLineValue = new float[ModulePublic.Impedance_channel_number];
				// CalEveryImpedanceChannel returns false only for a channel count of zero or less,
				// which this branch has already excluded.
				if (CalEveryImpedanceChannel()) {
					ModulePublic.bCalBaseLine = true;
					IsClick = true;
				}
			} else {
				ModulePublic.bCalBaseLine = false;
			}
		}
		#endregion

		#region 寻找病人的信息
		/// <summary>
		/// Only the first row returned for ModulePublic.p_PatientID is used; with no row or a null
		/// table, current_patient is left as it was.
		/// </summary>
		private void FindPatientinfo()
		{
			DataTable dt = patientBusiness.GetPatientByID(ModulePublic.p_PatientID);

			if (dt != null && dt.Rows.Count > 0) {
				ModulePublic.current_patient.ID = ModulePublic.p_PatientID;
				ModulePublic.current_patient.PatientName = dt.Rows[0]["病人名称"].ToString();
				ModulePublic.current_patient.Gender = dt.Rows[0]["性别"].ToString();
				// A DBNull cell is not null, so an age whose text is empty is skipped before it
				// reaches Convert.ToInt32.
				if (dt.Rows[0]["年龄"] != null && !string.IsNullOrEmpty(dt.Rows[0]["年龄"].ToString())) {
					// Age text that is not an integer makes Convert.ToInt32 throw, and this method
					// does not catch it.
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
				// Only these five fields are replaced by a single space when empty, so after a
				// match they are never empty, while name, gender and the rest may be.
				if (string.IsNullOrEmpty(ModulePublic.current_patient.p_Address)) {
					ModulePublic.current_patient.p_Address = " ";
				}
				if (string.IsNullOrEmpty(ModulePublic.current_patient.p_Bar)) {
					ModulePublic.current_patient.p_Bar = " ";
				}
				if (string.IsNullOrEmpty(ModulePublic.current_patient.p_high)) {
					ModulePublic.current_patient.p_high = " ";
				}
				if (string.IsNullOrEmpty(ModulePublic.current_patient.p_symptom)) {
					ModulePublic.current_patient.p_symptom = " ";
				}
				if (string.IsNullOrEmpty(ModulePublic.current_patient.p_remark)) {
					ModulePublic.current_patient.p_remark = " ";
				}
			}
			return;
		}
		#endregion

		#region 清除每个阻抗通道的数据
		private bool CleanEveryImpedanceChannel()
		{
			return true;
		}
		#endregion

		#region 计算每个阻抗通道的阻抗标志
		/// <summary>
		/// For every acid reflux episode in m_ARP, and then for every peak index in feakData,
		/// ReluxImpedance runs on each channel from the highest index down. Each run covers a
		/// window widened on both sides of the episode or peak. Either list may be null and is then
		/// skipped.
		/// </summary>
		private bool CalEveryImpedanceChannel()
		{
			if (ModulePublic.Impedance_channel_number <= 0)
				return false;

			if (ModulePublic.m_ARP != null) {
				for (int i = 0; i <= ModulePublic.m_ARP.Length - 1; i++) {
					for (int ii = ModulePublic.Impedance_channel_number - 1; ii >= 0; ii--) {
						// Padding is 3 × Impedance_fz samples per side; with Impedance_fz 50, an
						// episode from 1000 to 2000 is processed over 850 to 2150.
						int FzOffSet = 3 * ModulePublic.Impedance_fz;
						CMedPHAnalysis.ReluxImpedance(ModulePublic.P_data[ii], ModulePublic.m_ARP[i].iStart - FzOffSet, ModulePublic.m_ARP[i].iEnd + FzOffSet, ii);
					}
				}
			}

			//峰值处理
			if (ModulePublic.feakData != null) {
				for (int i = 0; i < ModulePublic.feakData.Length; i++) {
					for (int ii = ModulePublic.Impedance_channel_number - 1; ii >= 0; ii--) {
						// The float product is truncated by the cast to long; with
						// DefineRegurgitationCircle 2.5 and Impedance_fz 50, a peak at 4000 gives
						// the window 3875 to 4125.
						float FzOffSet = ModulePublic.DefineRegurgitationCircle * ModulePublic.Impedance_fz;
						CMedPHAnalysis.ReluxImpedance(ModulePublic.P_data[ii], ModulePublic.feakData[i] - (long)FzOffSet, ModulePublic.feakData[i] + (long)FzOffSet, ii);
					}
				}
			}

			return true;

		}

		/// <summary>
		/// Each channel, from the last down, is split by SubsectionCalculateImpedance into start
		/// indexes and low-resistance values. CalLiquidReflux_old then runs on each segment, and
		/// whatever it leaves in ModulePublic.tmpImpedanceReflux is appended to that channel's
		/// m_ImpedanceReflux row. A failed split returns false at once, leaving the channels
		/// already done filled.
		/// </summary>
		private bool CalEveryImpedanceChannel_old()
		{
			if (ModulePublic.Impedance_channel_number <= 0)
				return false;

			int[] indexs = null;
			float[] low_resistances = null;

			int sub_index = 0;
			for (int i = ModulePublic.Impedance_channel_number - 1; i >= 0; i--) {
				if (!CMedPHAnalysis.SubsectionCalculateImpedance(ModulePublic.P_data[i], ref indexs, ref low_resistances)) {
					return false;
				}
				// The append position restarts at 0 for every channel, so each channel's row is
				// rebuilt from its first slot and grown one slot per appended entry.
				sub_index = 0;

				if (low_resistances != null) {
					for (int ii = 0; ii <= low_resistances.Length - 1; ii++) {

						// The window runs Device_fz × 120 samples past the segment start; with
						// Device_fz 50 that is 6000 samples.
						CMedPHAnalysis.CalLiquidReflux_old(
							ModulePublic.P_data[i], low_resistances[ii],
							indexs[ii], indexs[ii] + ModulePublic.Device_fz * 60 * 2);
						if (ModulePublic.tmpImpedanceReflux != null) {
							for (int iii = 0; iii <= ModulePublic.tmpImpedanceReflux.Length - 1; iii++) {
								Array.Resize(ref ModulePublic.m_ImpedanceReflux[i], sub_index + 1);
								ModulePublic.m_ImpedanceReflux[i][sub_index] = ModulePublic.tmpImpedanceReflux[iii];
								sub_index += 1;
							}
						}
					}
				}
			}

			return true;
		}

		#endregion

		#region 阻抗基线
		private void tspMenuPot_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			// The two layer toggles keep at least one of bpot and bphBar on. Hiding this layer
			// while the pH layer is already hidden turns the pH layer back on and presses its
			// button.
			sToolDisplay.bpot = !sToolDisplay.bpot; //点击后，隐藏或显示
			if (!sToolDisplay.bpot && !sToolDisplay.bphBar) {
				sToolDisplay.bphBar = true;
				tspMenupHclr.Down = true;
			}
		}
		#endregion

		#region pH/Hclr
		private void tspMenupHclr_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			// Mirror of tspMenuPot_ItemClick: with both layers shown, hiding pH leaves pot shown,
			// and hiding pH while pot is hidden forces pot back on.
			sToolDisplay.bphBar = !sToolDisplay.bphBar; //点击后，隐藏或显示
			if (!sToolDisplay.bpot && !sToolDisplay.bphBar) {
				sToolDisplay.bpot = true;
				tspMenuPot.Down = true;
			}
		}

		#endregion

		#region tspMenuImpedanceLine_ItemClick
		private void tspMenuImpedanceLine_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			sToolDisplay.bImpedanceLine = !sToolDisplay.bImpedanceLine;
		}
		#endregion

		#region 反流性质点击事件
		/// <summary>
		/// Each reflux episode becomes a row of eight strings: number, start time, duration, area,
		/// max, min and average pH, and name. The table goes to the report DLL together with
		/// frmAcidRefluxName, and the dialog opens only when IniParameter's result converts to
		/// true.
		/// </summary>
		private void btnItemRegurgitation_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			bool bshowFrmAcidReflux;

			if (ModulePublic.m_ARP != null) {
				ModulePublic.szRefluxProperty = new string[ModulePublic.m_ARP.Length, 8];
				for (int i = 0; i <= ModulePublic.m_ARP.Length - 1; i++) {
					ModulePublic.szRefluxProperty[i, 0] = ModulePublic.m_ARP[i].iNumber.ToString();
					ModulePublic.szRefluxProperty[i, 1] = ModulePublic.m_ARP[i].lstartTime.ToString();
					ModulePublic.szRefluxProperty[i, 2] = ModulePublic.m_ARP[i].lContinueSecond.ToString();
					ModulePublic.szRefluxProperty[i, 3] = ModulePublic.m_ARP[i].fArea.ToString();
					ModulePublic.szRefluxProperty[i, 4] = ModulePublic.m_ARP[i].imaxPh.ToString();
					ModulePublic.szRefluxProperty[i, 5] = ModulePublic.m_ARP[i].iminPh.ToString();
					ModulePublic.szRefluxProperty[i, 6] = ModulePublic.m_ARP[i].iavePh.ToString();
					ModulePublic.szRefluxProperty[i, 7] = ModulePublic.m_ARP[i].strSAPName.ToString();
				}
			} else {
				// With no episodes, an nRow × 8 table of null strings is passed instead.
				ModulePublic.szRefluxProperty = new string[nRow, 8];
			}

			bshowFrmAcidReflux = Convert.ToBoolean(rptAcidRefluxdll.IniParameter(ModulePublic.szRefluxProperty, ModulePublic.frmAcidRefluxName));

			if (bshowFrmAcidReflux) rptAcidRefluxdll.ShowDialog();

		}
		#endregion

		#region 放大图例
		private void btnLarge_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			// btnRun is enabled after any zoom in, but after a zoom out only when
			// ChangeDisplayZoom reports success.
			ChangeDisplayZoom("ZoomIn");
			btnRun.Enabled = true;
		}

		#endregion

		#region  缩小图例
		private void btnSmall_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			bool bZoomOut;
			bZoomOut = ChangeDisplayZoom("ZoomOut");
			if (bZoomOut) {
				btnRun.Enabled = true;
			}
		}

		#endregion

		#region
		private void btn100_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			// The left side is the pH samples per display pixel for the whole record at full
			// width. Example with disp_width 1000 and Impedance_fz 50: 200,010 samples gives 200,
			// so "Zoom100" is used, while 30,010 samples gives 30, below 50, so the whole record
			// is shown.
			if ((ModulePublic.pH_data[0].Length - 10) / disp_width < ModulePublic.Impedance_fz) {
				ChangeDisplayZoom("ZoomAll");
			} else {
				ChangeDisplayZoom("Zoom100");
			}
			btnRun.Enabled = true;
		}

		#endregion

		#region
		private void btnCreateReport_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{

		}
		#endregion

		#region 帮助
		private void btnHelp_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			// The help PDF is looked for beside the executable and handed to Process.Start; when
			// it is missing, a message is shown and nothing is opened.
			string pdfPath = Application.StartupPath + "\\medhelpV1.pdf";
			if (!File.Exists(pdfPath)) {
				CommonHelper.ShowMessage("帮助文档不存在,请联系厂家", "信息提示");
				return;
			}

			System.Diagnostics.Process.Start(pdfPath);
		}
		#endregion

		#region 分析结果按钮事件
		private void btnItemAnalyseResult_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			bool phRet;

			// The analysis result needs a finished reflux analysis (bCalReflux) and loaded subject
			// information, and each failure shows its own message and stops.
			if (!bCalReflux) {
				ShowMessage("还未进行反酸分析!", "分析结果", MessageBoxButtons.OK);
				return;
			}
			phRet = InitializationReportPatient();
			if (!phRet) {
				ShowMessage("导入受试者信息失败", "分析结果", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
				return;
			}

			phRet = clsClass1.GetAnalysisResult();
			if (phRet) {
				// Each result becomes a row of fifteen strings for the report DLL, passed with
				// allPatientInfo.
				string[][] data = new string[ModulePublic.analysisResult.Length][];

				for (int i = 0; i < ModulePublic.analysisResult.Length; i++) {
					data[i] = new string[15];
					data[i][0] = ModulePublic.analysisResult[i].iNumber.ToString();
					data[i][1] = ModulePublic.analysisResult[i].lstartTime.ToString();
					data[i][2] = ModulePublic.analysisResult[i].lendTime.ToString();
					data[i][3] = ModulePublic.analysisResult[i].lduration.ToString();
					data[i][4] = ModulePublic.analysisResult[i].imaxPh.ToString();
					data[i][5] = ModulePublic.analysisResult[i].iminPh.ToString();
					data[i][6] = ModulePublic.analysisResult[i].iavePh.ToString();
					data[i][7] = ModulePublic.analysisResult[i].acidType.ToString();
					data[i][8] = ModulePublic.analysisResult[i].refluxType.ToString();
					// The impedance columns run in reverse, so iZ6 is column 9 and iZ1 is column
					// 14.
					data[i][9] = ModulePublic.analysisResult[i].iZ6.ToString();
					data[i][10] = ModulePublic.analysisResult[i].iZ5.ToString();
					data[i][11] = ModulePublic.analysisResult[i].iZ4.ToString();
					data[i][12] = ModulePublic.analysisResult[i].iZ3.ToString();
					data[i][13] = ModulePublic.analysisResult[i].iZ2.ToString();
					data[i][14] = ModulePublic.analysisResult[i].iZ1.ToString();
				}

				phRet = Convert.ToBoolean(rptDataAnalysisdll.IniParameter(allPatientInfo, data));
				if (!phRet) {
					return;
				}
				rptDataAnalysisdll.ShowDialog();
			} else {
				// When no result is available, the last channel's reflux row picks the message: a
				// null row means the data has no reflux, and anything else means retrieval failed.
				ModulePublic.ImpedanceReflux[] reflux = ModulePublic.m_ImpedanceReflux[ModulePublic.Impedance_channel_number - 1];
				if (reflux == null)
					CommonHelper.ShowMessage("此数据无反流特性！", "信息提示");
				else
					CommonHelper.ShowMessage("获取分析结果错误", "信息提示");
			}
			return;
		}
		#endregion

		#region 播放/停止滚动条/翻页
		private void btnRun_Click(System.Object sender, System.EventArgs e)
		{
			// The button toggles the playback timer, showing the stop image while it runs;
			// THScrollBar_Add_Tick turns the timer off by itself at the end of the data.
			THScrollBar_Add.Enabled = !THScrollBar_Add.Enabled;
			if (THScrollBar_Add.Enabled) {
				btnRun.Image = Image.FromFile(System.IO.Path.Combine(Application.StartupPath, "Images", "stop.bmp"));
			} else {
				btnRun.Image = Image.FromFile(System.IO.Path.Combine(Application.StartupPath, "Images", "播放.JPG"));
			}
		}

		#endregion

		/// <summary>
		/// The menu items below reuse existing handlers: PerformClick runs a button's Click path,
		/// and btnCloud passes its own arguments straight to btnShowMode_ItemClick.
		/// </summary>
		private void btnItemAutoAnalyse_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			btnAnalyse.PerformClick();
		}

		private void btnItemManualAnalyse_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{

		}

		private void submenuOpen_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			btnOpenFile.PerformClick();
		}

		private void btnCloud_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			btnShowMode_ItemClick(sender, e);
		}


		private void barBtnInputPicture_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			InputPicture.PerformClick();
		}

		private void barBtnDelPicture_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			DeletePicture.PerformClick();
		}

		/// <summary>
		/// Shared result tables are replaced with fresh arrays of fixed shapes, m_ARP and
		/// maxEatLastTime are cleared, and the six per-channel rows of m_ImpedanceReflux start
		/// null, which btnItemAnalyseResult_ItemClick reads as no reflux.
		/// </summary>
		private void initRefluxData()
		{
			ModulePublic.szRefluxSymptomName = new string[1];
			ModulePublic.szRefluxSymptomCommon = new string[1, 1];
			ModulePublic.szRefluxSymptomSI = new string[1, 1];
			ModulePublic.szRefluxSymptomSSI = new string[1, 1];
			ModulePublic.szRefluxSymptomSAP = new string[1, 1];

			ModulePublic.szContinueRecordingTime = new string[4];
			ModulePublic.szRefluxAnalysis = new string[7, 5];
			ModulePublic.szDeMessterAnalysis = new string[6];
			ModulePublic.szImpedanceReflux = new string[4, 4];
			ModulePublic.szImpedanceRefluxResult = new string[6, 10];
			ModulePublic.PatientLogs = new string[1, 1];

			ModulePublic.szRefluxResultNormalValue1 = new string[3, 5];
			ModulePublic.szRefluxResultNormalValue2 = new string[3, 3];

			ModulePublic.szMedHopkins = new string[4, 13];

			ModulePublic.frmAcidRefluxName = "";
			ModulePublic.szRefluxProperty = new string[1, 1];
			ModulePublic.sumImpedanceReflux = new ModulePublic.ImpedanceReflux[1];
			ModulePublic.m_ImpedanceReflux = new ModulePublic.ImpedanceReflux[6][];
			ModulePublic.m_ImpedanceRefluxResult = new ModulePublic.ImpedanceReflux[6][];
			ModulePublic.m_ARP = null;
			maxEatLastTime = 0;
		}


		#region 图片截图
		/// <summary>
		/// Nothing is saved and no message is shown while display_bmp is null.
		/// </summary>
		private void btnPictureCut_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			string ReportImgFolder = GetReportImageFolder();
			if (display_bmp != null) {
				// Each capture overwrites the same file name in the patient folder. It is written
				// through a file stream, which maps the path's backslashes as the checks that read it do.
				using (FileStream fs = File.Create(ReportImgFolder + "\\image0001.jpg"))
					display_bmp.Save(fs, System.Drawing.Imaging.ImageFormat.Jpeg);
				ShowMessage("截图成功","信息提示");
			}
		}

		private string GetReportImageFolder()
		{
			// ID, name and studyId are joined with no separator; for example, ID "12", name "AB"
			// and studyId "3" give the folder PICWCUT\12AB3 under the startup path, created on
			// first use.
			string strPath = Application.StartupPath + "\\PICWCUT\\" + ModulePublic.p_PatientID + ModulePublic.PatientName + ModulePublic.current_patient.studyId;
			if (!Directory.Exists(strPath)) {
				Directory.CreateDirectory(strPath);
			}
			return strPath;
		}
		#endregion

		#region 排除数据操作
		/// <summary>
		/// Exclusion mode is refused while the ruler measurement window is open. Both branches
		/// clear bBaselineChangeMark, so baseline marking and exclusion never share the mouse.
		/// Turning the mode on also turns zoomState off, and turning it off resets the selection
		/// through IniDeleteDataFunction.
		/// </summary>
		private void btn_DeleteLargeButton_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			if (ModulePublic.bGetMeaning) {
				ShowMessage("排除数据前，请先关闭标尺测量窗口", "信息提示");
				return;
			}
			bBaselineChangeMark = false;
			bDeleteDataMark = !bDeleteDataMark;
			if (bDeleteDataMark) {
				zoomState = false;
				PictureWave.Cursor = Cursors.Cross;
			} else {
				IniDeleteDataFunction();
			}
		}

		/// <summary>
		/// Resets every index of the exclusion selection and restores the default cursor, leaving
		/// the mode off.
		/// </summary>
		private void IniDeleteDataFunction()
		{
			iDeleteDataMarkMoveLength = 0;
			bDeleteDataMark = false;
			iDeleteStartIndex = 0;
			iDeStartIndex = 0;
			iDeEndIndex = 0;
			PictureWave.Cursor = Cursors.Default;
		}

		#endregion

		#region 标记日志
		/// <summary>
		/// Counterpart for the baseline-change mark: clears its move length, start index and flag,
		/// and restores the cursor.
		/// </summary>
		private void IniBaselineChangeFunction()
		{
			iBaselineChangeMoveLength = 0;
			bBaselineChangeMark = false;
			iBaselineChangeStartIndex = 0;
			PictureWave.Cursor = Cursors.Default;
		}



		/// <summary>
		/// The clicked menu item's Tag becomes the pending event code. Picking a start code again
		/// right after the same start code turns it into its end code, 1001 → 1002, 1003 → 1004 and
		/// 1103 → 1104; for example, a last flag of 1001 and a click on 1001 give 1002.
		/// </summary>
		private void AddDailyNote_Click(System.Object sender, System.EventArgs e)
		{
			sDailyNoteFlag = (sender as System.Windows.Forms.ToolStripMenuItem).Tag?.ToString();
			if (sDailyNoteFlag == "1001" && sLastDailyNoteFlag == "1001") {
				sDailyNoteFlag = "1002";
			} else if (sDailyNoteFlag == "1003" && sLastDailyNoteFlag == "1003") {
				sDailyNoteFlag = "1004";
			} else if (sDailyNoteFlag == "1103" && sLastDailyNoteFlag == "1103") {
				sDailyNoteFlag = "1104";
			}
		}

		private void AddDailyNoteKeyup(System.Windows.Forms.MouseEventArgs e)
		{
			// Events are placed only inside the wave area, between X 100 and iWave_w - r_right.
			if ((e.X > 100) & (e.X < iWave_w - r_right)) {
				if (!string.IsNullOrEmpty(sDailyNoteFlag)) {
					int start = ModulePublic.r_dataStart;
					// n is samples per pixel. An unapplied drag (iScreenMove) shifts the start by
					// iScreenMove × n, but only when there is room in that direction, and the
					// result is clamped to between 0 and data length minus the visible span.
					double n = (double)fdisplayDatalength / (double)disp_width;
					if (iScreenMove != 0) {
						if ((iScreenMove > 0 && ModulePublic.r_dataStart > 0)
						  || (iScreenMove < 0 && ModulePublic.r_dataStart + n * disp_width < ModulePublic.Impedance_data_length)) {
							start = Convert.ToInt32(ModulePublic.r_dataStart - Convert.ToInt32(iScreenMove * n));
							if (start <= 0)
								start = 0;
							if (start > Convert.ToInt32(ModulePublic.Impedance_data_length - n * disp_width))
								start = Convert.ToInt32(ModulePublic.Impedance_data_length - n * disp_width);
						}
					}
					// Example: r_dataStart 10000, fdisplayDatalength 60000 and disp_width 1200
					// give n = 50, so X 400 maps to 10000 + 300 × 50 = 25000, or 24000 after a
					// drag of 20 pixels.
					long index = (long)(start + (e.X - 100) * n);//比例坐标
					// isShrot is true when the visible span is under 3600 × Impedance_fz samples,
					// and it is passed to the time-text formatter.
					bool isShrot = fdisplayDatalength < 3600 * ModulePublic.Impedance_fz ? true : false;
					string daytime = clsClass1.DataTime_ConverToStringSSI(index, "RealTime", ModulePublic.szDataVersion, true, isShrot);

					ModulePublic.EventArray eventArray = new ModulePublic.EventArray();

					bool addFlag = false;
					switch (sDailyNoteFlag) {
						// Code "0" adds no event and only clears the pending flag below.
						case "0":
							//删除标记
							break;
						default:
							// If the previous pick was a start code and this one is not its end, a
							// start left as the last stored event has no end and is dropped before
							// the new event is added; only the last entry is checked.
							if (ModulePublic.Event_array != null && ModulePublic.Event_array.Count() > 0) {
								if (sDailyNoteFlag != "1002" && sLastDailyNoteFlag == "1001") {
									if (ModulePublic.Event_array[ModulePublic.Event_array.Length - 1].event_id == 1001) {
										//卧位标记只有开始没有结束 删除开始
										Array.Resize(ref ModulePublic.Event_array, ModulePublic.Event_array.Length - 1);
									}
								} else if (sDailyNoteFlag != "1004" && sLastDailyNoteFlag == "1003") {
									if (ModulePublic.Event_array[ModulePublic.Event_array.Length - 1].event_id == 1003) {
										//进食标记只有开始没有结束 删除开始
										Array.Resize(ref ModulePublic.Event_array, ModulePublic.Event_array.Length - 1);
									}
								} else if (sDailyNoteFlag != "1104" && sLastDailyNoteFlag == "1103") {
									if (ModulePublic.Event_array[ModulePublic.Event_array.Length - 1].event_id == 1103) {
										//喝水标记只有开始没有结束 删除开始
										Array.Resize(ref ModulePublic.Event_array, ModulePublic.Event_array.Length - 1);
									}
								}
							}

							string eventTxt = GetDescription(sDailyNoteFlag);
							// For code 1010 the dialog's name replaces the default text. If both
							// are empty, the return skips the flag reset at the end, so the code
							// stays armed for the next mouse release.
							if (sDailyNoteFlag == "1010") {
								var eventDialog = new customEventForm();
								eventDialog.ShowDialog();
								if (!string.IsNullOrEmpty(eventDialog.EventName)) {
									eventTxt = eventDialog.EventName;
								}
								if (string.IsNullOrEmpty(eventTxt)) {
									return;
								}
							} else if (sDailyNoteFlag == "1001" || sDailyNoteFlag == "1003" || sDailyNoteFlag == "1103") {
								// The start codes enable tm_event, whose single tick prompts the
								// user to mark the matching end.
								tm_event.Enabled = true;
							}

							// Integer division stores whole seconds; index 24000 with Impedance_fz
							// 50 gives 480.
							eventArray.index = index / ModulePublic.Impedance_fz;//转换成秒
							eventArray.event_id = Convert.ToInt32(sDailyNoteFlag);
							// Day and HH:mm:ss are both parsed from the formatter's text.
							eventArray.iday = Convert.ToDateTime(daytime).Day; //日
							eventArray.sDaytime = Convert.ToDateTime(daytime).ToString("HH:mm:ss");//时：分：秒
							eventArray.sEventName = eventTxt;
							eventArray.bflag = true;
							addFlag = true;

							break;
					}

					if (addFlag) {
						// A new array starts empty, and the Resize below adds the slot the event
						// goes in, so no nameless default entry stands before it.
						if (ModulePublic.Event_array == null) {
							ModulePublic.Event_array = new ModulePublic.EventArray[0];
						}
						Array.Resize(ref ModulePublic.Event_array, ModulePublic.Event_array.Length + 1);
						ModulePublic.Event_array[ModulePublic.Event_array.Length - 1] = eventArray;
					}
				}
				// The consumed code moves to sLastDailyNoteFlag, which drives the start/end
				// pairing, and is cleared, so each menu pick adds at most one event.
				if (!string.IsNullOrEmpty(sDailyNoteFlag)) {
					sLastDailyNoteFlag = sDailyNoteFlag;
					sDailyNoteFlag = "";
				}
			}
		}

		public static string GetDescription(string value)
		{
			return ModuleEnums.ConvertEnumToString<ModuleEnums.EventMessage>(value);

		}

		private void delEvent_Click(System.Object sender, System.EventArgs e)
		{
			if (ModulePublic.Event_array == null)
				return;

			// After confirmation, every event within ±10 seconds of the point at select_x is
			// hidden by clearing bflag, and stays in Event_array. With an event at 480 s and
			// Impedance_fz 50, the match range is samples 23500 to 24500.
			DialogResult ret = ShowMessage("确定要手动删除日志标记吗", "删除日志标记", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
			if (ret == DialogResult.Yes) {
				for (int i = 0; i < ModulePublic.Event_array.Length; i++) {
					if (select_x >= 100 & select_x <= iWave_w - r_right) {
						int start = ModulePublic.r_dataStart;
						double n = (double)fdisplayDatalength / (double)disp_width;
						if (iScreenMove != 0) {
							if ((iScreenMove > 0 && ModulePublic.r_dataStart > 0)
							  || (iScreenMove < 0 && ModulePublic.r_dataStart + n * disp_width < ModulePublic.Impedance_data_length)) {
								start = Convert.ToInt32(ModulePublic.r_dataStart - Convert.ToInt32(iScreenMove * n));
								if (start <= 0)
									start = 0;
								if (start > Convert.ToInt32(ModulePublic.Impedance_data_length - n * disp_width))
									start = Convert.ToInt32(ModulePublic.Impedance_data_length - n * disp_width);
							}
						}
						long index = (long)(start + (select_x - 100) * n);//比例坐标
						// Hiding an end event sets the last flag back to its start code, so the
						// next pick of that start item is turned into the end again.
						if ((ModulePublic.Event_array[i].index - 10) * ModulePublic.Impedance_fz <= index && index <= (ModulePublic.Event_array[i].index + 10) * ModulePublic.Impedance_fz) {
							ModulePublic.Event_array[i].bflag = false;
							if (ModulePublic.Event_array[i].event_id.ToString() == "1002") {
								sLastDailyNoteFlag = "1001";
							} else if (ModulePublic.Event_array[i].event_id.ToString() == "1004") {
								sLastDailyNoteFlag = "1003";
							} else if (ModulePublic.Event_array[i].event_id.ToString() == "1104") {
								sLastDailyNoteFlag = "1103";
							}
						}
					}
				}
			}
		}

		private void tm_event_Tick(System.Object sender, System.EventArgs e)
		{
			// The timer fires once, disabling itself first, and prompts only if the last stored
			// code is still an unfinished start.
			tm_event.Enabled = false;
			if (sLastDailyNoteFlag == "1001") {
				ShowMessage("请继续选择卧位，标记结束", "提示");
			} else if (sLastDailyNoteFlag == "1003") {
				ShowMessage("请继续选择进餐，标记结束", "提示");
			} else if (sLastDailyNoteFlag == "1103") {
				ShowMessage("请继续选择喝水，标记结束", "提示");
			}

		}
		#endregion

		private void AllRelux_ItemClick(System.Object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			// Selection acts like radio buttons: Tag sets reluxFlagSelect, where a null Tag
			// converts to 0, and the caption is copied. AllRelux and every item in pmFlag are
			// released, and the clicked item is then pressed.
			if (e.Item is DevExpress.XtraBars.BarButtonItem) {
				this.AllRelux.Down = false;
				this.reluxFlagSelect = Convert.ToInt32((e.Item as DevExpress.XtraBars.BarButtonItem).Tag);
				this.btnFlagSelect.Caption = (e.Item as DevExpress.XtraBars.BarButtonItem).Caption;
				foreach (DevExpress.XtraBars.BarButtonItemLink var in this.pmFlag.ItemLinks) {
					(var.Item as DevExpress.XtraBars.BarButtonItem).Down = false;
				}
				if ((e.Item as DevExpress.XtraBars.BarButtonItem).Down == false) {
					(e.Item as DevExpress.XtraBars.BarButtonItem).Down = true;
				}
			}
			return;
		}


		private void AddView()
		{
			// Each saved view moves back one slot and the oldest falls off, then the current view
			// is stored in slot 0, giving a newest-first history.
			for (int i = ModulePublic.showView.Length - 1; i > 0; i--) {
				ModulePublic.showView[i].iStartIndex = ModulePublic.showView[i - 1].iStartIndex;
				ModulePublic.showView[i].iMax = ModulePublic.showView[i - 1].iMax;
				ModulePublic.showView[i].iStep = ModulePublic.showView[i - 1].iStep;
				ModulePublic.showView[i].fdisplayDatalength = ModulePublic.showView[i - 1].fdisplayDatalength;
				ModulePublic.showView[i].showRate = ModulePublic.showView[i - 1].showRate;
			}

			ModulePublic.showView[0].iStartIndex = ModulePublic.r_dataStart;
			ModulePublic.showView[0].iMax = HScrollBar1.Maximum;
			ModulePublic.showView[0].iStep = HScrollBar1.SmallChange;
			ModulePublic.showView[0].fdisplayDatalength = fdisplayDatalength;
			ModulePublic.showView[0].showRate = btnCompress.Caption;
		}

		private void btnLastView_ItemClick(System.Object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			// Runs only when slot 2 holds a view. Each entry moves forward one slot and the
			// vacated last slot is zeroed, so [A, B, C, empty] becomes [B, C, empty, empty] and
			// view B is restored on screen and in the scroll bar.
			if (ModulePublic.showView[2].fdisplayDatalength > 0) {
				for (int i = 0; i < ModulePublic.showView.Length - 1; i++) {
					ModulePublic.showView[i].iStartIndex = ModulePublic.showView[i + 1].iStartIndex;
					ModulePublic.showView[i].iMax = ModulePublic.showView[i + 1].iMax;
					ModulePublic.showView[i].iStep = ModulePublic.showView[i + 1].iStep;
					ModulePublic.showView[i].fdisplayDatalength = ModulePublic.showView[i + 1].fdisplayDatalength;
					ModulePublic.showView[i].showRate = ModulePublic.showView[i + 1].showRate;

					ModulePublic.showView[i + 1].iStartIndex = 0;
					ModulePublic.showView[i + 1].iMax = 0;
					ModulePublic.showView[i + 1].iStep = 0;
					ModulePublic.showView[i + 1].fdisplayDatalength = 0;
					ModulePublic.showView[i + 1].showRate = "";
				}

				ModulePublic.r_dataStart = (int)(ModulePublic.showView[0].iStartIndex);
				fdisplayDatalength = ModulePublic.showView[0].fdisplayDatalength;
				btnCompress.Caption = ModulePublic.showView[0].showRate;
				FHcrollBarV(HScrollBar1, ModulePublic.r_dataStart, ModulePublic.showView[0].iMax, (int)ModulePublic.showView[0].iStep);
			}
		}

		private void btnToggleView_ItemClick(System.Object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			// Restores the view in slot 1, and AddView then records it at the front with the
			// former front moved into slot 1, so repeated clicks alternate between the same two
			// views.
			if (ModulePublic.showView[1].fdisplayDatalength > 0) {
				ModulePublic.r_dataStart = (int)(ModulePublic.showView[1].iStartIndex);
				int iMax = ModulePublic.showView[1].iMax;
				int iStep = (int)(ModulePublic.showView[1].iStep);
				fdisplayDatalength = ModulePublic.showView[1].fdisplayDatalength;
				btnCompress.Caption = ModulePublic.showView[1].showRate;
				FHcrollBarV(HScrollBar1, ModulePublic.r_dataStart, iMax, iStep);
				AddView();
			}
		}

		private void btnReluxRight_ItemClick(System.Object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			// ReluxChange gets +1 from this handler and -1 from btnReluxLeft_ItemClick.
			ReluxChange(1);
		}

		private void btnReluxLeft_ItemClick(System.Object sender, DevExpress.XtraBars.ItemClickEventArgs e)
		{
			ReluxChange(-1);
		}
	}
}
