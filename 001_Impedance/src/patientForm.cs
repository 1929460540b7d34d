using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;

namespace Impedance
{
    public class patientForm : XtraForm
    {

        public patientForm()
        {
            InitializeComponent();
        }

        private void InitializeComponent()
        {
            this.Name = "patientForm";
        }
    }
}
