/*
 * Lists the five version fields held in ModulePublic, read each time the dialog loads, so it
 * reflects whatever values are stored there at that moment; Esc or the close button dismisses it.
 */
using DevExpress.XtraEditors;
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Impedance
{
    /// <summary>
    /// 文件版本信息：显示读取数据文件时保存的版本号
    /// </summary>
    public class frmFileVersions : XtraForm
    {
        internal ListBox lstVersions;
        internal SimpleButton btnClose;

        public frmFileVersions()
        {
            InitializeComponent();
        }

        private void frmFileVersions_Load(object sender, EventArgs e)
        {
            // The list is rebuilt from scratch so it holds exactly five lines even if Load fires
            // again.
            lstVersions.Items.Clear();
            lstVersions.Items.Add("主版本号: " + ModulePublic.mainVersion);
            lstVersions.Items.Add("子版本号: " + ModulePublic.subVersion);
            lstVersions.Items.Add("数据版本: " + ModulePublic.dataVersion);
            lstVersions.Items.Add("软件版本: " + ModulePublic.fileSoftVersion);
            lstVersions.Items.Add("文件类型: " + ModulePublic.file_type);
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void InitializeComponent()
        {
            this.lstVersions = new ListBox();
            this.btnClose = new SimpleButton();
            this.SuspendLayout();
            this.lstVersions.Location = new Point(12, 12);
            this.lstVersions.Name = "lstVersions";
            this.lstVersions.Size = new Size(286, 100);
            this.lstVersions.TabIndex = 0;
            this.btnClose.Location = new Point(218, 122);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new Size(80, 27);
            this.btnClose.TabIndex = 1;
            this.btnClose.Text = "关闭";
            this.btnClose.Click += new EventHandler(this.btnClose_Click);
            this.CancelButton = this.btnClose;
            this.ClientSize = new Size(310, 160);
            this.Controls.Add(this.lstVersions);
            this.Controls.Add(this.btnClose);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmFileVersions";
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "文件版本信息";
            this.Load += new EventHandler(this.frmFileVersions_Load);
            this.ResumeLayout(false);
        }
    }
}
