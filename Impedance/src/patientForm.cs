/*
 * Edits one patient record in a fixed dialog: on load it fills the fields from the row fetched for
 * ModulePublic.current_patient, and the New, Add, Update and Delete buttons then act on whatever
 * the fields hold. Add and Update both go through GetPatient, which validates the text and builds
 * a PatientEntity, then check by patient code whether the record exists before writing. Delete
 * also works from the code field. After a successful write or delete, RefreshOwner asks the owning
 * mainForm to reload its patient list.
 */
using System;
using System.Data;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using ImpedanceBusiness;
using Model;

namespace Impedance
{
    /// <summary>
    /// 患者信息：打开时显示主界面选中的患者；添加、修改、删除后刷新主界面(Owner)的患者列表
    /// </summary>
    public class patientForm : XtraForm
    {
        /// <summary>
        /// Internal rather than private, so code elsewhere in the same assembly can read or set
        /// these fields.
        /// </summary>
        internal TextBox txtCode, txtName, txtAge, txtHigh, txtWeight, txtBirthday, txtPhone, txtAddress, txtSymptom, txtHospitalNo, txtDiagnosis, txtMedication, txtPatientID, txtRemark;
        internal ComboBox cmbGender, cmbMariage;
        internal CheckBox chkChildren;
        private SimpleButton btnNew, btnAdd, btnUpdate, btnDelete, btnClose;
        /// <summary>
        /// One business object serves every button for the form's lifetime.
        /// </summary>
        private PatientBusiness patientBusiness = new PatientBusiness();

        public patientForm()
        {
            InitializeComponent();
        }

        private void patientForm_Load(object sender, EventArgs e)
        {
            // If the lookup returns null or no rows, loading stops and every field keeps its empty
            // initial state.
            DataTable dt = patientBusiness.GetPatientByID(ModulePublic.current_patient.ID);
            if (dt == null || dt.Rows.Count == 0)
                return;
            DataRow dr = dt.Rows[0];
            txtCode.Text = dr["病人编号"].ToString();
            txtName.Text = dr["病人名称"].ToString();
            cmbGender.Text = dr["性别"].ToString();
            txtAge.Text = dr["年龄"].ToString();
            txtHigh.Text = dr["身高"].ToString();
            txtWeight.Text = dr["体重"].ToString();
            // Trim undoes the single space GetPatient stores for a blank marital status, so the
            // combo shows empty text instead of a space.
            cmbMariage.Text = dr["婚否"].ToString().Trim();
            txtBirthday.Text = dr["出生年月"].ToString();
            txtPhone.Text = dr["联系方式"].ToString();
            txtAddress.Text = dr["住址"].ToString();
            txtSymptom.Text = dr["主要症状"].ToString();
            txtHospitalNo.Text = dr["住院号"].ToString();
            txtDiagnosis.Text = dr["临床诊断"].ToString();
            txtMedication.Text = dr["用药情况"].ToString();
            txtPatientID.Text = dr["ID"].ToString();
            txtRemark.Text = dr["备注"].ToString();
            // The infant flag counts as set when the column prints as True or 1, so both a boolean
            // and a numeric column read correctly; any other value, including DBNull, leaves it
            // unchecked.
            chkChildren.Checked = dr["婴幼儿"].ToString() == "True" || dr["婴幼儿"].ToString() == "1";
        }

