/*
 * Shows a topmost progress window with no control box that polls a static progress value on
 * clsCloud. Load sets the caption and starts tm1. Each tick copies the value into the bar and
 * caption, and the window closes itself only when the value reaches the bar's Maximum.
 */
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using Microsoft.VisualBasic.CompilerServices;

namespace Impedance
{
    [Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public class progressbarForm : DevExpress.XtraEditors.XtraForm
    {
        internal System.Windows.Forms.ProgressBar progressBar;
        private System.Windows.Forms.Timer tm1;
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Caption prefix used by Load and every tick. Set it before showing the form, as Load
        /// overwrites the designer caption.
        /// </summary>
        public string title = "正在处理，请稍候";
        public progressbarForm() : base()
    
        {
            InitializeComponent();
        }
        private void tm1_Tick(object sender, System.EventArgs e)
        {
            // The shared progress value is capped at Maximum, so overshooting values show as full.
            this.progressBar.Value = Impedance.clsCloud.progressBarAnalysisValue > progressBar.Maximum ? progressBar.Maximum : Impedance.clsCloud.progressBarAnalysisValue;
            // With the default Maximum of 100, a value of 37 gives "37%".
            this.Text = title + "..." + ((int)((double)this.progressBar.Value / this.progressBar.Maximum * 100)).ToString() + "%";
            // The timer stops and the form closes itself once the bar is full. Shown as a dialog,
            // its result ends ShowDialog even when another window holds the focus.
            if (this.progressBar.Value >= this.progressBar.Maximum)
            {
                this.tm1.Enabled = false;
                this.DialogResult = DialogResult.OK;
                this.Close();
            }
        }

        private void progressbarForm_Load(object sender, EventArgs e)
        {
            this.Text = title + "...";
            // No Interval is set in the designer, so ticks come at the Timer default of 100 ms.
            this.tm1.Enabled = true;
        }

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(progressbarForm));
            this.progressBar = new System.Windows.Forms.ProgressBar();
            this.tm1 = new System.Windows.Forms.Timer(this.components);
            this.SuspendLayout();
            //
            // progressBar
            //
            this.progressBar.Location = new System.Drawing.Point(33, 31);
            this.progressBar.Name = "progressBar";
            this.progressBar.Size = new System.Drawing.Size(555, 43);
            this.progressBar.Step = 1;
            this.progressBar.TabIndex = 0;
            //
            // tm1
            //
            this.tm1.Tick += new System.EventHandler(this.tm1_Tick);
            //
            // progressbarForm
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 14F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(618, 105);
            this.ControlBox = false;
            this.Controls.Add(this.progressBar);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "progressbarForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "数据正在导出，请稍等...";
            this.TopMost = true;
            this.Load += new System.EventHandler(this.progressbarForm_Load);
            this.ResumeLayout(false);
        }
    }
}
