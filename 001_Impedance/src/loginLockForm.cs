using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;

namespace Impedance.Forms
{
    public class loginLockForm : XtraForm
    {
        public bool bLoginOK = false;
        public loginLockForm()
        {
            InitializeComponent();
        }

        private void InitializeComponent()
        {
            this.Name = "loginLockForm";
        }
    }
}
