/*
 * Handles sign-in and self-registration through UserBusiness, and creates the user and login-log
 * tables on first load. After a successful login it stores the returned name and phone in
 * ModulePublic, hides this form and shows mainForm modally. When mainForm closes, its bRestart
 * flag decides whether this form reappears or closes.
 */
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using ImpedanceBusiness;
using Model;

namespace Impedance.Forms
{
    /// <summary>
    /// 登录窗口：按用户名或手机号登录，也可在此注册新用户。登录成功后打开主窗口；
    /// 主窗口因修改密码关闭（bRestart）时回到登录窗口，否则程序结束。
    /// </summary>
    public partial class loginForm : XtraForm
    {
        private UserBusiness userBusiness = new UserBusiness();

        public loginForm()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Runs before any login or registration can be attempted, so both tables exist by the time
        /// LoginUser or AddUser is called.
        /// </summary>
        private void loginForm_Load(object sender, EventArgs e)
        {
            //首次启动时创建用户表和登录日志表
            if (!userBusiness.ExistsUserTable())
            {
                userBusiness.CreateUserTable();
            }
            if (!userBusiness.ExistsLogTable())
            {
                userBusiness.CreateLogTable();
            }
        }

        private void btnLogin_Click(object sender, EventArgs e)
        {
            string loginName = txtUserName.Text.Trim();
            if (string.IsNullOrEmpty(loginName) || string.IsNullOrEmpty(txtPassword.Text))
            {
                CommonHelper.ShowMessage("用户名和密码不能为空！", "信息提示");
                return;
            }
            string userName, phoneNumber;
            bool encrypted;
            // The entered text may be a user name or a phone number; the out values give the
            // stored name and phone, and those are what get saved, not the raw input.
            if (!userBusiness.LoginUser(loginName, txtPassword.Text, out userName, out phoneNumber, out encrypted))
            {
                CommonHelper.ShowMessage("用户名或密码错误！", "信息提示");
                return;
            }
            ModulePublic.currentLoginUser = userName;
            ModulePublic.currentLoginPhoneNumber = phoneNumber;
            txtPassword.Text = "";

            this.Hide();
            mainForm frm = new mainForm();
            frm.ShowDialog();
            // ShowDialog blocks until mainForm closes. The flag is read before Dispose and then
            // decides between showing this form again and closing it.
            bool bRestart = frm.bRestart;
            frm.Dispose();
            if (bRestart)
            {
                this.Show();
            }
            else
            {
                this.Close();
            }
        }

        private void btnRegister_Click(object sender, EventArgs e)
        {
            grpRegister.Visible = !grpRegister.Visible;
            grpLogin.Visible = !grpRegister.Visible;
        }

        private void btnRegOK_Click(object sender, EventArgs e)
        {
            UserEntity user = new UserEntity();
            user.UserName = txtRegUserName.Text.Trim();
            user.PhoneNumber = txtRegPhone.Text.Trim();
            user.PassWord = txtRegPassword.Text;
            user.RealName = txtRegRealName.Text.Trim();
            if (string.IsNullOrEmpty(user.UserName) || string.IsNullOrEmpty(user.PhoneNumber) || string.IsNullOrEmpty(user.PassWord))
            {
                CommonHelper.ShowMessage("用户名、手机号和密码不能为空！", "信息提示");
                return;
            }
            if (user.PassWord != txtRegPassword2.Text)
            {
                CommonHelper.ShowMessage("两次输入的密码不一致！", "信息提示");
                return;
            }
            string errorMsg;
            // Any non-zero result is treated as a conflict, and errorMsg supplies the text shown.
            if (userBusiness.ExistsUser(user.UserName, user.PhoneNumber, out errorMsg) != 0)
            {
                CommonHelper.ShowMessage(errorMsg, "信息提示");
                return;
            }
            if (userBusiness.AddUser(user) > 0)
            {
                CommonHelper.ShowMessage("注册成功，请登录！", "信息提示");
                txtUserName.Text = user.UserName;
                txtPassword.Text = "";
                // Reusing the toggle flips the groups back, so the login group is shown with the
                // new name already filled in.
                btnRegister_Click(sender, e);
            }
            else
            {
                CommonHelper.ShowMessage("注册失败！", "信息提示");
            }
        }

        private void btnExit_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void txtPassword_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Enter (character 13) in the password box acts like pressing the login button.
            if (e.KeyChar == 13)
            {
                btnLogin.PerformClick();
            }
        }
    }
}
