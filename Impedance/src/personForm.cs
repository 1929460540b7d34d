/*
 * Maintains the list of physicians and operators: a read-only grid shows every record from
 * PersonBusiness, and selecting a row copies its values into the edit fields below. Add and Update
 * validate through GetPerson, check the code for existence, write, then reload the grid. Delete
 * works from the code field after a Yes/No confirmation, then clears the fields and reloads.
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
    /// 医师和操作者：列表中选中一行显示在下方，添加、修改、删除
    /// </summary>
    public class personForm : XtraForm
    {
        private DataGridView gridPerson;
        internal ComboBox cmbPosition;
        internal TextBox txtCode, txtName, txtContact, txtAddress, txtEmployer, txtRemark;
        private SimpleButton btnNew, btnAdd, btnUpdate, btnDelete, btnClose;
        private PersonBusiness personBusiness = new PersonBusiness();

        public personForm()
        {
            InitializeComponent();
        }

        private void LoadPerson()
        {
            // Rebinds the whole grid to a fresh result each time; the selection handler expects
            // each bound row to be a DataRowView.
            gridPerson.DataSource = personBusiness.GetAllPerson();
        }

        private void personForm_Load(object sender, EventArgs e)
        {
            LoadPerson();
        }

        private void gridPerson_SelectionChanged(object sender, EventArgs e)
        {
            // Skips when no row is current or the current row has no bound item, such as on an
            // empty list.
            if (gridPerson.CurrentRow == null || gridPerson.CurrentRow.DataBoundItem == null)
                return;
            // The cast assumes GetAllPerson returned a DataTable or DataView, and the column names
            // read here must match that result.
            DataRow dr = ((DataRowView)gridPerson.CurrentRow.DataBoundItem).Row;
            txtCode.Text = dr["医生编号"].ToString();
            txtName.Text = dr["医生姓名"].ToString();
            cmbPosition.Text = dr["职务"].ToString();
            txtContact.Text = dr["联系方式"].ToString();
            txtAddress.Text = dr["住址"].ToString();
            txtEmployer.Text = dr["工作单位"].ToString();
            txtRemark.Text = dr["备注"].ToString();
        }

        private PersonEntity GetPerson()
        {
            // Code, name and position are the only required fields; contact, address, employer and
            // remark may stay empty.
            if (string.IsNullOrEmpty(txtCode.Text) || string.IsNullOrEmpty(txtName.Text) || string.IsNullOrEmpty(cmbPosition.Text))
            {
                CommonHelper.ShowMessage("编号、姓名和职务不能为空！", "信息提示");
                return null;
            }
            PersonEntity person = new PersonEntity();
            // A new GUID is made on each call, for Update as well as Add.
            person.id = System.Guid.NewGuid().ToString();
            person.Code = txtCode.Text;
            person.Name = txtName.Text;
            person.Position = cmbPosition.Text;
            person.Contact = txtContact.Text;
            person.Address = txtAddress.Text;
            person.Employer = txtEmployer.Text;
            person.Remark = txtRemark.Text;
            return person;
        }

        private void btnNew_Click(object sender, EventArgs e)
        {
            // Only TextBoxes are cleared, so the position combo keeps its current choice.
            foreach (Control ctl in this.Controls)
            {
                if (ctl is TextBox)
                    ctl.Text = "";
            }
            txtCode.Focus();
        }

        private void btnAdd_Click(object sender, EventArgs e)
        {
            PersonEntity person = GetPerson();
            if (person == null)
                return;
            // Codes must be unique; an existing code stops the add with a message.
            if (personBusiness.ExistsPerson(person.Code))
            {
                CommonHelper.ShowMessage("编号[" + person.Code + "]已存在！", "信息提示");
                return;
            }
            personBusiness.AddPerson(person);
            LoadPerson();
        }

        private void btnUpdate_Click(object sender, EventArgs e)
        {
            PersonEntity person = GetPerson();
            if (person == null)
                return;
            // Update needs an existing code, so the record to change is identified by the code
            // field.
            if (!personBusiness.ExistsPerson(person.Code))
            {
                CommonHelper.ShowMessage("编号[" + person.Code + "]不存在！", "信息提示");
                return;
            }
            personBusiness.UpdatePerson(person);
            LoadPerson();
        }

        private void btnDelete_Click(object sender, EventArgs e)
        {
            // An empty code returns without a message; otherwise a Yes answer is the only gate
            // before DeletePerson.
            if (string.IsNullOrEmpty(txtCode.Text))
                return;
            if (CommonHelper.MessageDilog("确定要删除[" + txtCode.Text + "]" + txtName.Text + "?", "操作提示", MessageBoxButtons.YesNo) != DialogResult.Yes)
                return;
            personBusiness.DeletePerson(txtCode.Text);
            // Clears the fields before reloading so they no longer show the deleted record.
            btnNew_Click(sender, e);
            LoadPerson();
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// The position combo is a DropDownList, so only its two listed items can be chosen. Titles
        /// and inputs are listed in the same order, seven each, and the grid allows one full-row
        /// selection at a time, so SelectionChanged sees a single current row.
        /// </summary>
        private void InitializeComponent()
        {
            this.SuspendLayout();
            this.gridPerson = new DataGridView();
            this.gridPerson.Location = new System.Drawing.Point(15, 15);
            this.gridPerson.Size = new System.Drawing.Size(560, 200);
            this.gridPerson.ReadOnly = true;
            this.gridPerson.AllowUserToAddRows = false;
            this.gridPerson.MultiSelect = false;
            this.gridPerson.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            this.gridPerson.SelectionChanged += new EventHandler(this.gridPerson_SelectionChanged);
            this.Controls.Add(this.gridPerson);
            string[] titles = { "职务", "编号", "姓名", "联系方式", "住址", "工作单位", "备注" };
            this.cmbPosition = new ComboBox();
            this.cmbPosition.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cmbPosition.Items.AddRange(new object[] { "医师", "操作者" });
            this.txtCode = new TextBox(); this.txtName = new TextBox(); this.txtContact = new TextBox();
            this.txtAddress = new TextBox(); this.txtEmployer = new TextBox(); this.txtRemark = new TextBox();
            Control[] inputs = { cmbPosition, txtCode, txtName, txtContact, txtAddress, txtEmployer, txtRemark };
            FormLayout.AddInputs(this, titles, inputs, 230);
            this.btnNew = new SimpleButton(); this.btnAdd = new SimpleButton(); this.btnUpdate = new SimpleButton(); this.btnDelete = new SimpleButton(); this.btnClose = new SimpleButton();
            FormLayout.AddButtons(this, new SimpleButton[] { btnNew, btnAdd, btnUpdate, btnDelete, btnClose }, new EventHandler[] { btnNew_Click, btnAdd_Click, btnUpdate_Click, btnDelete_Click, btnClose_Click }, 365);
            this.ClientSize = new System.Drawing.Size(590, 410);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "personForm";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "医师/操作者";
            this.Load += new EventHandler(this.personForm_Load);
            this.ResumeLayout(false);
        }
    }
}
