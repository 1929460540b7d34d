/*
 * Handles the plot form's mouse-wheel navigation between marks, its right-click menu actions, the
 * mean/max/min readout, data exclusion, baseline change and a one-shot moving-average filter. Most
 * state is shared through ModulePublic statics: the view start r_dataStart, the mark arrays, and
 * the sample and flag arrays. The form's own fields carry mode flags and the dragged selection
 * iDeStartIndex/iDeEndIndex. Every navigation step sets r_dataStart first, then passes it to
 * FHcrollBarV, then calls AddView. Baseline change takes two clicks: the first turns the mode on,
 * the second applies it. The ShowMessage overloads show their boxes through Invoke.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.IO;
using DevExpress.XtraEditors;
using System.Web;
using Model;
using Newtonsoft.Json;
using System.Linq;
using System.Xml;

namespace Impedance
{
    public partial class pHDisplayForm : DevExpress.XtraEditors.XtraForm
    {
        #region 滚轮调整
        /// <summary>
        /// Moves the view to the next mark (flag &gt;= 0) or the previous one (flag &lt; 0). The
        /// caption of btnFlagSelect picks which marks are searched. Each branch centres the chosen
        /// mark by setting r_dataStart to its start minus half the window, clamping at 0.
        /// </summary>
        private void ReluxChange(Int32 flag)
        {
            // Any caption containing 反流 needs the reflux analysis to have run (bRefluxState). The
            // event-mark and page captions skip this check.
            if (!ModulePublic.bRefluxState && ((DevExpress.XtraBars.BarItem)btnFlagSelect).Caption.Contains("反流"))
            {
                ShowMessage("还未进行反流分析，无法进行切换!", "提示...", MessageBoxButtons.OK);
                return;
            }
            if (((DevExpress.XtraBars.BarItem)btnFlagSelect).Caption == "全部反流")
            {
                // This mode searches both the pH acid refluxes (m_ARP) and the impedance refluxes,
                // so it gives up only when both arrays are null.
                if (ModulePublic.m_ARP == null && ModulePublic.sumImpedanceReflux == null)
                {
                    return;
                }


                // Backward search. iTemp stays -1 as the "nothing found" marker.
                if (flag < 0)
                {
                    float iTemp = -1;
                    if (ModulePublic.m_ARP != null)
                    {
                        // Scanning from the last entry down, a mark qualifies only if it ends at
                        // or before the view centre and does not overlap the flagged range
                        // [iFlagStartIndex, iFlagEndIndex). That range is the mark reached last
                        // time, so the same mark is not picked twice.
                        for (int i = ModulePublic.m_ARP.Length - 1; i >= 0; i--)
                        {
                            // View centre in samples. For example, r_dataStart 1000 with a
                            // 600-sample window gives 1300.
                            long iCurrent = ModulePublic.r_dataStart + fdisplayDatalength / 2; //当前中间值
                            long iStart = ModulePublic.m_ARP[i].iStart;
                            long iEnd = ModulePublic.m_ARP[i].iEnd;
                            if (iEnd > iCurrent || (!(iStart >= iFlagEndIndex || iEnd <= iFlagStartIndex)))
                            {
                                continue;
                            }
                            // Stores the candidate and moves the flagged range onto it, so the
                            // next wheel step excludes it.
                            if (iStart < iCurrent)
                            {
                                iTemp = iStart;
                                iFlagStartIndex = iStart;
                                iFlagEndIndex = iEnd;
                                break;
                            }
                        }
                    }
                    if (ModulePublic.sumImpedanceReflux != null)
                    {
                        // The overlap test here uses the flagged range, which the acid-reflux loop
                        // above may just have moved.
                        for (int i = ModulePublic.sumImpedanceReflux.Length - 1; i >= 0; i--)
                        {
                            long iCurrent = ModulePublic.r_dataStart + fdisplayDatalength / 2; //当前中间值
                            long iStart = ModulePublic.sumImpedanceReflux[i].istart;
                            long iEnd = ModulePublic.sumImpedanceReflux[i].istart + ModulePublic.sumImpedanceReflux[i].ilength;
                            if (iEnd > iCurrent || (!(iStart >= iFlagEndIndex || iEnd <= iFlagStartIndex)))
                            {
                                continue;
                            }
                            if (iStart < iCurrent)
                            {
                                // The impedance candidate replaces the acid one only if it starts
                                // later. The nearer of the two earlier marks therefore wins,
                                // although the flagged range may already hold the acid mark.
                                if (iStart > iTemp)
                                {
                                    iTemp = iStart;
                                    iFlagStartIndex = iStart;
                                    iFlagEndIndex = iEnd;
                                }

                                break;
                            }
                        }
                    }

                    if (iTemp >= 0)
                    {
                        // Centring example: a mark start of 5000 with a 600-sample window gives
                        // r_dataStart 4700.
                        ModulePublic.r_dataStart = (int)(iTemp - fdisplayDatalength / 2);
                        if (ModulePublic.r_dataStart < 0)
                        {
                            ModulePublic.r_dataStart = 0;
                        }
                        // Passes the new start to FHcrollBarV along with the scroll bar's current
                        // maximum and small change, then calls AddView. Every navigation branch
                        // ends with this pair.
                        FHcrollBarV(HScrollBar1, ModulePublic.r_dataStart, HScrollBar1.Maximum, HScrollBar1.SmallChange);
                        AddView();
                    }
                }
                else
                {
                    // Forward search. pH_data_length serves as the "nothing found" value, since
                    // any real start is below it.
                    long iTemp = ModulePublic.pH_data_length;
                    if (ModulePublic.m_ARP != null)
                    {
                        for (int i = 0; i < ModulePublic.m_ARP.Length; i++)
                        {
                            long iCurrent = ModulePublic.r_dataStart + fdisplayDatalength / 2; //当前中间值
                            long iStart = ModulePublic.m_ARP[i].iStart;
                            long iEnd = ModulePublic.m_ARP[i].iEnd;

                            // A forward candidate must start strictly after the centre and not
                            // overlap the flagged range. The first acid mark in array order that
                            // passes is taken.
                            if (iStart < iCurrent)
                            {
                                continue;
                            }
                            if (iStart >= iFlagEndIndex || iEnd <= iFlagStartIndex)
                            {
                                if (iStart > iCurrent)
                                {
                                    iTemp = iStart;
                                    iFlagStartIndex = iStart;
                                    iFlagEndIndex = iEnd;
                                    break;
                                }
                            }
                        }
                    }
                    if (ModulePublic.sumImpedanceReflux != null)
                    {
                        for (int i = 0; i < ModulePublic.sumImpedanceReflux.Length; i++)
                        {
                            long iCurrent = ModulePublic.r_dataStart + fdisplayDatalength / 2; //当前中间值
                            long iStart = ModulePublic.sumImpedanceReflux[i].istart;
                            long iEnd = ModulePublic.sumImpedanceReflux[i].istart + ModulePublic.sumImpedanceReflux[i].ilength;

                            if (iStart < iCurrent)
                            {
                                continue;
                            }
                            if (iStart >= iFlagEndIndex || iEnd <= iFlagStartIndex)
                            {
                                // An impedance mark is taken only if it starts before the acid
                                // candidate. While iTemp still holds the sentinel, any start below
                                // pH_data_length passes.
                                if (iStart > iCurrent && iStart < iTemp)
                                {
                                    iTemp = iStart;
                                    iFlagStartIndex = iStart;
                                    iFlagEndIndex = iEnd;
                                    break;
                                }
                            }
                        }
                    }


                    // Moves only when one of the loops replaced the sentinel.
                    if (iTemp < ModulePublic.pH_data_length)
                    {
                        ModulePublic.r_dataStart = (int)(iTemp - fdisplayDatalength / 2);
                        if (ModulePublic.r_dataStart < 0)
                        {
                            ModulePublic.r_dataStart = 0;
                        }
                        FHcrollBarV(HScrollBar1, ModulePublic.r_dataStart, HScrollBar1.Maximum, HScrollBar1.SmallChange);
                        AddView();
                    }
                }

            }
            else if (((DevExpress.XtraBars.BarItem)btnFlagSelect).Caption == "pH酸反流")
            {
                // This mode uses only acid-reflux start positions and no flagged range.
                if (ModulePublic.m_ARP == null)
                {
                    return;
                }

                if (flag < 0)
                {
                    for (int i = ModulePublic.m_ARP.Length - 1; i >= 0; i--)
                    {
                        long iCurrent = ModulePublic.r_dataStart + fdisplayDatalength / 2; //当前中间值
                        long iStart = ModulePublic.m_ARP[i].iStart;
                        if (iStart > iCurrent)
                        {
                            continue;
                        }
                        // A start exactly at the centre fails both tests, so the mark just centred
                        // is passed over. With start 5000 and window 600 the view begins at 4700,
                        // the centre is 5000, and the next step reaches the neighbour.
                        if (iStart < iCurrent)
                        {
                            ModulePublic.r_dataStart = (int)(iStart - fdisplayDatalength / 2);
                            if (ModulePublic.r_dataStart < 0)
                            {
                                ModulePublic.r_dataStart = 0;
                            }
                            FHcrollBarV(HScrollBar1, ModulePublic.r_dataStart, HScrollBar1.Maximum, HScrollBar1.SmallChange);
                            AddView();
                            break;
                        }
                    }
                }
                else
                {

                    for (int i = 0; i < ModulePublic.m_ARP.Length; i++)
                    {
                        long iCurrent = ModulePublic.r_dataStart + fdisplayDatalength / 2; //当前中间值
                        long iStart = ModulePublic.m_ARP[i].iStart;
                        if (iStart < iCurrent)
                        {
                            continue;
                        }
                        if (iStart > iCurrent)
                        {
                            ModulePublic.r_dataStart = (int)(iStart - fdisplayDatalength / 2);
                            if (ModulePublic.r_dataStart < 0)
                            {
                                ModulePublic.r_dataStart = 0;
                            }
                            FHcrollBarV(HScrollBar1, ModulePublic.r_dataStart, HScrollBar1.Maximum, HScrollBar1.SmallChange);
                            AddView();
                            break;
                        }
                    }

                }
            }
            else if (((DevExpress.XtraBars.BarItem)btnFlagSelect).Caption.Contains("反流"))
            {
                // The other reflux captions use the impedance refluxes.
                if (ModulePublic.sumImpedanceReflux == null)
                {
                    return;
                }
                if (flag < 0)
                {
                    for (int i = ModulePublic.sumImpedanceReflux.Length - 1; i >= 0; i--)
                    {
                        long iCurrent = ModulePublic.r_dataStart + fdisplayDatalength / 2; //当前中间值
                        long iStart = ModulePublic.sumImpedanceReflux[i].istart;
                        int iRefluxType = ModulePublic.sumImpedanceReflux[i].iRefluxType;

                        // A caption containing 液体 keeps only type 1 refluxes and one containing 混合
                        // keeps only type 3. Any other reflux caption accepts all types.
                        if (((DevExpress.XtraBars.BarItem)btnFlagSelect).Caption.Contains("液体") && iRefluxType != 1)
                        {
                            continue;
                        }
                        if (((DevExpress.XtraBars.BarItem)btnFlagSelect).Caption.Contains("混合") && iRefluxType != 3)
                        {
                            continue;
                        }
                        if (iStart > iCurrent)
                        {
                            continue;
                        }
                        if (iStart < iCurrent)
                        {
                            ModulePublic.r_dataStart = (int)(iStart - fdisplayDatalength / 2);
                            if (ModulePublic.r_dataStart < 0)
                            {
                                ModulePublic.r_dataStart = 0;
                            }
                            FHcrollBarV(HScrollBar1, ModulePublic.r_dataStart, HScrollBar1.Maximum, HScrollBar1.SmallChange);
                            AddView();
                            break;
                        }
                    }
                }
                else
                {
                    for (int i = 0; i < ModulePublic.sumImpedanceReflux.Length; i++)
                    {
                        long iCurrent = ModulePublic.r_dataStart + fdisplayDatalength / 2; //当前中间值
                        long iStart = ModulePublic.sumImpedanceReflux[i].istart;
                        int iRefluxType = ModulePublic.sumImpedanceReflux[i].iRefluxType;
                        if (((DevExpress.XtraBars.BarItem)btnFlagSelect).Caption.Contains("液体") && iRefluxType != 1)
                        {
                            continue;
                        }
                        if (((DevExpress.XtraBars.BarItem)btnFlagSelect).Caption.Contains("混合") && iRefluxType != 3)
                        {
                            continue;
                        }
                        if (iStart < iCurrent)
                        {
                            continue;
                        }
                        if (iStart > iCurrent)
                        {
                            ModulePublic.r_dataStart = (int)(iStart - fdisplayDatalength / 2);
                            if (ModulePublic.r_dataStart < 0)
                            {
                                ModulePublic.r_dataStart = 0;
                            }
                            FHcrollBarV(HScrollBar1, ModulePublic.r_dataStart, HScrollBar1.Maximum, HScrollBar1.SmallChange);

                            AddView();
                            break;
                        }
                    }
                }
            }
            else if (((DevExpress.XtraBars.BarItem)btnFlagSelect).Caption.Contains("事件标记"))
            {
                if (ModulePublic.Event_array == null)
                {
                    return;
                }
                if (flag < 0)
                {
                    for (int i = ModulePublic.Event_array.Length - 1; i >= 0; i--)
                    {
                        long iCurrent = ModulePublic.r_dataStart + fdisplayDatalength / 2; //当前中间值
                        // The event index is multiplied by Impedance_fz to give a sample position.
                        long iStart = ModulePublic.Event_array[i].index * ModulePublic.Impedance_fz;

                        if (iStart > iCurrent)
                        {
                            continue;
                        }
                        if (iStart < iCurrent)
                        {

                            ModulePublic.r_dataStart = (int)(iStart - fdisplayDatalength / 2);
                            // A computed start of exactly 0 shows the first-page message and does
                            // not move. A negative start is clamped to 0 and the view still moves.
                            if (ModulePublic.r_dataStart == 0)
                            {
                                CommonHelper.ShowMessage("当前已经是第一页", "信息提示");
                                return;
                            }
                            if (ModulePublic.r_dataStart < 0)
                            {
                                ModulePublic.r_dataStart = 0;
                            }
                            FHcrollBarV(HScrollBar1, ModulePublic.r_dataStart, HScrollBar1.Maximum, HScrollBar1.SmallChange);
                            AddView();

                            break;
                        }
                    }
                }
                else
                {
                    for (int i = 0; i < ModulePublic.Event_array.Length; i++)
                    {
                        long iCurrent = ModulePublic.r_dataStart + fdisplayDatalength / 2; //当前中间值
                        long iStart = ModulePublic.Event_array[i].index * ihz;

                        if (iStart < iCurrent)
                        {
                            continue;
                        }
                        if (iStart > iCurrent)
                        {
                            ModulePublic.r_dataStart = (int)(iStart - fdisplayDatalength / 2);
                            if (ModulePublic.r_dataStart < 0)
                            {
                                ModulePublic.r_dataStart = 0;
                            }

                            FHcrollBarV(HScrollBar1, ModulePublic.r_dataStart, HScrollBar1.Maximum, HScrollBar1.SmallChange);
                            AddView();
                            break;
                        }
                    }
                }
            }
            else if (((DevExpress.XtraBars.BarItem)btnFlagSelect).Caption.Contains("翻页"))
            {
                // Page mode steps by one whole window length.
                Int64 iDisplay = fdisplayDatalength;

                if (flag < 0)
                {
                    if (ModulePublic.r_dataStart <= 0)
                    {
                        CommonHelper.ShowMessage("当前已经是第一页", "信息提示");
                        return;
                    }

                    // Example: r_dataStart 400 with a 600-sample window gives -200, which is
                    // clamped to 0.
                    Int64 iCopyStart = ModulePublic.r_dataStart - iDisplay;
                    if (iCopyStart <= 0)
                    {
                        iCopyStart = 0;
                    }

                    ModulePublic.r_dataStart = (int)iCopyStart;
                    FHcrollBarV(HScrollBar1, ModulePublic.r_dataStart, HScrollBar1.Maximum, HScrollBar1.SmallChange);
                    AddView();

                }
                else
                {
                    Int64 iCopyStart = ModulePublic.r_dataStart + iDisplay;
                    Int64 iCopyEnd = 0;
                    // The last page is the one that ends at the last impedance sample. With 10000
                    // samples and a 600 window it starts at 9400.
                    if (ModulePublic.r_dataStart == (int)(ModulePublic.Impedance_data_length - iDisplay))
                    {
                        CommonHelper.ShowMessage("当前已经是最后一页", "信息提示");
                        return;
                    }
                    // A step past the end snaps to that last full window instead of showing a
                    // partial page.
                    if (iCopyStart >= ModulePublic.Impedance_data_length)
                    {
                        ModulePublic.r_dataStart = (int)(ModulePublic.Impedance_data_length - iDisplay);
                    }
                    else
                    {
                        ModulePublic.r_dataStart = (int)iCopyStart;
                    }
                    FHcrollBarV(HScrollBar1, ModulePublic.r_dataStart, HScrollBar1.Maximum, HScrollBar1.SmallChange);
                    AddView();
                }
            }
        }
        #endregion

        #region 右键菜单

        /// <summary>
        /// 云图显示
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnShowMode_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Toggles clsCloud.iShowMode between 0 and 1. Both buttons' captions name the mode the
            // next click switches to. RefreshShowImpedance(true) runs only when entering mode 1.
            if (clsCloud.iShowMode == 0)
            {
                clsCloud.iShowMode = 1;
                ((DevExpress.XtraBars.BarItem)btnShowMode).Caption = "波形图";
                ((DevExpress.XtraBars.BarItem)btnCloud).Caption = "波形图";
                RefreshShowImpedance(true);
            }
            else
            {
                clsCloud.iShowMode = 0;
                ((DevExpress.XtraBars.BarItem)btnShowMode).Caption = "云图";
                ((DevExpress.XtraBars.BarItem)btnCloud).Caption = "云图";
            }
        }

        /// <summary>
        /// Makes the cursor items behave like radio buttons: btnStaticCorsor and every link in
        /// pmCorsor are released, then the clicked item is pressed. The item's Tag picks the
        /// cursor: 1 clears both flags, 2 selects the PSPW cursor, and anything else, including a
        /// non-button item that leaves flag at 0, selects the static cursor.
        /// </summary>
        private void btnCursor_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            int flag = 0;
            if (e.Item is DevExpress.XtraBars.BarButtonItem)
            {
                btnStaticCorsor.Down = false;
                // Convert.ToInt32 turns a null Tag into 0 and throws on a non-numeric string.
                flag = Convert.ToInt32((e.Item as DevExpress.XtraBars.BarButtonItem).Tag);
                btnCursor.Caption = (e.Item as DevExpress.XtraBars.BarButtonItem).Caption;
                foreach (var item in pmCorsor.ItemLinks)
                {
                    ((DevExpress.XtraBars.BarBaseButtonItem)(item as DevExpress.XtraBars.BarButtonItemLink).Item).Down = false;
                }
                if (!(e.Item as DevExpress.XtraBars.BarButtonItem).Down)
                {
                    (e.Item as DevExpress.XtraBars.BarButtonItem).Down = true;
                }
            }
            if (flag == 1)
            {
                bIsStaticCursor = false;
                bIsPSPWCursor = false;
            }
            else if (flag == 2)
            {
                bIsStaticCursor = false;
                bIsPSPWCursor = true;
            }
            else
            {
                bIsStaticCursor = true;
                bIsPSPWCursor = false;
            }
        }


        private void btnFileVersions_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            frmFileVersions fileVersions = new frmFileVersions();
            fileVersions.ShowDialog();
        }

        private void btnMean_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // The reentry guard keeps a second click from opening another meanForm while one is in
            // use.
            if (ModulePublic.bGetMeaning) //如果已经在取均值中，直接返回
            {
                return;
            }
            // Leaves baseline and zoom modes and resets the delete selection before entering mean
            // mode.
            bBaselineChangeMark = false;
            zoomState = false;
            IniDeleteDataFunction();
            // Covers the pixel span from 0 to Width - 100 - r_right. This is the same 100-pixel
            // left offset that AddPSPW subtracts from select_x.
            GetMaxMeanMin(0, PictureWave.Width - 100 - r_right);
            rectMove = new Rectangle(0, 0, 0, 0);
            // Stays true until other code clears it. BaselineChange_Click does so.
            ModulePublic.bGetMeaning = true;
            PictureWave.Cursor = Cursors.Cross;
            ModulePublic.iMeanRefresh = true;
            frmMean = new meanForm();
            frmMean.Left = 105;
            frmMean.TopMost = true;
            frmMean.Show();
        }

        private void tspDeleteCurrentData_Click(object sender, EventArgs e)
        {
            DoInvalidData(true);
        }

        /// <summary>
        /// 执行数据排除
        /// </summary>
        /// <param name="bInvalid">数据是否有效</param>
        private void DoInvalidData(bool bInvalid)
        {
            // Marks each whole second inside the dragged selection with bInvalid.
            // tspDeleteCurrentData passes true and its cancel item passes false. A selection with
            // no end, a negative start or zero drag length is ignored.
            long iTemp = 0;
            if (iDeEndIndex <= 0 || iDeStartIndex < 0 || iDeleteDataMarkMoveLength == 0)
            {
                return;
            }
            // A right-to-left drag is swapped into start < end.
            if (iDeEndIndex < iDeStartIndex)
            {
                iTemp = iDeStartIndex;
                iDeStartIndex = iDeEndIndex;
                iDeEndIndex = iTemp;
            }
            if (iDeEndIndex > ModulePublic.Impedance_data_length)
            {
                iDeEndIndex = ModulePublic.Impedance_data_length;
            }
            if (iDeStartIndex < 0)
            {
                iDeStartIndex = 0;
            }
            // Selections that begin within the first fInvalidAnalysisBeforeTimes minutes are
            // refused. For 5 minutes at 50 Hz that limit is 15000 samples.
            if (iDeStartIndex > ModulePublic.fInvalidAnalysisBeforeTimes * 60 * ModulePublic.Impedance_fz)
            {
                for (int i = 0; i < ModulePublic.Impedance_data_length; i++)
                {
                    if (i > iDeStartIndex && i < iDeEndIndex)
                    {
                        // Only samples strictly between the ends that fall on a second boundary
                        // set a flag. At 50 Hz, a selection from 100 to 260 sets seconds 3, 4 and
                        // 5 (samples 150, 200, 250).
                        if (i % ModulePublic.Impedance_fz == 0) //判断是否是秒的分界点
                        {
                            int iTemp1 = i / ModulePublic.Impedance_fz;
                            ModulePublic.Invalid_data[iTemp1] = bInvalid;
                        }
                    }
                }
            }
            else
            {
                ShowMessage("前" + ModulePublic.fInvalidAnalysisBeforeTimes.ToString() + "分钟记录默认不参与分析，不需要进行排除操作!", "提示...", MessageBoxButtons.OK);
            }
            // Resets the selection state whichever branch ran.
            IniDeleteDataFunction();
        }

        private void btnDelPspw_Click(object sender, EventArgs e)
        {
            // The four-argument ShowMessage returns the user's choice through Invoke.
            if (ShowMessage("确定要删除该PSPW标记?", "操作提示", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) == DialogResult.OK)
            {
                if (ModulePublic.sumImpedancePSPW != null)
                {
                    for (int i = 0; i < ModulePublic.sumImpedancePSPW.Length; i++)
                    {
                        // Only the first selected PSPW is hidden. Its entry stays in the array
                        // with bflag and bShow cleared.
                        if (ModulePublic.sumImpedancePSPW[i].bSelected)
                        {
                            ModulePublic.sumImpedancePSPW[i].bflag = false;
                            ModulePublic.sumImpedancePSPW[i].bShow = false;
                            break;
                        }
                    }
                }
                else
                {
                    ShowMessage("PSPW标记不存在", "提示");
                }
            }
        }

        /// <summary>
        /// Before the menu opens, enables items from the current state, then picks which items are
        /// visible. Delete-data mode shows only the tspDeleteCurrentData items, baseline mode shows
        /// only tsbBaselineChange, and delete mode takes precedence.
        /// </summary>
        private void cmsInput_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (ModulePublic.sumImpedancePSPW == null || (from t in ModulePublic.sumImpedancePSPW where t.bSelected select t).Count() == 0)
            {
                btnDelPspw.Enabled = false;
            }
            else
            {
                btnDelPspw.Enabled = true;
            }

            // Deleting events is offered only when at least one event has bflag set.
            if (ModulePublic.Event_array == null || (from t in ModulePublic.Event_array where t.bflag select t).Count() == 0)
            {
                delEvent.Enabled = false;
            }
            else
            {
                delEvent.Enabled = true;
            }

            if (!bDeleteDataMark || iDeleteDataMarkMoveLength == 0)
            {
                tspDeleteCurrentData.Enabled = false;
                tspDeleteCurrentDataCancel.Enabled = false;
            }
            else
            {
                tspDeleteCurrentData.Enabled = true;
                tspDeleteCurrentDataCancel.Enabled = true;
            }

            // In normal mode all items are shown, except that the PSPW items are hidden when there
            // are no impedance channels. The filter and baseline items follow the ModulePublic
            // switches, and their separator shows if either is on.
            for (int i = 0; i < cmsInput.Items.Count; i++)
            {
                if (bDeleteDataMark)
                {
                    if (cmsInput.Items[i].Name.Contains("tspDeleteCurrentData"))
                    {
                        cmsInput.Items[i].Visible = true;
                    }
                    else
                    {
                        cmsInput.Items[i].Visible = false;
                    }
                }
                else if (bBaselineChangeMark)
                {
                    if (cmsInput.Items[i].Name.Contains("tsbBaselineChange"))
                    {
                        cmsInput.Items[i].Visible = true;
                    }
                    else
                    {
                        cmsInput.Items[i].Visible = false;
                    }
                }
                else
                {
                    cmsInput.Items[i].Visible = true;
                    if (ModulePublic.Impedance_channel_number == 0)
                    {
                        btnAddPspw.Visible = false;
                        btnDelPspw.Visible = false;
                        toolStripMenuItem3.Visible = false;
                    }
                    tsbMoveFilter.Visible = ModulePublic.bMoveFilterWindows;
                    tsbBaselineChange.Visible = ModulePublic.bBaselineChange;
                    toolStripSeparator1.Visible = ModulePublic.bMoveFilterWindows || ModulePublic.bBaselineChange;
                }
            }

            // Once the filter has run, the menu item stays disabled. tsbMoveFilter_Click also
            // returns early in that case.
            tsbMoveFilter.Enabled = !bMoveFiltered;
        }

        private void btnAddPspw_Click(object sender, EventArgs e)
        {
            //判断当前鼠标位置下面是否有反流标记
            //当前的反流向前推30秒钟的位置
            AddPSPW();
        }
        /// <summary>
        /// 添加一个PSPW
        /// </summary>
        private void AddPSPW()
        {
            // Adds a PSPW at the right-click position, tied to a reflux that ended within the 30 s
            // before it.
            bool bHas = false;
            bool bRefluxHas = false;
            // Converts the click pixel to a sample. A 3000-sample window over 600 pixels is 5
            // samples per pixel, so select_x 250 with r_dataStart 1000 gives (250 - 100) * 5 +
            // 1000 = 1750.
            double iDataMove = ((double)fdisplayDatalength / (double)disp_width);
            double iNo = (select_x - 100) * iDataMove + ModulePublic.r_dataStart;//右键点击位置值
            if (ModulePublic.sumImpedancePSPW != null)
            {
                for (int i = 0; i < ModulePublic.sumImpedancePSPW.Length; i++)
                {
                    if (!ModulePublic.sumImpedancePSPW[i].bflag)
                    {
                        continue;
                    }
                    Int64 iStart = Convert.ToInt64(ModulePublic.sumImpedancePSPW[i].istart);
                    Int64 iEnd = iStart + ModulePublic.sumImpedancePSPW[i].ilength;
                    // Any active PSPW whose range, widened by 2 s on each side, contains the click
                    // blocks the add.
                    if (iNo < iEnd + ModulePublic.Impedance_fz * 2 && iNo > iStart - ModulePublic.Impedance_fz * 2)
                    {
                        bHas = true;
                        break;
                    }
                }
            }
            if (!bHas)
            {
                if (ModulePublic.sumImpedanceReflux == null || ModulePublic.sumImpedanceReflux.Length == 0)
                {
                    ShowMessage("反流标记不存在，请确认", "提示");
                }
                else
                {
                    int ic = 0;
                    for (int i = 0; i < ModulePublic.sumImpedanceReflux.Length; i++)
                    {
                        // Takes the first flagged and shown reflux whose end lies strictly between
                        // 30 s before the click and the click itself.
                        if (ModulePublic.sumImpedanceReflux[i].bflag && ModulePublic.sumImpedanceReflux[i].bShow)
                        {
                            Int64 iEnd = ModulePublic.sumImpedanceReflux[i].istart + ModulePublic.sumImpedanceReflux[i].ilength;
                            if (iEnd > iNo - ModulePublic.Impedance_fz * 30 && iEnd < iNo)
                            {
                                bRefluxHas = true;
                                ic = i;
                                break;
                            }
                        }

                    }
                    if (!bRefluxHas)
                    {
                        ShowMessage("该位置30s内不存在反流标记，请确认", "提示");
                    }
                    else
                    {
                        // The PSPW slot shares its index with the matching reflux. The new mark is
                        // 6 s wide and centred on the cursor; at 50 Hz with iNo 10000 it gives
                        // start 9850 and length 300. Before any PSPW analysis there are no slots
                        // yet, so one is made for each reflux.
                        if (ModulePublic.sumImpedancePSPW == null) ModulePublic.sumImpedancePSPW = new ModulePublic.ImpedancePSPW[ModulePublic.sumImpedanceReflux.Length];
                        // The PSPW array can be shorter than the reflux array, so the reflux index
                        // is checked before use.
                        if (ic < ModulePublic.sumImpedancePSPW.Length)
                        {
                            ModulePublic.sumImpedancePSPW[ic].bflag = true;
                            ModulePublic.sumImpedancePSPW[ic].bShow = true;
                            ModulePublic.sumImpedancePSPW[ic].istart = (long)(iNo - ModulePublic.Impedance_fz * 3);
                            ModulePublic.sumImpedancePSPW[ic].ilength = ModulePublic.Impedance_fz * 6;
                            ModulePublic.sumImpedancePSPW[ic].iRefluxNo = ModulePublic.sumImpedanceReflux[ic].iRefluxNo;
                            ModulePublic.sumImpedancePSPW[ic].bManualAnalysed = true;
                            ModulePublic.sumImpedancePSPW[ic].bSelected = false;
                            ModulePublic.sumImpedancePSPW[ic].fBaselineValue = 0;
                        }
                    }
                }
            }
            else
            {
                ShowMessage("PSPW标记已存在，请确认", "提示");
            }
        }


        private void tspDeleteCurrentDataCancel_Click(object sender, EventArgs e)
        {
            DoInvalidData(false);
        }
        #endregion

        #region 获取最大最小均值
        /// <summary>
        /// 获取均值
        /// </summary>
        /// <param name="iStart">起始</param>
        /// <param name="iEnd">终止</param>
        private void GetMaxMeanMin(int iStart, int iEnd)
        {
            // Turns a pixel span into a sample span, then stores max, mean and min for each
            // running channel. The array is reallocated whenever its length differs from
            // RunChannels.
            if (ModulePublic.meanMaxMinData == null || ModulePublic.meanMaxMinData.Length != ModulePublic.RunChannels)
            {
                ModulePublic.meanMaxMinData = new ModulePublic.MeanMaxMinData[ModulePublic.RunChannels];
            }

            double iDataMove = ((double)fdisplayDatalength / (double)disp_width);
            // Uses the same samples-per-pixel scale as AddPSPW, offset by the view start.
            double iMeanStart = ModulePublic.r_dataStart + iStart * iDataMove;
            double iMeanEnd = ModulePublic.r_dataStart + iEnd * iDataMove;

            if (iMeanEnd >= ModulePublic.pH_data[0].Length)
            {
                // The end is limited by the length of the first pH channel.
                iMeanEnd = ModulePublic.pH_data[0].Length - 1; //如果时间已经超过帧头的情况下，改为固定值
            }
            // Times carry milliseconds when the window is shorter than an hour of samples; at 50
            // Hz that means under 180000.
            bool bAddMilSecond = fdisplayDatalength < 3600 * ModulePublic.Impedance_fz;
            ModulePublic.meanMaxMinDataStart = clsClass1.DataTime_ConverToStringSSI((long)iMeanStart, "RealTime", ModulePublic.szDataVersion, false, bAddMilSecond);
            ModulePublic.meanMaxMinDataEnd = clsClass1.DataTime_ConverToStringSSI((long)iMeanEnd, "RealTime", ModulePublic.szDataVersion, false, bAddMilSecond);

            for (int i = 0; i < ModulePublic.RunChannels; i++)
            {
                ModulePublic.meanMaxMinData[i].fMax = 0;
                ModulePublic.meanMaxMinData[i].fMean = 0;
                ModulePublic.meanMaxMinData[i].fMin = 0;
                // The length truncates the difference. A start of 1000.4 and an end of 1600.9 copy
                // 600 values from index 1000.
                float[] fTemp = new float[(int)(iMeanEnd - iMeanStart)];
                // Indexes below Impedance_channel_number read P_data. The rest read pH_data,
                // shifted down by the impedance channel count.
                if (i < ModulePublic.Impedance_channel_number)
                {
                    Array.Copy(ModulePublic.P_data[i], (int)iMeanStart, fTemp, 0, (int)(iMeanEnd - iMeanStart));
                }
                else
                {
                    Array.Copy(ModulePublic.pH_data[i - ModulePublic.Impedance_channel_number], (int)iMeanStart, fTemp, 0, (int)(iMeanEnd - iMeanStart));
                }
                // An empty copy leaves all three values at zero.
                if (fTemp != null && fTemp.Count() > 0)
                {
                    ModulePublic.meanMaxMinData[i].fMax = fTemp.Max();
                    ModulePublic.meanMaxMinData[i].fMean = fTemp.Average();
                    ModulePublic.meanMaxMinData[i].fMin = fTemp.Min();
                }

            }
        }
        #endregion

        #region 基线变换生成报告参数
        //基线变换生成报告参数
        private bool xmlParamLoad()
        {
            // Reads the report settings file for the current catheter type. RbImpedanceBool ends
            // true if any item named RH5 or RH6 has fieldBool true, and only when impedance
            // channels exist. A missing file or any exception returns false.
            string strPath = Path.Combine(Application.StartupPath, "Report\\Report_" + ModulePublic.MedPICatheter.sCatheterType + ".xml");
            if (!File.Exists(strPath))
            {
                return false;
            }
            try
            {
                RbImpedanceBool = false;
                XmlDocument doc = new XmlDocument();
                // A null resolver stops XmlDocument from fetching external DTDs or entities.
                doc.XmlResolver = null;

                doc.Load(strPath);
                XmlNodeReader reader = new XmlNodeReader(doc);
                string strName = "";
                while (!reader.EOF)
                {
                    reader.Read();

                    switch (reader.NodeType)
                    {
                        case XmlNodeType.Element:
                            strName = reader.Name;
                            switch (strName)
                            {
                                case "item":
                                    string fieldName = reader.GetAttribute("fieldName");
                                    // bool.Parse accepts only true/false text, case-insensitive. A
                                    // missing attribute yields null, which throws and is caught
                                    // below.
                                    bool fieldBool = bool.Parse(reader.GetAttribute("fieldBool"));

                                    if (fieldName == "RH5" || fieldName == "RH6")
                                    {
                                        RbImpedanceBool = (RbImpedanceBool || fieldBool) && ModulePublic.Impedance_channel_number > 0;
                                    }
                                    break;
                                default:
                                    break;
                            }
                            break;
                    }
                }
                reader.Close();
                return true;
            }
            catch (Exception ex)
            {
                return false;
            }
        }
        #endregion

        #region 消息框
        /// <summary>
        /// Each overload runs MessageBox.Show on the form's UI thread through Invoke and blocks the
        /// caller until the box is closed. Invoke needs the form's handle to exist.
        /// </summary>
        public void ShowMessage(string msg)
        {
            this.Invoke(new MessageBoxShow(MessageBoxShow_F), new object[] { msg });
        }
        private void ShowMessage(string msg, string flag)
        {
            this.Invoke(new MessageBoxShow2(MessageBoxShow_F2), new object[] { msg, flag });
        }

        private void ShowMessage(string msg, string flag, MessageBoxButtons ok)
        {
            this.Invoke(new MessageBoxShow3(MessageBoxShow_F3), new object[] { msg, flag, ok });
        }

        private System.Windows.Forms.DialogResult ShowMessage(string msg, string flag, MessageBoxButtons ok, MessageBoxIcon icon)
        {
            return (System.Windows.Forms.DialogResult)this.Invoke(new MessageBoxShow4(MessageBoxShow_F4), new object[] { msg, flag, ok, icon });
        }

        /// <summary>
        /// Fixed caption and an OK button. Used by the one-argument overload.
        /// </summary>
        private System.Windows.Forms.DialogResult MessageBoxShow_F(string msg)
        {
            return System.Windows.Forms.MessageBox.Show(msg, "提示信息", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
        }

        private System.Windows.Forms.DialogResult MessageBoxShow_F2(string msg, string flag)
        {
            return System.Windows.Forms.MessageBox.Show(msg, flag, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
        }
        #endregion

        #region 基线变换
        /// <summary>
        /// 基线变换
        /// </summary>
        private void BaselineChange_Click(object sender, EventArgs e)
        {
            // The first click only enters baseline-change mode, cancelling mean and delete modes.
            // The next click opens baselineChangeForm and applies the result.
            ModulePublic.bGetMeaning = false;
            bDeleteDataMark = false;
            if (!bBaselineChangeMark)
            {
                bBaselineChangeMark = true;
            }
            else
            {
                baselineChangeForm bfm = new baselineChangeForm();
                bfm.ShowDialog();
                float fBaseLine = bfm.fBaseLine;
                float fRate = bfm.fRate;
                bfm.Dispose();
                // A baseline of zero or less skips the change, but the mode is still reset.
                if (fBaseLine > 0)
                {
                    doBaselineChange(fBaseLine, fRate);
                }
                IniBaselineChangeFunction();
            }
        }
        /// <summary>
        /// 基线数据处理
        /// </summary>
        /// <param name="fBaseLine"></param>
        /// <param name="fRate"></param>
        private void doBaselineChange(float fBaseLine, float fRate)
        {
            int fChannel = 0;
            long iTemp = 0;
            // Uses the same selection fields as data exclusion, but clamps the end to
            // pH_data_length and requires a baseline drag length.
            if (iDeEndIndex <= 0 || iDeStartIndex < 0 || iBaselineChangeMoveLength == 0)
            {
                return;
            }
            if (iDeEndIndex < iDeStartIndex)
            {
                iTemp = iDeStartIndex;
                iDeStartIndex = iDeEndIndex;
                iDeEndIndex = iTemp;
            }
            if (iDeEndIndex > ModulePublic.pH_data_length)
            {
                iDeEndIndex = ModulePublic.pH_data_length;
            }
            if (iDeStartIndex < 0)
            {
                iDeStartIndex = 0;
            }

            //首先确定需要修改的基线的通道，
            int iXa = (int)(chan_h * ModulePublic.Impedance_channel_number);
            fChannel = 0;
            // pH channel 0 is used unless there are two pH channels and the dragged line sits at
            // chan_h times the impedance channel count. In that case channel 1 is changed.
            if (ModulePublic.pH_channel_number == 2)
            {//如果是两通道的,且拖动的基线在pH1的下面，则表示需要修改pH1的基线
                if (iBaselineY == iXa)
                {
                    fChannel = 1;
                }
            }
            //获取当前最后相差的差值
            float[] fTemp = new float[iDeEndIndex - iDeStartIndex];
            Array.Copy(ModulePublic.pH_data[fChannel], iDeStartIndex, fTemp, 0, iDeEndIndex - iDeStartIndex);

            // Shifts the selection so its average lands on fBaseLine, then scales each point's
            // distance from the baseline by fRate percent. With average 6 and base 4, dif is 2, so
            // a point of 7 at 50% becomes 4 + (7 - 2 - 4) * 0.5 = 4.5.
            float fAverage = fTemp.Average();//获取平均值
            fTemp = null;
            float fDif = fAverage - fBaseLine;

            for (int i = 0; i < ModulePublic.pH_data_length; i++)
            {
                // Only points strictly inside are rewritten. The start sample counts toward the
                // average but keeps its value.
                if (i > iDeStartIndex && i < iDeEndIndex)
                {
                    ModulePublic.pH_data[fChannel][i] = fBaseLine + ((ModulePublic.pH_data[fChannel][i] - fDif - fBaseLine) * fRate / 100);
                }
            }
        }
        #endregion

        #region 滑动滤波
        /// <summary>
        /// One-shot moving average of length iMoveFilterWindowlength, kept as a running sum per
        /// channel. Impedance results go into P_data, so Impedance_data is unchanged.
        /// </summary>
        private void tsbMoveFilter_Click(object sender, EventArgs e)
        {
            if (bMoveFiltered)
            {
                return;
            }
            if (ShowMessage("确定要执行滑动滤波吗", "询问", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
            {
                int itemp = ModulePublic.iMoveFilterWindowlength;
                float[] th = new float[ModulePublic.Impedance_channel_number];
                #region 阻抗数据滑动滤波
                for (int k = 0; k <= ModulePublic.Impedance_channel_number - 1; k++)
                {
                    th[k] = 0;
                    // Seeds each sum with samples 0 to w-1.
                    for (int i = 0; i < ModulePublic.iMoveFilterWindowlength; i++)
                    {
                        th[k] = th[k] + ModulePublic.Impedance_data[k][i];
                    }
                }
                for (int k = 0; k <= ModulePublic.Impedance_channel_number - 1; k++)
                {
                    for (int j = itemp; j < ModulePublic.Impedance_data_length - itemp; j++)
                    {
                        // Each step drops j-w and adds j, so output j is the mean of samples j-w+1
                        // to j. With w = 3, output 3 averages samples 1 to 3. Samples before w and
                        // from length-w on keep their previous values.
                        th[k] = th[k] - ModulePublic.Impedance_data[k][j - itemp] + ModulePublic.Impedance_data[k][j];

                        ModulePublic.P_data[k][j] = th[k] / ModulePublic.iMoveFilterWindowlength;
                    }
                }
                #endregion
                #region PH数据滑动滤波
                // pH results are written back into pH_data itself, so the sums slide over a copy
                // of the unfiltered values.
                th = new float[ModulePublic.pH_channel_number];
                for (int k = 0; k <= ModulePublic.pH_channel_number - 1; k++)
                {
                    th[k] = 0;
                    for (int i = 0; i < ModulePublic.iMoveFilterWindowlength; i++)
                    {
                        th[k] = th[k] + ModulePublic.pH_data[k][i];
                    }
                }
                for (int k = 0; k <= ModulePublic.pH_channel_number - 1; k++)
                {
                    float[] raw = (float[])ModulePublic.pH_data[k].Clone();
                    for (int j = itemp; j < ModulePublic.pH_data_length - itemp; j++)
                    {
                        th[k] = th[k] - raw[j - itemp] + raw[j];
                        ModulePublic.pH_data[k][j] = th[k] / ModulePublic.iMoveFilterWindowlength;
                    }
                }
                #endregion
                // Records that the filter ran. Both the click handler and the menu opening check
                // this flag.
                bMoveFiltered = true;
            }
        }
        #endregion
    }
}
