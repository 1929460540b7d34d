/*
 * Shows the loaded recording's event log in a grid and lets the user add, delete and recode events
 * and set the catheter depths. On load, ModulePublic.Event_array is copied into eventLogList,
 * which the grid shows through bdsEventLog. Adding, deleting and recoding change only eventLogList
 * and set change_success. Save validates the depths, turns each row back into an EventArray entry
 * with a data index, runs clsData.CheckEvents, and only then replaces ModulePublic.Event_array and
 * ImportCatheterDeep. ModulePublic.szDataVersion selects between "SSI" data, where days are day
 * numbers, and "SolmeNo Inc" data, where days are calendar dates matched against data_time
 * timestamps.
 */
using System;
using System.Linq;
using System.Data;
using System.Data.OleDb;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Impedance;
using DevExpress.XtraEditors;

using Newtonsoft.Json;

namespace Impedance
{
	public partial class eventEnterForm : XtraForm
	{
		public eventEnterForm()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Shared helper for time-string conversion and for CheckEvents at save time.
		/// </summary>
		ClsData clsData = new ClsData();
		/// <summary>
		/// Set by add, delete and recode, and cleared only by a committed save. It gates both the
		/// close confirmation and the commit in SSILog_Save.
		/// </summary>
		bool change_success = false;
		/// <summary>
		/// Set by any text change in either depth box. Load assigns both boxes, so it is normally
		/// already true once the form is shown.
		/// </summary>
		bool deep_changed = false;
		/// <summary>
		/// Public result flag for the caller; it becomes true after a committed save and is never
		/// reset here.
		/// </summary>
		public bool save_success = false;
		DataSet AddDataSet = new DataSet();
		DataRow AddRow;
		object[] RowValues = new object[8];

		/// <summary>
		/// First and last data_time values, truncated to int by SSITXT_Load.
		/// </summary>
		int start_time_collection = 0;
		int end_time_collection = 0;
		/// <summary>
		/// Date part of the start and end labels in the "SolmeNo Inc" path; ConvertIntToDate uses
		/// it to turn a stored day-of-month back into a full date.
		/// </summary>
		string szStartDate;
		string szEndDate;
		/// <summary>
		/// Refers to the array that was current at load or last save, so FormClosing can put it
		/// back into ModulePublic.
		/// </summary>
		ModulePublic.EventArray[] event_array_bak;
		/// <summary>
		/// Grid data list. RefreshLog reassigns it in sorted order before every rebind, so grid row
		/// indexes and list indexes stay aligned.
		/// </summary>
		List<Model.EventLogEntity> eventLogList = new List<Model.EventLogEntity>();

