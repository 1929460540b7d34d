/*
 * Shows a dialog that asks for a target pH baseline and an amplitude percentage. Pressing OK
 * checks both text boxes, writes the parsed numbers into the public fields fBaseLine and fRate,
 * and closes the form. Closing it with the other button leaves those fields unchanged, which is 0
 * on a new instance, so callers read the fields after the form closes.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Impedance
{
    public class baselineChangeForm : DevExpress.XtraEditors.XtraForm
    {
        internal DevExpress.XtraEditors.SimpleButton Bt_OK;
        internal DevExpress.XtraEditors.SimpleButton btnClose;
        private Label label1;
        private Label label2;
        private TextBox txtBaseline;
        private TextBox txtRate;
        /// <summary>
        /// This stays 0 unless OK succeeds. Because 0 is outside the accepted 4–9 range, it cannot
        /// be mistaken for a confirmed baseline.
        /// </summary>
        public float fBaseLine = 0f;
        public float fRate = 0f;
        private System.ComponentModel.IContainer components = null;

        public baselineChangeForm()
        {
            InitializeComponent();
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void Bt_OK_Click(object sender, EventArgs e)
        {
            try
            {
                if (string.IsNullOrEmpty(txtBaseline.Text))
                {
                    MessageBox.Show("请输入基线值", "提示");
                    return;
                }
                // Text that Convert.ToSingle cannot parse, such as "1.2.3", throws here, and the
                // catch below shows a general message.
                var baseline = Convert.ToSingle(txtBaseline.Text);
                // Both bounds are inclusive: 4 and 9 pass, while 9.5 is rejected.
                if (baseline > 9f | baseline < 4f)
                {
                    MessageBox.Show("请输入正确的基线值，范围[4-9]", "提示");
                    return;
                }
                if (string.IsNullOrEmpty(txtRate.Text))
                {
                    MessageBox.Show("请输入幅度百分比值", "提示");
                    return;
                }
                var rate = Convert.ToSingle(txtRate.Text);
                if (rate > 100f | rate < 0f)
                {
                    MessageBox.Show("请输入幅度百分比值，范围[0-100]", "提示");
                    return;
                }
                if (string.IsNullOrEmpty(txtRate.Text))
                    return;
                // The fields are set only after both checks pass, so a rejected entry never
                // overwrites them.
                fBaseLine = Convert.ToSingle(txtBaseline.Text);
                fRate = Convert.ToSingle(txtRate.Text);
                Close();
            }
            catch
            {
                MessageBox.Show("请输入正确的值", "提示");
            }
        }

        private void txtBaseline_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Both text boxes use this handler. Only digits, '.', and control keys such as
            // Backspace get through.
            if (!char.IsControl(e.KeyChar) && !char.IsDigit(e.KeyChar) && e.KeyChar != '.')
            {
                e.Handled = true;
            }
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
            Bt_OK = new DevExpress.XtraEditors.SimpleButton();
            btnClose = new DevExpress.XtraEditors.SimpleButton();
            label1 = new Label();
            label2 = new Label();
            txtBaseline = new TextBox();
            txtRate = new TextBox();
            SuspendLayout();
            // 
            // Bt_OK
            // 
            Bt_OK.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            Bt_OK.Location = new Point(71, 110);
            Bt_OK.Name = "Bt_OK";
            Bt_OK.ShowFocusRectangle = DevExpress.Utils.DefaultBoolean.False;
            Bt_OK.Size = new Size(94, 23);
            Bt_OK.TabIndex = 11;
            Bt_OK.Text = "确  定";
            Bt_OK.Click += new EventHandler(Bt_OK_Click);
            // 
            // btnClose
            // 
            btnClose.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            btnClose.Location = new Point(172, 110);
            btnClose.Name = "btnClose";
            btnClose.ShowFocusRectangle = DevExpress.Utils.DefaultBoolean.False;
            btnClose.Size = new Size(94, 23);
            btnClose.TabIndex = 10;
            btnClose.Text = "关闭";
            btnClose.Click += new EventHandler(btnClose_Click);
            // 
            // label1
            // 
            label1.AutoSize = true;
            label1.Location = new Point(49, 27);
            label1.Name = "label1";
            label1.Size = new Size(67, 14);
            label1.TabIndex = 12;
            label1.Text = "目标基线：";
            // 
            // label2
            // 
            label2.AutoSize = true;
            label2.Location = new Point(49, 56);
            label2.Name = "label2";
            label2.Size = new Size(79, 14);
            label2.TabIndex = 13;
            label2.Text = "幅度百分比：";
            // 
            // txtBaseline
            // 
            txtBaseline.Location = new Point(134, 24);
            txtBaseline.Name = "txtBaseline";
            txtBaseline.Size = new Size(127, 22);
            txtBaseline.TabIndex = 14;
            txtBaseline.Text = "7.0";
            txtBaseline.KeyPress += new KeyPressEventHandler(txtBaseline_KeyPress);
            // 
            // txtRate
            // 
            txtRate.Location = new Point(134, 53);
            txtRate.Name = "txtRate";
            txtRate.Size = new Size(127, 22);
            txtRate.TabIndex = 15;
            txtRate.Text = "100";
            txtRate.KeyPress += new KeyPressEventHandler(txtBaseline_KeyPress);
            // 
            // baselineChangeForm
            // 
            AutoScaleDimensions = new SizeF(7f, 14f);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(341, 155);
            Controls.Add(txtRate);
            Controls.Add(txtBaseline);
            Controls.Add(label2);
            Controls.Add(label1);
            Controls.Add(Bt_OK);
            Controls.Add(btnClose);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "baselineChangeForm";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "pH基线调整";
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
