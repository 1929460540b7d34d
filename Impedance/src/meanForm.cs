/*
 * Shows the maximum, mean and minimum of each channel for a selected time range, taken from shared
 * ModulePublic fields. A 200 ms timer polls ModulePublic.iMeanRefresh, which the waveform's
 * mouse-up sets after computing a new range, and rebuilds the list once per request. Closing the
 * window stops polling and leaves mean-picking mode.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Impedance
{
    /// <summary>
    /// 均值窗口：显示所选时间段内各通道的最大值、均值和最小值
    /// </summary>
    public class meanForm : DevExpress.XtraEditors.XtraForm
    {
        internal Label lblTime;
        internal ListView lvMean;
        private Timer tmRefresh;
        private System.ComponentModel.IContainer components = null;

        public meanForm()
        {
            InitializeComponent();
        }

        private void tmRefresh_Tick(object sender, EventArgs e)
        {
            if (!ModulePublic.iMeanRefresh) return;
            // The flag is cleared before rebuilding, so each request refreshes the list once.
            ModulePublic.iMeanRefresh = false;
            ShowMeanData();
        }

        /// <summary>
        /// 刷新均值数据：阻抗通道在前，pH通道在后
        /// </summary>
        public void ShowMeanData()
        {
            lblTime.Text = "时间：" + ModulePublic.meanMaxMinDataStart + " — " + ModulePublic.meanMaxMinDataEnd;
            lvMean.Items.Clear();
            // The time label and cleared list still update when there is no data.
            if (ModulePublic.meanMaxMinData == null) return;
            for (int i = 0; i < ModulePublic.meanMaxMinData.Length; i++)
            {
                // Impedance rows come first. With 2 impedance channels, index 2 is labelled pH1.
                // Impedance values are shown as integers and pH values with two decimals.
                bool bImpedance = i < ModulePublic.Impedance_channel_number;
                string sFormat = bImpedance ? "0" : "0.00";
                ListViewItem item = new ListViewItem(bImpedance ? "Z" + (i + 1).ToString() + "(Ω)" : "pH" + (i - ModulePublic.Impedance_channel_number + 1).ToString());
                item.SubItems.Add(ModulePublic.meanMaxMinData[i].fMax.ToString(sFormat));
                item.SubItems.Add(ModulePublic.meanMaxMinData[i].fMean.ToString(sFormat));
                item.SubItems.Add(ModulePublic.meanMaxMinData[i].fMin.ToString(sFormat));
                lvMean.Items.Add(item);
            }
        }

        private void meanForm_FormClosed(object sender, FormClosedEventArgs e)
        {
            tmRefresh.Enabled = false;
            // Clearing this flag stops the waveform from treating cross-cursor drags as mean
            // selections.
            ModulePublic.bGetMeaning = false;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.lblTime = new System.Windows.Forms.Label();
            this.lvMean = new System.Windows.Forms.ListView();
            this.tmRefresh = new System.Windows.Forms.Timer(this.components);
            this.SuspendLayout();
            //
            // lblTime
            //
            this.lblTime.Dock = System.Windows.Forms.DockStyle.Top;
            this.lblTime.Name = "lblTime";
            this.lblTime.Size = new System.Drawing.Size(330, 24);
            this.lblTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            //
            // lvMean
            //
            this.lvMean.Columns.Add("通道", 80);
            this.lvMean.Columns.Add("最大值", 80);
            this.lvMean.Columns.Add("均值", 80);
            this.lvMean.Columns.Add("最小值", 80);
            this.lvMean.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lvMean.FullRowSelect = true;
            this.lvMean.GridLines = true;
            this.lvMean.Name = "lvMean";
            this.lvMean.View = System.Windows.Forms.View.Details;
            //
            // tmRefresh
            //
            this.tmRefresh.Enabled = true;
            this.tmRefresh.Interval = 200;
            this.tmRefresh.Tick += new System.EventHandler(this.tmRefresh_Tick);
            //
            // meanForm
            //
            this.ClientSize = new System.Drawing.Size(330, 230);
            this.Controls.Add(this.lvMean);
            this.Controls.Add(this.lblTime);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = "meanForm";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Top = 150;
            this.Text = "最大值/均值/最小值";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.meanForm_FormClosed);
            this.ResumeLayout(false);
        }
    }
}
