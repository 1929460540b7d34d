/*
 * Opening a recording file, running reflux analysis on it, tabulating impedance reflux events and
 * building the printed report are handled here, all through the static ModulePublic state that the
 * pH display form shares with the analysis and report code. btnOpenFile_ItemClick picks a reader
 * by the file suffix, loads the recording into ModulePublic, resets the reflux and baseline flags,
 * and resets the view. AnalyseData then runs the pH, second-pH and impedance calculations and
 * advances clsCloud.progressBarAnalysisValue after each stage. btnPrint_ItemClick turns those
 * results into string tables for FrmPrint. It stops early unless ModulePublic.bRefluxState is
 * true, and opening a file sets that flag back to false.
 */
using System;
using System.IO;
using System.Windows.Forms;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using Microsoft.VisualBasic;
using ImpedanceBusiness;
using Model;
using PH_Report;
using System.Linq;
using DevExpress.XtraGrid.Columns;

namespace Impedance
{
    /// <summary>
    /// pH显示界面类
    /// </summary>
    public partial class pHDisplayForm : DevExpress.XtraEditors.XtraForm
    {
        #region 菜单控制过程

        /// <summary>
        /// 打开文件
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnOpenFile_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // The dialog is created for each click and disposed only on the OK path, after the
            // load attempt.
            OpenFileDialog fileOpenDialog = new OpenFileDialog();
            bool bFlag = false;
            if (fileOpenDialog.InitialDirectory == null)
            {
                fileOpenDialog.InitialDirectory = Application.StartupPath + "\\phfiles";
            }

            // The filter has four entries (phm, sph, txt, all files), and FilterIndex 1 preselects
            // the phm entry. Choosing "All files" can still pick any file, which the suffix check
            // below rejects.
            fileOpenDialog.Filter = "phm files (*.phm)|*.phm|(*.sph)|*.sph|" + "(*.txt)|*.txt|All files (*.*)|*.*";
            fileOpenDialog.FilterIndex = 1;
            fileOpenDialog.RestoreDirectory = true;

            if (fileOpenDialog.ShowDialog() == DialogResult.OK)
            {
                // IniParameters runs before the try block, so an exception thrown here is not
                // caught by the "打开文件异常" handler below.
                IniParameters();
                try
                {
                    // Reflux data is reset before the new file is read, so results from a
                    // previously opened file never survive into the new session, even if this read
                    // fails.
                    initRefluxData();
                    // The path is recorded before the read is attempted, so it holds the chosen
                    // file name even when the read fails.
                    ModulePublic.Open_datapath = fileOpenDialog.FileName;
                    // The file type is taken from the last three characters of the path, and the
                    // comparison is case-sensitive. For example, "rec.PHM" yields "PHM" and ends
                    // in the error branch, and a four-letter extension such as ".phmx" yields
                    // "hmx".
                    string fileSuffix = fileOpenDialog.FileName.Substring(fileOpenDialog.FileName.Length - 3, 3);
                    if (fileSuffix == "txt")
                    {
                        bool bReadTxtFileState = false;
                        // For .txt files, a path containing "python" in any letter case is read by
                        // the Python-format reader. Every other .txt file is read as SSI text.
                        if (fileOpenDialog.FileName.ToLower().Contains("python"))
                        {
                            bReadTxtFileState = clsClass1.Read_DataPython_TxtFile(fileOpenDialog.FileName);
                        }
                        else
                        {
                            bReadTxtFileState = clsClass1.Read_DataSSI_TxtFile(fileOpenDialog.FileName);
                        }

                        // A text file counts as opened only if both the read and InsertDataphmFile
                        // succeed. If either returns false, bFlag stays false and the form reloads
                        // without data.
                        if (bReadTxtFileState)
                        {
                            // InsertDataphmFile receives the pH and impedance sampling rates that
                            // the reader just stored in ModulePublic, so it must come after the
                            // read.
                            if (clsClass1.InsertDataphmFile(ModulePublic.pH_fz, ModulePublic.Impedance_fz))
                            {
                                // Clearing these flags marks the loaded data as not yet analysed
                                // and without a computed baseline. btnPrint_ItemClick refuses to
                                // build a report until bRefluxState is true again.
                                ModulePublic.bRefluxState = false;
                                ModulePublic.bCalBaseLine = false;
                                iniVartable(ModulePublic.p_PatientID, ModulePublic.PatientName, fileOpenDialog.FileName);
                                // The displayable length is the impedance sample count. Together
                                // with r_dataStart = 0, this makes the view start at the first
                                // sample.
                                fdisplayDatalength = ModulePublic.Impedance_data_length;
                                ModulePublic.r_dataStart = 0;
                                bFlag = true;
                            }
                        }
                    }
                    else if (fileSuffix == "phm")
                    {
                        // In the .phm branch the flags are cleared as soon as the read succeeds,
                        // before InsertDataphmFile runs. A failed insert therefore still leaves
                        // the analysis flags reset.
                        if (clsClass1.SolmenoRead_DataV14(fileOpenDialog.FileName))
                        {
                            ModulePublic.bRefluxState = false;
                            ModulePublic.bCalBaseLine = false;

                            // Only when the insert succeeds are the patient variables, the length
                            // and bFlag set. Otherwise the file is treated as not opened.
                            if (clsClass1.InsertDataphmFile(ModulePublic.pH_fz, ModulePublic.Impedance_fz))
                            {
                                iniVartable(ModulePublic.p_PatientID, ModulePublic.PatientName, fileOpenDialog.FileName);
                                fdisplayDatalength = ModulePublic.Impedance_data_length;
                                ModulePublic.r_dataStart = 0;
                                bFlag = true;
                            }

                            // The zoom is reset to 100% whenever the .phm read succeeds, even if
                            // the insert above failed.
                            ChangeDisplayZoom("Zoom100");
                        }
                    }
                    else if (fileSuffix == "sph")
                    {
                        // .sph files skip InsertDataphmFile entirely. ReadSSI_DATA alone must
                        // leave ModulePublic ready for display.
                        if (clsClass1.ReadSSI_DATA(fileOpenDialog.FileName))
                        {
                            ModulePublic.bRefluxState = false;
                            ModulePublic.bCalBaseLine = false;

                            iniVartable(ModulePublic.p_PatientID, ModulePublic.PatientName, fileOpenDialog.FileName);
                            fdisplayDatalength = ModulePublic.Impedance_data_length;
                            // The collection time is derived here only for .sph files, as the
                            // impedance sample count divided by the impedance sampling rate. For
                            // example, 86400 samples at a rate of 50 give 1728.
                            ModulePublic.collection_time = ModulePublic.Impedance_data_length / ModulePublic.Impedance_fz;
                            ModulePublic.r_dataStart = 0;
                            bFlag = true;

                            ChangeDisplayZoom("Zoom100");
                        }
                    }
                    else
                    {
                        // Any suffix other than txt, phm or sph lands here. bFlag stays false, so
                        // the form is reset with no data loaded.
                        ShowMessage("该文件为非法数据，打开失败，请打开迈达pH数据!");
                    }

                    // ShowImpedanceButton, initData and xmlParamLoad run whether or not the load
                    // succeeded, so a failed open still resets the display state.
                    ShowImpedanceButton();

                    // isOpenFile mirrors bFlag. If an exception is thrown earlier in the try
                    // block, this line is skipped and isOpenFile keeps its previous value.
                    isOpenFile = bFlag;
                    initData();
                    xmlParamLoad();
                    // The flag range is cleared for every load attempt, successful or not.
                    iFlagStartIndex = iFlagEndIndex = 0L;

                    // Only a successful load sizes the horizontal scroll bar to the new data and
                    // re-runs initData.
                    if (bFlag)
                    {
                        initData();
                        IniSetHScrollBar();

                        // A study opened from a file starts with an empty studyId.
                        // btnPrint_ItemClick later passes that value to UpdatePrintState.
                        ModulePublic.current_patient.studyId = "";
                    }
                }
                catch
                {
                    // Every exception thrown inside the try block is reduced to this one generic
                    // message, and the dialog is still disposed afterwards.
                    ShowMessage("打开文件异常");
                }

                fileOpenDialog.Dispose();
            }
        }

