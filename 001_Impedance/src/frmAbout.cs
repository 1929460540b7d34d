using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;

namespace Impedance
{
    public class frmAbout : XtraForm
    {

        public frmAbout()
        {
            InitializeComponent();
        }

        private void InitializeComponent()
        {
            this.Name = "frmAbout";
        }
    }
}
