/*
 * Shows a device's hardware configuration in a form. When the form loads, it reads raw
 * configuration bytes through ClsData and puts them in two places: a decimal dump in a
 * RichTextBox, and a list of titled fields in a ListBox. The field list comes from a fixed table
 * of titles and byte lengths that iniDeviceInfoArray fills into _DeviceInfo. The table must be
 * built before the bytes are sliced, because the slicing loop walks it entry by entry.
 */
using DevExpress.XtraEditors;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Drawing;
using System.Windows.Forms;
using static Impedance.ModulePublic;

namespace Impedance
{
    /// <summary>
    /// The designer code wires the Load event to frmDeviceInfo_Load and the close button's Click
    /// event to btnClose_Click.
    /// </summary>
    [DesignerGenerated()]
    public class deviceInfoForm : XtraForm
    {
        internal GroupBox GroupBox1;
        internal SimpleButton btnClose;
        internal ListBox ListBox1;
        /// <summary>
        /// RichTextBox1 and ListBox1 are both docked to fill GroupBox1, so they take up the same
        /// area.
        /// </summary>
        internal RichTextBox RichTextBox1;

        public deviceInfoForm()
        {
            InitializeComponent();
        }

        /// <summary>
        /// A new instance is created on every load and is used only for the one configuration read.
        /// </summary>
        private ClsData clsClass;

        // 必需的设计器变量。
        private System.ComponentModel.Container components = null;

        /// <summary>
        /// The field table must be built before the read, because the slicing loop below depends on
        /// _DeviceInfo.
        /// </summary>
        public void frmDeviceInfo_Load(object sender, EventArgs e)
        {
            clsClass = new ClsData();
            // This replaces _DeviceInfo on each load, so any other code reading _DeviceInfo sees
            // the newly built table.
            iniDeviceInfoArray();
            byte[] inData = null;
            // A failed read only warns. Any bytes that did come back are still shown.
            if (!clsClass.ReadDeviceConfig(ModulePublic.publicPath, ref inData))
            {
                MessageBox.Show("硬件信息读取失败");
            }
            // With no bytes at all, the method returns before anything is written, and both
            // controls stay empty.
            if (inData == null || inData.Length == 0)
                return;
            // k is the one cursor into inData, and it is shared by every field in the loop below.
            var k = 0;
            string str = "";
            // Raw dump of decimal byte values, each preceded by a space.
            for (var i = 0; i <= inData.Length - 1; i++)
            {
                // Because str starts empty, the dump begins with a space. For example, bytes {1,
                // 200} give " 1 200".
                str = str + " " + inData[i];
            }
            RichTextBox1.Text = str;
            // Fields are read back to back from offset 0 in table order, with k as the running
            // offset. The table spans 1084 bytes; if inData is shorter, reading stops at its end
            // and the remaining fields are left out.
            for (var i = 0; i <= 27 && k < inData.Length; i++)
            {
                // str is cleared for each field, so each list line holds only that field's bytes.
                str = "";
                // If the data ends partway through a field, that field is still listed, showing
                // only the bytes that were read.
                for (var j = 0; j <= _DeviceInfo[i]._len - 1 && k < inData.Length; j++)
                {
                    // k is a byte offset, not a field index. Offsets 12–27 fall inside the 32-byte
                    // device number, so those 16 bytes print as characters and its other bytes as
                    // decimal.
                    if (k >= 12 & k <= 27)
                    {
                        // Each byte becomes one character through Strings.Chr. For example, byte
                        // 65 appends "A".
                        str += Convert.ToString(Strings.Chr(inData[k]));
                    }
                    else
                        str = str + " " + inData[k];
                    k = k + 1;
                }
                {
                    // Entries titled 空 still advance k and are only hidden from the list.
                    if (_DeviceInfo[i]._Title != "空")
                        ListBox1.Items.Add(_DeviceInfo[i]._Title + ": " + str);
                }
            }
        }

