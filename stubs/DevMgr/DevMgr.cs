// Stands for the Windows Device Manager (DevMgr.exe) that the main window's 设备管理器 entry starts:
// a plain window listing the machine's drives, so the recorder's card can be seen when it is plugged in.
using System;
using System.IO;
using System.Windows.Forms;

namespace DevMgr
{
    static class Program
    {
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Form form = new Form { Text = "设备管理器", Width = 640, Height = 360 };
            ListView list = new ListView { Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true };
            foreach (string title in new[] { "驱动器", "类型", "卷标", "文件系统", "总大小(MB)", "可用(MB)" })
                list.Columns.Add(title, 100);
            Button refresh = new Button { Text = "刷新", Dock = DockStyle.Bottom };
            refresh.Click += (s, e) => Fill(list);
            form.Controls.Add(list);
            form.Controls.Add(refresh);
            Fill(list);
            Application.Run(form);
        }

        /// <summary>
        /// Unlike Windows Device Manager, which lists hardware devices by class, this window lists
        /// only drives, with their type, label, file system and sizes in MB.
        /// </summary>
        static void Fill(ListView list)
        {
            list.Items.Clear();
            foreach (DriveInfo drive in DriveInfo.GetDrives())
            {
                ListViewItem item = new ListViewItem(drive.Name);
                item.SubItems.Add(drive.DriveType.ToString());
                try
                {
                    item.SubItems.Add(drive.IsReady ? drive.VolumeLabel : "");
                    item.SubItems.Add(drive.IsReady ? drive.DriveFormat : "");
                    item.SubItems.Add(drive.IsReady ? (drive.TotalSize / 1048576).ToString() : "");
                    item.SubItems.Add(drive.IsReady ? (drive.AvailableFreeSpace / 1048576).ToString() : "");
                }
                catch (Exception)
                {
                }
                list.Items.Add(item);
            }
        }
    }
}
