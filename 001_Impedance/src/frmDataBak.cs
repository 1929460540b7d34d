using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;

namespace Impedance
{
    public class frmDataBak : XtraForm
    {

        public frmDataBak()
        {
            InitializeComponent();
        }

        private void InitializeComponent()
        {
            this.Name = "frmDataBak";
        }
    }
}