        /// <summary>
        /// Each entry's _len is a byte count. Summed in order, the lengths give the offset where
        /// the next field starts.
        /// </summary>
        private void iniDeviceInfoArray()
        {
            // Order and lengths fix each field's offset. For example, 导管信息 starts at 316 (1084 −
            // 768). Changing one length shifts every later field.
            _DeviceInfo = new DeviceInfo[28];
            _DeviceInfo[0]._Title = "设备编号";
            _DeviceInfo[0]._len = 32;
            _DeviceInfo[1]._Title = "当前导管选项";
            _DeviceInfo[1]._len = 1;
            _DeviceInfo[2]._Title = "采样总时长";
            _DeviceInfo[2]._len = 2;
            _DeviceInfo[3]._Title = "温度显示";
            _DeviceInfo[3]._len = 1;
            _DeviceInfo[4]._Title = "keytone";
            _DeviceInfo[4]._len = 1;
            _DeviceInfo[5]._Title = "alarmON";
            _DeviceInfo[5]._len = 1;
            _DeviceInfo[6]._Title = "语言";
            _DeviceInfo[6]._len = 1;
            _DeviceInfo[7]._Title = "校准方式";
            _DeviceInfo[7]._len = 1;
            _DeviceInfo[8]._Title = "校准点数";
            _DeviceInfo[8]._len = 1;

            _DeviceInfo[9]._Title = "校准点数内容";
            _DeviceInfo[9]._len = 10;
            _DeviceInfo[10]._Title = "是否验证锑电极开路";
            _DeviceInfo[10]._len = 1;
            _DeviceInfo[11]._Title = "空";
            _DeviceInfo[11]._len = 12;
            _DeviceInfo[12]._Title = "空";
            _DeviceInfo[12]._len = 1;
            _DeviceInfo[13]._Title = "标准液总数";
            _DeviceInfo[13]._len = 1;
            _DeviceInfo[14]._Title = "校准液列表";
            _DeviceInfo[14]._len = 126;
            _DeviceInfo[15]._Title = "设备的采样记录";
            _DeviceInfo[15]._len = 4;
            _DeviceInfo[16]._Title = "数据文件数";
            _DeviceInfo[16]._len = 2;
            _DeviceInfo[17]._Title = "采样涉及分钟数";
            _DeviceInfo[17]._len = 2;
            _DeviceInfo[18]._Title = "空";
            _DeviceInfo[18]._len = 4;
            _DeviceInfo[19]._Title = "校准记录";
            _DeviceInfo[19]._len = 56;
            _DeviceInfo[20]._Title = "校准年月日时分秒";
            _DeviceInfo[20]._len = 6;
            _DeviceInfo[21]._Title = "导管序号";
            _DeviceInfo[21]._len = 1;
            _DeviceInfo[22]._Title = "PH通道数";
            _DeviceInfo[22]._len = 1;
            _DeviceInfo[23]._Title = "校准模式";
            _DeviceInfo[23]._len = 1;
            _DeviceInfo[24]._Title = "校准点数数";
            _DeviceInfo[24]._len = 1;
            _DeviceInfo[25]._Title = "校准点信息";
            _DeviceInfo[25]._len = 30;
            _DeviceInfo[26]._Title = "空";
            _DeviceInfo[26]._len = 16;
            _DeviceInfo[27]._Title = "导管信息";
            _DeviceInfo[27]._len = 768;
        }

        /// <summary>
        /// Closes the form and nothing else. The parsed data exists only in the two controls.
        /// </summary>
        public void btnClose_Click(object sender, EventArgs e)
        {
            Close();
        }

        // XtraForm 重写 Dispose 以清理组件列表。
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            // The try/finally makes sure base.Dispose runs even if disposing components throws an
            // exception.
            try
            {
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        // 注意: 以下过程是 Windows 窗体设计器所必需的
        // 可以使用 Windows 窗体设计器修改它。  
        // 不要使用代码编辑器修改它。
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(deviceInfoForm));
            GroupBox1 = new GroupBox();
            RichTextBox1 = new RichTextBox();
            ListBox1 = new ListBox();
            btnClose = new SimpleButton();
            GroupBox1.SuspendLayout();
            SuspendLayout();
            // 
            // GroupBox1
            // 
            GroupBox1.Controls.Add(RichTextBox1);
            GroupBox1.Controls.Add(ListBox1);
            GroupBox1.Dock = DockStyle.Top;
            GroupBox1.Location = new Point(0, 0);
            GroupBox1.Name = "GroupBox1";
            GroupBox1.Size = new Size(597, 531);
            GroupBox1.TabIndex = 0;
            GroupBox1.TabStop = false;
            GroupBox1.Text = "详细信息";
            // 
            // RichTextBox1
            // 
            RichTextBox1.Dock = DockStyle.Fill;
            RichTextBox1.Location = new Point(3, 18);
            RichTextBox1.Name = "RichTextBox1";
            RichTextBox1.Size = new Size(591, 510);
            RichTextBox1.TabIndex = 2;
            RichTextBox1.Text = "";
            // 
            // ListBox1
            // 
            ListBox1.Dock = DockStyle.Fill;
            ListBox1.FormattingEnabled = true;
            ListBox1.ItemHeight = 14;
            ListBox1.Location = new Point(3, 18);
            ListBox1.MultiColumn = true;
            ListBox1.Name = "ListBox1";
            ListBox1.ScrollAlwaysVisible = true;
            ListBox1.Size = new Size(591, 510);
            ListBox1.TabIndex = 0;
            // 
            // btnClose
            // 
            btnClose.Location = new Point(496, 538);
            btnClose.Name = "btnClose";
            btnClose.Size = new Size(87, 27);
            btnClose.TabIndex = 1;
            btnClose.Text = "关闭";
            btnClose.Click += new EventHandler(btnClose_Click);
            // 
            // deviceInfoForm
            // 
            AutoScaleDimensions = new SizeF(7f, 14f);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(597, 579);
            Controls.Add(btnClose);
            Controls.Add(GroupBox1);
            Icon = (Icon)resources.GetObject("$this.Icon");
            MaximizeBox = false;
            Name = "deviceInfoForm";
            StartPosition = FormStartPosition.CenterParent;
            Text = "硬件设备信息";
            Load += new EventHandler(frmDeviceInfo_Load);
            GroupBox1.ResumeLayout(false);
            ResumeLayout(false);
        }
    }
}
