/*
 * Lets the user set the upper and lower display limits held in ModulePublic.BRect, for one
 * selected channel or for every channel of the same kind. Channels below
 * ModulePublic.Impedance_channel_number are handled as impedance (Ohms) channels and the rest as
 * pH channels, and each kind has its own clamping ranges. Load finds the channel whose
 * bLeftMouseDown flag is set, keeps its index in n and sets both track bars from it. The scroll
 * handlers, preset buttons and check boxes then write track bar values back into BRect. Load calls
 * ClsData.SetAdjustOhmsParameter(true) before copying bAllChannle and bAutoAdjust into the check
 * boxes, and closing copies them back before calling it with false.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using Microsoft.VisualBasic.CompilerServices;
using System.Data.SqlClient;
using Model;
namespace Impedance
{
[Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
public class frmAdjustOhms : DevExpress.XtraEditors.XtraForm
{
    private ClsData clsClass1;
    internal System.Windows.Forms.Label Label1;
    internal System.Windows.Forms.Label Label2;
    internal System.Windows.Forms.TrackBar TrackBar1;
    internal System.Windows.Forms.TrackBar TrackBar2;
    internal System.Windows.Forms.Label Label3;
    internal System.Windows.Forms.Label Label4;
    internal System.Windows.Forms.CheckBox ckbAllChanel;
    internal System.Windows.Forms.CheckBox ckbAutoAdjust;
    private System.Windows.Forms.Button btn3000;
    private System.Windows.Forms.Button btn5000;
    /// <summary>
    /// Upper clamp for impedance maxima, and the value Load gives TrackBar1.Maximum for impedance
    /// channels.
    /// </summary>
    private int iMaxImpandence = 20000; //最大阻抗
    /// <summary>
    /// Index into BRect of the channel being edited. It stays 0 if no channel has bLeftMouseDown
    /// set when Load runs.
    /// </summary>
    private int n = 0; //记录当前选中的通道;
    private System.ComponentModel.Container components = null;
    public frmAdjustOhms() : base()
    {
        InitializeComponent();
    }
    public void frmAdjustOhms_Load(object sender, System.EventArgs e)
    {
        int i;
        int iMax;
        int iMin;
        this.clsClass1 = new ClsData();
        if (ModulePublic.RunChannels <= 1)
        {
            MessageBox.Show("系统性错误");
            this.Close();
        }
        int loopTo = ModulePublic.RunChannels - 1;
        for (i = 0; i <= loopTo; i++)
        {
            iMax = 0;
            iMin = 0;
            // pH branch: the max bar runs 7–14 and the min bar 0–6. For example, MaxValue 16
            // becomes 14 and MaxValue 5 becomes 7. MinValue 9 becomes 6, while values below 6 pass
            // unchanged.
            if (ModulePublic.BRect[i].bLeftMouseDown && i >= ModulePublic.Impedance_channel_number)
            {
                this.TrackBar1.Maximum = 14;
                this.TrackBar1.Minimum = 7;
                this.TrackBar1.TickFrequency = 1;
                this.TrackBar2.Maximum = 6;
                this.TrackBar2.Minimum = 0;
                this.TrackBar2.TickFrequency = 1;
                this.Label1.Text = "Max pH";
                this.Label2.Text = "Min pH";
                iMax = ModulePublic.BRect[i].MaxValue < 7 ? 7 : ModulePublic.BRect[i].MaxValue > 14 ? 14 : ModulePublic.BRect[i].MaxValue;
                iMin = ModulePublic.BRect[i].MinValue > 6 ? 6 : ModulePublic.BRect[i].MinValue;
            }
            // Impedance branch: the max is clamped to 2000..iMaxImpandence and the min is capped
            // at 1000 with no lower bound. For example, MaxValue 25000 becomes 20000 and MinValue
            // 1500 becomes 1000.
            if (i < ModulePublic.Impedance_channel_number)
            {
                this.Label1.Text = "Max Ohms";
                this.Label2.Text = "Min Ohms";
                this.TrackBar1.Maximum = this.iMaxImpandence;
                iMax = ModulePublic.BRect[i].MaxValue < 2000 ? 2000 : ModulePublic.BRect[i].MaxValue > this.iMaxImpandence ? this.iMaxImpandence : ModulePublic.BRect[i].MaxValue;
                iMin = ModulePublic.BRect[i].MinValue > 1000 ? 1000 : ModulePublic.BRect[i].MinValue;
            }
            // Only the first channel with bLeftMouseDown is used. The break ends the search, so n
            // and the track bars describe that channel.
            if (ModulePublic.BRect[i].bLeftMouseDown)
            {
                this.TrackBar1.Value = iMax;
                this.TrackBar2.Value = iMin;
                n = i;
                break;
            }
        }

        // When this returns false, both options are forced off before they are shown in the check
        // boxes.
        if (!clsClass1.SetAdjustOhmsParameter(true))
        {
            ModulePublic.bAllChannle = false;
            ModulePublic.bAutoAdjust = false;
        }
        this.ckbAllChanel.Checked = ModulePublic.bAllChannle;
        this.ckbAutoAdjust.Checked = ModulePublic.bAutoAdjust;
        this.Label3.Text = TrackBar1.Value.ToString();
        this.Label4.Text = TrackBar2.Value.ToString();
    }

    public void TrackBar1_Scroll(object sender, System.EventArgs e)
    {
        // While auto adjust is checked, manual changes are not written to BRect.
        if (!ckbAutoAdjust.Checked)
        {
            if (n < ModulePublic.RunChannels)
            {
                ModulePublic.BRect[n].MaxValue = TrackBar1.Value;
                this.Label3.Text = TrackBar1.Value.ToString();
            }
            // All-channels mode copies the value to every channel of the same kind as n. These are
            // the pH channels Impedance_channel_number..RunChannels-1 or the impedance channels
            // 0..Impedance_channel_number-1.
            if (ckbAllChanel.Checked)
            {
                if (n >= ModulePublic.Impedance_channel_number)
                {
                    for (int i = ModulePublic.Impedance_channel_number; i < ModulePublic.RunChannels; i += 1)
                    {
                        ModulePublic.BRect[i].MaxValue = TrackBar1.Value;
                    }
                }
                else
                {
                    for (int i = 0; i < ModulePublic.Impedance_channel_number; i += 1)
                    {
                        ModulePublic.BRect[i].MaxValue = TrackBar1.Value;
                    }
                }
            }
        }
    }
    /// <summary>
    /// Same as TrackBar1_Scroll, but it writes MinValue and Label4.
    /// </summary>
    public void TrackBar2_Scroll(object sender, System.EventArgs e)
    {
        if (!ckbAutoAdjust.Checked)
        {
            if (n < ModulePublic.RunChannels)
            {
                ModulePublic.BRect[n].MinValue = TrackBar2.Value;
                this.Label4.Text = TrackBar2.Value.ToString();
            }
            if (ckbAllChanel.Checked)
            {
                if (n >= ModulePublic.Impedance_channel_number)
                {
                    for (int i = ModulePublic.Impedance_channel_number; i < ModulePublic.RunChannels; i += 1)
                    {
                        ModulePublic.BRect[i].MinValue = TrackBar2.Value;
                    }
                }
                else
                {
                    for (int i = 0; i < ModulePublic.Impedance_channel_number; i += 1)
                    {
                        ModulePublic.BRect[i].MinValue = TrackBar2.Value;
                    }
                }
            }
        }
    }

    /// <summary>
    /// Checking this box disables the manual controls and derives limits from the recorded data.
    /// Unchecking it only re-enables the controls and leaves the derived limits in BRect.
    /// </summary>
    private void ckbAutoAdjust_CheckedChanged(object sender, System.EventArgs e)
    {

        int iMax;
        int iMin;
        if (ckbAutoAdjust.Checked)
        {
            TrackBar1.Enabled = false;
            TrackBar2.Enabled = false;
            btn3000.Enabled = false;
            btn5000.Enabled = false;

            if (ckbAllChanel.Checked)
            {
                if (n >= ModulePublic.Impedance_channel_number)
                {
                    for (int i = ModulePublic.Impedance_channel_number; i < ModulePublic.RunChannels; i += 1)
                    {
                        // pH_data starts at 0 for the first pH channel, hence the offset. For
                        // example, with Impedance_channel_number 4, channel 6 reads pH_data[2].
                        // The peak is truncated to int and clamped to 7..14, and the low is capped
                        // at 6.
                        iMax = (int)(ModulePublic.pH_data[i - ModulePublic.Impedance_channel_number]).Max();
                        iMax = iMax < 7 ? 7 : iMax > 14 ? 14 : iMax;
                        ModulePublic.BRect[i].MaxValue = iMax;
                        iMin = (int)(ModulePublic.pH_data[i - ModulePublic.Impedance_channel_number]).Min();
                        iMin = iMin > 6 ? 6 : iMin;
                        ModulePublic.BRect[i].MinValue = iMin;
                        // Only the selected channel's limits are pushed to the track bars and
                        // labels. The other channels change in BRect alone.
                        if (i == n)
                        {
                            this.TrackBar1.Value = ModulePublic.BRect[i].MaxValue;
                            this.TrackBar2.Value = ModulePublic.BRect[i].MinValue;
                            this.Label3.Text = TrackBar1.Value.ToString();
                            this.Label4.Text = TrackBar2.Value.ToString();
                        }
                    }
                }
                else
                {
                    for (int i = 0; i < ModulePublic.Impedance_channel_number; i += 1)
                    {
                        // P_data uses the same channel indices as BRect. For example, a peak of
                        // 1200 becomes 2000, a peak of 30000 becomes 20000, and a low of 1500
                        // becomes 1000.
                        iMax = (int)(ModulePublic.P_data[i]).Max();
                        iMax = iMax < 2000 ? 2000 : iMax > this.iMaxImpandence ? this.iMaxImpandence : iMax;
                        ModulePublic.BRect[i].MaxValue = iMax;
                        iMin = (int)(ModulePublic.P_data[i]).Min();
                        iMin = iMin > 1000 ? 1000 : iMin;
                        ModulePublic.BRect[i].MinValue = iMin;
                        if (i == n)
                        {
                            this.TrackBar1.Value = ModulePublic.BRect[i].MaxValue;
                            this.TrackBar2.Value = ModulePublic.BRect[i].MinValue;
                            this.Label3.Text = TrackBar1.Value.ToString();
                            this.Label4.Text = TrackBar2.Value.ToString();
                        }
                    }
                }
            }
            else
            {
                // Single-channel mode applies the same clamping to channel n only.
                if (n >= ModulePublic.Impedance_channel_number)
                {
                    iMax = (int)(ModulePublic.pH_data[n - ModulePublic.Impedance_channel_number]).Max();
                    iMax = iMax < 7 ? 7 : iMax > 14 ? 14 : iMax;
                    ModulePublic.BRect[n].MaxValue = iMax;
                    iMin = (int)(ModulePublic.pH_data[n - ModulePublic.Impedance_channel_number]).Min();
                    iMin = iMin > 6 ? 6 : iMin;
                    ModulePublic.BRect[n].MinValue = iMin;
                    TrackBar1.Value = ModulePublic.BRect[n].MaxValue;
                    TrackBar2.Value = ModulePublic.BRect[n].MinValue;
                }
                else
                {
                    iMax = (int)(ModulePublic.P_data[n]).Max();
                    iMax = iMax < 2000 ? 2000 : iMax > this.iMaxImpandence ? this.iMaxImpandence : iMax;
                    ModulePublic.BRect[n].MaxValue = iMax;
                    iMin = (int)(ModulePublic.P_data[n]).Min();
                    iMin = iMin > 1000 ? 1000 : iMin;
                    ModulePublic.BRect[n].MinValue = iMin;
                    TrackBar1.Value = ModulePublic.BRect[n].MaxValue;
                    TrackBar2.Value = ModulePublic.BRect[n].MinValue;
                }

                this.Label3.Text = TrackBar1.Value.ToString();
                this.Label4.Text = TrackBar2.Value.ToString();
            }

        }
        else
        {
            TrackBar1.Enabled = true;
            TrackBar2.Enabled = true;
            btn3000.Enabled = true;
            btn5000.Enabled = true;
        }
    }

    private void frmAdjustOhms_FormClosing(object sender, FormClosingEventArgs e)
    {
        // The check box states are written back to ModulePublic before
        // SetAdjustOhmsParameter(false) is called. A false result shows a retry message, but
        // closing is not cancelled.
        ModulePublic.bAllChannle = ckbAllChanel.Checked;
        ModulePublic.bAutoAdjust = ckbAutoAdjust.Checked;
        if (!clsClass1.SetAdjustOhmsParameter(false))
        {
            MessageBox.Show("参数设置存储异常，请重试");
        }
    }
    private void btn3000_Click(object sender, EventArgs e)
    {
        // The presets act only on impedance channels and only in manual mode. Setting Value in
        // code does not raise Scroll, so the handlers are called directly to update BRect and the
        // labels. The minimum is set to 0.
        if (!ckbAutoAdjust.Checked && n < ModulePublic.Impedance_channel_number)
        {
            TrackBar1.Value = 3000;
            TrackBar1_Scroll(null, null);
            TrackBar2.Value = 0;
            TrackBar2_Scroll(null, null);
        }
    }

    /// <summary>
    /// Same as btn3000_Click, but with a 5000 ceiling.
    /// </summary>
    private void btn5000_Click(object sender, EventArgs e)
    {
        if (!ckbAutoAdjust.Checked && n < ModulePublic.Impedance_channel_number)
        {
            TrackBar1.Value = 5000;
            TrackBar1_Scroll(null, null);
            TrackBar2.Value = 0;
            TrackBar2_Scroll(null, null);
        }
    }

    /// <summary>
    /// Re-applies the current track bar values, so turning all-channels on spreads them at once to
    /// the other channels of the same kind. Turning it off rewrites only channel n.
    /// </summary>
    private void ckbAllChanel_CheckedChanged(object sender, EventArgs e)
    {
        TrackBar1_Scroll(null,null);
        TrackBar2_Scroll(null, null);
    }

    [System.Diagnostics.DebuggerNonUserCode()]
    protected override void Dispose(bool disposing)
    {
        try
        {
            // The finally block makes base.Dispose run even if disposing the designer container
            // throws.
            if (disposing && components != null)
            {
                components.Dispose();
            }
        }
        finally
        {
            base.Dispose(disposing);
        }
    }

    /// <summary>
    /// Designer layout. Load replaces some of these initial ranges depending on the selected
    /// channel's kind.
    /// </summary>
    [System.Diagnostics.DebuggerStepThrough()]
    private void InitializeComponent()
    {
        this.Label1 = new System.Windows.Forms.Label();
        this.Label2 = new System.Windows.Forms.Label();
        this.TrackBar1 = new System.Windows.Forms.TrackBar();
        this.TrackBar2 = new System.Windows.Forms.TrackBar();
        this.Label3 = new System.Windows.Forms.Label();
        this.Label4 = new System.Windows.Forms.Label();
        this.ckbAllChanel = new System.Windows.Forms.CheckBox();
        this.ckbAutoAdjust = new System.Windows.Forms.CheckBox();
        this.btn3000 = new System.Windows.Forms.Button();
        this.btn5000 = new System.Windows.Forms.Button();
        ((System.ComponentModel.ISupportInitialize)this.TrackBar1).BeginInit();
        ((System.ComponentModel.ISupportInitialize)this.TrackBar2).BeginInit();
        this.SuspendLayout();
        //
        // Label1
        //
        this.Label1.AutoSize = true;
        this.Label1.Location = new System.Drawing.Point(14, 28);
        this.Label1.Name = "Label1";
        this.Label1.Size = new System.Drawing.Size(63, 14);
        this.Label1.TabIndex = 0;
        this.Label1.Text = "Max Ohms";
        //
        // Label2
        //
        this.Label2.AutoSize = true;
        this.Label2.Location = new System.Drawing.Point(14, 87);
        this.Label2.Name = "Label2";
        this.Label2.Size = new System.Drawing.Size(60, 14);
        this.Label2.TabIndex = 1;
        this.Label2.Text = "Min Ohms";
        //
        // TrackBar1
        //
        this.TrackBar1.Location = new System.Drawing.Point(83, 23);
        this.TrackBar1.Maximum = 10000;
        this.TrackBar1.Minimum = 2000;
        this.TrackBar1.Name = "TrackBar1";
        this.TrackBar1.Size = new System.Drawing.Size(548, 45);
        this.TrackBar1.TabIndex = 2;
        this.TrackBar1.TickFrequency = 800;
        this.TrackBar1.Value = 5000;
        this.TrackBar1.Scroll += new System.EventHandler(this.TrackBar1_Scroll);
        //
        // TrackBar2
        //
        this.TrackBar2.Location = new System.Drawing.Point(83, 83);
        this.TrackBar2.Maximum = 2000;
        this.TrackBar2.Minimum = -2000;
        this.TrackBar2.Name = "TrackBar2";
        this.TrackBar2.Size = new System.Drawing.Size(548, 45);
        this.TrackBar2.SmallChange = 100;
        this.TrackBar2.TabIndex = 3;
        this.TrackBar2.TickFrequency = 100;
        this.TrackBar2.Value = 300;
        this.TrackBar2.Scroll += new System.EventHandler(this.TrackBar2_Scroll);
        //
        // Label3
        //
        this.Label3.AutoSize = true;
        this.Label3.Location = new System.Drawing.Point(638, 28);
        this.Label3.Name = "Label3";
        this.Label3.Size = new System.Drawing.Size(42, 14);
        this.Label3.TabIndex = 4;
        this.Label3.Text = "Label3";
        //
        // Label4
        //
        this.Label4.AutoSize = true;
        this.Label4.Location = new System.Drawing.Point(638, 87);
        this.Label4.Name = "Label4";
        this.Label4.Size = new System.Drawing.Size(42, 14);
        this.Label4.TabIndex = 5;
        this.Label4.Text = "Label4";
        //
        // ckbAllChanel
        //
        this.ckbAllChanel.AutoSize = true;
        this.ckbAllChanel.Location = new System.Drawing.Point(706, 12);
        this.ckbAllChanel.Name = "ckbAllChanel";
        this.ckbAllChanel.Size = new System.Drawing.Size(74, 18);
        this.ckbAllChanel.TabIndex = 6;
        this.ckbAllChanel.Text = "全部通道";
        this.ckbAllChanel.UseVisualStyleBackColor = true;
        this.ckbAllChanel.CheckedChanged += new System.EventHandler(this.ckbAllChanel_CheckedChanged);
        //
        // ckbAutoAdjust
        //
        this.ckbAutoAdjust.AutoSize = true;
        this.ckbAutoAdjust.Location = new System.Drawing.Point(706, 39);
        this.ckbAutoAdjust.Name = "ckbAutoAdjust";
        this.ckbAutoAdjust.Size = new System.Drawing.Size(74, 18);
        this.ckbAutoAdjust.TabIndex = 7;
        this.ckbAutoAdjust.Text = "自动调节";
        this.ckbAutoAdjust.UseVisualStyleBackColor = true;
        this.ckbAutoAdjust.CheckedChanged += new System.EventHandler(this.ckbAutoAdjust_CheckedChanged);
        //
        // btn3000
        //
        this.btn3000.Location = new System.Drawing.Point(706, 63);
        this.btn3000.Name = "btn3000";
        this.btn3000.Size = new System.Drawing.Size(90, 28);
        this.btn3000.TabIndex = 8;
        this.btn3000.Text = "0~3000Ω";
        this.btn3000.UseVisualStyleBackColor = true;
        this.btn3000.Click += new System.EventHandler(this.btn3000_Click);
        //
        // btn5000
        //
        this.btn5000.Location = new System.Drawing.Point(706, 93);
        this.btn5000.Name = "btn5000";
        this.btn5000.Size = new System.Drawing.Size(90, 28);
        this.btn5000.TabIndex = 9;
        this.btn5000.Text = "0~5000Ω";
        this.btn5000.UseVisualStyleBackColor = true;
        this.btn5000.Click += new System.EventHandler(this.btn5000_Click);
        //
        // frmAdjustOhms
        //
        this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 14F);
        this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        this.ClientSize = new System.Drawing.Size(801, 131);
        this.Controls.Add(this.btn5000);
        this.Controls.Add(this.btn3000);
        this.Controls.Add(this.ckbAutoAdjust);
        this.Controls.Add(this.ckbAllChanel);
        this.Controls.Add(this.Label4);
        this.Controls.Add(this.Label3);
        this.Controls.Add(this.TrackBar2);
        this.Controls.Add(this.TrackBar1);
        this.Controls.Add(this.Label2);
        this.Controls.Add(this.Label1);
        this.MaximizeBox = false;
        this.MinimizeBox = false;
        this.Name = "frmAdjustOhms";
        this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
        this.Text = "pH-阻抗标尺设置";
        this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmAdjustOhms_FormClosing);
        this.Load += new System.EventHandler(this.frmAdjustOhms_Load);
        ((System.ComponentModel.ISupportInitialize)this.TrackBar1).EndInit();
        ((System.ComponentModel.ISupportInitialize)this.TrackBar2).EndInit();
        this.ResumeLayout(false);
        this.PerformLayout();
    }
}
}
