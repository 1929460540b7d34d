/*
 * Edits the hospital fields through text boxes indexed the same as the stored values. On load it
 * pulls the stored array, shows it and mirrors it into ModulePublic. Saving requires a name in box
 * 1, writes through HospitalBusiness, and refreshes ModulePublic only when the save reports
 * affected rows.
 */
using System;
using System.Data;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using ImpedanceBusiness;

namespace Impedance
{
    /// <summary>
    /// 医院信息：保存在数据库中，读出后依HOSPITAL表的列顺序放入ModulePublic.infoHospital，[1]为医院名称(ModulePublic.HospitalName)
    /// </summary>
    public class hospitalForm : XtraForm
    {
        /// <summary>
        /// The array length fixes how many fields are laid out, loaded and saved; GetHospital must
        /// return at least eight values and ModulePublic.infoHospital must hold eight.
        /// </summary>
        internal TextBox[] txtInfo = new TextBox[8];
        private SimpleButton btnSave, btnClose;
        private HospitalBusiness hospitalBusiness = new HospitalBusiness();

        public hospitalForm()
        {
            InitializeComponent();
        }

        private void hospitalForm_Load(object sender, EventArgs e)
        {
            string[] info = hospitalBusiness.GetHospital();
            for (int i = 0; i < txtInfo.Length; i++)
            {
                ModulePublic.infoHospital[i] = info[i];
                txtInfo[i].Text = info[i];
            }
            ModulePublic.HospitalName = info[1];
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            if (string.IsNullOrEmpty(txtInfo[1].Text))
            {
                CommonHelper.ShowMessage("请输入医院名称！", "信息提示");
                return;
            }
            string[] info = new string[txtInfo.Length];
            for (int i = 0; i < txtInfo.Length; i++)
            {
                info[i] = txtInfo[i].Text;
            }
            // A result of zero or less shows no message and leaves ModulePublic untouched, so the
            // shared values stay as last loaded or saved.
            if (hospitalBusiness.SaveHospital(info) > 0)
            {
                info.CopyTo(ModulePublic.infoHospital, 0);
                ModulePublic.HospitalName = info[1];
                CommonHelper.ShowMessage("医院信息保存成功！", "信息提示");
            }
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void InitializeComponent()
        {
            this.SuspendLayout();
            string[] titles = { "医院编号", "医院名称", "科室", "地址", "电话", "邮编", "联系人", "备注" };
            for (int i = 0; i < txtInfo.Length; i++)
            {
                Label label = new Label();
                label.Location = new System.Drawing.Point(20, 23 + i * 32);
                label.Size = new System.Drawing.Size(80, 20);
                label.Text = titles[i] + "：";
                this.txtInfo[i] = new TextBox();
                this.txtInfo[i].Location = new System.Drawing.Point(105, 20 + i * 32);
                this.txtInfo[i].Size = new System.Drawing.Size(300, 21);
                this.txtInfo[i].TabIndex = i;
                this.Controls.Add(label);
                this.Controls.Add(this.txtInfo[i]);
            }
            this.btnSave = new SimpleButton();
            this.btnSave.Location = new System.Drawing.Point(215, 285);
            this.btnSave.Size = new System.Drawing.Size(85, 28);
            this.btnSave.Text = "保存";
            this.btnSave.Click += new EventHandler(this.btnSave_Click);
            this.btnClose = new SimpleButton();
            this.btnClose.Location = new System.Drawing.Point(320, 285);
            this.btnClose.Size = new System.Drawing.Size(85, 28);
            this.btnClose.Text = "关闭";
            this.btnClose.Click += new EventHandler(this.btnClose_Click);
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.btnClose);
            this.ClientSize = new System.Drawing.Size(430, 330);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "hospitalForm";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "医院信息";
            this.Load += new EventHandler(this.hospitalForm_Load);
            this.ResumeLayout(false);
        }
    }
}
