/*
 * Dialog for narrowing a time range. The caller sets date1 and date2 before showing it, Load
 * limits both pickers to that span, and OK writes the picked start and end back and returns
 * DialogResult.OK.
 */
using DevExpress.XtraEditors;
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Impedance
{
    /// <summary>
    /// 选择时间段：date1/date2 进来时是整段记录，确定后是所选的起止时间（取消则不变）。
    /// </summary>
    public class seltimeForm : XtraForm
    {
        public DateTime date1;
        public DateTime date2;

        internal Label Label1;
        internal Label Label2;
        internal DateTimePicker dtpStart;
        internal DateTimePicker dtpEnd;
        internal SimpleButton btnOK;
        internal SimpleButton btnCancel;

        public seltimeForm()
        {
            InitializeComponent();
        }

        private void seltimeForm_Load(object sender, EventArgs e)
        {
            // 只能在整段记录之内选择
            dtpStart.MinDate = dtpEnd.MinDate = date1;
            dtpStart.MaxDate = dtpEnd.MaxDate = date2;
            // Values are set only after both bounds, because the picker rejects a Value outside
            // MinDate..MaxDate.
            dtpStart.Value = date1;
            dtpEnd.Value = date2;
        }

        public void btnOK_Click(object sender, EventArgs e)
        {
            // Equal times are refused too, so a confirmed range always has positive length. The
            // dialog stays open for another try.
            if (dtpEnd.Value <= dtpStart.Value)
            {
                CommonHelper.ShowMessage("结束时间必须大于开始时间！", "信息提示");
                return;
            }
            // date1 and date2 change only here, so any other way of closing leaves the caller's
            // values as they were passed in.
            date1 = dtpStart.Value;
            date2 = dtpEnd.Value;
            DialogResult = DialogResult.OK;
            Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            Label1 = new Label();
            Label2 = new Label();
            dtpStart = new DateTimePicker();
            dtpEnd = new DateTimePicker();
            btnOK = new SimpleButton();
            btnCancel = new SimpleButton();
            SuspendLayout();
            // 
            // Label1
            // 
            Label1.AutoSize = true;
            Label1.Location = new Point(20, 24);
            Label1.Name = "Label1";
            Label1.Text = "开始时间：";
            // 
            // dtpStart
            // 
            dtpStart.CustomFormat = "yyyy-MM-dd HH:mm:ss";
            dtpStart.Format = DateTimePickerFormat.Custom;
            dtpStart.Location = new Point(100, 20);
            dtpStart.Name = "dtpStart";
            dtpStart.ShowUpDown = true;
            dtpStart.Size = new Size(180, 22);
            dtpStart.TabIndex = 0;
            // 
            // Label2
            // 
            Label2.AutoSize = true;
            Label2.Location = new Point(20, 60);
            Label2.Name = "Label2";
            Label2.Text = "结束时间：";
            // 
            // dtpEnd
            // 
            dtpEnd.CustomFormat = "yyyy-MM-dd HH:mm:ss";
            dtpEnd.Format = DateTimePickerFormat.Custom;
            dtpEnd.Location = new Point(100, 56);
            dtpEnd.Name = "dtpEnd";
            dtpEnd.ShowUpDown = true;
            dtpEnd.Size = new Size(180, 22);
            dtpEnd.TabIndex = 1;
            // 
            // btnOK
            // 
            btnOK.Location = new Point(100, 100);
            btnOK.Name = "btnOK";
            btnOK.Size = new Size(87, 27);
            btnOK.TabIndex = 2;
            btnOK.Text = "确定";
            btnOK.Click += new EventHandler(btnOK_Click);
            // 
            // btnCancel
            // 
            btnCancel.Location = new Point(193, 100);
            btnCancel.Name = "btnCancel";
            btnCancel.Size = new Size(87, 27);
            btnCancel.TabIndex = 3;
            btnCancel.Text = "取消";
            btnCancel.Click += new EventHandler(btnCancel_Click);
            // 
            // seltimeForm
            // 
            AcceptButton = btnOK;
            AutoScaleDimensions = new SizeF(7f, 14f);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(310, 145);
            Controls.Add(Label1);
            Controls.Add(dtpStart);
            Controls.Add(Label2);
            Controls.Add(dtpEnd);
            Controls.Add(btnOK);
            Controls.Add(btnCancel);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "seltimeForm";
            StartPosition = FormStartPosition.CenterParent;
            Text = "选择时间段";
            Load += new EventHandler(seltimeForm_Load);
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
