/*
 * Dialog for picking a target patient. On load it fetches every patient as a single page, removes
 * the row whose 病人编号 equals sSourcePatientID and binds the rest to the grid. OK, or
 * double-clicking a data row, needs a current row and then closes the dialog with DialogResult.OK.
 * The FormClosing handler then copies that row's ID and name into the public fields.
 * sSourcePatientID must be set before the form loads, because the filtering happens in Load.
 */
using DevExpress.XtraEditors;
using ImpedanceBusiness;
using Model;
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace Impedance.Forms
{
    /// <summary>
    /// 选择病人：数据转移时选择目标病人
    /// </summary>
    public class PatientCheckForm : XtraForm
    {
        internal DataGridView dgvPatient;
        internal SimpleButton btnOK;
        internal SimpleButton btnCancel;

        /// <summary>
        /// 源病人编号（不能选择）
        /// </summary>
        public string sSourcePatientID = "";
        /// <summary>
        /// 选中的病人编号，取消时为空
        /// </summary>
        public string szpatientID = "";
        /// <summary>
        /// 选中的病人名称，取消时为空
        /// </summary>
        public string szpatientName = "";

        public PatientCheckForm()
        {
            InitializeComponent();
        }

        private void PatientCheckForm_Load(object sender, EventArgs e)
        {
            LoadData();
        }

        private void LoadData()
        {
            PatientBusiness business = new PatientBusiness();
            // 全部病人，一页取完
            Page page = business.GetPatientByKey("", "", "", "", "", 1, int.MaxValue);
            // When the query returns no page, dt is null and the grid is bound to null, so it
            // shows no rows.
            DataTable dt = page?.data;
            if (dt != null)
            {
                // 源病人不在可选列表中
                for (int i = dt.Rows.Count - 1; i >= 0; i--)
                {
                    // Walking from the last row backwards keeps the remaining indices valid while
                    // rows are removed.
                    if (dt.Rows[i]["病人编号"].ToString() == sSourcePatientID)
                        dt.Rows.RemoveAt(i);
                }
            }
            dgvPatient.DataSource = dt;
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            if (dgvPatient.CurrentRow == null)
            {
                CommonHelper.ShowMessage("请选择病人！", "信息提示");
                return;
            }
            DialogResult = DialogResult.OK;
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
        }

        /// <summary>
        /// 确认关闭时取当前选中的病人，取消时为空
        /// </summary>
        private void PatientCheckForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Only a result other than Cancel fills the fields, and only when the current row is
            // bound to a DataRowView; otherwise both keep their initial empty strings.
            if (DialogResult != DialogResult.Cancel && dgvPatient.CurrentRow?.DataBoundItem is DataRowView row)
            {
                szpatientID = row["病人编号"].ToString();
                szpatientName = row["病人名称"].ToString();
            }
        }

        private void InitializeComponent()
        {
            this.dgvPatient = new DataGridView();
            this.btnOK = new SimpleButton();
            this.btnCancel = new SimpleButton();
            ((System.ComponentModel.ISupportInitialize)(this.dgvPatient)).BeginInit();
            this.SuspendLayout();
            this.dgvPatient.AllowUserToAddRows = false;
            this.dgvPatient.AllowUserToDeleteRows = false;
            this.dgvPatient.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.dgvPatient.Location = new Point(12, 12);
            this.dgvPatient.MultiSelect = false;
            this.dgvPatient.ReadOnly = true;
            this.dgvPatient.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            this.dgvPatient.Size = new Size(600, 333);
            this.dgvPatient.TabIndex = 3;
            this.dgvPatient.CellDoubleClick += (s, e) => { if (e.RowIndex >= 0) btnOK_Click(s, e); };
            this.btnOK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btnOK.Location = new Point(440, 355);
            this.btnOK.Size = new Size(80, 27);
            this.btnOK.TabIndex = 4;
            this.btnOK.Text = "确定";
            this.btnOK.Click += new EventHandler(this.btnOK_Click);
            this.btnCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btnCancel.Location = new Point(532, 355);
            this.btnCancel.Size = new Size(80, 27);
            this.btnCancel.TabIndex = 5;
            this.btnCancel.Text = "取消";
            this.btnCancel.Click += new EventHandler(this.btnCancel_Click);
            this.CancelButton = this.btnCancel;
            this.ClientSize = new Size(624, 392);
            this.Controls.Add(this.dgvPatient);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.MinimizeBox = false;
            this.Name = "PatientCheckForm";
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "选择病人";
            this.Load += new EventHandler(this.PatientCheckForm_Load);
            this.FormClosing += new FormClosingEventHandler(this.PatientCheckForm_FormClosing);
            ((System.ComponentModel.ISupportInitialize)(this.dgvPatient)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
