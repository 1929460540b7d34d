using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;

namespace Impedance
{
    public class personForm : XtraForm
    {

        public personForm()
        {
            InitializeComponent();
        }

        private void InitializeComponent()
        {
            this.Name = "personForm";
        }
    }
}