		private void eventEnterForm_Load(object sender, System.EventArgs e)
		{
			LabBeizhu.Text = "";
			string sType = ModulePublic.szDataVersion;
			// Fills the list first; for "SolmeNo Inc" it also sets the patient labels, the picker
			// ranges and szStartDate and szEndDate.
			IniLogEvent(sType);

			// Both time groups stay disabled until RadioButton_Click enables them for the chosen
			// event type.
			GroupBox5.Enabled = false;
			GroupBox6.Enabled = false;
			if (sType == "SSI") {
				SSITXT_Load();
			}
			// Same array object as ModulePublic.Event_array. Save assigns a new array to
			// ModulePublic rather than changing this one, so this reference stays usable as a
			// restore point.
			event_array_bak = ModulePublic.Event_array;
			// Index 0 feeds the insertion-depth box and index 1 the withdrawal-depth box;
			// btn_Save_Click writes them back in the same order.
			txtDeep1.Text = ModulePublic.ImportCatheterDeep[0].ToString();
			txtDeep2.Text = ModulePublic.ImportCatheterDeep[1].ToString();

		}
		private void SSITXT_Load()
		{
			ModulePublic.Evententer_sum = 0;

			LabID.Text = ModulePublic.PatientID;
			LabName.Text = ModulePublic.PatientName;
			LabGender.Text = ModulePublic.Gender;
			LabAge.Text = ModulePublic.age;
			LabM.Text = ModulePublic.MainStatus;
			LabBeizhu.Text = ModulePublic.PatientRemark;

			int ua = 0;
			int ub = 0;
			int uc = 0;
			string szHour = "";
			string szMin = "";
			string szSec = "";
			int iday = 0;
			szHour = "";
			szMin = "";
			szSec = "";
			long lS = ModulePublic.data_time[ModulePublic.Impedance_data_length - 1];
			string szHMS = "";
			// iday becomes the number of calendar days the recording spans, taken from the elapsed
			// time of the last sample.
			ColDays_SSI(ModulePublic.Impedance_data_length, ref iday);

			szHMS = this.clsData.DataTime_ConverToStringSSI(ModulePublic.data_time.Length - 1, "RealTime", "SSI", true);


			// Assumes two-digit fields at offsets 0, 3 and 6, as in "HH:mm:ss".
			szHour = System.Convert.ToString(szHMS.ToString().Substring(0, 2));
			szMin = System.Convert.ToString(szHMS.ToString().Substring(3, 2));
			szSec = System.Convert.ToString(szHMS.ToString().Substring(6, 2));

			// SSI labels anchor day 1 to today's date, so the end date is today plus iday−1 days;
			// with iday 2, astrtS is tomorrow.
			DateTime dtToday1 = DateTime.Parse(DateTime.Now.Year.ToString() + "-" + Convert.ToString(DateTime.Now.Month) + "-" + Convert.ToString(DateTime.Now.Day));
			DateTime astrtS = Microsoft.VisualBasic.DateAndTime.DateAdd(DateInterval.Day, System.Convert.ToDouble(iday - 1), dtToday1);
			string iSY = this.clsData.NumberToStr(System.Convert.ToInt32(astrtS.Year));
			string iSm = this.clsData.NumberToStr(System.Convert.ToInt32(astrtS.Month));
			string iSd = this.clsData.NumberToStr(System.Convert.ToInt32(astrtS.Day));

			string sDateMinSSI = this.clsData.DataTime_ConverToStringSSI(0, "RealTime", "SSI", true);
			string sDateMaxSSI = this.clsData.DataTime_ConverToStringSSI(ModulePublic.T_data.Length - 1, "RealTime", "SSI", true);
			// Picker limits are set only when the conversion returns text, so an empty result
			// leaves the default range.
			if (!string.IsNullOrEmpty(sDateMinSSI)) {

				ComboBox1.MinDate = Convert.ToDateTime(sDateMinSSI);
				ComboBox2.MinDate = Convert.ToDateTime(sDateMinSSI);
			}
			if (!string.IsNullOrEmpty(sDateMaxSSI)) {
				ComboBox1.MaxDate = Convert.ToDateTime(sDateMaxSSI);
				ComboBox2.MaxDate = Convert.ToDateTime(sDateMaxSSI);
			}

			start_time_collection = (int)ModulePublic.data_time[0];
			end_time_collection = (int)ModulePublic.data_time[ModulePublic.data_time.Length - 1];
			// Label is the day of the month followed by the first eight characters of the time; on
			// the 5th with a start of 08:30:00 it reads "5日08:30:00".
			LabStart_time.Text = Microsoft.VisualBasic.Strings.Format(dtToday1, "d日") + this.clsData.DataTime_ConverToStringSSI(0, "RealTime", "SSI", false).Substring(0, 8);
			LabEnd_time.Text = Microsoft.VisualBasic.Strings.Format(astrtS, "d日") + this.clsData.DataTime_ConverToStringSSI(ModulePublic.data_time.Length - 1, "RealTime", "SSI", false).Substring(0, 8);
		}
		//增加SSI日志显示事件
		private void ColDays_SSI(long Im_data_length, ref int iday)
		{
			try {
				// The "ALLTime" string of the last sample gives elapsed hours in its first two
				// characters.
				string strDT = this.clsData.DataTime_ConverToStringSSI(System.Convert.ToInt64(Im_data_length - 1), "ALLTime", "SSI", false);
				int hh = int.Parse(strDT.Substring(0,2));
				// Convert.ToInt32 rounds to the nearest integer, with halves going to even. 30 h →
				// 1.25 → 1 → iday 2; 12 h → 0.5 → 0 → iday 1; 36 h → 1.5 → 2 → iday 3. On an
				// exception iday keeps its incoming value.
				iday = System.Convert.ToInt32(hh / 24.0);
				iday = iday + 1;
			} catch (Exception e) {
				MessageBox.Show(e.Message.ToString(), "ColDays_SSI_Error");
			}
		}
		private void IniLogEvent(string sType)
		{
			try
			{
				switch (sType)
				{
					case "SSI":
						// The null test sits in the loop condition, so a null event array leaves
						// the list empty.
						for (int i = 0; ModulePublic.Event_array != null && i <= ModulePublic.Event_array.Length - 1; i++)
						{
							Model.EventLogEntity eventLogEntity = new Model.EventLogEntity() {
								Checked=false,
								Day_index = ModulePublic.Event_array[i].iday.ToString(),
								Event_index= ModulePublic.Event_array[i].index.ToString(),
								Event_code= ModulePublic.Event_array[i].event_id.ToString(),
								Event_str= ModulePublic.Event_array[i].sEventName?.ToString(),
								Event_date = ModulePublic.Event_array[i].sDaytime?.ToString()
							};
							eventLogList.Add(eventLogEntity);
						}
						break;
					case "SolmeNo Inc":
						LabID.Text = ModulePublic.PatientID;
						LabName.Text = ModulePublic.PatientName;
						LabGender.Text = ModulePublic.Gender;
						LabAge.Text = ModulePublic.age;
						LabM.Text = ModulePublic.MainStatus;
						LabBeizhu.Text = ModulePublic.PatientRemark;
						if (ModulePublic.T_data != null) {
							LabStart_time.Text = this.clsData.StampToDateAndTimeString(0, true, true);
							LabEnd_time.Text = this.clsData.StampToDateAndTimeString(ModulePublic.T_data.Length - 1, true, true);

							string sDateMin = this.clsData.DataTime_ConverToStringSSI(0, "RealTime", sType, true);
							string sDateMax = this.clsData.DataTime_ConverToStringSSI(ModulePublic.T_data.Length - 1, "RealTime", sType, true);
							// The date part before the first space becomes the range used by
							// ConvertIntToDate for each stored day-of-month.
							string[] arrS = LabStart_time.Text.Split(' ');
							if (arrS != null) {
								szStartDate = arrS[0];
							}
							string[] arrE = LabEnd_time.Text.Split(' ');
							if (arrE != null) {
								szEndDate = arrE[0];
							}
							if (!string.IsNullOrEmpty(sDateMin)) {

								ComboBox1.MinDate = Convert.ToDateTime(sDateMin);
								ComboBox2.MinDate = Convert.ToDateTime(sDateMin);
							}
							if (!string.IsNullOrEmpty(sDateMax)) {

								ComboBox1.MaxDate = Convert.ToDateTime(sDateMax);
								ComboBox2.MaxDate = Convert.ToDateTime(sDateMax);
							}
						}
						for (int j = 0; ModulePublic.Event_array != null && j <= ModulePublic.Event_array.Length - 1; j++)
						{
							// Events with iday 0 or below are not listed. A later save rebuilds
							// Event_array from the list alone, so those events would not be
							// carried over.
							if (ModulePublic.Event_array[j].iday > 0)
							{
								Model.EventLogEntity eventLogEntity = new Model.EventLogEntity() {
									Checked = false,
								};
								string dayStr = ConvertIntToDate(szStartDate, szEndDate, ModulePublic.Event_array[j].iday);
								eventLogEntity.Day_index = dayStr;
								eventLogEntity.Event_index = ModulePublic.Event_array[j].index.ToString();
								eventLogEntity.Event_code = ModulePublic.Event_array[j].event_id.ToString();
								eventLogEntity.Event_str = ModulePublic.Event_array[j].sEventName.ToString();
								eventLogEntity.Event_date = ModulePublic.Event_array[j].sDaytime.ToString();
								eventLogList.Add(eventLogEntity);
							}
						}
						break;
					default:
						break;
				}
				// Rebinding after the sort keeps the grid in list order.
				bdsEventLog.DataSource = RefreshLog();
			}
			catch (Exception e2)
			{
				CommonHelper.ShowMessage(e2.Message.ToString(), "信息提示");
			}
		}