        /// <summary>
        /// 与导入患者相同的检查，不通过时提示并返回null
        /// </summary>
        private PatientEntity GetPatient()
        {
            string strErrMessage = "";
            // Each check is an else-if, so only the first failing rule sets the message; for
            // example, a seven-character name with an empty gender reports only the name length.
            // Height and weight may be empty but must be whole numbers when filled, and
            // CheckBirthDay may write its own message through ref, with a generic one used when it
            // leaves the text empty.
            if (string.IsNullOrEmpty(txtCode.Text))
                strErrMessage = "患者编号为空";
            else if (string.IsNullOrEmpty(txtName.Text))
                strErrMessage = "患者姓名为空";
            else if (txtName.Text.Length > 6)
                strErrMessage = "患者姓名长度不能大于6";
            else if (string.IsNullOrEmpty(cmbGender.Text))
                strErrMessage = "性别为空";
            else if (string.IsNullOrEmpty(txtAge.Text))
                strErrMessage = "年龄为空";
            else if (!CommonHelper.IsIntNumber(txtAge.Text))
                strErrMessage = "年龄输入不规范";
            else if (!string.IsNullOrEmpty(txtHigh.Text) && !CommonHelper.IsIntNumber(txtHigh.Text))
                strErrMessage = "身高输入不规范";
            else if (!string.IsNullOrEmpty(txtWeight.Text) && !CommonHelper.IsIntNumber(txtWeight.Text))
                strErrMessage = "体重输入不规范";
            else if (!string.IsNullOrEmpty(txtBirthday.Text) && !CommonHelper.CheckBirthDay(txtBirthday.Text, ref strErrMessage))
                strErrMessage = strErrMessage == "" ? "出生年月输入不规范" : strErrMessage;
            else if (string.IsNullOrEmpty(txtSymptom.Text))
                strErrMessage = "主要症状为空";
            // A non-empty message means validation failed; returning null tells Add and Update to
            // stop without writing.
            if (strErrMessage != "")
            {
                CommonHelper.ShowMessage(strErrMessage, "信息提示");
                return null;
            }
            PatientEntity patient = new PatientEntity();
            // A fresh GUID is made on every call, for Update as well as Add.
            patient.id = System.Guid.NewGuid().ToString();
            patient.Code = txtCode.Text;
            patient.Name = txtName.Text;
            patient.Gender = cmbGender.Text;
            // Convert.ToInt32 is reached only after IsIntNumber accepted the age text.
            patient.Age = Convert.ToInt32(txtAge.Text);
            patient.High = txtHigh.Text;
            patient.Weight = txtWeight.Text;
            // An empty marital status becomes one space rather than an empty string; the Trim on
            // load reverses it.
            patient.Mariage = string.IsNullOrEmpty(cmbMariage.Text) ? " " : cmbMariage.Text;
            patient.BirthYear = txtBirthday.Text;
            patient.Phone = txtPhone.Text;
            patient.Address = txtAddress.Text;
            patient.MainStatue = txtSymptom.Text;
            patient.HospitalNo = txtHospitalNo.Text;
            patient.Diagnosis = txtDiagnosis.Text;
            patient.Medication = txtMedication.Text;
            // The record's ID comes from the editable text box, not from current_patient.
            patient.ID = txtPatientID.Text;
            patient.Remark = txtRemark.Text;
            patient.Children = chkChildren.Checked;
            return patient;
        }

        private void RefreshOwner()
        {
            // Reloads the main list only when this dialog was shown with a mainForm as Owner; with
            // any other owner or none, nothing happens.
            if (this.Owner is mainForm)
                ((mainForm)this.Owner).getLoadData();
        }

        private void btnNew_Click(object sender, EventArgs e)
        {
            // Clears every TextBox and ComboBox placed directly on the form, including the patient
            // ID box.
            foreach (Control ctl in this.Controls)
            {
                if (ctl is TextBox || ctl is ComboBox)
                    ctl.Text = "";
            }
            // The infant check box is not cleared by the loop above, so it is reset here.
            chkChildren.Checked = false;
            txtCode.Focus();
        }

        private void btnAdd_Click(object sender, EventArgs e)
        {
            PatientEntity patient = GetPatient();
            if (patient == null)
                return;
            // A duplicate code blocks the add, and the entity built by GetPatient is discarded.
            if (patientBusiness.ExistsPatient(patient.Code))
            {
                CommonHelper.ShowMessage("患者信息[" + patient.Code + "]已存在，请修改！", "信息提示");
                return;
            }
            // Only a positive return value refreshes the owner and reports success; otherwise the
            // dialog stays silent.
            if (patientBusiness.AddPatient(patient) > 0)
            {
                RefreshOwner();
                CommonHelper.ShowMessage("患者信息添加成功！", "信息提示");
            }
        }

