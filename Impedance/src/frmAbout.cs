/*
 * Shows a fixed-size About dialog with the product name and a version line; clicking OK or
 * pressing Enter closes it.
 */
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;

namespace Impedance
{
    /// <summary>
    /// 关于：软件名称和版本
    /// </summary>
    public class frmAbout : XtraForm
    {
        private Label lblName;
        private Label lblVersion;
        private SimpleButton btnOK;

        public frmAbout()
        {
            InitializeComponent();
            // The version line joins the executing assembly's four-part version with whatever
            // suffix ClsPublic.GetVersionName returns.
            lblVersion.Text = "版本：V" + System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString() + ClsPublic.GetVersionName();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void InitializeComponent()
        {
            this.lblName = new Label();
            this.lblVersion = new Label();
            this.btnOK = new SimpleButton();
            this.SuspendLayout();
            this.lblName.Font = new System.Drawing.Font("宋体", 12F, System.Drawing.FontStyle.Bold);
            this.lblName.Location = new System.Drawing.Point(20, 25);
            this.lblName.Size = new System.Drawing.Size(320, 25);
            this.lblName.Text = "24小时食管pH阻抗分析系统";
            this.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.lblVersion.Location = new System.Drawing.Point(20, 60);
            this.lblVersion.Size = new System.Drawing.Size(320, 20);
            this.lblVersion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.btnOK.Location = new System.Drawing.Point(140, 100);
            this.btnOK.Size = new System.Drawing.Size(80, 28);
            this.btnOK.Text = "确定";
            this.btnOK.Click += new EventHandler(this.btnOK_Click);
            this.AcceptButton = this.btnOK;
            this.ClientSize = new System.Drawing.Size(360, 145);
            this.Controls.AddRange(new Control[] { this.lblName, this.lblVersion, this.btnOK });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmAbout";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "关于";
            this.ResumeLayout(false);
        }
    }
}
