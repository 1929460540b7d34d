namespace Impedance.Forms
{
    partial class loginForm
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.grpLogin = new System.Windows.Forms.GroupBox();
            this.grpRegister = new System.Windows.Forms.GroupBox();
            this.lblUserName = new System.Windows.Forms.Label();
            this.lblPassword = new System.Windows.Forms.Label();
            this.txtUserName = new System.Windows.Forms.TextBox();
            this.txtPassword = new System.Windows.Forms.TextBox();
            this.lblRegUserName = new System.Windows.Forms.Label();
            this.txtRegUserName = new System.Windows.Forms.TextBox();
            this.lblRegPhone = new System.Windows.Forms.Label();
            this.txtRegPhone = new System.Windows.Forms.TextBox();
            this.lblRegRealName = new System.Windows.Forms.Label();
            this.txtRegRealName = new System.Windows.Forms.TextBox();
            this.lblRegPassword = new System.Windows.Forms.Label();
            this.txtRegPassword = new System.Windows.Forms.TextBox();
            this.lblRegPassword2 = new System.Windows.Forms.Label();
            this.txtRegPassword2 = new System.Windows.Forms.TextBox();
            this.btnLogin = new System.Windows.Forms.Button();
            this.btnRegister = new System.Windows.Forms.Button();
            this.btnExit = new System.Windows.Forms.Button();
            this.btnRegOK = new System.Windows.Forms.Button();
            this.btnRegCancel = new System.Windows.Forms.Button();
            this.grpLogin.SuspendLayout();
            this.grpRegister.SuspendLayout();
            this.SuspendLayout();
            //
            // grpLogin
            //
            this.grpLogin.Controls.AddRange(new System.Windows.Forms.Control[] { this.lblUserName, this.lblPassword, this.txtUserName, this.txtPassword, this.btnLogin, this.btnRegister, this.btnExit });
            this.grpLogin.Location = new System.Drawing.Point(20, 15);
            this.grpLogin.Name = "grpLogin";
            this.grpLogin.Size = new System.Drawing.Size(350, 250);
            this.grpLogin.Text = "用户登录";
            this.lblUserName.Location = new System.Drawing.Point(20, 38);
            this.lblUserName.Name = "lblUserName";
            this.lblUserName.Size = new System.Drawing.Size(105, 20);
            this.lblUserName.Text = "用户名/手机号:";
            this.lblPassword.Location = new System.Drawing.Point(20, 78);
            this.lblPassword.Name = "lblPassword";
            this.lblPassword.Size = new System.Drawing.Size(105, 20);
            this.lblPassword.Text = "密码:";
            this.txtUserName.Location = new System.Drawing.Point(130, 35);
            this.txtUserName.Name = "txtUserName";
            this.txtUserName.Size = new System.Drawing.Size(190, 21);
            this.txtUserName.TabIndex = 0;
            this.txtPassword.Location = new System.Drawing.Point(130, 75);
            this.txtPassword.Name = "txtPassword";
            this.txtPassword.Size = new System.Drawing.Size(190, 21);
            this.txtPassword.TabIndex = 1;
            this.txtPassword.PasswordChar = '*';
            this.txtPassword.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtPassword_KeyPress);
            this.btnLogin.Location = new System.Drawing.Point(30, 140);
            this.btnLogin.Name = "btnLogin";
            this.btnLogin.Size = new System.Drawing.Size(80, 28);
            this.btnLogin.TabIndex = 2;
            this.btnLogin.Text = "登录";
            this.btnLogin.Click += new System.EventHandler(this.btnLogin_Click);
            this.btnRegister.Location = new System.Drawing.Point(135, 140);
            this.btnRegister.Name = "btnRegister";
            this.btnRegister.Size = new System.Drawing.Size(80, 28);
            this.btnRegister.TabIndex = 3;
            this.btnRegister.Text = "注册";
            this.btnRegister.Click += new System.EventHandler(this.btnRegister_Click);
            this.btnExit.Location = new System.Drawing.Point(240, 140);
            this.btnExit.Name = "btnExit";
            this.btnExit.Size = new System.Drawing.Size(80, 28);
            this.btnExit.TabIndex = 4;
            this.btnExit.Text = "退出";
            this.btnExit.Click += new System.EventHandler(this.btnExit_Click);
            //
            // grpRegister
            //
            this.grpRegister.Controls.AddRange(new System.Windows.Forms.Control[] { this.lblRegUserName, this.txtRegUserName, this.lblRegPhone, this.txtRegPhone, this.lblRegRealName, this.txtRegRealName, this.lblRegPassword, this.txtRegPassword, this.lblRegPassword2, this.txtRegPassword2, this.btnRegOK, this.btnRegCancel });
            this.grpRegister.Location = new System.Drawing.Point(20, 15);
            this.grpRegister.Name = "grpRegister";
            this.grpRegister.Size = new System.Drawing.Size(350, 250);
            this.grpRegister.Text = "新用户注册";
            this.grpRegister.Visible = false;
            this.lblRegUserName.Location = new System.Drawing.Point(20, 33);
            this.lblRegUserName.Name = "lblRegUserName";
            this.lblRegUserName.Size = new System.Drawing.Size(105, 20);
            this.lblRegUserName.Text = "用户名:";
            this.txtRegUserName.Location = new System.Drawing.Point(130, 30);
            this.txtRegUserName.Name = "txtRegUserName";
            this.txtRegUserName.Size = new System.Drawing.Size(190, 21);
            this.txtRegUserName.TabIndex = 0;
            this.lblRegPhone.Location = new System.Drawing.Point(20, 68);
            this.lblRegPhone.Name = "lblRegPhone";
            this.lblRegPhone.Size = new System.Drawing.Size(105, 20);
            this.lblRegPhone.Text = "手机号:";
            this.txtRegPhone.Location = new System.Drawing.Point(130, 65);
            this.txtRegPhone.Name = "txtRegPhone";
            this.txtRegPhone.Size = new System.Drawing.Size(190, 21);
            this.txtRegPhone.TabIndex = 1;
            this.lblRegRealName.Location = new System.Drawing.Point(20, 103);
            this.lblRegRealName.Name = "lblRegRealName";
            this.lblRegRealName.Size = new System.Drawing.Size(105, 20);
            this.lblRegRealName.Text = "姓名:";
            this.txtRegRealName.Location = new System.Drawing.Point(130, 100);
            this.txtRegRealName.Name = "txtRegRealName";
            this.txtRegRealName.Size = new System.Drawing.Size(190, 21);
            this.txtRegRealName.TabIndex = 2;
            this.lblRegPassword.Location = new System.Drawing.Point(20, 138);
            this.lblRegPassword.Name = "lblRegPassword";
            this.lblRegPassword.Size = new System.Drawing.Size(105, 20);
            this.lblRegPassword.Text = "密码:";
            this.txtRegPassword.Location = new System.Drawing.Point(130, 135);
            this.txtRegPassword.Name = "txtRegPassword";
            this.txtRegPassword.Size = new System.Drawing.Size(190, 21);
            this.txtRegPassword.TabIndex = 3;
            this.txtRegPassword.PasswordChar = '*';
            this.lblRegPassword2.Location = new System.Drawing.Point(20, 173);
            this.lblRegPassword2.Name = "lblRegPassword2";
            this.lblRegPassword2.Size = new System.Drawing.Size(105, 20);
            this.lblRegPassword2.Text = "确认密码:";
            this.txtRegPassword2.Location = new System.Drawing.Point(130, 170);
            this.txtRegPassword2.Name = "txtRegPassword2";
            this.txtRegPassword2.Size = new System.Drawing.Size(190, 21);
            this.txtRegPassword2.TabIndex = 4;
            this.txtRegPassword2.PasswordChar = '*';
            this.btnRegOK.Location = new System.Drawing.Point(70, 205);
            this.btnRegOK.Name = "btnRegOK";
            this.btnRegOK.Size = new System.Drawing.Size(80, 28);
            this.btnRegOK.TabIndex = 5;
            this.btnRegOK.Text = "注册";
            this.btnRegOK.Click += new System.EventHandler(this.btnRegOK_Click);
            this.btnRegCancel.Location = new System.Drawing.Point(200, 205);
            this.btnRegCancel.Name = "btnRegCancel";
            this.btnRegCancel.Size = new System.Drawing.Size(80, 28);
            this.btnRegCancel.TabIndex = 6;
            this.btnRegCancel.Text = "返回";
            this.btnRegCancel.Click += new System.EventHandler(this.btnRegister_Click);
            //
            // loginForm
            //
            this.ClientSize = new System.Drawing.Size(390, 280);
            this.Controls.Add(this.grpLogin);
            this.Controls.Add(this.grpRegister);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.Name = "loginForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "用户登录";
            this.Load += new System.EventHandler(this.loginForm_Load);
            this.grpLogin.ResumeLayout(false);
            this.grpLogin.PerformLayout();
            this.grpRegister.ResumeLayout(false);
            this.grpRegister.PerformLayout();
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.GroupBox grpLogin;
        private System.Windows.Forms.GroupBox grpRegister;
        private System.Windows.Forms.Label lblUserName;
        private System.Windows.Forms.Label lblPassword;
        private System.Windows.Forms.TextBox txtUserName;
        private System.Windows.Forms.TextBox txtPassword;
        private System.Windows.Forms.Label lblRegUserName;
        private System.Windows.Forms.TextBox txtRegUserName;
        private System.Windows.Forms.Label lblRegPhone;
        private System.Windows.Forms.TextBox txtRegPhone;
        private System.Windows.Forms.Label lblRegRealName;
        private System.Windows.Forms.TextBox txtRegRealName;
        private System.Windows.Forms.Label lblRegPassword;
        private System.Windows.Forms.TextBox txtRegPassword;
        private System.Windows.Forms.Label lblRegPassword2;
        private System.Windows.Forms.TextBox txtRegPassword2;
        private System.Windows.Forms.Button btnLogin;
        private System.Windows.Forms.Button btnRegister;
        private System.Windows.Forms.Button btnExit;
        private System.Windows.Forms.Button btnRegOK;
        private System.Windows.Forms.Button btnRegCancel;
    }
}