        private void btnUpdate_Click(object sender, EventArgs e)
        {
            PatientEntity patient = GetPatient();
            if (patient == null)
                return;
            // Update requires the code to exist already, the reverse of the Add check, so editing
            // the code field turns an update into a not-found message.
            if (!patientBusiness.ExistsPatient(patient.Code))
            {
                CommonHelper.ShowMessage("患者信息[" + patient.Code + "]不存在！", "信息提示");
                return;
            }
            if (patientBusiness.UpdatePatient(patient) > 0)
            {
                RefreshOwner();
                CommonHelper.ShowMessage("患者信息修改成功！", "信息提示");
            }
        }

        private void btnDelete_Click(object sender, EventArgs e)
        {
            // Deletion uses the code as typed without running GetPatient, so the other fields need
            // not pass validation.
            string code = txtCode.Text;
            if (!patientBusiness.ExistsPatient(code))
            {
                CommonHelper.ShowMessage("患者信息[" + code + "]不存在！", "信息提示");
                return;
            }
            // A patient with study records under this code cannot be deleted; this runs before the
            // confirmation, so a blocked delete never prompts.
            if (new StudyBusiness().ExistsStudy(code))
            {
                CommonHelper.ShowMessage("患者[" + code + "]有检查记录，不能删除！", "信息提示");
                return;
            }
            if (CommonHelper.MessageDilog("确定要删除患者[" + code + "]" + txtName.Text + "?", "操作提示", MessageBoxButtons.YesNo) != DialogResult.Yes)
                return;
            if (patientBusiness.DeletePatient(code) > 0)
            {
                // The fields are cleared before the owner reloads, so the dialog no longer shows
                // the removed patient.
                btnNew_Click(sender, e);
                RefreshOwner();
                CommonHelper.ShowMessage("患者信息删除成功！", "信息提示");
            }
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Builds the layout in code: titles and inputs list 16 entries in the same order, one
        /// title per input, and the button array lines up index by index with its handler array.
        /// The infant check box is placed by hand outside that layout.
        /// </summary>
        private void InitializeComponent()
        {
            this.SuspendLayout();
            string[] titles = { "患者编号", "患者姓名", "性别", "年龄", "身高(cm)", "体重(kg)", "婚否", "出生年月", "联系方式", "住址", "主要症状", "住院号", "临床诊断", "用药情况", "患者ID", "备注" };
            this.txtCode = new TextBox(); this.txtName = new TextBox(); this.cmbGender = new ComboBox(); this.txtAge = new TextBox();
            this.txtHigh = new TextBox(); this.txtWeight = new TextBox(); this.cmbMariage = new ComboBox(); this.txtBirthday = new TextBox();
            this.txtPhone = new TextBox(); this.txtAddress = new TextBox(); this.txtSymptom = new TextBox(); this.txtHospitalNo = new TextBox();
            this.txtDiagnosis = new TextBox(); this.txtMedication = new TextBox(); this.txtPatientID = new TextBox(); this.txtRemark = new TextBox();
            Control[] inputs = { txtCode, txtName, cmbGender, txtAge, txtHigh, txtWeight, cmbMariage, txtBirthday, txtPhone, txtAddress, txtSymptom, txtHospitalNo, txtDiagnosis, txtMedication, txtPatientID, txtRemark };
            FormLayout.AddInputs(this, titles, inputs, 20);
            this.cmbGender.Items.AddRange(new object[] { "男", "女" });
            this.cmbMariage.Items.AddRange(new object[] { "已婚", "未婚" });
            this.chkChildren = new CheckBox();
            this.chkChildren.Location = new System.Drawing.Point(100, 276);
            this.chkChildren.Size = new System.Drawing.Size(100, 20);
            this.chkChildren.Text = "婴幼儿";
            this.Controls.Add(this.chkChildren);
            this.btnNew = new SimpleButton(); this.btnAdd = new SimpleButton(); this.btnUpdate = new SimpleButton(); this.btnDelete = new SimpleButton(); this.btnClose = new SimpleButton();
            FormLayout.AddButtons(this, new SimpleButton[] { btnNew, btnAdd, btnUpdate, btnDelete, btnClose }, new EventHandler[] { btnNew_Click, btnAdd_Click, btnUpdate_Click, btnDelete_Click, btnClose_Click }, 315);
            this.ClientSize = new System.Drawing.Size(590, 360);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "patientForm";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "患者信息";
            this.Load += new EventHandler(this.patientForm_Load);
            this.ResumeLayout(false);
        }
    }
}
