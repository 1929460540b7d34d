/*
 * Declares delegate types matching the MessageBox.Show overloads with one to four arguments, so
 * that a message box can be shown through the form's Invoke from another thread, and a struct
 * pairing an event mark name with its rectangle.
 */
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using Impedance.Forms;
using Microsoft.VisualBasic;
using System.Drawing.Imaging;

using ImpedanceBusiness;
using DevExpress.Skins;

namespace Impedance
{
    public partial class pHDisplayForm : XtraForm
    {

        private delegate DialogResult MessageBoxShow(string msg); //声明函数解决跨线程问题
        private delegate DialogResult MessageBoxShow2(string msg, string flag);
        private delegate DialogResult MessageBoxShow3(string msg, string flag, MessageBoxButtons ok);
        private delegate DialogResult MessageBoxShow4(string msg, string flag, MessageBoxButtons ok, MessageBoxIcon icon);

        private struct CurrentEventMark
        {
            public string szEventMarkName;
            public Rectangle rectangle1;
        }
    }
}
