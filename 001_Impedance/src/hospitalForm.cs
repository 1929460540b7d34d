using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;

namespace Impedance
{
    public class hospitalForm : XtraForm
    {

        public hospitalForm()
        {
            InitializeComponent();
        }

        private void InitializeComponent()
        {
            this.Name = "hospitalForm";
        }
    }
}
