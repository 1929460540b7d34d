using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;

namespace Impedance
{
    /// <summary>
    /// pH 电极校准
    /// </summary>
    public partial class calibrationForm : XtraForm
    {
        public calibrationForm()
        {
            this.Text = "校准";
        }
    }
}
