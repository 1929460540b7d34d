/*
 * Small modal dialog for a custom event name. OK stores the trimmed text in EventName and closes
 * with DialogResult.OK, while Cancel clears it and closes with DialogResult.Cancel.
 */
using DevExpress.XtraEditors;
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Impedance
{
    /// <summary>
    /// 自定义事件：输入事件名称
    /// </summary>
    public class customEventForm : XtraForm
    {
        internal Label lblName;
        internal TextBox txtEventName;
        internal SimpleButton btnOK;
        internal SimpleButton btnCancel;

        /// <summary>
        /// 事件名称，取消时为空
        /// </summary>
        public string EventName { get; private set; } = "";

        public customEventForm()
        {
            InitializeComponent();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // An empty or all-space entry still closes with OK and an empty name, so the result
            // alone does not guarantee a non-empty name.
            EventName = txtEventName.Text.Trim();
            DialogResult = DialogResult.OK;
            Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            EventName = "";
            DialogResult = DialogResult.Cancel;
            Close();
        }

        private void InitializeComponent()
        {
            this.lblName = new Label();
            this.txtEventName = new TextBox();
            this.btnOK = new SimpleButton();
            this.btnCancel = new SimpleButton();
            this.SuspendLayout();
            this.lblName.AutoSize = true;
            this.lblName.Location = new Point(20, 24);
            this.lblName.Name = "lblName";
            this.lblName.Text = "事件名称：";
            this.txtEventName.Location = new Point(100, 20);
            this.txtEventName.MaxLength = 20;
            this.txtEventName.Name = "txtEventName";
            this.txtEventName.Size = new Size(180, 21);
            this.txtEventName.TabIndex = 0;
            this.btnOK.Location = new Point(100, 60);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new Size(80, 27);
            this.btnOK.TabIndex = 1;
            this.btnOK.Text = "确定";
            this.btnOK.Click += new EventHandler(this.btnOK_Click);
            this.btnCancel.Location = new Point(200, 60);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new Size(80, 27);
            this.btnCancel.TabIndex = 2;
            this.btnCancel.Text = "取消";
            this.btnCancel.Click += new EventHandler(this.btnCancel_Click);
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new Size(310, 105);
            this.Controls.Add(this.lblName);
            this.Controls.Add(this.txtEventName);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "customEventForm";
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "自定义事件";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
