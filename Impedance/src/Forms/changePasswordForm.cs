/*
 * Changes the password of the user identified by ModulePublic.currentLoginPhoneNumber. OK first
 * re-checks the old password through LoginUser. It then requires a non-empty new password that
 * matches the confirmation, and only after that calls ResetUserPassword. If any check fails, it
 * shows a message and leaves the dialog open so the user can retry. Cancel closes without changing
 * bRestart, so the caller should read bRestart after the dialog returns.
 */
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using ImpedanceBusiness;

namespace Impedance.Forms
{
    /// <summary>
    /// 修改当前登录用户的密码；修改成功后bRestart为真，主界面关闭并回到登录界面
    /// </summary>
    public class changePasswordForm : XtraForm
    {
        private Label label1;
        private Label label2;
        private Label label3;
        internal TextBox txtOldPassword;
        internal TextBox txtNewPassword;
        internal TextBox txtConfirmPassword;
        private SimpleButton btnOK;
        private SimpleButton btnCancel;
        private UserBusiness userBusiness = new UserBusiness();
        public bool bRestart = false;

        public changePasswordForm()
        {
            InitializeComponent();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            if (!userBusiness.LoginUser(ModulePublic.currentLoginPhoneNumber, txtOldPassword.Text))
            {
                CommonHelper.ShowMessage("原密码错误！", "信息提示");
                return;
            }
            if (string.IsNullOrEmpty(txtNewPassword.Text))
            {
                CommonHelper.ShowMessage("新密码不能为空！", "信息提示");
                return;
            }
            if (txtNewPassword.Text != txtConfirmPassword.Text)
            {
                CommonHelper.ShowMessage("两次输入的新密码不一致！", "信息提示");
                return;
            }
            // bRestart stays false when the reset fails or the dialog is cancelled, so the caller
            // can tell a completed change from both.
            if (userBusiness.ResetUserPassword(ModulePublic.currentLoginPhoneNumber, txtNewPassword.Text))
            {
                bRestart = true;
                CommonHelper.ShowMessage("密码修改成功，请重新登录！", "信息提示");
                this.Close();
            }
            else
            {
                CommonHelper.ShowMessage("密码修改失败！", "信息提示");
            }
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void InitializeComponent()
        {
            this.label1 = new Label();
            this.label2 = new Label();
            this.label3 = new Label();
            this.txtOldPassword = new TextBox();
            this.txtNewPassword = new TextBox();
            this.txtConfirmPassword = new TextBox();
            this.btnOK = new SimpleButton();
            this.btnCancel = new SimpleButton();
            this.SuspendLayout();
            this.label1.Location = new System.Drawing.Point(30, 28);
            this.label1.Size = new System.Drawing.Size(80, 20);
            this.label1.Text = "原密码：";
            this.label2.Location = new System.Drawing.Point(30, 63);
            this.label2.Size = new System.Drawing.Size(80, 20);
            this.label2.Text = "新密码：";
            this.label3.Location = new System.Drawing.Point(30, 98);
            this.label3.Size = new System.Drawing.Size(80, 20);
            this.label3.Text = "确认新密码：";
            this.txtOldPassword.Location = new System.Drawing.Point(115, 25);
            this.txtOldPassword.Size = new System.Drawing.Size(180, 21);
            this.txtOldPassword.PasswordChar = '*';
            this.txtOldPassword.TabIndex = 0;
            this.txtNewPassword.Location = new System.Drawing.Point(115, 60);
            this.txtNewPassword.Size = new System.Drawing.Size(180, 21);
            this.txtNewPassword.PasswordChar = '*';
            this.txtNewPassword.TabIndex = 1;
            this.txtConfirmPassword.Location = new System.Drawing.Point(115, 95);
            this.txtConfirmPassword.Size = new System.Drawing.Size(180, 21);
            this.txtConfirmPassword.PasswordChar = '*';
            this.txtConfirmPassword.TabIndex = 2;
            this.btnOK.Location = new System.Drawing.Point(115, 138);
            this.btnOK.Size = new System.Drawing.Size(80, 28);
            this.btnOK.TabIndex = 3;
            this.btnOK.Text = "确定";
            this.btnOK.Click += new EventHandler(this.btnOK_Click);
            this.btnCancel.Location = new System.Drawing.Point(215, 138);
            this.btnCancel.Size = new System.Drawing.Size(80, 28);
            this.btnCancel.TabIndex = 4;
            this.btnCancel.Text = "取消";
            this.btnCancel.Click += new EventHandler(this.btnCancel_Click);
            this.AcceptButton = this.btnOK;
            this.ClientSize = new System.Drawing.Size(340, 190);
            this.Controls.AddRange(new Control[] { this.label1, this.label2, this.label3, this.txtOldPassword, this.txtNewPassword, this.txtConfirmPassword, this.btnOK, this.btnCancel });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "changePasswordForm";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "修改密码";
            this.ResumeLayout(false);
        }
    }
}
