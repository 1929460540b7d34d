/*
 * Modal lock screen over the running main window. The current user's password unlocks it and sets
 * bLoginOK, while the exit button closes every open mainForm and then itself. FormClosing refuses
 * user closes until one of those two flags is set.
 */
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using ImpedanceBusiness;

namespace Impedance.Forms
{
    /// <summary>
    /// 锁定界面：输入当前用户的密码解锁(bLoginOK为真)；退出系统时主界面不再询问
    /// </summary>
    public class loginLockForm : XtraForm
    {
        private Label lblInfo;
        private Label label1;
        internal TextBox txtPassword;
        private SimpleButton btnUnlock;
        private SimpleButton btnExit;
        private UserBusiness userBusiness = new UserBusiness();
        public bool bLoginOK = false;
        private bool bExit = false;

        public loginLockForm()
        {
            InitializeComponent();
            lblInfo.Text = "系统已锁定，请输入用户[" + ModulePublic.currentLoginUser + "]的密码解锁";
        }

        private void btnUnlock_Click(object sender, EventArgs e)
        {
            if (string.IsNullOrEmpty(txtPassword.Text))
            {
                CommonHelper.ShowMessage("请输入密码！", "信息提示");
                return;
            }
            // The two-argument LoginUser is given the stored phone number as the login name, so
            // unlocking checks the password of the user who logged in.
            if (userBusiness.LoginUser(ModulePublic.currentLoginPhoneNumber, txtPassword.Text))
            {
                bLoginOK = true;
                this.Close();
            }
            else
            {
                txtPassword.Text = "";
                CommonHelper.ShowMessage("密码错误！", "信息提示");
            }
        }

        // 关闭锁定界面后关闭主界面（锁定时不再询问），程序结束
        private void btnExit_Click(object sender, EventArgs e)
        {
            // BeginInvoke queues each Close on the message loop instead of closing mainForm from
            // inside this click handler.
            foreach (Form frm in Application.OpenForms)
            {
                if (frm is mainForm)
                    frm.BeginInvoke(new MethodInvoker(frm.Close));
            }
            // Set before Close so that FormClosing lets this close through.
            bExit = true;
            this.Close();
        }

        // 未解锁不能关闭锁定界面
        private void loginLockForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Only user-initiated closes are blocked; closes from code, shutdown or other reasons
            // still proceed.
            if (!bLoginOK && !bExit && e.CloseReason == CloseReason.UserClosing)
            {
                e.Cancel = true;
            }
        }

        private void InitializeComponent()
        {
            this.lblInfo = new Label();
            this.label1 = new Label();
            this.txtPassword = new TextBox();
            this.btnUnlock = new SimpleButton();
            this.btnExit = new SimpleButton();
            this.SuspendLayout();
            this.lblInfo.Location = new System.Drawing.Point(30, 25);
            this.lblInfo.Size = new System.Drawing.Size(330, 20);
            this.label1.Location = new System.Drawing.Point(30, 63);
            this.label1.Size = new System.Drawing.Size(60, 20);
            this.label1.Text = "密码：";
            this.txtPassword.Location = new System.Drawing.Point(95, 60);
            this.txtPassword.Size = new System.Drawing.Size(200, 21);
            this.txtPassword.PasswordChar = '*';
            this.txtPassword.TabIndex = 0;
            this.btnUnlock.Location = new System.Drawing.Point(95, 100);
            this.btnUnlock.Size = new System.Drawing.Size(90, 28);
            this.btnUnlock.TabIndex = 1;
            this.btnUnlock.Text = "解锁";
            this.btnUnlock.Click += new EventHandler(this.btnUnlock_Click);
            this.btnExit.Location = new System.Drawing.Point(205, 100);
            this.btnExit.Size = new System.Drawing.Size(90, 28);
            this.btnExit.TabIndex = 2;
            this.btnExit.Text = "退出系统";
            this.btnExit.Click += new EventHandler(this.btnExit_Click);
            this.AcceptButton = this.btnUnlock;
            this.ClientSize = new System.Drawing.Size(390, 150);
            this.ControlBox = false;
            this.Controls.AddRange(new Control[] { this.lblInfo, this.label1, this.txtPassword, this.btnUnlock, this.btnExit });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.Name = "loginLockForm";
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "系统锁定";
            this.TopMost = true;
            this.FormClosing += new FormClosingEventHandler(this.loginLockForm_FormClosing);
            this.ResumeLayout(false);
        }
    }
}
