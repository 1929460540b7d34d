using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;

namespace Impedance.Forms
{
    public class changePasswordForm : XtraForm
    {
        public bool bRestart = false;
        public changePasswordForm()
        {
            InitializeComponent();
        }

        private void InitializeComponent()
        {
            this.Name = "changePasswordForm";
        }
    }
}
