/*
 * Handles the waveform view's zoom, panning and pointer editing, and fills two shared arrays with
 * monitoring times and patient details. The view is defined by two shared values:
 * ModulePublic.r_dataStart, the first sample shown, and fdisplayDatalength, the number of samples
 * spread over disp_width pixels that start at picture x = 100. The zoom paths (menu presets,
 * ZoomIn/ZoomOut, a dragged range) set both values, find the last allowed start, and then call
 * FHcrollBarV so HScrollBar1 matches. PictureWave_MouseMove sends each pointer move to one of
 * several modes: zoom rectangle, range selection, delete or baseline drag, or WaveMove. WaveMove
 * hit-tests and drags reflux and segment edges, pans the screen and shows tooltips. Samples map to
 * pixels as 100 + (sample - r_dataStart) / (fdisplayDatalength / disp_width).
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using System.Security.Cryptography;
using Newtonsoft.Json;
using DevExpress.XtraBars;
using System.Linq;
using System.Drawing.Drawing2D;
using Model;

namespace Impedance
{
    public partial class pHDisplayForm : DevExpress.XtraEditors.XtraForm
    {
        /// <summary> 加载监护各个阶段的时间 </summary>
        private bool InitializationMonitorTime()
        {
            // Builds a new four-entry array in a fixed order: total, upright, supine, then dinner
            // time. Any exception is shown in a message box, and the method returns false.
            try
            {
                ModulePublic.szContinueRecordingTime = new string[4];
                ModulePublic.szContinueRecordingTime[0] = ModulePublic.iTime_sum;
                ModulePublic.szContinueRecordingTime[1] = ModulePublic.iUprightTime;
                ModulePublic.szContinueRecordingTime[2] = ModulePublic.iSupineTime;
                ModulePublic.szContinueRecordingTime[3] = ModulePublic.iHaveDinnerTime;
                return true;
            }
            catch (Exception e)
            {
                ShowMessage(e.Message.ToString(), "InitializationMonitorTime_Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }
        }

        /// <summary> 初始化病人信息 </summary>
        private bool InitializationReportPatient()
        {
            // Allocated before the try, so on an exception the caller keeps a partly filled
            // 16-entry array whose indexes are a fixed layout.
            allPatientInfo = new string[16];
            try
            {
                allPatientInfo[0] = ModulePublic.current_patient.ID;
                allPatientInfo[1] = ModulePublic.current_patient.p_AdmissionNumber;//住院号
                allPatientInfo[2] = ModulePublic.current_patient.DateOfInspection;
                allPatientInfo[3] = ModulePublic.current_patient.PatientName;
                allPatientInfo[4] = ModulePublic.current_patient.Gender;
                // Age is turned into text here because every slot is a string.
                allPatientInfo[5] = ModulePublic.current_patient.Age.ToString();
                allPatientInfo[6] = ModulePublic.current_patient.p_high;
                allPatientInfo[7] = ModulePublic.OptionName;//科室
                allPatientInfo[8] = ModulePublic.DoctorName;//医生
                // Slot 9 starts with the same value as slot 8.
                allPatientInfo[9] = ModulePublic.DoctorName;//审核医生，默认医生
                allPatientInfo[10] = ModulePublic.current_patient.p_ClinicalDiagnosis;//临床诊断
                allPatientInfo[11] = ModulePublic.current_patient.p_symptom;//症状
                allPatientInfo[12] = ModulePublic.current_patient.p_MedicationSituation;//用药情况
                // The folder name joins ID, patient name and studyId with no separator, under
                // StartupPath\PICWCUT, and always points at image0001.jpg.
                allPatientInfo[13] = Application.StartupPath + @"\PICWCUT\" + ModulePublic.current_patient.ID + ModulePublic.current_patient.PatientName + ModulePublic.current_patient.studyId + @"\image0001.jpg";

                allPatientInfo[14] = ModulePublic.current_patient.studyId;//studyId
                allPatientInfo[15] = ModulePublic.ApplyID;//document表的ID
                return true;
            }
            catch (Exception e)
            {
                ShowMessage(e.Message.ToString(), "InitializationReportPatient_Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }
        }
        private void btnItemPrint_ItemClick(object sender, ItemClickEventArgs e)
        {
            // The menu item only forwards to the existing print button, so both run the same print
            // code.
            btnPrint.PerformClick();
        }

        private void btnItemAbout_ItemClick(object sender, ItemClickEventArgs e)
        {
            // Modal, so the form waits until the about dialog closes.
            frmAbout frm = new frmAbout();
            frm.ShowDialog();
        }

        private void btnCompress_ItemClick(object sender, ItemClickEventArgs e)
        {
            // Items in the pmRate popup carry their zoom name in Tag, for example "30s" or
            // "ZoomIn".
            if (e.Item is BarButtonItem)
            {
                // Down states are cleared only for a tagged item or for the "其他比例" caption. Other
                // items leave the current highlight alone.
                if ((e.Item as BarButtonItem).Tag != null || (e.Item as BarButtonItem).Caption == "其他比例")
                {

                    foreach (BarButtonItemLink obj in pmRate.ItemLinks)
                    {
                        (obj.Item as BarButtonItem).Down = false;
                    }
                }
                if ((e.Item as BarButtonItem).Tag != null)
                {
                    string szName = (e.Item as BarButtonItem).Tag.ToString();

                    // The caption changes only when the zoom succeeds. On failure the old caption
                    // stays, and the loop below highlights the previous preset again.
                    if (ChangeDisplayZoom(szName))
                    {
                        btnCompress.Caption = szName;
                    }
                }

                // Marks as Down the one item whose Tag equals the caption. A caption with no
                // matching Tag leaves nothing marked.
                foreach (BarButtonItemLink obj in pmRate.ItemLinks)
                {
                    if ((obj.Item as BarButtonItem).Tag != null)
                    {

                        if ((obj.Item as BarButtonItem).Tag.ToString() == btnCompress.Caption)
                        {
                            (obj.Item as BarButtonItem).Down = true;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Zooms to a dragged pixel span x1..x2 (ZoomIn) or triples the window around its centre
        /// (ZoomOut; x1 and x2 are not used). It then syncs the scrollbar but does not redraw.
        /// </summary>
        private void MoveChangeDisplayZoom(string szZoomName, long x1, long x2)
        {
            int istep = 0;
            long t = 0;
            long ix = 0;
            long imove = 0;
            // Clamps the drag's right end to the plot's right edge at disp_width + 100.
            x2 = x2 > disp_width + 100 ? disp_width + 100 : x2;
            switch (szZoomName)
            {
                case "ZoomIn":
                    // Centre sample of the dragged span. For example, with r_dataStart 0, length
                    // 10000, disp_width 1000 and x1 300, x2 498, the offset is (200 + 100) px, and
                    // 300/1000 × 10000 gives 3000.
                    ix = ModulePublic.r_dataStart + (long)(fdisplayDatalength * ((x1 - 100 + (x2 - x1 + 2) / 2.0) / disp_width));
                    // The new length keeps the span's share of the width: 10000 / (1000 / 200) =
                    // 2000 in that example.
                    long newlength2 = (long)(fdisplayDatalength / ((disp_width * 1.0) / (x2 - x1 + 2)));
                    // Below one sample per pixel the zoom is refused, and nothing changes, not
                    // even the scrollbar.
                    if (newlength2 < disp_width)
                    {
                        return;
                    }
                    fdisplayDatalength = newlength2;
                    // Whole samples per pixel, truncated, for the scrollbar's small step. The
                    // window is placed and the scroll range worked out from fdisplayDatalength.
                    istep = (int)((double)fdisplayDatalength / disp_width);
                    // Centres the new window on the span: 3000 - 2000 / 2 = 2000.
                    imove = ix - fdisplayDatalength / 2;
                    if (imove < 0)
                    {
                        imove = 0;
                    }
                    ModulePublic.r_dataStart = (int)imove;

                    // The last allowed start leaves a 10-sample margin at the end of pH_data[0].
                    t = ModulePublic.pH_data[0].Length - 10 - fdisplayDatalength;
                    break;
                case "ZoomOut":
                    ix = ModulePublic.r_dataStart + fdisplayDatalength / 2;
                    // Triples the window. It is capped below so it never passes the record minus
                    // the same 10-sample margin.
                    long newlength = Convert.ToInt64(fdisplayDatalength * 3);
                    if (newlength >= ModulePublic.pH_data[0].Length)
                    {
                        newlength = ModulePublic.pH_data[0].Length - 10;
                    }

                    fdisplayDatalength = newlength;
                    istep = (int)((double)fdisplayDatalength / disp_width);
                    imove = ix - fdisplayDatalength / 2;
                    if (imove < 0)
                    {
                        imove = 0;
                    }
                    ModulePublic.r_dataStart = (int)imove;
                    t = ModulePublic.pH_data[0].Length - 10 - fdisplayDatalength;
                    break;
                default:
                    break;
            }
            // The default case leaves t at 0, so an unknown name also lands here and resets the
            // start to 0.
            if (t <= 0)
            {
                ModulePublic.r_dataStart = 0;
                // As in ZoomAll, the scrollbar gets a range of 1.
                t = 1;
            }
            else if (ModulePublic.r_dataStart > t)
            {
                // Pulls the start back so the window does not run past the end of the data.
                ModulePublic.r_dataStart = (int)t;
            }
            // Updates HScrollBar1 from the adjusted start and range.
            FHcrollBarV(HScrollBar1, ModulePublic.r_dataStart, t, istep);
        }
        /// <summary>
        /// 波形显示压缩
        /// </summary>
        /// <param name="szZoomName"></param>
        /// <returns></returns>
        bool ChangeDisplayZoom(string szZoomName)
        {
            // Samples per pixel. It is used for the scrollbar step and to derive iShowRate below.
            double istep = 0;
            long t = 0;
            long imove = 0;
            // Only names containing "Zoom" switch the caption to "其他比例" and clear the preset
            // highlights. The timed presets keep theirs.
            if (szZoomName.Contains("Zoom"))
            {
                btnCompress.Caption = "其他比例";
                foreach (BarButtonItemLink obj in pmRate.ItemLinks)
                {
                    (obj.Item as BarButtonItem).Down = false;
                }
            }

            long icx;
            switch (szZoomName)
            {
                case "Zoom100":
                    {

                        // One pixel per Impedance_fz samples, so iShowRate becomes 1 below.
                        fdisplayDatalength = disp_width * ModulePublic.Impedance_fz;
                        istep = ModulePublic.Impedance_fz;
                        t = (ModulePublic.pH_data[0].Length - 10) - fdisplayDatalength;
                        // The centre is taken after the length is already replaced, so imove comes
                        // back to r_dataStart. The start is kept; it is only raised to 0 if
                        // negative.
                        icx = ModulePublic.r_dataStart + fdisplayDatalength / 2;
                        imove = icx - fdisplayDatalength / 2;
                        if (imove < 0)
                        {
                            imove = 0;
                        }
                        ModulePublic.r_dataStart = (int)imove;
                    }
                    break;
                case "ZoomAll":
                case "All":
                    {
                        // While THScrollBar_Add is enabled, full compression is refused with a
                        // message, and nothing changes.
                        if (THScrollBar_Add.Enabled == true)
                        {
                            ShowMessage("正在播放中，无法进行压缩!", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            return false;
                        }
                        // btnRun is disabled once the whole record is shown.
                        btnRun.Enabled = false;

                        ModulePublic.r_dataStart = 0;
                        fdisplayDatalength = (ModulePublic.pH_data[0].Length - 10);

                        istep = fdisplayDatalength / disp_width;

                        // Scroll range of 1, because the whole record fits and there is nothing to
                        // scroll.
                        t = 1;

                        break;
                    }
                case "ZoomIn":
                    {
                        // Halves the window around its current centre. For example, start 1000
                        // with length 8000 gives centre 5000, new length 4000 and start 3000.
                        icx = ModulePublic.r_dataStart + fdisplayDatalength / 2;

                        long newlength = Convert.ToInt64(fdisplayDatalength / 2);
                        // The floor is one sample per pixel. At the floor a message is shown, but
                        // the zoom still goes ahead and returns true.
                        if (newlength <= disp_width)
                        {
                            newlength = disp_width;
                            CommonHelper.ShowMessage("当前已经放大到最大", "信息提示");
                        }
                        fdisplayDatalength = newlength;
                        istep = fdisplayDatalength / disp_width;
                        imove = icx - fdisplayDatalength / 2;
                        if (imove < 0)
                        {
                            imove = 0;
                        }
                        ModulePublic.r_dataStart = (int)imove;

                        t = (ModulePublic.pH_data[0].Length - 10) - fdisplayDatalength;
                    }
                    break;
                case "ZoomOut":
                    {
                        long newlength = Convert.ToInt64(fdisplayDatalength * 2);
                        if (newlength >= ModulePublic.pH_data[0].Length)
                        {
                            // Caps the length at the whole record minus the 10-sample margin.
                            newlength = ModulePublic.pH_data[0].Length - 10;
                        }

                        // The centre is read before the length is replaced, so the window grows
                        // symmetrically around it.
                        icx = ModulePublic.r_dataStart + fdisplayDatalength / 2;
                        fdisplayDatalength = newlength;
                        istep = fdisplayDatalength / disp_width;
                        imove = icx - fdisplayDatalength / 2;
                        if (imove < 0)
                        {
                            imove = 0;
                        }
                        ModulePublic.r_dataStart = (int)imove;
                        t = (ModulePublic.pH_data[0].Length) - fdisplayDatalength-10;
                        break;
                    }
                case "30s":
                    // GetMax sets a window of Impedance_fz × 30 samples and returns the last
                    // allowed start. A negative value means the record is shorter than the window.
                    t = GetMax(30, ref istep);
                    break;
                case "1min":
                    t = GetMax(60, ref istep);
                    break;
                case "2min":
                    {
                        // From 2 min upward, each preset first checks Impedance_data_length
                        // against seconds × Impedance_fz and refuses shorter records with a
                        // message.
                        if (ModulePublic.Impedance_data_length < 120 * ModulePublic.Impedance_fz)
                        {
                            ShowMessage("检查时间小于2min，不允许该操作!", "信息提示", MessageBoxButtons.OK);
                            return false;
                        }
                        t = GetMax(120, ref istep);
                    }
                    break;
                case "5min":
                    {
                        if (ModulePublic.Impedance_data_length < 300 * ModulePublic.Impedance_fz)
                        {
                            ShowMessage("检查时间小于5min，不允许该操作!", "信息提示", MessageBoxButtons.OK);
                            return false;
                        }
                        t = GetMax(300, ref istep);
                    }
                    break;
                case "10min":
                    {
                        if (ModulePublic.Impedance_data_length < 600 * ModulePublic.Impedance_fz)
                        {
                            ShowMessage("检查时间小于10min，不允许该操作!", "信息提示", MessageBoxButtons.OK);
                            return false;
                        }
                        t = GetMax(600, ref istep);
                    }
                    break;
                case "15min":
                    {
                        if (ModulePublic.Impedance_data_length < 900 * ModulePublic.Impedance_fz)
                        {
                            ShowMessage("检查时间小于15min，不允许该操作!", "信息提示", MessageBoxButtons.OK);
                            return false;
                        }
                        t = GetMax(900, ref istep);
                    }
                    break;
                case "30min":
                    {
                        if (ModulePublic.Impedance_data_length < 1800 * ModulePublic.Impedance_fz)
                        {
                            ShowMessage("检查时间小于30min，不允许该操作!", "信息提示", MessageBoxButtons.OK);
                            return false;
                        }
                        t = GetMax(1800, ref istep);
                    }
                    break;
                case "1hour":
                    {
                        if (ModulePublic.Impedance_data_length < 3600 * ModulePublic.Impedance_fz)
                        {
                            ShowMessage("检查时间小于1小时，不允许该操作!", "信息提示", MessageBoxButtons.OK);
                            return false;
                        }
                        t = GetMax(3600, ref istep);
                    }
                    break;
                case "4hour":
                    {
                        if (ModulePublic.Impedance_data_length < 3600 * 4 * ModulePublic.Impedance_fz)
                        {
                            ShowMessage("检查时间小于4小时，不允许该操作!", "信息提示", MessageBoxButtons.OK);
                            return false;
                        }
                        t = GetMax(3600 * 4, ref istep);
                    }
                    break;
                default:
                    break;
            }
            // t < 0 means the window is longer than the usable data, so scrolling is collapsed to
            // a single position. The function reports false, and the view is not redrawn here.
            if (t < 0)
            {
                // A window longer than the usable data shows from the start and leaves the bar
                // with a range of 0.
                ModulePublic.r_dataStart = 0;
                t = 0;
                FHcrollBarV(HScrollBar1, ModulePublic.r_dataStart, t, istep);
                return false;
            }
            else
            {
                // A start past the last one allowed is pulled back, and the new scale is shown.
                if (ModulePublic.r_dataStart > t) ModulePublic.r_dataStart = (int)t;
                // Impedance_fz / samples-per-pixel gives the pixels drawn per Impedance_fz
                // samples. For example, Impedance_fz 100 and a 30s window on 1000 px give 3000
                // samples, istep 3 and iShowRate about 33.3.
                ModulePublic.iShowRate = (float)(ModulePublic.Impedance_fz / istep);
                // A non-positive rate is replaced by 1.
                if (ModulePublic.iShowRate <= 0) ModulePublic.iShowRate = 1;
                // The scrollbar is set before AddView and the refresh, so both read the final
                // r_dataStart.
                FHcrollBarV(HScrollBar1, ModulePublic.r_dataStart, t, istep);
                AddView();
                RefreshShowImpedance(true);
                return true;
            }
        }

        /// <summary>
        /// 强制
        /// </summary>
        private void RefreshShowImpedance(bool bRefresh = false)
        {
            // Acts only when clsCloud.iShowMode is 1 and P_data exists. Otherwise the call does
            // nothing.
            if (clsCloud.iShowMode == 1)
            {
                if (ModulePublic.P_data != null)
                {
                    // Row height per channel is the picture height minus 101 px, shared among
                    // RunChannels. For example, iWave_h 701 and 4 channels give 150.
                    int iHigh = Convert.ToInt32((double)(iWave_h - 1 - 100) / (double)ModulePublic.RunChannels);
                    ClsShowCloundImage.RefreshDataBufferShowImpedance(iHigh, ModulePublic.P_data, disp_width, fdisplayDatalength, bRefresh);
                }
            }
        }
        /// <summary>
        /// t is in seconds. The window becomes Impedance_fz × t samples, at least disp_width,
        /// centred on the old window's centre.
        /// </summary>
        private long GetMax(int t, ref double istep)
        {
            // The centre is read before fdisplayDatalength is replaced. For example, start 0 and
            // length 10000 give centre 5000. A 3000-sample window then starts at 3500.
            long icx = ModulePublic.r_dataStart + fdisplayDatalength / 2;
            long newlength = ModulePublic.Impedance_fz * t;
            if (newlength <= disp_width)
            {
                newlength = disp_width;
            }
            fdisplayDatalength = newlength;
            istep = fdisplayDatalength / disp_width;
            long imove = icx - fdisplayDatalength / 2;
            if (imove < 0)
            {
                imove = 0;
            }
            ModulePublic.r_dataStart = (int)imove;

            // The return value may be negative. ChangeDisplayZoom treats that as "window longer
            // than the data".
            long im = (ModulePublic.pH_data[0].Length - 10) - fdisplayDatalength;
            return im;
        }


        /// <summary>
        /// 横滚动条
        /// </summary>
        /// <param name="HSB"></param>
        /// <param name="lStartIndex"></param>
        /// <param name="lMaxLength"></param>
        /// <param name="istep"></param>
        private void FHcrollBarV(HScrollBar HSB, long lStartIndex, long lMaxLength, double istep)
        {
            try
            {
                // The start is clamped to the new maximum first, so the Value set below stays
                // inside the range.
                if (lStartIndex > lMaxLength)
                {
                    lStartIndex = lMaxLength;
                }
                ScrollBar vBar = HSB;
                // Minimum, then Maximum, then Value: a WinForms ScrollBar throws if Value falls
                // outside Minimum..Maximum.
                vBar.Minimum = 0;
                vBar.Maximum = (int)lMaxLength;
                vBar.Value = (int)lStartIndex;
                // The fractional step is truncated, so less than one sample per pixel gives a
                // SmallChange of 0.
                vBar.SmallChange = (int)istep;
            }
            catch (Exception)
            {
            }
        }

        private void PictureWave_MouseHover(object sender, EventArgs e)
        {
            // Editing modes (delete mark, measurement, baseline change) take a cross cursor first.
            // Zoom mode takes the default cursor, and plain viewing a hand.
            if ((bDeleteDataMark == true || ModulePublic.bGetMeaning == true) || bBaselineChangeMark)
            {
                PictureWave.Cursor = Cursors.Cross;
            }
            else if (zoomState)
            {
                PictureWave.Cursor = Cursors.Default;
            }
            else
            {
                PictureWave.Cursor = Cursors.Hand;
            }
        }

        private void PictureWave_MouseWheel(object sender, MouseEventArgs e)
        {
            // Each wheel notch shifts the window by one pixel's worth of samples, with a minimum
            // of 1.
            long istep = fdisplayDatalength / disp_width;
            if (istep < 1)
            {
                istep = 1;
            }

            // A positive Delta (wheel away from the user) moves forward in the record.
            if (e.Delta > 0)
            {
                ModulePublic.r_dataStart += (int)istep;
            }
            else
            {
                ModulePublic.r_dataStart -= (int)istep;
            }

            if (ModulePublic.r_dataStart <= 0)
            {
                ModulePublic.r_dataStart = 0;
            }
            else if (ModulePublic.r_dataStart > (ModulePublic.pH_data[0].Length - 1) - fdisplayDatalength)
            {
                ModulePublic.r_dataStart = Convert.ToInt32((ModulePublic.pH_data[0].Length - 1) - fdisplayDatalength);
            }

            // Only r_dataStart and the status text change here. The scrollbar is not updated in
            // this handler.
            string t = clsClass1.DataTime_ConverToStringSSI(ModulePublic.r_dataStart, "", ModulePublic.szDataVersion);
            tspStatusLabelTest.Caption = ModulePublic.r_dataStart + "    " + t;
        }

        /// <summary>
        /// 计算反酸
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        public void tspbtnCalReflux_Click(object sender, EventArgs e)
        {
            bool lFlag = false;
            // Channel choice depends on bPHRemote. When false, pH_data[1] is the primary channel
            // and pH_data[0] the second. When true, they swap.
            if (!ModulePublic.bPHRemote)
            {
                lFlag = clsClass1.CalRefluxIndex3(ModulePublic.pH_data[1], ref RlStart, ref RlEnd, ModulePublic.Impedance_fz);
            }
            else
            {
                lFlag = clsClass1.CalRefluxIndex3(ModulePublic.pH_data[0], ref RlStart, ref RlEnd, ModulePublic.Impedance_fz);
            }

            if (lFlag)
            {
                bCalReflux = true;
            }
            else
            {
                bCalReflux = false;
            }
            // The property calculation runs whether or not the index calculation succeeded, using
            // whatever RlStart and RlEnd now hold.
            bViewAcidRfProperty = clsClass1.CalAcidRefluxProperty(RlStart, RlEnd, ModulePublic.Impedance_fz);

            // A second pH channel is scanned into RlStart2/RlEnd2. Its return value is not
            // checked.
            if (ModulePublic.pH_channel_number > 1)
            {
                if (!ModulePublic.bPHRemote)
                {
                    clsClass1.CalRefluxIndex3(ModulePublic.pH_data[0], ref RlStart2, ref RlEnd2, ModulePublic.Impedance_fz);
                }
                else
                {
                    clsClass1.CalRefluxIndex3(ModulePublic.pH_data[1], ref RlStart2, ref RlEnd2, ModulePublic.Impedance_fz);
                }
            }
        }
        /// <summary>
        /// 波形区域鼠标移动
        /// </summary>
        /// <param name="e"></param>
        private void WaveMove(MouseEventArgs e)
        {
            // Pointer moves are handled only inside the plot, between the 100 px left margin and
            // r_right from the right edge.
            if (e.X > 100 & e.X < iWave_w - r_right)
            {
                int ChanTop, ChanBottom;
                int j;

                if (bIsStaticCursor)//固定
                {
                    if (mouse_down)
                    {
                        // While the button is held, the fixed reticle follows the pointer, one
                        // pixel to its left.
                        reticle_x = e.X - 1;
                    }
                    // VSplit is shown over the reticle band or during a reticle drag. Otherwise
                    // segment edges are hit-tested.
                    if ((e.X > reticle_x & e.X < (reticle_x + reticle_width + 1)) & (e.Y > reticle_y & e.Y < reticle_high) || mouse_down)
                    {
                        PictureWave.Cursor = Cursors.VSplit;
                    }
                    else
                    {
                        if (ModulePublic.sumImpedancePSPW != null)//查找分段
                        {
                            for (int k = 0; k < ModulePublic.sumImpedancePSPW.Length; k++)
                            {
                                if (!ModulePublic.sumImpedancePSPW[k].bSelected)
                                {
                                    continue;
                                }
                                long lPSPW_right, lPSPW_rigth1;
                                lPSPW_right = Convert.ToInt64(ModulePublic.sumImpedancePSPW[k].istart);
                                lPSPW_rigth1 = lPSPW_right + ModulePublic.sumImpedancePSPW[k].ilength;

                                // Samples per pixel. For example, length 10000 on 1000 px gives
                                // 10, so a segment start at 2500 with r_dataStart 2000 is drawn at
                                // x = 100 + 50 = 150.
                                double fStep = ((double)fdisplayDatalength / (double)disp_width);
                                long ix = 100 + Convert.ToInt32((lPSPW_right - ModulePublic.r_dataStart) / fStep);
                                long ix1 = 100 + Convert.ToInt32((lPSPW_rigth1 - ModulePublic.r_dataStart) / fStep);

                                // The pointer's x in the picture is compared with the edges,
                                // within ±2 px. During a drag the edge chosen earlier stays latched.
                                if ((ix - 2 < e.X && ix + 2 > e.X) || (bpspwdown == true && bpspwpositionLeft == true))
                                {
                                    ipspwposition = k;
                                    bpspwpositionLeft = true;
                                    break;
                                }
                                else
                                {
                                    // Both flags are reset for each segment that misses. Only the
                                    // segment where the loop breaks keeps its flag set.
                                    bpspwpositionLeft = false;
                                }
                                if ((ix1 - 2 < e.X && ix1 + 2 > e.X) || (bpspwdown == true && bpspwpositionRight == true))
                                {
                                    ipspwposition = k;
                                    bpspwpositionRight = true;
                                    break;
                                }
                                else
                                {
                                    bpspwpositionRight = false;
                                }
                            }
                        }
                        if (bpspwpositionLeft || bpspwpositionRight)
                        {
                            //光标
                            PictureWave.Cursor = Cursors.SizeWE;
                        }
                        else
                        {
                            //手
                            PictureWave.Cursor = Cursors.Hand;
                        }
                    }
                }
                else
                {
                    // With a free cursor, the reticle simply tracks the pointer.
                    reticle_x = e.X;
                }//上下反流鼠标移动
                ChanTop = 0;
                ChanBottom = 0;

                int ix2 = 0;

                // Without a pixel scale, ix2 stays 0.
                if (x_fpix == 0)
                {
                    ix2 = 0;
                }
                else
                {
                    // Sample index under the pointer. For example, x_fpix 10, xx_start 2000 and
                    // e.X 150 give (50 + 200) × 10 = 2500.
                    ix2 = Convert.ToInt32(((e.X - 100) + (xx_start / x_fpix)) * x_fpix);
                }

                // ret_start and ret_end hold pixel x positions of reflux edges per impedance
                // channel. Channel k occupies the band chan_h × k to chan_h × (k + 1).
                for (int k = 0; k <= ModulePublic.Impedance_channel_number - 1; k++)
                {
                    if (ret_start[k] != null && ret_end[k] != null)
                    {

                        ChanTop = Convert.ToInt32(chan_h * k);
                        ChanBottom = Convert.ToInt32(chan_h * (k + 1));
                        for (j = 0; j <= ret_start[k].Length - 1; j++)
                        {
                            // While shortDown is set, every marker matches, so the cursor stays
                            // SizeWE. ii, jj and type keep the marker chosen before the press
                            // (type 0 = start edge, 1 = end edge).
                            if ((e.X > ret_start[k][j] - 2 & e.X < ret_start[k][j] + 2 & e.Y > ChanTop & e.Y < ChanBottom) || shortDown)
                            {
                                PictureWave.Cursor = Cursors.SizeWE; //光标
                                if (shortDown == false)
                                {
                                    ii = k;
                                    jj = j;
                                    type = 0;
                                }
                            }
                        }
                        for (j = 0; j <= ret_end[k].Length - 1; j++)
                        {
                            if ((e.X > ret_end[k][j] - 2 & e.X < ret_end[k][j] + 2 & e.Y > ChanTop & e.Y < ChanBottom) || shortDown)
                            {
                                PictureWave.Cursor = Cursors.SizeWE;
                                if (shortDown == false)
                                {
                                    ii = k;
                                    jj = j;
                                    type = 1;
                                }
                            }
                        }
                    }
                }

                // During an edge drag the on-screen marker moves first. Then the matching reflux
                // record in m_ImpedanceReflux is rewritten in samples.
                if (shortDown)//修改鼠标

                {
                    if (type == 0)
                    {
                        if (jj < ret_start[ii].Length)
                        {
                            ret_start[ii][jj] = e.X - 1;
                        }
                    }
                    else if (type == 1)
                    {
                        if (jj < ret_end[ii].Length)
                        {
                            ret_end[ii][jj] = e.X - 1;
                        }
                    }
                    // The record is updated only while the start marker stays more than 2 px left
                    // of the end marker.
                    if (ret_start[ii][jj] < ret_end[ii][jj] - 2)
                    {
                        for (int k = 0; k <= ModulePublic.Impedance_channel_number - 1; k++)
                        {
                            if (ret_start[k] != null && ret_end[k] != null)
                            {

                                ChanTop = Convert.ToInt32(chan_h * k);
                                ChanBottom = Convert.ToInt32(chan_h * (k + 1));
                                for (j = 0; j <= ret_start[k].Length - 1; j++)
                                {
                                    if (ModulePublic.m_ImpedanceReflux[k] == null)
                                    {
                                        break;
                                    }
                                    // The dragged marker was just set to e.X - 1, so this hit test
                                    // normally finds it again. ret_length maps the marker to its
                                    // reflux record.
                                    if (e.X > ret_start[k][j] - 2 & e.X < ret_start[k][j] + 2 & e.Y > ChanTop & e.Y < ChanBottom)
                                    {
                                        if (ModulePublic.m_ImpedanceReflux[k] == null) return;
                                        // Moving a start edge shortens the length by the shift, so
                                        // the end sample stays put. For example, istart 1000,
                                        // length 500, ix2 1100 gives istart 1100, length 400.
                                        ModulePublic.m_ImpedanceReflux[k][ret_length[k][j]].ilength = ModulePublic.m_ImpedanceReflux[k][ret_length[k][j]].ilength - (int)(ix2 - ModulePublic.m_ImpedanceReflux[k][ret_length[k][j]].istart);
                                        ModulePublic.m_ImpedanceReflux[k][ret_length[k][j]].istart = ix2;
                                        return;

                                    }
                                }
                                for (j = 0; j <= ret_end[k].Length - 1; j++)
                                {
                                    if (ModulePublic.m_ImpedanceReflux[k] == null)
                                    {
                                        break;
                                    }
                                    // An end edge is accepted only if the pointer sample lies
                                    // after the record's start. The length is then the distance
                                    // between them.
                                    if ((e.X > ret_end[k][j] - 2 & e.X < ret_end[k][j] + 2 & e.Y > ChanTop & e.Y < ChanBottom)
                              & ix2 > ModulePublic.m_ImpedanceReflux[k][ret_length[k][j]].istart)
                                    {
                                        if (ModulePublic.m_ImpedanceReflux[k] == null) return;
                                        ModulePublic.m_ImpedanceReflux[k][ret_length[k][j]].ilength = Math.Abs(((int)ModulePublic.m_ImpedanceReflux[k][ret_length[k][j]].istart - ix2));
                                        return;

                                    }
                                }
                            }

                        }
                    }
                }

                // Resizes the selected segment ipspwposition by the edge latched in the hit test
                // above.
                if (bpspwdown)
                {
                    if (ModulePublic.sumImpedancePSPW != null)
                    {
                        if (ModulePublic.sumImpedancePSPW[ipspwposition].bSelected)
                        {
                            ChanTop = Convert.ToInt32(chan_h * 0);
                            ChanBottom = Convert.ToInt32(chan_h * ModulePublic.Impedance_channel_number);
                            long lPSPW_right, lPSPW_rigth1;
                            lPSPW_right = Convert.ToInt64(ModulePublic.sumImpedancePSPW[ipspwposition].istart);
                            lPSPW_rigth1 = lPSPW_right + ModulePublic.sumImpedancePSPW[ipspwposition].ilength;

                            double fStep = ((double)fdisplayDatalength / (double)disp_width);
                            long ix = 100 + Convert.ToInt32((lPSPW_right - ModulePublic.r_dataStart) / fStep);
                            long ix1 = 100 + Convert.ToInt32((lPSPW_rigth1 - ModulePublic.r_dataStart) / fStep);

                            {
                                if (bpspwpositionLeft)
                                {
                                    // A left-edge move keeps the right end fixed. For example,
                                    // istart 1000, length 500, ix2 1200 gives 300.
                                    int iWidthc = (int)(ModulePublic.sumImpedancePSPW[ipspwposition].ilength - (ix2 - ModulePublic.sumImpedancePSPW[ipspwposition].istart));
                                    // Segments shorter than 2 × Impedance_fz samples are refused,
                                    // and the edit is left as it was. With Impedance_fz 100, ix2
                                    // 1350 gives 150 and is rejected.
                                    if (iWidthc < ModulePublic.Impedance_fz * 2)
                                        return;
                                    ModulePublic.sumImpedancePSPW[ipspwposition].ilength = iWidthc;
                                    ModulePublic.sumImpedancePSPW[ipspwposition].istart = ix2;
                                }
                                else if (bpspwpositionRight)
                                {
                                    // A right-edge move keeps the start and sets the length to
                                    // reach the pointer sample.
                                    int iWidthc = (int)(ix2 - ModulePublic.sumImpedancePSPW[ipspwposition].istart);
                                    if (iWidthc < ModulePublic.Impedance_fz * 2)
                                        return;
                                    ModulePublic.sumImpedancePSPW[ipspwposition].ilength = iWidthc;
                                }



                            }
                        }
                    }
                }
                else
                {

                    {
                        if (bScreenMoveMouseDown)
                        {
                            // The offset is measured from the press point, not from the last move,
                            // and applied to the unchanged r_dataStart.
                            iScreenMove = e.X - pScreenDown.X;
                            // Right drags pan only when not at the start. Left drags pan only
                            // while the bar has room past Value + disp_width + 10.
                            if ((iScreenMove > 0 && HScrollBar1.Value > 0) || (iScreenMove < 0 && (HScrollBar1.Value + disp_width + 10) < HScrollBar1.Maximum))
                            {
                                double fStep = ((double)fdisplayDatalength / (double)disp_width);
                                // Pixels become samples. For example, fStep 10 and a 30 px right
                                // drag from start 5000 give 4700. Only HScrollBar1.Value is set
                                // here, clamped to 0..Maximum.
                                long fi1 = Convert.ToInt64((ModulePublic.r_dataStart - Convert.ToInt32((iScreenMove * fStep))));
                                if (fi1 < 0)
                                {
                                    fi1 = 0;
                                }
                                if (fi1 > HScrollBar1.Maximum)
                                {
                                    fi1 = HScrollBar1.Maximum;
                                }
                                HScrollBar1.Value = (int)fi1;
                                mouse_x = e.X;
                                mouse_y = e.Y;
                            }
                        }
                        bool Ssss = false;
                        int sport = 0;
                        if (AcidRefluxRect != null)
                        {
                            // The first reflux rectangle containing the pointer wins.
                            // iAcidRefluxIndex maps it to the entry in m_ARP.
                            for (int i1 = 0; i1 <= AcidRefluxRect.Length - 1; i1++)
                                if (AcidRefluxRect[i1].Contains(e.X, e.Y))
                                {
                                    Ssss = true;
                                    sport = iAcidRefluxIndex[i1];
                                    break;
                                }
                            if (Ssss)
                            {
                                string szs = "";
                                ToolTipShowContect(sport, ref szs);
                                // An empty string means ToolTipShowContect found nothing to show,
                                // so no tooltip appears.
                                if (!string.IsNullOrEmpty(szs))
                                {
                                    ToolTip1.Active = true;
                                    ToolTip1.ToolTipTitle = "反酸特性";
                                    ToolTip1.Show(szs, PictureWave, e.X, e.Y, 5000);
                                }
                            }
                            else
                            {
                                // Only a tooltip titled "反酸特性" is hidden here. The event-mark
                                // tooltip uses an empty title and is left alone.
                                if (ToolTip1.ToolTipTitle == "反酸特性")
                                {
                                    ToolTip1.Active = false;
                                }
                            }
                        }
                    }
                    // Event-mark names are checked only when no segment edge is being dragged.
                    ShowEventMarkName(e);
                }
            }
        }

        private void ShowEventMarkName(MouseEventArgs e)
        {
            if (eventMark == null) return;
            // On a hit, the name is shown with an empty title and the loop stops. Each earlier
            // mark that misses turns off a tooltip that has an empty title.
            for (int i1 = 0; i1 <= eventMark.Length - 1; i1++)
            {
                if (eventMark[i1].rectangle1.Contains(e.X, e.Y))
                {
                    ToolTip1.Active = true;
                    ToolTip1.ToolTipTitle = "";
                    ToolTip1.Show(eventMark[i1].szEventMarkName, PictureWave, e.X, e.Y, 5000);
                    break;
                }
                if (ToolTip1.ToolTipTitle == "")
                {
                    ToolTip1.Active = false;
                }
            }
        }

        /// <summary>
        /// 波形按钮移动
        /// 图像表移动时
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void PictureWave_MouseMove(object sender, MouseEventArgs e)
        {
            // Focus is taken on every move so wheel messages reach PictureWave.
            PictureWave.Focus();
            tspStatusLabelTest.Caption = e.X.ToString() + ":" + e.Y.ToString();
            if (zoomState)
            {
                if (bScreenMoveMouseDown)
                {
                    Point startP = new Point(mousedown_x1, 1);
                    // The drag end is clamped to the plot, 100 to disp_width + 100. The rectangle
                    // spans from the press x to that end in either direction.
                    int iend = e.X > disp_width + 100 ? disp_width + 100 : e.X < 100 ? 100 : e.X;
                    int posX = iend > startP.X ? startP.X : iend;
                    // iend is at least 100, so posY always comes out as 1.
                    int posY = iend > startP.Y ? startP.Y : iend;
                    int width = Math.Abs(iend - startP.X) + 1;
                    int height = iWave_h - 100 - 1 - 2;
                    rectMove = new Rectangle(posX, posY, width, height);
                    // Dragging right shows the zoom-in cursor, left the zoom-out cursor, and no
                    // movement the default one.
                    PictureWave.Cursor = (iend > startP.X) ? zoomInCursor : (iend < startP.X) ? zoomOutCursor : Cursors.Default;
                }
            }
            else if (ModulePublic.bGetMeaning)
            {
                if (mouse_down)
                {
                    Point startP = new Point(mousedown_x, 1);
                    int iend = e.X > disp_width + 100 ? disp_width + 100 : e.X < 100 ? 100 : e.X;
                    int posX = iend > startP.X ? startP.X : iend;
                    int posY = iend > startP.Y ? startP.Y : iend;
                    int width = Math.Abs(iend - startP.X) + 1;
                    int height = iWave_h - 100 - 1 - 2;
                    rectMove = new Rectangle(posX, posY, width, height);
                    PictureWave.Cursor = Cursors.Cross;
                }
            }
            else //原波型信号
            {
                if (bDeleteDataMark)
                {
                    PictureWave.Cursor = Cursors.Cross;
                    if (mouse_down)
                    {
                        int iend = e.X;
                        // The signed drag distance in pixels is stored, unclamped, for the
                        // delete-mark range.
                        iDeleteDataMarkMoveLength = iend - mousedown_x;
                    }
                }
                else if (bBaselineChangeMark)
                {
                    PictureWave.Cursor = Cursors.Cross;
                    if (mouse_down)
                    {
                        // The pH bands sit below all impedance channels. tmpY is their top, and
                        // channel is their total height.
                        int tmpY = (int)(chan_h * ModulePublic.Impedance_channel_number);
                        int channel = (int)(chan_h * ModulePublic.pH_channel_number);
                        if (e.Y < tmpY || e.Y > (tmpY + channel))
                        {
                            return;
                        }
                        // Snaps the baseline to the top of whichever pH band the pointer is in.
                        // For example, chan_h 100 with 4 impedance channels gives tmpY 400, so y
                        // 450 gives 400 and y 550 gives 500.
                        if (e.Y >= tmpY && e.Y <= tmpY + chan_h)
                        {
                            iBaselineY = (int)(tmpY);
                        }
                        else if (e.Y >= (tmpY + chan_h) && e.Y <= (tmpY + channel))
                        {
                            iBaselineY = tmpY + (int)(chan_h);
                        }
                        int iend = e.X;
                        iBaselineChangeMoveLength = iend - mousedown_x;
                    }
                }
                else
                    WaveMove(e);//波形线按钮移动
            }
        }

        /// <summary>
        /// 鼠标移动时
        /// </summary>
        /// <param name="inum"></param>
        /// <param name="strTxt"></param>
        private void ToolTipShowContect(int inum, ref string strTxt)
        {
            // On any early return, strTxt is left as the caller passed it, so no tooltip text is
            // produced.
            if (bViewAcidRfProperty == false) return;
            if (ModulePublic.m_ARP == null)
            {
                return;
            }
            if (inum >= ModulePublic.m_ARP.Length)
            {
                return;
            }
            int i = inum;
            // Lines are separated by a bare "\r". The last line is fixed text.
            strTxt = "序号:" + ModulePublic.m_ARP[i].iNumber.ToString();
            strTxt += "\r开始时间(HH:MM:SS):" + ModulePublic.m_ARP[i].lstartTime;
            strTxt += "\r反酸持续时间(秒):" + ModulePublic.m_ARP[i].lContinueSecond.ToString();
            strTxt += "\r反酸面积(S.ph):" + ModulePublic.m_ARP[i].fArea.ToString();
            strTxt += "\rpH最大值:" + ModulePublic.m_ARP[i].imaxPh.ToString();
            strTxt += "\rpH最小值:" + ModulePublic.m_ARP[i].iminPh.ToString();
            strTxt += "\rpH平均值:" + ModulePublic.m_ARP[i].iavePh.ToString();
            strTxt += "\r反酸症状关联性:(NA)";
        }
        private void HScrollBar1_Scroll(object sender, ScrollEventArgs e)
        {
            // Dragging the bar sets r_dataStart directly, so the bar value is a sample index here.
            ModulePublic.r_dataStart = HScrollBar1.Value;
            Label1.Text = ModulePublic.r_dataStart.ToString();
        }

        private void NumericX_ValueChanged(object sender, EventArgs e)
        {
            ModulePublic.display_x = Convert.ToInt32((float)NumericX.Value);
            // The bar is scaled by div samples per unit. LargeChange is added because a WinForms
            // scrollbar only reaches Maximum - LargeChange + 1. For example, length 10001,
            // NumericX 1000, div 10 and LargeChange 10 give Maximum 909, a top value of 900, and a
            // start of 9000.
            HScrollBar1.Maximum = Convert.ToInt32(((float)(Convert.ToDecimal(ModulePublic.pH_data_length - 1) - NumericX.Value) / div - 1) + HScrollBar1.LargeChange);
            HScrollBar1.Minimum = 0;
            ModulePublic.r_dataStart = Convert.ToInt32(HScrollBar1.Value * div);
        }

    }
}
