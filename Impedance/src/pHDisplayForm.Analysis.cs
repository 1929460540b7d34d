/*
 * Runs the automatic reflux analysis for the pH impedance display form, and handles the form's
 * mouse, closing and toolbar actions. btnAnalyse_ItemClick checks the settings, then starts
 * AnalyseFun on a new thread and shows a progress window. AnalyseFun calls a fixed sequence of
 * steps over the shared ModulePublic data. It reports progress through
 * clsCloud.progressBarAnalysisValue and ends in SetDiagnoseReport, which stores the diagnosis.
 * DoInvalid clears the bflag of impedance reflux episodes that fall in meal windows or invalid
 * time. The mouse handlers share mouse_down, the mousedown coordinates and the drag flags, and the
 * cursor shape chooses which mode a press, drag or release acts in. The toolbar handlers save or
 * export the data and open the diagnosis report once bRefluxState is set.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Data;
using System.Data.SqlClient;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using DevExpress.XtraEditors;
using DevExpress.XtraBars;
using System.Threading;
using System.Diagnostics;
using DevExpress.XtraGrid.Columns;
using Newtonsoft.Json;
using System.Web.Mail;
using ImpedanceBusiness;
using DevExpress.XtraEditors.Repository;
using Model;
using PH_Report;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Columns;



namespace Impedance
{
    public partial class pHDisplayForm : DevExpress.XtraEditors.XtraForm
    {
        # region  分析偏移过程
        #region 自动分析功能

        // 自动分析功能
        private void AnalyseFun()
        {
            // Runs on a worker thread started by btnAnalyse_ItemClick. Progress goes into
            // clsCloud.progressBarAnalysisValue in fixed steps: 10+10+30+10 when the baseline is
            // computed here, then 5+5+10+10+10. Any exception is caught below and shown as a
            // message, after the progress value is set to 1000 so the progress window closes.
            try
            {
                // The result text and progress value are cleared first, so a rerun starts from 0
                // and not from the 1000 left by the previous run.
                ClsData.sAnalysisResult = "";
                clsCloud.progressBarAnalysisValue = 0;

                //初始化 m_Pathways, reflux
                if (ModulePublic.m_ImpedanceReflux == null || !ModulePublic.bCalBaseLine)
                {
                    // The call is skipped only when the reflux array already exists and a baseline
                    // is already marked as computed, so a rerun in that state works on the
                    // existing episodes.
                    initRefluxData();
                }


                clsCloud.progressBarAnalysisValue += 10;

                //分析信号数据曲线--绘制阻抗的基线曲线
                if (!ModulePublic.bCalBaseLine)
                {
                    // In this branch the reflux handler is called directly with null sender and
                    // args, then the peak search runs, then the baseline handler.
                    tspbtnCalReflux_Click(null, null);

                    clsCloud.progressBarAnalysisValue += 10;
                    // Impedance_channel_number is used as a count here. With 6 channels the peak
                    // search reads P_data[5], and with 0 channels it is skipped so P_data[-1] is
                    // never read.
                    if (ModulePublic.Impedance_channel_number > 0)
                    {
                        ModulePublic.feakData = MedPHAnalysis.FindPeaksTest(ModulePublic.P_data[ModulePublic.Impedance_channel_number - 1], 1);
                    }
                    clsCloud.progressBarAnalysisValue += 30;
                    tspbtnBaseLine_Click(null, null);
                }

                clsCloud.progressBarAnalysisValue += 10;
             

                //存储无效时段数据 
                DoInvalid();

                //pH平均值\pH上下基值\AET--存储反流方式 
                clsClass1.CalPH40(ModulePublic.pH_data[0], ModulePublic.pH_data[0].Length);

                clsCloud.progressBarAnalysisValue += 5;
                // GetTotalEatTime returns the summed meal span divided by Device_fz, and
                // GethhmmFormat turns that number into the value stored in iHaveDinnerTime.
                ModulePublic.iHaveDinnerTime = clsClass1.GethhmmFormat(GetTotalEatTime());

                clsCloud.progressBarAnalysisValue += 5;
                //计算每次反流最低pH： 获得立位、卧位、餐后最低pH， 存储每次反流时pH最低值、平均值
                if (ModulePublic.Event_array != null)
                {
                    // calPHStatus only gets the event count when events exist, because reading
                    // Length of a null Event_array would throw.
                    clsClass1.calPHStatus(ModulePublic.Event_array.Length);
                }
                clsCloud.progressBarAnalysisValue += 10;
                //pH分析和阻抗分析 1天 数据
                AnalyseData();

                // The AET description stored next is what btnItemDiagnosis_ItemClick later hands
                // to the report.
                clsCloud.progressBarAnalysisValue += 10;
                //佐证AET值
                ModulePublic.szReportAETDescription = RefluxAET();

                clsCloud.progressBarAnalysisValue += 10;
                // bRefluxState becomes true before the NMBI message and the event check.
                // btnItemDiagnosis_ItemClick refuses to build the report while it is false, and
                // btnAnalyse_ItemClick clears it at the start of each run.
                ModulePublic.bRefluxState = true;

                //NMBI值
                string messageInfo = CMedPHAnalysis.CalNMBI();
                // A null or empty NMBI message shows nothing. Any other text is shown, and
                // analysis carries on either way.
                if (!string.IsNullOrEmpty(messageInfo))
                    ShowMessage(messageInfo, "信息提示");

                //判断事件是否有遗漏并确定
                List<string> bEventStr = clsData.CheckEvents(ModulePublic.Event_array);

                // Each CheckEvents line is joined with a newline into one message. For example,
                // the entries "A" and "B" become "A", newline, "B", newline, followed by the
                // request to check the events and analyse again. This check does not stop the run;
                // SetDiagnoseReport still follows.
                if (bEventStr != null && bEventStr.Count > 0)
                {
                    string strAppError = "";
                    for (int i = 0; i < bEventStr.Count; i++)
                        strAppError += bEventStr[i] + Environment.NewLine;

                    ShowMessage(strAppError + "请确认事件是否正确并重新分析", "信息提示");
                }
                // SetDiagnoseReport runs on the worker thread before the final value is set, so
                // any overwrite prompt it raises appears while progress is still below 1000.
                SetDiagnoseReport();
                // 1000 is the completion value that every exit path of this method ends with.
                clsCloud.progressBarAnalysisValue = 1000; ;
            }
            catch (System.Exception ex)
            {
                // Any failure ends the worker with a message. The progress value is forced to
                // 1000 first, so the progress window closes and the message is not hidden behind it.
                clsCloud.progressBarAnalysisValue = 1000;
                ShowMessage("自动分析错误，错误原因：" + ex.Message.ToString(), "信息提示");
            }
        }

        //分析结果无效时段 
        private void DoInvalid()
        {

            #region 事件 进食分析
            // Three passes clear bflag on impedance reflux episodes. The first covers episodes
            // starting inside a 1003/1004 event window, the second covers a 1103/1104 window, and
            // the third covers episodes that touch any invalid entry. Event indices are multiplied
            // by Impedance_fz to compare them with the episodes' sample positions.
            if (ModulePublic.Event_array != null)
            {
                bool bEatStart = false;
                long istart = -1;
                long iend = -1;

                for (int i = 0; i < ModulePublic.Event_array.Length; i++)//事件
                {
                    // A flagged 1003 event opens a window. A second 1003 before the end event
                    // moves the window start to the later index. A 1004 event only counts while a
                    // window is open, so an end with no start is ignored.
                    if (ModulePublic.Event_array[i].bflag && ModulePublic.Event_array[i].event_id == 1003)
                    {
                        bEatStart = true;
                        istart = ModulePublic.Event_array[i].index;
                    }
                    else if (bEatStart && ModulePublic.Event_array[i].bflag && ModulePublic.Event_array[i].event_id == 1004)
                    {
                        iend = ModulePublic.Event_array[i].index;//取消通道，设置标志为false

                        for (int j = 0; j < ModulePublic.Impedance_channel_number; j++)
                        {
                            if (ModulePublic.m_ImpedanceReflux[j] == null) continue;
                            for (int m = 0; m < ModulePublic.m_ImpedanceReflux[j].Length; m++)
                            {
                                // Both bounds are strict. For example, with Impedance_fz 50 and a
                                // window from event index 100 to 160, only episodes starting from
                                // sample 5001 to 7999 are cleared, and one starting at exactly
                                // 5000 keeps its flag.
                                if (ModulePublic.m_ImpedanceReflux[j][m].istart > istart * ModulePublic.Impedance_fz && ModulePublic.m_ImpedanceReflux[j][m].istart < iend * ModulePublic.Impedance_fz)
                                {
                                    ModulePublic.m_ImpedanceReflux[j][m].bflag = false;
                                }
                            }
                        }
                        // maxEatLastTime keeps the longest 1003/1004 span in event-index units.
                        // For meals from 100 to 160 and from 300 to 400 it ends at 100.
                        // btnAnalyse_ItemClick resets it to 0 before each run.
                        maxEatLastTime = Math.Max(maxEatLastTime, (int)(iend - istart));
                        bEatStart = false;
                    }
                }
            }
            #endregion

            #region  最大餐后持续时间

            if (ModulePublic.Event_array != null)
            {
                bool bEatStart = false;
                long istart = -1;
                long iend = -1;
                for (int i = 0; i < ModulePublic.Event_array.Length; i++)//事件
                {
                    // This pass uses the same window pairing as above with events 1103 and 1104,
                    // but it does not update maxEatLastTime.
                    if (ModulePublic.Event_array[i].bflag && ModulePublic.Event_array[i].event_id == 1103)
                    {
                        bEatStart = true;
                        istart = ModulePublic.Event_array[i].index;
                    }
                    else if (bEatStart && ModulePublic.Event_array[i].bflag && ModulePublic.Event_array[i].event_id == 1104)
                    {
                        iend = ModulePublic.Event_array[i].index;//取消通道，设置标志为false

                        for (int j = 0; j < ModulePublic.Impedance_channel_number; j++)
                        {
                            if (ModulePublic.m_ImpedanceReflux[j] == null) continue;
                            for (int m = 0; m < ModulePublic.m_ImpedanceReflux[j].Length; m++)
                            {
                                if (ModulePublic.m_ImpedanceReflux[j][m].istart > istart * ModulePublic.Impedance_fz && ModulePublic.m_ImpedanceReflux[j][m].istart < iend * ModulePublic.Impedance_fz)
                                {
                                    ModulePublic.m_ImpedanceReflux[j][m].bflag = false;
                                }
                            }
                        }
                        bEatStart = false;
                    }
                }
            }

            #endregion

            #region 无效数据时断分析
            // Every sample of an episode, from istart to istart+ilength-1, is mapped to
            // Invalid_data[n / Impedance_fz], and one true entry clears the flag. For example,
            // with Impedance_fz 50, an episode with istart 1000 and length 120 checks entries 20,
            // 21 and 22.
            if (ModulePublic.Invalid_data != null)
            {
                for (int j = 0; j < ModulePublic.Impedance_channel_number; j++)
                {
                    if (ModulePublic.m_ImpedanceReflux[j] == null) continue;
                    for (int m = 0; m < ModulePublic.m_ImpedanceReflux[j].Length; m++)
                    {
                        // Scanning continues after a flag is cleared, which does not change the
                        // result, because flags are only ever set to false here.
                        for (long n = ModulePublic.m_ImpedanceReflux[j][m].istart; n < ModulePublic.m_ImpedanceReflux[j][m].istart + ModulePublic.m_ImpedanceReflux[j][m].ilength; n++)
                        {
                            if (ModulePublic.Invalid_data[n / ModulePublic.Impedance_fz])
                            {
                                ModulePublic.m_ImpedanceReflux[j][m].bflag = false;
                            }
                        }
                    }
                }
            }
            #endregion
        }
        #endregion

        #region 自动分析

        /// <summary>
        /// Runs on the UI thread. All validation and the user prompts happen here, before the
        /// worker thread is started.
        /// </summary>
        private void btnAnalyse_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // bAnalysing stays true until the finally block, which also runs on each early
                // return below.
                bAnalysing = true;

                // Delete-data and baseline-change modes are switched off, so the mouse handlers
                // stop treating Cross-cursor drags as deletes or baseline edits.
                bDeleteDataMark = false;
                bBaselineChangeMark = false;

                ModulePublic.bRefluxState = false;
                // maxEatLastTime is reset so that DoInvalid's maximum covers this run only.
                maxEatLastTime = 0;

                //判断各项分析参数是否正确
                if (ModulePublic.DefineRegurgitationCircle <= 0 || ModulePublic.RegurgitationCircleAlternation <= 0)
                {
                    // A reflux cycle setting of zero or below stops the analysis before any data
                    // is touched.
                    ShowMessage("分析设置，反流周期参数不正确", "分析提示");
                    return;
                }

                //计算有效截取时长小于有效分析总时长，代表没有分析时间，不与分析
                if(ModulePublic.bValidAnalysisAllTimes)
                {
                    // The required length is measured in samples, as hours × 3600 × Impedance_fz.
                    // For example, 18 hours at 50 gives 3,240,000 samples.
                    float iValideAnalysisTime = ModulePublic.fValidAnalysisAllTimes * 3600 * ModulePublic.Impedance_fz;
                    // Each true Invalid_data entry stands for Impedance_fz samples. For example,
                    // 1000 invalid entries at 50 remove 50,000 samples from the usable length.
                    int iInvalidTime = ModulePublic.Invalid_data == null ? 0 : ModulePublic.Invalid_data.Where(t => t == true).Count() * ModulePublic.Impedance_fz;
                    if ((ModulePublic.Impedance_data_length - iInvalidTime) < iValideAnalysisTime)
                    {
                        // The progress value is set to the same completion value the worker uses
                        // before the message is shown.
                        clsCloud.progressBarAnalysisValue = 1000;
                        ShowMessage(string.Format("当前记录数据总长度小于有效分析总时长{0}小时，无法分析!", ModulePublic.fValidAnalysisAllTimes));
                        return;
                    }
                }

                // An event array of zero or one entries counts as a missing diary. Answering
                // anything but Yes ends the click without analysing.
                if (ModulePublic.Event_array == null || ModulePublic.Event_array.Length <= 1)
                {
                    if (ShowMessage("当前记录日志可能未输入，影响分析结果，是否继续？",
                    "操作提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
                        return;
                }

                // If either catheter depth is 0, Yes opens the event form through btnEvent and
                // ends without analysing. No continues to the analysis.
                if (ModulePublic.ImportCatheterDeep[0] == 0 || ModulePublic.ImportCatheterDeep[1] == 0)
                {
                    if (ShowMessage("插管\\拔管深度未输入，影响分析结果，是否现在维护？",
                        "操作提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                    {
                        btnEvent.PerformClick();
                        return;
                    }
                }

                // AnalyseFun runs on a new foreground thread, while ShowProgressbar is called at
                // once on the UI thread.
                Thread AnalyseDataThread = new Thread(new ThreadStart(AnalyseFun));
                AnalyseDataThread.Start();
                ShowProgressbar();

                // Once ShowProgressbar returns, the value is set to 1000 unconditionally.
                clsCloud.progressBarAnalysisValue = 1000;

                // The analysis state is updated for the current study after the progress window
                // returns, whether or not the worker reported an error.
                StudyBusiness _studyBus = new StudyBusiness();
                _studyBus.UpdateAnalysisState(ModulePublic.current_patient.studyId);
            }
            finally
            {
                bAnalysing = false;
            }
        }

        /// <summary>
        /// The diagnosis text is always recomputed from RbImpedanceBool into diagnose_Description.
        /// It is written to the database only when a study id exists and, if a report is already
        /// stored, only when the user answers OK. On Cancel the new text stays in memory only.
        /// </summary>
        private void SetDiagnoseReport()
        {
            //获取诊断结果信息
            ModulePublic.diagnose_Description = CMedPHAnalysis.GetDiagnoseReport(RbImpedanceBool);
            if (!string.IsNullOrEmpty(ModulePublic.current_patient.studyId))
            {
                StudyBusiness _studyBus = new StudyBusiness();
                if (_studyBus.ExistsDiagnoseReport(ModulePublic.current_patient.studyId))
                {
                    DialogResult _messageResult = ShowMessage("该检测已存在诊断结果，是否覆盖?", "操作提示", MessageBoxButtons.OKCancel, MessageBoxIcon.Asterisk);
                    if (_messageResult != System.Windows.Forms.DialogResult.OK)
                        return;
                }
                // The write uses the patient ID and study id together with the doctor name and the
                // diagnosis fields, and passes an empty string in one argument position.
                int iResult = _studyBus.SetDiagnoseReportByID(ModulePublic.current_patient.ID, ModulePublic.current_patient.PatientName, ModulePublic.DoctorName, ModulePublic.diagnose_Description, ModulePublic.diagnose_result, "", ModulePublic.current_patient.studyId);
            }
        }
        #endregion
        #endregion

        #region 窗体状态
        /// <summary>
        /// A live thread is aborted and then joined, so the method waits until the thread has
        /// ended. After a 50 ms sleep it reports true if the thread is Stopped or not alive. A
        /// thread that was never started is not alive, so it also yields true.
        /// </summary>
        private bool runThreadClose(Thread _ThreadName)
        {
            //判断线程是否正在运行 
            if (_ThreadName.IsAlive)
            {
                //结束线程 
                _ThreadName.Abort();
                //一直等于线程，直接这个线程完全结束 
                _ThreadName.Join();
            }
            //等待指定的毫秒数 
            Thread.Sleep(50);
            // False is returned only when the thread is still alive after the abort, the join and
            // the sleep.
            if (_ThreadName.ThreadState == System.Threading.ThreadState.Stopped)
            {
                //如果线程状态为停止，那么则返回True 
                return true;
            }
            else if (!_ThreadName.IsAlive)
            {
                //如果线程没有运行，那么则也返回 True 
                return true;
            }
            return false;
        }
        #endregion

        #region 统计
        /// <summary>
        /// Sleep time comes from pairing 1001 start events with 1002 end events. Unlike the meal
        /// count, bflag is not checked here.
        /// </summary>
        private long GetTotalSleepTime()
        {
            if (ModulePublic.Event_array != null)
            {
                long iSleepTime = 0;
                long iSleepStartIndex = 0;
                for (int i = 0; i <= ModulePublic.Event_array.Length - 1; i++)
                {
                    if (ModulePublic.Event_array[i].event_id == 1001)//睡眠开始
                    {
                        iSleepStartIndex = (long)(ModulePublic.Event_array[i].index);
                    }
                    else if (ModulePublic.Event_array[i].event_id == 1002)//睡眠结束
                    {
                        // Each end event adds its index minus the latest start index, which is 0
                        // before any start. For example, 1001 at 1000 and 1002 at 4000 add 3000.
                        iSleepTime += (long)(ModulePublic.Event_array[i].index) - iSleepStartIndex;
                    }
                }

                // The total is divided by Device_fz with integer division. For example, 3000 with
                // Device_fz 10 gives 300, and any remainder is dropped.
                return iSleepTime / ModulePublic.Device_fz;
            }
            else
                return 0;
        }

        /// <summary>
        /// 计算进食时间
        /// </summary>
        /// <returns></returns>
        private long GetTotalEatTime()
        {
            // Only events with bflag set are paired. Two end events after a single start both
            // count from that same start index.
            if (ModulePublic.Event_array != null)
            {
                long iEatTime = 0;
                long iEatStartIndex = 0;
                for (int i = 0; i <= ModulePublic.Event_array.Length - 1; i++)
                {
                    if (ModulePublic.Event_array[i].bflag)
                    {
                        if (ModulePublic.Event_array[i].event_id == 1003)//进餐开始
                        {
                            iEatStartIndex = (long)(ModulePublic.Event_array[i].index);
                        }
                        else if (ModulePublic.Event_array[i].event_id == 1004)//进餐结束
                        {
                            iEatTime += (long)(ModulePublic.Event_array[i].index) - iEatStartIndex;
                        }
                    }
                }
                // The result uses integer division by Device_fz, the same way as the sleep total.
                return iEatTime / ModulePublic.Device_fz;
            }
            else
                return 0;
        }

        #endregion

        #region 基本界面事件

        /// <summary>
        /// When data is modified, both answers to the save prompt fall through to the cleanup
        /// below. When data is not modified, Cancel sets e.Cancel and stops closing before any
        /// cleanup.
        /// </summary>
        private void pHDisplayForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (ModulePublic.modification)
            {
                DialogResult result = ShowMessage("文件已修改，是否保存！", "信息提示", MessageBoxButtons.OKCancel, MessageBoxIcon.Asterisk);

                if (result == DialogResult.OK)
                {
                    string s = System.DateTime.Now.ToShortDateString();
                }
            }
            else
            {
                DialogResult result = ShowMessage("确定要退出pH阻抗数据分析?", "操作提示", MessageBoxButtons.OKCancel, MessageBoxIcon.Asterisk);
                if (result == DialogResult.OK)
                {
                    // The timers and the extra scroll bar are disposed only on the path where data
                    // was not modified and the user confirmed.
                    Timer1.Dispose();
                    Timer2.Dispose();
                    this.THScrollBar_Add.Dispose();
                }
                else
                {
                    e.Cancel = true;
                    return;
                }
            }

            // frmMean is closed and disposed only if it was created.
            if (frmMean != null)
            {
                frmMean.Close();
                frmMean.Dispose();
            }

            // Cleanup runs in this order: CustomBiaochi with false, then initRefluxData, then
            // ClearDataBuffer.
            clsClass1.CustomBiaochi(false, ModulePublic.pH_channel_number, ModulePublic.Impedance_channel_number);
            initRefluxData(); //清除所有阻抗数据
            clsData.ClearDataBuffer();
        }

        //进入删除数据状态
        private void PictureWave_DoubleClick(object sender, EventArgs e)
        {
            // The condition is true when delete mode, mean mode or baseline-change mode is on. In
            // that case the double click only sets the Cross cursor and zoom is not toggled.
            if (!(!bDeleteDataMark && !ModulePublic.bGetMeaning) || bBaselineChangeMark)
            {
                PictureWave.Cursor = Cursors.Cross;
            }
            else
            {
                // These are screen coordinates from Control.MousePosition, not picture
                // coordinates.
                ModulePublic.frm_x = MousePosition.X;
                ModulePublic.frm_y = MousePosition.Y;

                // zoomState toggles on each double click. When true, the Default cursor is shown
                // and a later drag in MouseUp zooms; when false, the Hand cursor is shown.
                zoomState = !zoomState;
                if (zoomState)
                {
                    PictureWave.Cursor = Cursors.Default;
                }
                else
                {
                    PictureWave.Cursor = Cursors.Hand;
                }
            }
        }

        #region 鼠标操作

        /// <summary>
        /// The click point is stored for later use, insertEnsure is cleared, then a diary mark is
        /// added at the click and PSPW selection is updated.
        /// </summary>
        private void PictureWave_MouseClick(object sender, MouseEventArgs e)
        {
            shuBiao_x = e.X;
            shuBiao_y = e.Y;
            ModulePublic.insertEnsure = false;

            //添加咽部标志
            AddDailyNoteKeyup(e);

            SelectPSPW();
        }

        /// <summary>
        /// PSPW start and end samples are converted to pixels with x = 100 + (sample − r_dataStart)
        /// / N, where N is samples per pixel. For example, with fdisplayDatalength 20000 and
        /// disp_width 1000, N is 20, so start 12000 with r_dataStart 10000 maps to x = 200.
        /// </summary>
        void SelectPSPW()
        {
            bpspwpositionLeft = false;
            bpspwpositionRight = false;

            // The edge flags are reset before this return. Selection is skipped when the view was
            // dragged or while the SizeWE resize cursor is shown.
            if (iScreenMove != 0 || PictureWave.Cursor == Cursors.SizeWE)
                return;

            //选中PSPW
            if (ModulePublic.sumImpedancePSPW != null)
            {
                for (int i = 0; i < ModulePublic.sumImpedancePSPW.Length; i++)//下面
                {
                    Int64 start = Convert.ToInt64(ModulePublic.sumImpedancePSPW[i].istart);
                    Int64 end = start + ModulePublic.sumImpedancePSPW[i].ilength;
                    double N = (double)fdisplayDatalength / (double)disp_width;

                    Int64 x = 100 + Convert.ToInt32((start - ModulePublic.r_dataStart) / N);
                    Int64 y = 100 + Convert.ToInt32((end - ModulePublic.r_dataStart) / N);

                    // A click strictly inside a span toggles its selection, and every span not
                    // under the click is deselected.
                    if (x < shuBiao_x && y > shuBiao_x)
                    {
                        ModulePublic.sumImpedancePSPW[i].bSelected = !(ModulePublic.sumImpedancePSPW[i].bSelected);
                    }
                    else
                    {
                        ModulePublic.sumImpedancePSPW[i].bSelected = false;
                    }
                }
            }
        }

        // 鼠标在图像上 按压
        private void PictureWave_MouseDown(object sender, MouseEventArgs e)
        {
            // The cursor shape decides the mode. VSplit starts a drag. SizeWE starts a PSPW edge
            // drag when an edge flag is set, or a shortDown drag otherwise. Cross starts a delete,
            // baseline or mean drag, checked in that order of priority.
            if (e.Button == MouseButtons.Left)
            {
                if (PictureWave.Cursor == Cursors.VSplit)
                {
                    mouse_down = true;
                    mousedown_x = e.X;
                    mousedown_y = e.Y;
                }
                else if (PictureWave.Cursor == Cursors.SizeWE)
                {
                    if (bpspwpositionLeft || bpspwpositionRight)
                    {
                        bpspwdown = true;
                    }
                    else
                        shortDown = true;
                }
                else if (PictureWave.Cursor == Cursors.Cross)//删除判断，光标为叉的时候
                {
                    if (bDeleteDataMark)//删除数据按下标记
                    {
                        mouse_down = true;
                        mousedown_x = e.X;
                        mousedown_y = e.Y;
                        iDeleteDataMarkMoveLength = 0;//　鼠标按下标记删除移动的距离
                    }
                    else if (bBaselineChangeMark)//基线变化按下标记
                    {
                        mouse_down = true;
                        mousedown_x = e.X;
                        mousedown_y = e.Y;

                        iBaselineChangeMoveLength = 0;//　鼠标按下基线修改移动的距离
                    }
                    else if (ModulePublic.bGetMeaning)//均值获取
                    {
                        mouse_down = true;
                        mousedown_x = e.X;
                        mousedown_y = e.Y;
                        rectMove = new Rectangle(0, 0, 0, 0);

                        // The mean end is reset to the start, so the previous mean selection
                        // collapses while a new drag is made.
                        ModulePublic.iMeaningEnd = ModulePublic.iMeaningStart;
                    }
                }
            }
            else
            {
                // A button other than left only records the select point.
                select_x = e.X;
                select_y = e.Y;
            }

            mousedown_x1 = e.X;
            mousedown_y1 = e.Y;
            Point _pointLocation = new Point(e.X, e.Y);
            if (e.Button == MouseButtons.Left)
            {
                //按下 左键 通道
                for (int i = 0; i <= ModulePublic.RunChannels - 1; i++)
                {
                    // Each channel rectangle hit strictly inside sets its flag and opens a modal
                    // frmAdjustOhms. The flags of earlier channels in the loop are already set
                    // when the dialog opens.
                    if (InRect(_pointLocation, ModulePublic.BRect[i].allRect))
                    {
                        ModulePublic.BRect[i].bLeftMouseDown = true;
                        /* 弹出 调节 对话框*/
                        frmAdjustOhms diadj = null;
                        diadj = new frmAdjustOhms();
                        diadj.ShowDialog();
                    }
                    else
                    {
                        ModulePublic.BRect[i].bLeftMouseDown = false;
                    }
                }

                // 按下 左键 窗口移动  
                if (e.X > 100 & e.X < iWave_w - r_right && mouse_down == false && shortDown == false)
                {
                    // Panning starts only between the plot's left edge at x = 100 and iWave_w −
                    // r_right, and only when no other drag has set mouse_down or shortDown above.
                    bScreenMoveMouseDown = true;
                    iScreenMove = 0;
                    pScreenDown = new Point(e.X, e.Y);
                }


                ret_i = -1;
                ret_l = -1;
                ret_x = e.X;
                ret_y = e.Y;
            }
        }


        /// <summary>
        /// The bounds are strict on all four sides, unlike Rectangle.Contains. For example, for a
        /// rectangle at (10,10) sized 20×20, the point (10,15) is outside and (11,15) is inside.
        /// </summary>
        private bool InRect(Point _point, Rectangle rt)
        {
            if (_point.X > rt.Left & _point.X < rt.Right)
            {
                if (_point.Y > rt.Top & _point.Y < rt.Bottom)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Builds zoomInCursor from the btnLarge resource image and zoomOutCursor from the btnSmall
        /// image. Each bitmap is first drawn onto itself at the last mouse-down offset, then turned
        /// into an icon handle.
        /// </summary>
        public void SetCursor()
        {

            int mouseX = mousedown_x;
            int mouseY = mousedown_y;


            string btnLargeImage = "btnLarge.ImageOptions.LargeImage";
            string btnSmallImage = "btnSmall.ImageOptions.LargeImage";
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Impedance.pHDisplayForm));

            Bitmap p = (Bitmap)resources.GetObject(btnLargeImage);
            Graphics g = Graphics.FromImage(p);
            g.DrawImage(p, mouseX, mouseY, p.Width, p.Height);       // 绘制
            zoomInCursor = new Cursor(p.GetHicon());                   // 创建自定义光标

            p = (Bitmap)resources.GetObject(btnSmallImage);
            g = Graphics.FromImage(p);
            g.DrawImage(p, mouseX, mouseY, p.Width, p.Height);       // 绘制
            zoomOutCursor = new Cursor(p.GetHicon());                   // 创建自定义光标

            g.Dispose();
            p.Dispose();
        }

        /// <summary>
        /// The checks below are independent, and more than one can apply to a single release.
        /// </summary>
        private void PictureWave_MouseUp(object sender, MouseEventArgs e)
        {
            if (mouse_down && PictureWave.Cursor == Cursors.VSplit)
            {
                mouse_down = false;

                mouseup_x = e.X;
                mouseup_y = e.Y;
            }

            if (shortDown && PictureWave.Cursor == Cursors.SizeWE)
            {
                shortDown = false;
                type = -1;
                mouseup_x = e.X;
                mouseup_y = e.Y;
            }

            if (bpspwdown)//PSPW调节框
            {
                bpspwdown = false;
                mouseup_x = e.X;
                mouseup_y = e.Y;
            }

            //删除时间截取判断
            if (bDeleteDataMark && mouse_down && PictureWave.Cursor == Cursors.Cross)
            {
                // The delete start is stored as the pixel x of the press, not as a sample index.
                iDeleteStartIndex = mousedown_x;
                mouse_down = false;
                mousedown_x = 0; mousedown_y = 0;

            }
            //基线切换 时间截取判断
            if (bBaselineChangeMark && mouse_down && PictureWave.Cursor == Cursors.Cross)
            {
                iBaselineChangeStartIndex = mousedown_x;
                mouse_down = false;
                mousedown_x = 0; mousedown_y = 0;

            }
            //均值计算截取判断
            if (ModulePublic.bGetMeaning)
            {
                if (PictureWave.Cursor == Cursors.Cross)
                {
                    // Min and max make a drag in either direction give start ≤ end. For example, a
                    // press at 300 and a release at 220 give 220 to 300, which is then passed as
                    // 120 to 200.
                    ModulePublic.iMeaningStart = Math.Min(mousedown_x, e.X);
                    ModulePublic.iMeaningEnd = Math.Max(mousedown_x, e.X);
                    mouse_down = false;
                    mousedown_x = 0; mousedown_y = 0;

                    //均值计算：GetMaxMeanMin takes offsets from the plot's left edge, 100 px into the picture
                    GetMaxMeanMin(Math.Max(ModulePublic.iMeaningStart - 100, 0), Math.Max(ModulePublic.iMeaningEnd - 100, 0));

                    ModulePublic.iMeanRefresh = true;
                }
            }

            if (bScreenMoveMouseDown)
            {
                // When zoom is on, releasing to the right of the press zooms in and releasing to
                // the left zooms out. A release at the same x does nothing.
                if (zoomState)
                {
                    string flag = "";
                    if (e.X > mousedown_x1)
                    {
                        flag = "ZoomIn";
                    }
                    else if (e.X < mousedown_x1)
                    {
                        flag = "ZoomOut";
                    }
                    if (flag != "")
                    {
                        MoveChangeDisplayZoom(flag, mousedown_x1, e.X);
                    }
                    PictureWave.Cursor = Cursors.Default;
                    rectMove = new Rectangle(0, 0, 0, 0);
                }
                // The pan offset in samples is iScreenMove × samples per pixel, and it is
                // subtracted from r_dataStart.
                double fTemp = (double)fdisplayDatalength / (double)disp_width;
                Int64 ioffset = Convert.ToInt64((iScreenMove) * fTemp);
                int n = Convert.ToInt32(ModulePublic.r_dataStart - ioffset);
                // The result is clamped to 0 when it is negative or the data is shorter than one
                // screen, and to the last full screen otherwise. For example, with fTemp 20,
                // iScreenMove 50 and r_dataStart 500, the result is −500, which becomes 0.
                if (n < 0 || ModulePublic.Impedance_data_length < fTemp * disp_width)
                {
                    n = 0;
                }
                else if (n > Convert.ToInt32(ModulePublic.Impedance_data_length - fTemp * disp_width))
                {
                    n = Convert.ToInt32(ModulePublic.Impedance_data_length - fTemp * disp_width);
                }
                ModulePublic.r_dataStart = n;
                iScreenMove = 0;
                bScreenMoveMouseDown = false;

                pScreenDown = new Point(0, 0);
                // The scroll value is capped at Maximum, because setting ScrollBar.Value above
                // Maximum throws.
                if (ModulePublic.r_dataStart > HScrollBar1.Maximum)
                {
                    HScrollBar1.Value = HScrollBar1.Maximum;
                }
                else
                {
                    HScrollBar1.Value = ModulePublic.r_dataStart;
                }
            }
            #endregion

        }

        #endregion

        #region 工具栏

        /// <summary>
        /// After confirmation this writes through SaveFile to the current data path. The file
        /// dialog is used only by submenuSaveAs_ItemClick.
        /// </summary>
        private void btnSaveAs_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (ShowMessage("保存会覆盖原有数据，是否继续？", "保存数据", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
            {
                SaveFile();
            }
        }

        /// <summary>
        /// The dialog filter depends on szDataVersion, and other versions get no filter. The write
        /// format is chosen by the extension of the chosen file. Any other extension writes nothing
        /// and shows no message.
        /// </summary>
        private void  SaveAsDataFile()
        {
            SaveFileDialog saveFile = new SaveFileDialog();
            if (ModulePublic.szDataVersion == "SolmeNo Inc")
            {
                saveFile.Filter = "phm files (*.phm)|*.phm|All files (*.*)|*.*";
            }
            else if (ModulePublic.szDataVersion == "SSI")
            {
                saveFile.Filter = "sph files (*.sph)|*.sph|All files (*.*)|*.*";
            }
            saveFile.FilterIndex = 1;
            saveFile.RestoreDirectory = true;

            if (saveFile.ShowDialog() == DialogResult.OK)
            {
                Stream myStream = null;
                try
                {
                    myStream = saveFile.OpenFile();
                    if (myStream != null)
                    {
                        bool bSaveState = false;
                        // The extension is lowercased, so ".SPH" and ".sph" both select the SSI
                        // writer.
                        string strExt = Path.GetExtension(saveFile.FileName).ToLower();
                        if (strExt == ".sph")
                        {
                            bSaveState = clsClass1.SaveAs_SSIdata(myStream);
                        }
                        else if (strExt == ".phm")
                        {
                            bSaveState = clsClass1.SolmenoWrite_DataV14(ModulePublic.CurrentlyFileOptionTime, "", "SaveAs", myStream);
                        }

                        if (bSaveState)
                        {
                            ShowMessage("数据保存成功!");
                        }
                    }
                }
                catch (System.Exception ex)
                {
                    // On an exception the stack trace is shown, and the finally block still closes
                    // the stream.
                    ShowMessage(ex.StackTrace.ToString(), "SaveAsDataFile_Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                finally
                {
                    if (myStream != null)
                        myStream.Close();
                }
            }
        }

        //日志事件维护
        private void btnEvent_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // The event form is modal. Only when it reports a save are the events redrawn and the
            // pH status recomputed. When there are no events, the handler returns after the
            // redraw.
            try
            {
                eventEnterForm frmevent = null;
                frmevent = new eventEnterForm();
                frmevent.ShowDialog();

                bool save_success = frmevent.save_success;

                if (save_success)
                {
                    clsClass1.IniEventDraw();

                    if (ModulePublic.Event_array == null)
                    {
                        return;
                    }
                    else
                    {
                        //重新获取阴阳性状态
                        clsClass1.calPHStatus(ModulePublic.Event_array.Length);

                        // Data not opened from a file is saved at once after an event change.
                        if (!isOpenFile)
                        {
                            SaveFile();
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                ShowMessage(ex.Message.ToString());
            }
        }

        //保存文件
        private void SaveFile()
        {
            Stream myStream = null;
            // Opened files are saved to their own path, and other data goes under the phfiles
            // folder. Create truncates an existing file, so no old trailing bytes remain.
            string sfileName = isOpenFile ? ModulePublic.Open_datapath : Application.StartupPath + "\\phfiles\\" + ModulePublic.Open_datapath;

            // A data version that matches neither branch writes nothing.
            if (ModulePublic.szDataVersion == "SolmeNo Inc")
            {
                myStream = System.IO.File.Open(sfileName, System.IO.FileMode.Create);
                clsClass1.SolmenoWrite_DataV14(ModulePublic.CurrentlyFileOptionTime, "", "SaveAs", myStream);
            }
            else if (ModulePublic.szDataVersion == "SSI")
            {
                myStream = System.IO.File.Open(sfileName, System.IO.FileMode.Create);
                clsClass1.SaveAs_SSIdata(myStream);
            }
        }

       

        //退出
        private void btnExit_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            this.Close();
        }

        //导出报告
        private void btnItemDiagnosis_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // The report can only be built after AnalyseFun has set bRefluxState during an
            // analysis run.
            if (!(ModulePublic.bRefluxState))
            {
                ShowMessage("数据未分析，请先分析数据!");
                return;
            }

            //2016/07/27 初始化病人信息报表界面数据
            bool _state = false; //初始化状态
            _state = InitializationReportPatient();

            if (!_state)
            {
                ShowMessage("获取病人信息失败", "诊断结果提示", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                return;
            }

            //获取诊断结果信息
            ModulePublic.diagnose_Description = CMedPHAnalysis.GetDiagnoseReport(RbImpedanceBool);

            // IniParameter's return value is converted with Convert.ToBoolean, and the report
            // dialog is shown only when that conversion gives true.
            _state = Convert.ToBoolean(rptDiagnosisdll.IniParameter(
                 allPatientInfo,
                 ModulePublic.szContinueRecordingTime,
                 ModulePublic.szRefluxAnalysis,
                 ModulePublic.szDeMessterAnalysis,
                 ModulePublic.szImpedanceReflux,
                 ModulePublic.szImpedanceRefluxResult,
                 ModulePublic.szRefluxSymptomName,
                 ModulePublic.szRefluxSymptomCommon,
                 ModulePublic.szRefluxSymptomSI,
                 ModulePublic.szRefluxSymptomSSI,
                 ModulePublic.szRefluxSymptomSAP,
                 ModulePublic.szRefluxResultNormalValue1,
                 ModulePublic.szRefluxResultNormalValue2,
                 ModulePublic.szMedHopkins,
                 ModulePublic.PatientLogs,
                 ModulePublic.MedPICatheter.sCatheterType,
                 ModulePublic.szImpedanceRefluxResult_GAS,

                 ModulePublic.diagnose_Description,
                 ModulePublic.diagnose_result,
                 ModulePublic.iAdultOrChild));

            if (_state)
            {
                rptDiagnosisdll.doctorName = ModulePublic.DoctorName;
                rptDiagnosisdll.szReportAETDescription = ModulePublic.szReportAETDescription;
                //报表设计界面
                rptDiagnosisdll.ShowDialog();
            }
        }

        //个性化定制设置
        private void btnItemAnalyseSet_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            AnalysisSetting_Click();
        }

     
        //数据分析定制设置 2016.3.17
        private void AnalysisSetting_Click()
        {
            // A new settings form is created on every call. SetAnalyseParameter(true) runs after
            // it closes whether or not anything was saved, and the re-analyse message is shown
            // only when bSaved is true.
            instfrmAnalyseSet = new frmAnalyseSet();
            instfrmAnalyseSet.ShowDialog();
            //保存必须设置一下
            clsClass1.SetAnalyseParameter(true);
            if (instfrmAnalyseSet.bSaved)
            {
                ShowMessage("分析参数已设置，请重新分析数据！", "提示");
            }
        }

        //*导出为文本文件
        private void submenuExport_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // The export writes a "Ph Array" block from pH channel 0, sampled every
                // Impedance_fz entries, and then an "Impedance Array" block with every sample of
                // each impedance channel.
                SaveFileDialog saveFileDialog = new SaveFileDialog();
                StreamWriter mySR = null;
                saveFileDialog.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*";
                saveFileDialog.InitialDirectory = Application.StartupPath + "/FileDat";
                // The dialog opens with ".txt" as the default name in the FileDat folder under the
                // startup path.
                saveFileDialog.FileName = ".txt";
                saveFileDialog.FilterIndex = 1;
                saveFileDialog.RestoreDirectory = true;

                if (saveFileDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    mySR = File.CreateText(saveFileDialog.FileName);
                    string furl = saveFileDialog.FileName;
                    if (System.IO.File.Exists(Application.StartupPath + "\\FileDat\\" + furl))
                    {
                        ShowMessage("文件已经存在!");
                    }

                    string StrLine = "";
                    mySR.WriteLine("Ph Array");

                    // The pH header gives the pH length divided by Impedance_fz and the pH channel
                    // count. For example, 1000 samples at 50 give 20.
                    StrLine = (ModulePublic.pH_data[0].Length / ModulePublic.Impedance_fz).ToString() + "\t" + ModulePublic.pH_channel_number.ToString();
                    mySR.WriteLine(StrLine);

                    mySR.WriteLine("");
                  
                    if (mySR != null)
                    {
                        for (int i = 0; i <= ModulePublic.pH_data[0].Length - 1; i += ModulePublic.Impedance_fz)
                        {
                            // Rows are numbered 50000000 plus the sample index. At Impedance_fz 50
                            // that gives 50000000, 50000050 and so on, with one value from channel
                            // 0 on each row.
                            StrLine = (50000000 + i).ToString() + "\t" + (ModulePublic.pH_data[0][i]).ToString();
                            mySR.WriteLine(StrLine);
                        }

                        mySR.WriteLine("");
                        mySR.WriteLine("");
                        mySR.WriteLine("");
                        mySR.WriteLine("Impedance Array");
                        // The impedance row count in the header is taken from channel 0's length.
                        StrLine = ModulePublic.Impedance_data[0].Length.ToString() + "\t" + ModulePublic.Impedance_channel_number.ToString();
                        mySR.WriteLine(StrLine);
                        mySR.WriteLine("");

                        // Impedance rows are numbered from 60000000 and hold one integer column
                        // per channel.
                        for (int i = 0; i < ModulePublic.Impedance_data[0].Length; i++)
                        {
                            StrLine = (60000000 + i).ToString();
                            for (int j = 0; j <= ModulePublic.Impedance_channel_number - 1; j++)
                                StrLine += "\t" + (Convert.ToInt32(ModulePublic.Impedance_data[j][i])).ToString();
                           
                            mySR.WriteLine(StrLine);
                        }
                    }
                    mySR.Close();
                    // Success is reported only after the writer is closed.
                    CommonHelper.ShowMessage("数据导出至文档成功!", "信息提示");
                }
            }
            catch (System.Exception ex)
            {
                ShowMessage(ex.Message.ToString());
            }
        }

        //*保存为新文件
        private void submenuSaveAs_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Unlike btnSaveAs_ItemClick, this opens a file dialog, and the written format follows
            // the chosen extension.
            SaveAsDataFile();
        }
       
        #endregion
    }
}