		private void btn_Add_Click(object sender, System.EventArgs e)
		{
			SSI_AddLog(ModulePublic.szDataVersion);

		}
		//判断其中一个RadioButton是否被选中,选中返回True,否则返回False.
		private bool GetRadioButtonState()
		{
			// Only direct children of GroupBox1 are checked, which covers every event radio
			// button.
			foreach (Control cl in GroupBox1.Controls)
			{
				if (cl is RadioButton)
				{
					if (((RadioButton)cl).Checked)
						return true;
				}
			}
			return false;
		}
		//增加SSI日志增加修改方法
		private void SSI_AddLog(string szDataV)
		{
			try
			{
				if (GetRadioButtonState() == false)
				{
					MessageBox.Show("请选择事件内容，不能为空，请选择！");
					return;
				}
				string eventName = "";
				string eventTime1 = "";
				string eventID1 = "";
				string sTip = "";
				string eventID2 = "";
				string eventTip2 = "";
				string eventID = "";
				string szDay1 = "";
				string szTime1 = "";
				string szHour;
				string szMin;
				string szSec;
				string szDay2 = "";
				string strTime = "";
				string strTime2 = "";

				// Parsing and reformatting normalises the masked time. An incomplete mask such as
				// blanks makes Convert.ToDateTime throw, and the catch at the end reports it as a
				// bad time.
				if (ComboBox1.Enabled == true && ComboBox1.Text != "")
				{
					strTime = Convert.ToDateTime(ComboBox1.Text + " " + MaskedTextBox1.Text).ToString("HH:mm:ss");

				}
				if (ComboBox2.Enabled == true && ComboBox2.Text != "")
				{
					strTime2 = Convert.ToDateTime(ComboBox2.Text + " " + MaskedTextBox2.Text).ToString("HH:mm:ss");
				}

				// ComboBox1 reports disabled while GroupBox5 is disabled, so this start-before-end
				// check runs only for the paired meal, water and lying events. The texts compare
				// in time order because every field is fixed-width and zero-padded.
				if (ComboBox1.Enabled == true)
				{
					if ((ComboBox2.Text + " " + strTime2).CompareTo(ComboBox1.Text + " " + strTime) <= 0)
					{
						Interaction.MsgBox("结束时间不能小于等于开始时间", MsgBoxStyle.Information, "非法输入");
						return;
					}
				}

				if (rdbcustom.Checked)
				{
					if (string.IsNullOrEmpty(txtcustom.Text.Trim())) {
						Interaction.MsgBox("请输入自定义内容", MsgBoxStyle.Information, "信息提示");
						return;
					}
				}


				// Single-point events fill only the end-side fields (eventID2, eventTip2, szDay2,
				// szTime1) from the end group. The paired events further down also fill the start
				// side; for 进餐, a start row with code 1003 and an end row 1004 "进餐结束" are
				// produced.
				if (RadioButton1.Checked) {
					eventID2 = System.Convert.ToString(1006);
					eventTip2 = "烧心";
					szDay2 = ComboBox2.Text;
					szTime1 = strTime2;
				}

				if (radiobtnPectoralgia.Checked) {
					eventID2 = System.Convert.ToString(1007);
					eventTip2 = "胸痛";
					szDay2 = ComboBox2.Text;
					szTime1 = strTime2;
				}


				if (RadioButton4.Checked) {
					eventID2 = System.Convert.ToString(1009);
					eventTip2 = "吃药";
					szDay2 = ComboBox2.Text;
					szTime1 = strTime2;
				}
				if (rdbcustom.Checked) {
					eventID2 = System.Convert.ToString(1010);
					eventTip2 = txtcustom.Text;
					szDay2 = ComboBox2.Text;
					szTime1 = strTime2;
				}

				if (RadioButton6.Checked) {
					eventID2 = System.Convert.ToString(1200);
					eventTip2 = "恶心";
					szDay2 = ComboBox2.Text;
					szTime1 = strTime2;
				}

				if (RadioButton7.Checked) {
					eventID2 = System.Convert.ToString(1300);
					eventTip2 = "嗳气";
					szDay2 = ComboBox2.Text;
					szTime1 = strTime2;
				}

				if (RadioButton8.Checked) {
					eventID2 = System.Convert.ToString(1400);
					eventTip2 = "咽部不适";
					szDay2 = ComboBox2.Text;
					szTime1 = strTime2;
				}

				if (RadioButton9.Checked) {
					eventID2 = System.Convert.ToString(1500);
					eventTip2 = "咳嗽";
					szDay2 = ComboBox2.Text;
					szTime1 = strTime2;
				}

				if (RadioButton10.Checked) {
					eventID2 = System.Convert.ToString(1600);
					eventTip2 = "反酸";
					szDay2 = ComboBox2.Text;
					szTime1 = strTime2;
				}

				if (RadioButton2.Checked) {
					eventID1 = System.Convert.ToString(1003);
					eventID2 = System.Convert.ToString(1004);
					eventName = "进餐";
					eventTip2 = "进餐结束";
					szDay1 = ComboBox1.Text;
					szDay2 = ComboBox2.Text;
					eventTime1 = strTime;
					szTime1 = strTime2;
				}

				if (rdbWater.Checked)
				{
					eventID1 = System.Convert.ToString(1103);
					eventID2 = System.Convert.ToString(1104);
					eventName = "喝水";
					eventTip2 = "喝水结束";
					szDay1 = ComboBox1.Text;
					szDay2 = ComboBox2.Text;
					eventTime1 = strTime;
					szTime1 = strTime2;
				}

				if (RadioButton3.Checked)
				{
					eventID1 = System.Convert.ToString(1001);
					eventID2 = System.Convert.ToString(1002);
					eventName = "卧位";
					eventTip2 = "卧位结束";
					szDay1 = ComboBox1.Text;
					szDay2 = ComboBox2.Text;
					eventTime1 = strTime;
					szTime1 = strTime2;
				}

				int i;

				if (szDataV == "SolmeNo Inc") {
					bool judge = false;//判断是否在选定范围内
					// For "SolmeNo Inc" the allowed range runs from the first sample's timestamp
					// to the end label's text parsed as a date. Each entered time must fall inside
					// it, inclusive.
					DateTime startime = clsData.StampToDateTime(ModulePublic.data_time[0]);
					//增加对日期的判断
					DateTime endtime = System.Convert.ToDateTime(LabEnd_time.Text);
					if (MaskedTextBox1.Enabled) {
						szDay1 = ComboBox1.Text;
						DateTime cTime = System.Convert.ToDateTime(szDay1 + " " + eventTime1);
						if (cTime >= startime && cTime <= endtime) {
							judge = true;
						}
						if (!judge) {
							MessageBox.Show("开始日期输入不在范围内，请重新输入");
							return;
						}
						else {
							judge = false;
						}
					}
					if (MaskedTextBox2.Enabled) {
						szDay2 = ComboBox2.Text;
						DateTime cTime = System.Convert.ToDateTime(szDay2 + " " + szTime1);
						if (cTime >= startime && cTime <= endtime) {
							judge = true;
						}
						if (!judge) {
							MessageBox.Show("结束日期输入不在范围内，请重新输入");
							return;
						}
						else {
							judge = false;
						}
					}
				} else if (szDataV == "SSI") {
					// SSI times are compared as milliseconds from midnight; day 2 adds 86,400,000.
					// For example "01:00:00" on day 2 gives 3,600,000 + 86,400,000 = 90,000,000,
					// which must lie between the first and last data_time. Only day 2 receives the
					// offset.
					long lTmpDay = 86400000;
					long ODT1 = 0;
					if (MaskedTextBox1.Enabled) {
						ODT1 = ConvertTimeToMinllionSecond(eventTime1);
						if (RecordDayOf(szDay1) == 2) {
							ODT1 = System.Convert.ToInt64(ODT1 + lTmpDay);
						}
						if (ODT1 < ModulePublic.data_time[0] || ODT1 > ModulePublic.data_time[ModulePublic.data_time.Length - 1]) {
							MessageBox.Show("开始日期输入超出实际日期范围，请重新输入");
							return;
						}
					}

					long ODT2 = 0;
					if (MaskedTextBox2.Enabled) {
						ODT2 = ConvertTimeToMinllionSecond(szTime1);
						if (RecordDayOf(szDay2) == 2) {
							ODT2 = System.Convert.ToInt64(ODT2 + lTmpDay);
						}
						if (ODT2 < ModulePublic.data_time[0] || ODT2 > ModulePublic.data_time[ModulePublic.data_time.Length - 1]) {
							MessageBox.Show("结束日期输入超出实际日期范围，请重新输入");
							return;
						}
					}
				}
				int iRowCount = gridView2.RowCount;
				// New rows carry no Event_index. RefreshLog sorts them into place, and save
				// derives their index from day and time.
				if (MaskedTextBox1.Enabled) {
					if (!string.IsNullOrEmpty(eventTime1)) {
						//将修改日志显示到日志表单中,有些日志是2次,开始一次,和结束一次,结果这个方法的操作是在上日志表格中添加一个,手动添加日志
						Model.EventLogEntity eventLogEntity = new Model.EventLogEntity() {
							Checked = false,
							Day_index = szDay1,
							Event_code = eventID1,
							Event_str = eventName,
							Event_date = eventTime1
						};
						eventLogList.Add(eventLogEntity);
					}
				}
				if (MaskedTextBox2.Enabled) {
					if (!string.IsNullOrEmpty(szTime1)) {
						//将修改日志显示到日志表单中
						Model.EventLogEntity eventLogEntity = new Model.EventLogEntity() {
							Checked = false,
							Day_index = szDay2,
							Event_code = eventID2,
							Event_str = eventTip2,
							Event_date = szTime1
						};
						eventLogList.Add(eventLogEntity);
					}
				}

				// Clears the time inputs for the next entry and marks the list as unsaved.
				GroupBox5.Enabled = false;
				GroupBox6.Enabled = false;
				MaskedTextBox1.Text = "";
				MaskedTextBox2.Text = "";
				change_success = true;
				bdsEventLog.DataSource = RefreshLog();
			}
			catch(Exception e)
			{
				// Any failure in the method, not only a parse error, shows this time-format
				// message.
				MessageBox.Show("请正确输入时间！", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Information);
			}
		}
		//重新进行排序
		//将list的日志事件重排
		private List<Model.EventLogEntity> RefreshLog() {
			// Sorts by Day_index, then Event_date, both as strings. Reassigning the field keeps
			// the list, the grid and the save loop in one order.
			eventLogList = eventLogList.OrderBy(t => t.Day_index).ThenBy(t => t.Event_date).ToList();
			return eventLogList;
		}
		private long ConvertTimeToMinllionSecond(string str)
		{
			long vRet_str = 0;
			// Only an exact 8-character "HH:mm:ss" is converted; any other length yields 0.
			// "12:34:56" → (43200 + 2040 + 56) × 1000 = 45,296,000.
			if (str.Length == 8)
			{
				int h2 = 0;
				int m2 = 0;
				int s2 = 0;
				h2 = int.Parse(str.Substring(0, 2));
				m2 = int.Parse(str.Substring(3, 2));
				s2 = int.Parse(str.Substring(6, 2));
				vRet_str = ((((h2 * 3600) + (m2 * 60)) + s2) * 1000);
			}
			return vRet_str;
		}
		private long ConvertoEvent_array_Index(string stime, int iday)
		{
			try
			{
				int s_Hour = 0;
				int s_Min = 0;
				int s_second = 0;

				long lstime = 0;

				const long ltDay = 24 * 60 * 60;
				s_Hour = int.Parse(stime.Substring(0, 2));
				s_Min = int.Parse(stime.Substring(3, 2));
				s_second = int.Parse(stime.Substring(6, 2));
				lstime = s_Hour * 3600 + s_Min * 60 + s_second;
				// Adds whole days before the day: day 2 at "00:10:00" → 600 + 86,400 = 87,000
				// seconds.
				lstime = System.Convert.ToInt64(lstime + System.Convert.ToInt32((iday - 1) * ltDay));

				// Makes the time relative to the first sample (data_time is in milliseconds, hence
				// ÷1000), then scales by Device_fz to get an array index. With a first sample at
				// 0, Device_fz 50 and "00:10:00" on day 1, the result is 600 × 50 = 30,000. Any
				// exception returns 0.
				lstime = lstime - ModulePublic.data_time[0] / 1000;
				lstime = System.Convert.ToInt64(lstime * ModulePublic.Device_fz);
				return lstime;
			}
			catch (Exception r)
			{
				return 0;
			}
		}
		//增加保存验证方法
		private void btn_Save_Click(object sender, System.EventArgs e)
		{
			int d=0;
			// Each depth must parse as an integer, be nonzero and be at most 100. KeyPress already
			// limits typing to digits, so accepted values are 1 to 100.
			if (!int.TryParse(txtDeep1.Text,out d) || int.Parse(txtDeep1.Text) == 0) {
				MessageBox.Show("请输入正确的插管深度","信息提示",MessageBoxButtons.OK,MessageBoxIcon.Information);
				return;
			}
			if (int.Parse(txtDeep1.Text) > 100)
			{
				MessageBox.Show("插管深度不能大于100，请重新输入", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Information);
				return;
			}
			if (!int.TryParse(txtDeep2.Text, out d) || int.Parse(txtDeep2.Text) == 0)
			{
				MessageBox.Show("请输入正确的拔管深度", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Information);
				return;
			}
			if (int.Parse(txtDeep2.Text) > 100)
			{
				MessageBox.Show("拔管深度不能大于100，请重新输入", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Information);
				return;
			}

			SSILog_Save(ModulePublic.szDataVersion);
		}
		private void SSILog_Save(string szDataV)
		{
			try
			{
				// Sized from the grid row count and filled in the order of the sorted list, so
				// entry ii corresponds to grid row ii.
				ModulePublic.EventArray[] EvtArr = new ModulePublic.EventArray[gridView2.RowCount];

				int iday = 0;
				string sdayTmp = "";
				string seventTimeTmp = "";
				bool bflag = false;
				long lLen = 0;
				long lPos = 0;

				List<Model.EventLogEntity> eventLogEntityModels = this.RefreshLog().ToArray().ToList();

				List<string> list;
				if (szDataV == "SolmeNo Inc") {
					long lPosNext = 0;
					for (int ii = 0; ii <= gridView2.RowCount - 1; ii++)
					{
						bflag = false;

						// For "SolmeNo Inc" rows, iday is the day of the month of the row's date;
						// "0" from DateConvertIntoDay means the date failed to parse.
						iday = System.Convert.ToInt32(DateConvertIntoDay(eventLogEntityModels[ii].Day_index));
						if (iday == 0) {
							System.Windows.Forms.MessageBox.Show("日期格式不对,保存异常");
							return;
						}
						seventTimeTmp = eventLogEntityModels[ii].Event_date.ToString();
						sdayTmp = eventLogEntityModels[ii].Event_code.ToString();
						string szEvent = eventLogEntityModels[ii].Event_str.ToString();
						// int plus string concatenates, so the key is the day-of-month digits
						// followed by HHmmss. Day 5 at "08:30:00" → "5083000" → 5,083,000.
						long SSIDT = long.Parse(iday + ConvertoEventMedKinetic_array_Index(seventTimeTmp));
						bool bExit = false;
						int iPos = 0;
						while (!bflag) {
							if (!bExit) {
								// Rows are sorted, so when the key is not smaller than the
								// previous match (lLen), the scan resumes at the previous match
								// instead of restarting at sample 0.
								if (SSIDT >= lLen) {
									iPos = (int)lPosNext;
								}
								else {
									iPos = 0;
								}
								bExit = true;
							}
							System.DateTime dtVal = clsData.StampToDateTime(ModulePublic.data_time[iPos]);
							// Builds the same day-plus-HHmmss key for the candidate sample for
							// comparison.
							long SSHTmp = long.Parse(dtVal.Day + ConvertoEventMedKinetic_array_Index(dtVal.ToString("HH:mm:ss")));
							// Samples before the last must match the key exactly; the last sample
							// also accepts a key one above or below.
							if (iPos != ModulePublic.data_time.Length - 1 && SSHTmp == SSIDT) {
								lPosNext = iPos;
								lPos = iPos; bflag = true; lLen = SSIDT;
								break;
							}
							else if (iPos == ModulePublic.data_time.Length - 1 && SSHTmp >= SSIDT - 1 && !(SSHTmp > SSIDT + 1))
							{
								lPosNext = iPos;
								lPos = iPos; bflag = true; lLen = SSIDT;
                                break;
							}
							iPos = iPos + 1;
							if (iPos > ModulePublic.data_time.Length - 1) {
								break;
							}
						}
						if (bflag)
						{
							EvtArr[ii].bflag = bflag;
							EvtArr[ii].index = lPos;
							EvtArr[ii].event_id = int.Parse(sdayTmp);
							EvtArr[ii].iday = iday;
							EvtArr[ii].sEventName = szEvent;
							EvtArr[ii].sDaytime = seventTimeTmp;

						}
						else
						{
							// An unmatched row aborts the whole save before anything is committed.
							MessageBox.Show("日志记录插入数据异常");
							return;
						}
					}
				} else if (szDataV == "SSI") {
					for (int ii = 0; ii <= gridView2.RowCount - 1; ii++)
					{
						bflag = false;
						// RecordDayOf accepts both the day numbers loaded from SSI data and the
						// date text of rows added in this form.
						iday = RecordDayOf(eventLogEntityModels[ii].Day_index);
						if (iday == 0) {
							System.Windows.Forms.MessageBox.Show("日期格式不对,保存异常");
							return;
						}
						seventTimeTmp = eventLogEntityModels[ii].Event_date.ToString();
						sdayTmp = eventLogEntityModels[ii].Event_code.ToString();
						string szEvent = eventLogEntityModels[ii].Event_str.ToString();
						long lArrayTmp = 0;
						// SSI indexes are computed from time and day rather than searched, so
						// every row is flagged as placed.
						lArrayTmp = ConvertoEvent_array_Index(seventTimeTmp, System.Convert.ToInt32(iday));
						EvtArr[ii].bflag = true;
						EvtArr[ii].index = lArrayTmp;
						EvtArr[ii].event_id = int.Parse(sdayTmp);
						EvtArr[ii].iday = iday;
						EvtArr[ii].sEventName = szEvent;
						EvtArr[ii].sDaytime = seventTimeTmp;
						bflag = true;
					}
				} else {
					//异常日志
					System.Windows.Forms.MessageBox.Show("非法数据,格式不对,异常退出");
					return;
				}

				//放在这里进行验证
				list = this.clsData.CheckEvents(EvtArr);

				// Any message from CheckEvents blocks the commit and is shown to the user one per
				// line.
				if (list != null && list.Count > 0) {
					string strMsg = "";
					for (int i = 0; i < list.Count; i++) {
						strMsg = strMsg + list[i] + Environment.NewLine;
					}
					System.Windows.Forms.MessageBox.Show(strMsg + "请确认事件是否正确！","信息提示");
					return;
				}

				// Without a depth edit or a list change, the save ends silently here with nothing
				// written.
				if (this.deep_changed || change_success) {
					ModulePublic.ImportCatheterDeep[0] = int.Parse(this.txtDeep1.Text);
					ModulePublic.ImportCatheterDeep[1] = int.Parse(this.txtDeep2.Text);

					change_success = false;
					deep_changed = false;
					save_success = true;
					ModulePublic.Event_array = EvtArr;
					// The backup follows the committed array, so a later cancelled close restores
					// this saved state.
					this.event_array_bak = EvtArr;
					System.Windows.Forms.MessageBox.Show("日志保存成功");
				}

			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message.ToString(), "信息提示");
			}
		}
		private string ConvertoEventMedKinetic_array_Index(string stime)
		{
			try
			{
				string s_Hour = "";
				string s_Min = "";
				string s_second = "";
				string s_Idx = "";
				// Strips the colons: "08:30:00" → "083000". Input shorter than 8 characters throws
				// and returns "", which leaves only the day digits in the save key.
				s_Hour = stime.Substring(0, 2);
				s_Min = stime.Substring(3, 2);
				s_second = stime.Substring(6, 2);
				s_Idx = s_Hour + s_Min + s_second;
				return s_Idx;
			}
			catch (Exception )
			{
				return "";
			}
		}