        /// <summary>
        /// 关闭整个系统
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void submenuExit_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            Close();
        }

        /// <summary>
        /// 打印设置
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void btnItemPrintSet_ItemClick(object sender, ItemClickEventArgs e)
        {
            // The setup dialog is given the catheter type of the current catheter before it is
            // shown modally.
            PH_Report.FrmSetup fReportSetup = new PH_Report.FrmSetup();
            fReportSetup.sCatheterType = ModulePublic.MedPICatheter.sCatheterType;
            fReportSetup.ShowDialog();
            fReportSetup.Dispose();

            // Parameters are reloaded only after the modal dialog has closed and been disposed, so
            // the form picks up whatever the setup dialog saved.
            xmlParamLoad();

        }


        /// <summary>
        /// 计算pH反酸参数分析
        /// </summary>
        private void AnalyseData()
        {
            // indexArray has one slot per sample of the first pH channel. Each slot holds an event
            // id, or 0 where no event is marked.
            int[] indexArray = new int[ModulePublic.pH_data[0].Length];
            string[] TimeStr = null;

            if (ModulePublic.Event_array != null)
            {
                // Only events with bflag set are placed. If two events land on the same slot, the
                // later one in Event_array overwrites the earlier one.
                for (int kk = 0; kk <= ModulePublic.Event_array.Length - 1; kk++)
                {
                    if (ModulePublic.Event_array[kk].bflag)
                    {
                        // How an event index maps to a pH-sample slot depends on the data version.
                        // For SSI data the index is divided by Impedance_fz; for every other
                        // version it is multiplied by Impedance_fz. For example, with Impedance_fz
                        // = 50, an SSI index of 1000 lands in slot 20, while another version's
                        // index of 20 lands in slot 1000.
                        if (ModulePublic.szDataVersion == "SSI")
                        {
                            indexArray[ModulePublic.Event_array[kk].index / ModulePublic.Impedance_fz] = ModulePublic.Event_array[kk].event_id;
                        }
                        else
                        {
                            // A computed slot at or beyond the pH sample count throws
                            // IndexOutOfRangeException here. AnalyseData has no catch of its own.
                            indexArray[ModulePublic.Event_array[kk].index * ModulePublic.Impedance_fz] = ModulePublic.Event_array[kk].event_id;
                        }
                    }
                }
            }

            // The progress value advances 5 times when there are no impedance channels and 9 times
            // when there are, so a progress maximum must allow for both counts.
            clsCloud.progressBarAnalysisValue++;
            TimeStr = null;
            ModulePublic.pH_data_length = ModulePublic.pH_data[0].Length;
            // pH_data_length is refreshed from the first channel just before this call, so channel
            // 1 and the second-channel call below both use the first channel's length.
            if (CMedPHAnalysis.CalPHAcidity(ref TimeStr, indexArray, ModulePublic.pH_data[0], (int)ModulePublic.pH_data_length, ModulePublic.Impedance_fz, ModulePublic.DefineRefluxCircle, ModulePublic.RefluxCircleAlternation, ModulePublic.data_time, RlStart, RlEnd))
            {
                // RefluxStatistic2 is assigned from RefluxStatistic only when the first-channel
                // calculation reports success.
                ModulePublic.RefluxStatistic2 = ModulePublic.RefluxStatistic;
            }
            clsCloud.progressBarAnalysisValue++;
            // A second pH channel is analysed only when the catheter reports more than one pH
            // sensor. It uses its own RlStart2/RlEnd2 range but shares the event marks in
            // indexArray.
            if (ModulePublic.MedPICatheter.PNumber > 1)
            {
                CMedPHAnalysis.CalPHAcidity2(ref TimeStr, indexArray, ModulePublic.pH_data[1], (int)ModulePublic.pH_data_length, ModulePublic.Impedance_fz, ModulePublic.DefineRefluxCircle, ModulePublic.RefluxCircleAlternation, ModulePublic.data_time, RlStart2, RlEnd2);
            }
            else
            {
                // With a single pH sensor, every second-channel result is set to null.
                // InitializationRefluxReportData then copies those nulls into szRefluxAnalysis2.
                IniReluxAnysis2();
            }
            clsCloud.progressBarAnalysisValue++;
            // All impedance stages, including the two local tabulators, are skipped when there are
            // no impedance channels. In that case szImpedanceReflux and the per-channel result
            // tables keep whatever values they had before.
            if (ModulePublic.Impedance_channel_number > 0)
            {
                // GetImpedanceReflux and GetRefluxScope only read ModulePublic.sumImpedanceReflux
                // and ModulePublic.m_ImpedanceRefluxResult. They therefore run after CalReflux and
                // CalImpedancePSPW.
                CMedPHAnalysis.CalReflux();
                clsCloud.progressBarAnalysisValue++;
                CMedPHAnalysis.CalImpedancePSPW();
                clsCloud.progressBarAnalysisValue++;
                GetImpedanceReflux();
                clsCloud.progressBarAnalysisValue++;
                GetRefluxScope();
                clsCloud.progressBarAnalysisValue++;
            }
            // Event statistics and both normal-value comparisons run for every recording, with or
            // without impedance.
            CMedPHAnalysis.StatisticalEvent();

            clsCloud.progressBarAnalysisValue++;
            CMedPHAnalysis.RefluxResultNormalValue1();
            CMedPHAnalysis.RefluxResultNormalValue2();
            clsCloud.progressBarAnalysisValue++;

        }

        /// <summary>
        /// Nulls every second-channel result field so that a single-sensor recording carries no
        /// values left over from an earlier two-sensor analysis.
        /// </summary>
        private void IniReluxAnysis2()
        {
            ModulePublic.iRefluxUprightTime2 = null;
            ModulePublic.iRefluxSupineTime2 = null;
            ModulePublic.iRefluxAftermealTime2 = null;
            ModulePublic.iRefluxTime_sum2 = null;
            ModulePublic.iRefluxUprightPercentage2 = null;
            ModulePublic.iRefluxSupinePercentage2 = null;
            ModulePublic.iRefluxAftermealPercentage2 = null;
            ModulePublic.iRefluxPercentage_sum2 = null;
            ModulePublic.iRefluxCircleHour_Upright2 = null;
            ModulePublic.iRefluxCircleHour_Supine2 = null;
            ModulePublic.iRefluxCircleHour_Aftermeal2 = null;
            ModulePublic.iRefluxCircleHour_sum2 = null;
            ModulePublic.iRefluxCircle_Upright2 = null;
            ModulePublic.iRefluxCircle_Supine2 = null;
            ModulePublic.iRefluxCircle_Aftermeal2 = null;
            ModulePublic.iRefluxCircle_sum2 = null;
            ModulePublic.iRefluxUprightL52 = null;
            ModulePublic.iRefluxSupineL52 = null;
            ModulePublic.iRefluxAftermealL52 = null;
            ModulePublic.iRefluxL5_sum2 = null;
            ModulePublic.iMaxRefluxUprightTime2 = null;
            ModulePublic.iMaxRefluxSupineTime2 = null;
            ModulePublic.iMaxRefluxAftermealTime2 = null;
            ModulePublic.iMaxRefluxTime_sum2 = null;
            ModulePublic.iMinPHUprigth2 = null;
            ModulePublic.iMinPHSupine2 = null;
            ModulePublic.iMinPHAftermeal2 = null;
            ModulePublic.iMinPH_sum2 = null;
        }

        /// <summary>
        /// 阻抗下返酸分析
        /// </summary>
        private void GetImpedanceReflux()
        {
            // A null event list leaves szImpedanceReflux unchanged. Otherwise the 4×4 table is
            // always fully rewritten, even when the list is empty.
            if (ModulePublic.sumImpedanceReflux != null)
            {
                // Row 0 counts reflux type 1, row 1 counts type 3, row 2 counts type 2, and row 3
                // totals all types. Columns 0 to 2 count acid types 1 to 3, and column 3 is the
                // row total. For example, two events of (type 1, acid 2) and one of (type 2, acid
                // 1) give [0,1]=2, [0,3]=2, [2,0]=1, [2,3]=1, [3,0]=1, [3,1]=2 and [3,3]=3.
                int[,] iImpRefluxData = new int[4, 4];
                foreach (ModulePublic.ImpedanceReflux ImpedanceReflux1 in ModulePublic.sumImpedanceReflux)
                {
                    // Events whose reflux type or acid type is outside 1 to 3 match no branch and
                    // are not counted anywhere, not even in the totals.
                    if (ImpedanceReflux1.iRefluxType == 1)
                    {
                        switch (ImpedanceReflux1.iAcidType)
                        {
                            case 1:
                                iImpRefluxData[0, 0]++;
                                iImpRefluxData[0, 3]++;
                                iImpRefluxData[3, 0]++;
                                iImpRefluxData[3, 3]++;
                                break;
                            case 2:
                                iImpRefluxData[0, 1]++;
                                iImpRefluxData[0, 3]++;
                                iImpRefluxData[3, 1]++;
                                iImpRefluxData[3, 3]++;
                                break;
                            case 3:
                                iImpRefluxData[0, 2]++;
                                iImpRefluxData[0, 3]++;
                                iImpRefluxData[3, 2]++;
                                iImpRefluxData[3, 3]++;
                                break;
                        }
                    }
                    else if (ImpedanceReflux1.iRefluxType == 2)
                    {
                        // Type 2 events go to row 2, not row 1, so the row order differs from the
                        // type numbering.
                        switch (ImpedanceReflux1.iAcidType)
                        {
                            case 1:
                                iImpRefluxData[2, 0]++;
                                iImpRefluxData[2, 3]++;
                                iImpRefluxData[3, 0]++;
                                iImpRefluxData[3, 3]++;
                                break;
                            case 2:
                                iImpRefluxData[2, 1]++;
                                iImpRefluxData[2, 3]++;
                                iImpRefluxData[3, 1]++;
                                iImpRefluxData[3, 3]++;
                                break;
                            case 3:
                                iImpRefluxData[2, 2]++;
                                iImpRefluxData[2, 3]++;
                                iImpRefluxData[3, 2]++;
                                iImpRefluxData[3, 3]++;
                                break;
                        }
                    }
                    else if (ImpedanceReflux1.iRefluxType == 3)
                    {
                        // Type 3 events fill row 1.
                        switch (ImpedanceReflux1.iAcidType)
                        {
                            case 1:
                                iImpRefluxData[1, 0]++;
                                iImpRefluxData[1, 3]++;
                                iImpRefluxData[3, 0]++;
                                iImpRefluxData[3, 3]++;
                                break;
                            case 2:
                                iImpRefluxData[1, 1]++;
                                iImpRefluxData[1, 3]++;
                                iImpRefluxData[3, 1]++;
                                iImpRefluxData[3, 3]++;
                                break;
                            case 3:
                                iImpRefluxData[1, 2]++;
                                iImpRefluxData[1, 3]++;
                                iImpRefluxData[3, 2]++;
                                iImpRefluxData[3, 3]++;
                                break;
                        }
                    }
                }

                // szImpedanceReflux must already be allocated with at least 4 rows and 4 columns;
                // only its first 4×4 cells are overwritten. Cell [3,3], the grand total, is what
                // RefluxAET reads.
                for (int iRow = 0; iRow < iImpRefluxData.GetLength(0); iRow++)
                {
                    for (int iColumn = 0; iColumn < iImpRefluxData.GetLength(1); iColumn++)
                    {
                        ModulePublic.szImpedanceReflux[iRow, iColumn] = iImpRefluxData[iRow, iColumn].ToString();
                    }
                }
            }

        }

        /// <summary>
        /// Builds two per-channel tables from m_ImpedanceRefluxResult: one for liquid and
        /// liquid-gas reflux, one for gas-only reflux. Each is then written as strings into
        /// szImpedanceRefluxResult and szImpedanceRefluxResult_GAS.
        /// </summary>
        private void GetRefluxScope()
        {
            // Nothing is written when the result array is null or its first channel entry is null,
            // so both string tables keep their earlier contents.
            if (ModulePublic.m_ImpedanceRefluxResult != null)
            {
                if (ModulePublic.m_ImpedanceRefluxResult[0] != null)
                {
                    // Only columns 2 to 9 of each integer table are ever filled. Columns 0 and 1
                    // of the string tables get channel labels and positions instead.
                    int[,] iRefluxData = new int[ModulePublic.m_ImpedanceRefluxResult.Length, 10];//第1列阻抗通道序号，第2-7列反流统计序号，第 8-10列反流占比
                    int[,] iRefluxData2 = new int[ModulePublic.m_ImpedanceRefluxResult.Length, 10];//第1列阻抗通道序号，第2-7列反流统计序号，第 8-10列反流占比
                    // Channels are visited from last to first. Each channel only touches its own
                    // row, so the order does not change the counts. Null channel entries leave
                    // that row at zero.
                    for (int i = ModulePublic.m_ImpedanceRefluxResult.Length - 1; i >= 0; i--)
                    {
                        if (ModulePublic.m_ImpedanceRefluxResult[i] != null)
                        {
                            foreach (ModulePublic.ImpedanceReflux ImpedanceReflux1 in ModulePublic.m_ImpedanceRefluxResult[i])
                            {
                                // An event is counted only if it has a positive reflux number and
                                // both bflag and bShow are set. Hidden or unflagged events drop
                                // out of the report.
                                if (ImpedanceReflux1.iRefluxNo > 0 && ImpedanceReflux1.bflag && ImpedanceReflux1.bShow)
                                {
                                    // Liquid and mixed liquid-gas reflux share one table. Column 2
                                    // counts acidic, column 4 alkaline and column 6 weakly acidic
                                    // events, and column 8 is their total.
                                    if (ImpedanceReflux1.iRefluxType == (int)Impedance.ImpedanceRefluxType.Liq_Reflux || ImpedanceReflux1.iRefluxType == (int)Impedance.ImpedanceRefluxType.Liq_Gas_Reflux)
                                    {
                                        switch (ImpedanceReflux1.iAcidType)
                                        {
                                            case (int)AcidType.Acidly:
                                                iRefluxData[i, 2]++;
                                                iRefluxData[i, 8]++;
                                                break;
                                            //----------------碱性---------------------
                                            case (int)AcidType.Alkalic:
                                                iRefluxData[i, 4]++;
                                                iRefluxData[i, 8]++;
                                                break;
                                            //----------------弱酸性---------------------
                                            case (int)AcidType.WeakAcidly:
                                                iRefluxData[i, 6]++;
                                                iRefluxData[i, 8]++;
                                                break;
                                        }
                                    }
                                    // Gas-only reflux goes to the second table with the same
                                    // column layout. Any other reflux type, or an acid type
                                    // outside the three cases, is not counted.
                                    if (ImpedanceReflux1.iRefluxType == (int)Impedance.ImpedanceRefluxType.Gas_Reflux)
                                    {
                                        switch (ImpedanceReflux1.iAcidType)
                                        {
                                            case (int)AcidType.Acidly:
                                                iRefluxData2[i, 2]++;
                                                iRefluxData2[i, 8]++;
                                                break;
                                            //----------------碱性---------------------
                                            case (int)AcidType.Alkalic:
                                                iRefluxData2[i, 4]++;
                                                iRefluxData2[i, 8]++;
                                                break;
                                            //----------------弱酸性---------------------
                                            case (int)AcidType.WeakAcidly:
                                                iRefluxData2[i, 6]++;
                                                iRefluxData2[i, 8]++;
                                                break;
                                        }
                                    }
                                }
                            }
                        }
                    }

                    //计算反流占比
                    int iPrevChannel = System.Math.Max(ModulePublic.Impedance_channel_number - 2, 0);
                    // The loop assumes Impedance_channel_number is at least 1 (AnalyseData
                    // guarantees that) and no larger than the result array, otherwise indexing
                    // throws. Shares use integer division, so 5 of 7 becomes 500/7 = 71.
                    for (int i = 0; i <= ModulePublic.Impedance_channel_number - 1; i++)
                    {
                        // Shares are relative to the larger count of the last two impedance
                        // channels, not to the row total, so a channel can exceed 100. Example:
                        // counts of 6 and 8 in the last two channels make a channel with 4 show
                        // 4*100/8 = 50. With a single impedance channel, that channel is used
                        // as its own reference.
                        if (iRefluxData[ModulePublic.Impedance_channel_number - 1, 2] > 0 || iRefluxData[iPrevChannel, 2] > 0)
                            iRefluxData[i, 3] = iRefluxData[i, 2] * 100 / System.Math.Max(iRefluxData[ModulePublic.Impedance_channel_number - 1, 2], iRefluxData[iPrevChannel, 2]);
                        else
                            iRefluxData[i, 3] = 0;
                        // The same reference rule gives the alkaline share in column 5. When both
                        // reference channels have zero alkaline events, every channel's share is 0
                        // rather than a division by zero.
                        if (iRefluxData[ModulePublic.Impedance_channel_number - 1, 4] > 0 || iRefluxData[iPrevChannel, 4] > 0)
                            iRefluxData[i, 5] = iRefluxData[i, 4] * 100 / System.Math.Max(iRefluxData[ModulePublic.Impedance_channel_number - 1, 4], iRefluxData[iPrevChannel, 4]);
                        else
                            iRefluxData[i, 5] = 0;
                        if (iRefluxData[ModulePublic.Impedance_channel_number - 1, 6] > 0 || iRefluxData[iPrevChannel, 6] > 0)
                            iRefluxData[i, 7] = iRefluxData[i, 6] * 100 / System.Math.Max(iRefluxData[ModulePublic.Impedance_channel_number - 1, 6], iRefluxData[iPrevChannel, 6]);
                        else
                            iRefluxData[i, 7] = 0;
                        // Column 9 is the share of all counted events, computed against the larger
                        // total of the two reference channels.
                        if (iRefluxData[ModulePublic.Impedance_channel_number - 1, 8] > 0 || iRefluxData[iPrevChannel, 8] > 0)
                            iRefluxData[i, 9] = iRefluxData[i, 8] * 100 / System.Math.Max(iRefluxData[ModulePublic.Impedance_channel_number - 1, 8], iRefluxData[iPrevChannel, 8]);
                        else
                            iRefluxData[i, 9] = 0;

                        // The gas-only table repeats the same four share calculations
                        // independently, so its reference channels are chosen from its own counts.
                        if (iRefluxData2[ModulePublic.Impedance_channel_number - 1, 2] > 0 || iRefluxData2[iPrevChannel, 2] > 0)
                            iRefluxData2[i, 3] = iRefluxData2[i, 2] * 100 / System.Math.Max(iRefluxData2[ModulePublic.Impedance_channel_number - 1, 2], iRefluxData2[iPrevChannel, 2]);
                        else
                            iRefluxData2[i, 3] = 0;
                        if (iRefluxData2[ModulePublic.Impedance_channel_number - 1, 4] > 0 || iRefluxData2[iPrevChannel, 4] > 0)
                            iRefluxData2[i, 5] = iRefluxData2[i, 4] * 100 / System.Math.Max(iRefluxData2[ModulePublic.Impedance_channel_number - 1, 4], iRefluxData2[iPrevChannel, 4]);
                        else
                            iRefluxData2[i, 5] = 0;
                        if (iRefluxData2[ModulePublic.Impedance_channel_number - 1, 6] > 0 || iRefluxData2[iPrevChannel, 6] > 0)
                            iRefluxData2[i, 7] = iRefluxData2[i, 6] * 100 / System.Math.Max(iRefluxData2[ModulePublic.Impedance_channel_number - 1, 6], iRefluxData2[iPrevChannel, 6]);
                        else
                            iRefluxData2[i, 7] = 0;
                        if (iRefluxData2[ModulePublic.Impedance_channel_number - 1, 8] > 0 || iRefluxData2[iPrevChannel, 8] > 0)
                            iRefluxData2[i, 9] = iRefluxData2[i, 8] * 100 / System.Math.Max(iRefluxData2[ModulePublic.Impedance_channel_number - 1, 8], iRefluxData2[iPrevChannel, 8]);
                        else
                            iRefluxData2[i, 9] = 0;
                    }

                    //复制数组
                    if (ModulePublic.m_ImpedanceRefluxResult[0] != null)
                    {
                        // Only the first Impedance_channel_number rows are written. The target
                        // string tables must have at least that many rows and 10 columns.
                        for (int i = 0; i < ModulePublic.Impedance_channel_number; i++)
                        {
                            // Columns 2 to 9 are copied as plain integer strings for both tables,
                            // in the same layout as the integer tables.
                            for (int j = 2; j < iRefluxData.GetLength(1); j++)
                            {
                                ModulePublic.szImpedanceRefluxResult[i, j] = iRefluxData[i, j].ToString();
                                ModulePublic.szImpedanceRefluxResult_GAS[i, j] = iRefluxData2[i, j].ToString();
                            }

                            // Labels run Z1, Z2 and so on in row order.
                            ModulePublic.szImpedanceRefluxResult[i, 0] = ModulePublic.szImpedanceRefluxResult_GAS[i, 0] = "Z" + (i + 1).ToString();
                            // Positions are taken from ZDirect in reverse, so row i shows
                            // ZDirect[n-i-1]. For example, with 6 channels, row 0 shows
                            // ZDirect[5]. The "0.#" format keeps at most one decimal, so 3.25
                            // prints as "3.3" (rounded) and 5.0 as "5".
                            ModulePublic.szImpedanceRefluxResult[i, 1] = ModulePublic.szImpedanceRefluxResult_GAS[i, 1] = ModulePublic.MedPICatheter.ZDirect[ModulePublic.Impedance_channel_number - i - 1].ToString("0.#");
                        }
                    }
                }
            }

        }

        /// <summary>
        /// 生成报表
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnPrint_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // While an analysis is running, the click is ignored without any message.
            if (bAnalysing)
            {
                return;
            }
            else if (!ModulePublic.bRefluxState)
            {
                // A report needs a completed reflux analysis. Opening a file resets bRefluxState
                // to false.
                ShowMessage("还未进行反酸分析，无法创建报告!", "报告打印提示...", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                return;
            }

            bool bflag = false;
            //初始化报告受试者数据
            bflag = InitializationReportPatient();
            // The patient, reflux-table and monitoring-time steps run in that order. The first
            // failure shows its own message and stops the print.
            if (!bflag)
            {
                ShowMessage("报告导入受试者信息失败", "报告打印提示...", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                return;
            }

            //初始化反酸报告数据
            bflag = InitializationRefluxReportData();
            // A false result here means InitializationRefluxReportData caught an exception and has
            // already shown its text.
            if (!bflag)
            {
                ShowMessage("报告导入酸反流数据失败", "报告打印提示...", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                return;
            }
            //初始化监测持续时间
            bflag = InitializationMonitorTime();
            // Monitoring-time data is the last table checked before the image check.
            if (!bflag)
            {
                ShowMessage("报告导入监测持续时间失败", "报告打印提示...", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                return;
            }

            // A captured feature image named image0001.jpg must exist in the report image folder.
            // Without it, no report is built.
            string captureImgFile = GetReportImageFolder() + "\\image0001.jpg";
            if (!File.Exists(captureImgFile))
            {
                ShowMessage("创建报告前，请截取报告中的特征图!", "报告打印提示...", MessageBoxButtons.OK);
                return;
            }

            // Without events, PatientLogs is not rebuilt and keeps its previous value.
            if (ModulePublic.Event_array != null)
            {
                // Six columns are allocated per event, but only columns 0 to 2 are filled: event
                // name, time string and day-time label.
                ModulePublic.PatientLogs = new string[ModulePublic.Event_array.Length, 6];
                int i = 0;
                while (ModulePublic.Event_array != null && i < ModulePublic.Event_array.Length)
                {
                    ModulePublic.PatientLogs[i, 0] = ModulePublic.Event_array[i].sEventName.ToString();
                    // The time string is converted from the event index multiplied by
                    // Impedance_fz, with the two flags passed as true and false.
                    ModulePublic.PatientLogs[i, 1] = clsData.StampToDateAndTimeString(ModulePublic.Event_array[i].index * ModulePublic.Impedance_fz, true, false);
                    ModulePublic.PatientLogs[i, 2] = ModulePublic.Event_array[i].sDaytime.ToString();
                    i++;
                }
            }

            //获取诊断结果
            ModulePublic.diagnose_Description = CMedPHAnalysis.GetDiagnoseReport(RbImpedanceBool);

            // The diagnosis text is computed before FrmPrint is created, so IniParameter receives
            // the current diagnose_Description along with all the tables filled above.
            FrmPrint reportFrm = new FrmPrint();
            // IniParameter's return value is converted to bool. A false result ends the print
            // silently, with no message.
            bflag = Convert.ToBoolean(reportFrm.IniParameter(allPatientInfo, ModulePublic.szContinueRecordingTime, ModulePublic.szRefluxAnalysis, ModulePublic.szDeMessterAnalysis, ModulePublic.szImpedanceReflux, ModulePublic.szImpedanceRefluxResult, ModulePublic.szRefluxSymptomName, ModulePublic.szRefluxSymptomCommon, ModulePublic.szRefluxSymptomSI, ModulePublic.szRefluxSymptomSSI, ModulePublic.szRefluxSymptomSAP, ModulePublic.szRefluxResultNormalValue1, ModulePublic.szRefluxResultNormalValue2, ModulePublic.szMedHopkins, ModulePublic.PatientLogs, ModulePublic.MedPICatheter.sCatheterType, ModulePublic.szImpedanceRefluxResult_GAS, ModulePublic.diagnose_Description, ModulePublic.diagnose_result, ModulePublic.iAdultOrChild, ModulePublic.szRefluxAnalysis2));
            if (!bflag)
            {
                return;
            }
            // The diagnose result is read after IniParameter has received its arguments.
            clsClass1.DiagnoseResultRead();
            // The .grf template is looked for in the application start folder. If it is missing,
            // the print stops after the report form has been initialised but before it is shown.
            string tempath = System.Windows.Forms.Application.StartupPath + "/ph_report_LPR.grf";
            if (!File.Exists(tempath))
            {
                ShowMessage("报告模板丢失，请联系开发商！", "信息提示....");
                return;
            }

            // The report form is shown modally and disposed as soon as it closes.
            reportFrm.ShowDialog();
            reportFrm.Dispose();
            // The print state is updated once the report dialog has closed, whatever the user did
            // in it. A study opened from a file passes an empty studyId.
            StudyBusiness studyBusiness = new StudyBusiness();
            studyBusiness.UpdatePrintState(ModulePublic.current_patient.studyId);
        }

        /// <summary>
        /// 反酸报表数据初始化
        /// </summary>
        private bool InitializationRefluxReportData()
        {
            //25小时反酸数据统计分析
            try
            {
                // Rows 0 to 6 hold reflux time, episode count, episodes per hour, percentage, long
                // episodes, longest episode and minimum pH. Columns 0 to 3 hold total, upright,
                // supine and after-meal values, and column 4 holds the unit label.
                ModulePublic.szRefluxAnalysis = new string[7, 5];

                // Values are copied as they stand, so any field left null by the analysis appears
                // as null in the report table.
                ModulePublic.szRefluxAnalysis[0, 0] = ModulePublic.iRefluxTime_sum;
                ModulePublic.szRefluxAnalysis[0, 1] = ModulePublic.iRefluxUprightTime;
                ModulePublic.szRefluxAnalysis[0, 2] = ModulePublic.iRefluxSupineTime;
                ModulePublic.szRefluxAnalysis[0, 3] = ModulePublic.iRefluxAftermealTime;
                // Time rows carry the unit label "HH:MM".
                ModulePublic.szRefluxAnalysis[0, 4] = "HH:MM";

                ModulePublic.szRefluxAnalysis[1, 0] = ModulePublic.iRefluxCircle_sum;
                ModulePublic.szRefluxAnalysis[1, 1] = ModulePublic.iRefluxCircle_Upright;
                ModulePublic.szRefluxAnalysis[1, 2] = ModulePublic.iRefluxCircle_Supine;
                ModulePublic.szRefluxAnalysis[1, 3] = ModulePublic.iRefluxCircle_Aftermeal;
                ModulePublic.szRefluxAnalysis[1, 4] = "次";

                ModulePublic.szRefluxAnalysis[2, 0] = ModulePublic.iRefluxCircleHour_sum;
                ModulePublic.szRefluxAnalysis[2, 1] = ModulePublic.iRefluxCircleHour_Upright;
                ModulePublic.szRefluxAnalysis[2, 2] = ModulePublic.iRefluxCircleHour_Supine;
                ModulePublic.szRefluxAnalysis[2, 3] = ModulePublic.iRefluxCircleHour_Aftermeal;
                ModulePublic.szRefluxAnalysis[2, 4] = "次/h";

                ModulePublic.szRefluxAnalysis[3, 0] = ModulePublic.iRefluxPercentage_sum;
                ModulePublic.szRefluxAnalysis[3, 1] = ModulePublic.iRefluxUprightPercentage;
                ModulePublic.szRefluxAnalysis[3, 2] = ModulePublic.iRefluxSupinePercentage;
                ModulePublic.szRefluxAnalysis[3, 3] = ModulePublic.iRefluxAftermealPercentage;
                ModulePublic.szRefluxAnalysis[3, 4] = "%";

                ModulePublic.szRefluxAnalysis[4, 0] = ModulePublic.iRefluxL5_sum;
                ModulePublic.szRefluxAnalysis[4, 1] = ModulePublic.iRefluxUprightL5;
                ModulePublic.szRefluxAnalysis[4, 2] = ModulePublic.iRefluxSupineL5;
                ModulePublic.szRefluxAnalysis[4, 3] = ModulePublic.iRefluxAftermealL5;
                ModulePublic.szRefluxAnalysis[4, 4] = "次";

                ModulePublic.szRefluxAnalysis[5, 0] = ModulePublic.iMaxRefluxTime_sum;
                ModulePublic.szRefluxAnalysis[5, 1] = ModulePublic.iMaxRefluxUprightTime;
                ModulePublic.szRefluxAnalysis[5, 2] = ModulePublic.iMaxRefluxSupineTime;
                ModulePublic.szRefluxAnalysis[5, 3] = ModulePublic.iMaxRefluxAftermealTime;
                ModulePublic.szRefluxAnalysis[5, 4] = "HH:MM";

                // A minimum-pH string exactly equal to "14" is shown as "——". Row 6 gets no unit,
                // so cell [6,4] stays null.
                ModulePublic.szRefluxAnalysis[6, 0] = (ModulePublic.iMinPH_sum == "14") ? "——" : ModulePublic.iMinPH_sum;
                ModulePublic.szRefluxAnalysis[6, 1] = (ModulePublic.iMinPHUprigth == "14") ? "——" : ModulePublic.iMinPHUprigth;
                ModulePublic.szRefluxAnalysis[6, 2] = (ModulePublic.iMinPHSupine == "14") ? "——" : ModulePublic.iMinPHSupine;
                ModulePublic.szRefluxAnalysis[6, 3] = (ModulePublic.iMinPHAftermeal == "14") ? "——" : ModulePublic.iMinPHAftermeal;

                // The second-channel table uses the same layout. For single-sensor catheters,
                // IniReluxAnysis2 has made every copied value null, and the "14" checks then fall
                // through to those nulls.
                ModulePublic.szRefluxAnalysis2 = new string[7, 5];

                ModulePublic.szRefluxAnalysis2[0, 0] = ModulePublic.iRefluxTime_sum2;
                ModulePublic.szRefluxAnalysis2[0, 1] = ModulePublic.iRefluxUprightTime2;
                ModulePublic.szRefluxAnalysis2[0, 2] = ModulePublic.iRefluxSupineTime2;
                ModulePublic.szRefluxAnalysis2[0, 3] = ModulePublic.iRefluxAftermealTime2;
                ModulePublic.szRefluxAnalysis2[0, 4] = "HH:MM";

                ModulePublic.szRefluxAnalysis2[1, 0] = ModulePublic.iRefluxCircle_sum2;
                ModulePublic.szRefluxAnalysis2[1, 1] = ModulePublic.iRefluxCircle_Upright2;
                ModulePublic.szRefluxAnalysis2[1, 2] = ModulePublic.iRefluxCircle_Supine2;
                ModulePublic.szRefluxAnalysis2[1, 3] = ModulePublic.iRefluxCircle_Aftermeal2;
                ModulePublic.szRefluxAnalysis2[1, 4] = "次";

                ModulePublic.szRefluxAnalysis2[2, 0] = ModulePublic.iRefluxCircleHour_sum2;
                ModulePublic.szRefluxAnalysis2[2, 1] = ModulePublic.iRefluxCircleHour_Upright2;
                ModulePublic.szRefluxAnalysis2[2, 2] = ModulePublic.iRefluxCircleHour_Supine2;
                ModulePublic.szRefluxAnalysis2[2, 3] = ModulePublic.iRefluxCircleHour_Aftermeal2;
                ModulePublic.szRefluxAnalysis2[2, 4] = "次/h";

                ModulePublic.szRefluxAnalysis2[3, 0] = ModulePublic.iRefluxPercentage_sum2;
                ModulePublic.szRefluxAnalysis2[3, 1] = ModulePublic.iRefluxUprightPercentage2;
                ModulePublic.szRefluxAnalysis2[3, 2] = ModulePublic.iRefluxSupinePercentage2;
                ModulePublic.szRefluxAnalysis2[3, 3] = ModulePublic.iRefluxAftermealPercentage2;
                ModulePublic.szRefluxAnalysis2[3, 4] = "%";

                ModulePublic.szRefluxAnalysis2[4, 0] = ModulePublic.iRefluxL5_sum2;
                ModulePublic.szRefluxAnalysis2[4, 1] = ModulePublic.iRefluxUprightL52;
                ModulePublic.szRefluxAnalysis2[4, 2] = ModulePublic.iRefluxSupineL52;
                ModulePublic.szRefluxAnalysis2[4, 3] = ModulePublic.iRefluxAftermealL52;
                ModulePublic.szRefluxAnalysis2[4, 4] = "次";

                ModulePublic.szRefluxAnalysis2[5, 0] = ModulePublic.iMaxRefluxTime_sum2;
                ModulePublic.szRefluxAnalysis2[5, 1] = ModulePublic.iMaxRefluxUprightTime2;
                ModulePublic.szRefluxAnalysis2[5, 2] = ModulePublic.iMaxRefluxSupineTime2;
                ModulePublic.szRefluxAnalysis2[5, 3] = ModulePublic.iMaxRefluxAftermealTime2;
                ModulePublic.szRefluxAnalysis2[5, 4] = "HH:MM";

                ModulePublic.szRefluxAnalysis2[6, 0] = (ModulePublic.iMinPH_sum2 == "14") ? "——" : ModulePublic.iMinPH_sum2;
                ModulePublic.szRefluxAnalysis2[6, 1] = (ModulePublic.iMinPHUprigth2 == "14") ? "——" : ModulePublic.iMinPHUprigth2;
                ModulePublic.szRefluxAnalysis2[6, 2] = (ModulePublic.iMinPHSupine2 == "14") ? "——" : ModulePublic.iMinPHSupine2;
                ModulePublic.szRefluxAnalysis2[6, 3] = (ModulePublic.iMinPHAftermeal2 == "14") ? "——" : ModulePublic.iMinPHAftermeal2;


                // Success means both tables were rebuilt from scratch.
                return true;
            }
            catch (Exception e)
            {
                // Any exception shows its message in a dialog, and the method returns false so the
                // caller stops the print.
                ShowMessage(e.Message.ToString(), "InitializationRefluxReportData_Error", System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return false;
            }
        }

        /// <summary>
        /// AET判断结果
        /// </summary>
        /// <returns></returns>
        private String RefluxAET()
        {
            // Returns a one-line verdict from the total acid exposure percentage. When the
            // percentage is 4 to 6 inclusive, the impedance reflux count decides instead.
            String output = "";
            // The percentage string is parsed with the current culture. A non-numeric value throws
            // FormatException to the caller, since this method has no catch.
            float ff = Convert.ToSingle(ModulePublic.iRefluxPercentage_sum);
            // The actual value is written into the text, so 3.2 gives "AET<3.2%,生理性反流;", and 7.5
            // is tested by the next branch.
            if (ff < 4.0f)
                output = "AET<" + ff + "%,生理性反流;";
            else if (ff > 6.0f)
                output = "AET>" + ff + "%,病理性反流;";
            else
            {
                // Cell [3,3] of szImpedanceReflux is the grand total of impedance reflux events
                // built by GetImpedanceReflux.
                float rs_num = Convert.ToSingle(ModulePublic.szImpedanceReflux[3, 3]);
                // For example, a percentage of 5.0 with 90 events gives the abnormal-reflux text,
                // and with 30 events the physiological text.
                if (rs_num > 80.0f)
                {
                    output = "反流事件＞80次/24小时为异常反流;";
                }
                else if (rs_num < 40)
                {
                    output = "反流事件＜40次/24小时为生理性反流;";
                }
            }

            // With a percentage from 4 to 6 and 40 to 80 events, neither branch applies, so the
            // result is an empty string.
            return output;
        }
        #endregion
    }
}