		private void MaskedTextBox1_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			// If the minutes or seconds field is above 59, that field is rewritten as 59, so
			// "12:75:30" becomes "12:59:30". The hour field is not clamped here.
			string[] timeParts = MaskedTextBox1.Text.Split(':');
			if (timeParts.Length == 3)
			{
				if (timeParts[1].Trim() != "")
				{
					if (int.Parse(timeParts[1]) > 59)
					{
						MaskedTextBox1.Text = timeParts[0] + ":59" + timeParts[2];
					}
				}
				if (timeParts[2].Trim() != "")
				{
					if (int.Parse(timeParts[2]) > 59)
					{
						MaskedTextBox1.Text = timeParts[0] + timeParts[1] + ":59";
					}
				}
			}
		}
		private void MaskedTextBox2_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			string[] timeParts = MaskedTextBox2.Text.Split(':');
			if (timeParts.Length == 3)
			{
				if (timeParts[1].Trim() != "")
				{
					if (int.Parse(timeParts[1]) > 59)
					{
						MaskedTextBox2.Text = timeParts[0] + ":59" + timeParts[2];
					}
				}
				if (timeParts[2].Trim() != "")
				{
					if (int.Parse(timeParts[2]) > 59)
					{
						MaskedTextBox2.Text = timeParts[0] + timeParts[1] + ":59";
					}
				}
			}
		}
		private void RadioButton_Click(object sender, System.EventArgs e)
		{
			RadioButton button = sender as RadioButton;
			txtcustom.Text = "";
			// Meal, water and lying have start and end times, so they enable the start group.
			// Other events clear and disable it, and SSI_AddLog then skips every start-time step
			// because MaskedTextBox1 reports disabled.
			if (button.Text == "进餐" || button.Text == "喝水" || button.Text == "卧位")
			{
				GroupBox5.Enabled = true;
				MaskedTextBox1.Focus();
				txtcustom.Enabled = false;
			}
			else
			{
				if (button.Text == "自定义")
				{
					txtcustom.Enabled = true;
				}
				else {
					txtcustom.Enabled = false;
				}
				MaskedTextBox1.Text = "";
				ComboBox1.Text = "";
				GroupBox5.Enabled = false;
				MaskedTextBox2.Focus();
			}
			// The end group is enabled for every event type, since every event produces an
			// end-side row.
			GroupBox6.Enabled = true;
		}

		private void eventEnterForm_FormClosing(object sender, FormClosingEventArgs e)
		{
			if (change_success)
			{
				// Answering No cancels the close and puts the backup array back into ModulePublic;
				// Yes closes without committing the list.
				if (MessageBox.Show("事件未存储，确定要退出吗！", "信息提示", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.No)
				{
					ModulePublic.Event_array = this.event_array_bak;
					e.Cancel = true;
				}
			}
			else
			{
				e.Cancel = false;
			}
		}

		private void btn_Del_Click(object sender, EventArgs e)
		{
			SSILog_Delete();
		}
		private void SSILog_Delete()
		{
			try
			{
				if(eventLogList!=null && eventLogList.Count()>0)
				{
					int count = eventLogList.Where(t => t.Checked).Count();
					if (count > 0) {
						if (MessageBox.Show("您确定要删除当前选中日志吗？删除后不可恢复！", "信息提示...", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) == DialogResult.OK)
						{
							// Walks backwards so that each RemoveAt leaves the not-yet-visited
							// lower indexes unchanged. It relies on grid row ii being list entry
							// ii, which holds because sorting is disabled on every column and
							// RefreshLog keeps the list order.
							for (int ii = gridView2.RowCount - 1; ii >= 0; ii--)
							{
								object objTmp = gridView2.GetRowCellValue(ii, "Checked");
								if (objTmp != null && Convert.ToBoolean(objTmp))
								{
									eventLogList.RemoveAt(ii);
									bdsEventLog.DataSource = RefreshLog();
									change_success = true;
								}
							}
						}
					}
					else {
						MessageBox.Show("请先勾选需要删除的日志！","提示");
						return;
					}
				}
			} catch (Exception ex) {
				MessageBox.Show(ex.Message.ToString(),"提示");
			}
		}

		private void MaskedTextBox1_MaskInputRejected(object sender, MaskInputRejectedEventArgs e)
		{
			ToolTip1.ToolTipTitle = "输入无效";
			ToolTip1.Show("只允许输入(0-9)的数字.", this.MaskedTextBox1, 5000);
		}

		private void MaskedTextBox2_MaskInputRejected(object sender, MaskInputRejectedEventArgs e)
		{
			ToolTip1.ToolTipTitle = "输入无效";
			ToolTip1.Show("只允许输入(0-9)的数字.", this.MaskedTextBox2, 5000);
		}

		private string ConvertIntToDate(string szSDate, string szEDate, int iday)
		{
			try
			{
				DateTime dtS = Convert.ToDateTime(szSDate);
				DateTime dtE = Convert.ToDateTime(szEDate);
				DateTime dtR = dtS;
				// Steps one day at a time from the start date until the day of the month equals
				// iday. For a recording from the 30th to the 2nd, iday 1 yields the 1st of the
				// later month. If nothing matches, the result is the day after the end date.
				while (dtR <= dtE)
				{
					if (dtR.Day == iday)
					{
						break;
					}
					dtR = dtR.AddDays(1);
				}
				return dtR.ToString("yyyy-MM-dd");
			}
			catch
			{
				return "";
			}
		}

		private void RadioButton5_CheckedChanged(object sender, EventArgs e)
		{

		}

		private void tsbChangeLog_Click(object sender, EventArgs e) {
			if (bdsEventLog != null && bdsEventLog.Count > 0) {
				Model.EventLogEntity eventLogEntity = this.bdsEventLog.Current as Model.EventLogEntity;
				string sCode = eventLogEntity.Event_code;
				// Only custom events (code 1010) can be recoded; the menu item's Tag supplies the
				// new code and its text the new name.
				if (sCode == "1010") {
					ToolStripMenuItem smi = sender as ToolStripMenuItem;
					if (MessageBox.Show("是否要将该自定义事件标记为" + smi.Text + "事件？", "信息提示", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.No) {
						return;
					}
					eventLogEntity.Event_code = smi.Tag.ToString();
					eventLogEntity.Event_str = smi.Text;
					change_success = true;
					gridData.RefreshDataSource();
				}
		    }
			
		}

		private void cmenuLog_Opening(object sender, CancelEventArgs e) {
			if (bdsEventLog != null && bdsEventLog.Count>0) {
				Model.EventLogEntity eventLogEntity = this.bdsEventLog.Current as Model.EventLogEntity;
				string sCode = eventLogEntity.Event_code;
				// The menu opens only when the current row is a custom event, matching the single
				// case tsbChangeLog_Click handles.
				if (sCode != "1010") {
					e.Cancel = true;
				}
			}
			else {
				e.Cancel = true;
			}
		}

		private void txtDeep1_KeyPress(object sender, KeyPressEventArgs e) {
			// Letting control characters through keeps Backspace and clipboard shortcuts working.
			if (!char.IsControl(e.KeyChar) && !char.IsDigit(e.KeyChar)) {
				e.Handled = true;
			}
		}

		private void txtDeep2_KeyPress(object sender, KeyPressEventArgs e) {
			if (!char.IsControl(e.KeyChar) && !char.IsDigit(e.KeyChar)) {
				e.Handled = true;
			}
		}

		private void txtDeep1_TextChanged(object sender, EventArgs e) {
			deep_changed = true;
		}

		private void txtDeep2_TextChanged(object sender, EventArgs e) {
			deep_changed = true;
		}

		private void gridView2_CellValueChanging(object sender, DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs e) {
			
			if (eventLogList.Count > 0) {
				// Toggles the list entry at the first selected row handle, treating the handle as
				// a list index under the same ordering rule as deletion.
				int rowHandle = gridView2.GetSelectedRows()[0];
				eventLogList[rowHandle].Checked = !eventLogList[rowHandle].Checked;
			}
		}

		private string DateConvertIntoDay(string szDate)
		{
			try
			{
				// Returns the day of the month as text, or "0" when the text is not a date; the
				// "SolmeNo Inc" save treats "0" as an error.
				int iDay = Convert.ToDateTime(szDate).Day;
				return iDay.ToString();
			}
			catch
			{
				return "0";
			}
		}

		private int RecordDayOf(string szDay)
		{
			int iDay;
			// Plain integers are returned unchanged. Date text counts days from ComboBox1's
			// minimum date, starting at 1: with a minimum on the 10th, a row dated the 11th gives
			// 2. Anything else returns 0.
			if (int.TryParse(szDay, out iDay)) {
				return iDay;
			}
			DateTime dt;
			if (DateTime.TryParse(szDay, out dt)) {
				return (dt.Date - ComboBox1.MinDate.Date).Days + 1;
			}
			return 0;
		}

	}
}
