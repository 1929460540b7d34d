/*
 * Copies the database file, plus the files of a phfiles folder beside the database's folder, into
 * a new timestamped folder under a directory the user picks. The browse button only fills the path
 * box. The backup button checks the path, builds Data and phfiles subfolders, and reports either
 * the backup location or the exception message.
 */
using System;
using System.IO;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using EvtatroDataAccess;

namespace Impedance
{
    /// <summary>
    /// 数据备份：数据库文件和phfiles下的数据文件复制到所选文件夹下的“数据备份yyyyMMddHHmmss”
    /// </summary>
    public class frmDataBak : XtraForm
    {
        private Label label1;
        internal TextBox txtPath;
        private SimpleButton btnBrowse;
        private SimpleButton btnBak;
        private SimpleButton btnClose;

        public frmDataBak()
        {
            InitializeComponent();
        }

        private void btnBrowse_Click(object sender, EventArgs e)
        {
            FolderBrowserDialog dlg = new FolderBrowserDialog();
            dlg.Description = "选择备份位置";
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                txtPath.Text = dlg.SelectedPath;
            }
        }

        private void btnBak_Click(object sender, EventArgs e)
        {
            // The path box can also be typed into, so browsing is optional; an empty or
            // nonexistent directory stops the backup before anything is created.
            if (string.IsNullOrEmpty(txtPath.Text) || !Directory.Exists(txtPath.Text))
            {
                CommonHelper.ShowMessage("请选择备份位置！", "信息提示");
                return;
            }
            try
            {
                // 数据库路径取连接串的Data Source，数据文件在其上一级目录的phfiles下
                string dbFile = Jet.JetEngine.DataSource(OleHelper.ConnectionString);
                // Two GetDirectoryName calls climb from the file to its folder's parent, e.g.
                // D:\App\Data\x.mdb gives D:\App\phfiles.
                string phPath = Path.Combine(Path.GetDirectoryName(Path.GetDirectoryName(dbFile)), "phfiles");
                // The timestamp has one-second resolution; a second run within the same second
                // reuses the folder, and File.Copy, which does not overwrite, throws into the
                // catch.
                string bakPath = Path.Combine(txtPath.Text, "数据备份" + DateTime.Now.ToString("yyyyMMddHHmmss"));
                Directory.CreateDirectory(Path.Combine(bakPath, "Data"));
                File.Copy(dbFile, Path.Combine(bakPath, "Data", Path.GetFileName(dbFile)));
                Directory.CreateDirectory(Path.Combine(bakPath, "phfiles"));
                if (Directory.Exists(phPath))
                {
                    // Only top-level files are copied; subfolders of phfiles are skipped.
                    foreach (string file in Directory.GetFiles(phPath))
                    {
                        File.Copy(file, Path.Combine(bakPath, "phfiles", Path.GetFileName(file)));
                    }
                }
                CommonHelper.ShowMessage("数据已备份到：" + bakPath, "信息提示");
            }
            catch (Exception ex)
            {
                CommonHelper.ShowMessage("数据备份失败：" + ex.Message, "信息提示");
            }
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void InitializeComponent()
        {
            this.label1 = new Label();
            this.txtPath = new TextBox();
            this.btnBrowse = new SimpleButton();
            this.btnBak = new SimpleButton();
            this.btnClose = new SimpleButton();
            this.SuspendLayout();
            this.label1.Location = new System.Drawing.Point(20, 28);
            this.label1.Size = new System.Drawing.Size(70, 20);
            this.label1.Text = "备份位置：";
            this.txtPath.Location = new System.Drawing.Point(95, 25);
            this.txtPath.Size = new System.Drawing.Size(260, 21);
            this.btnBrowse.Location = new System.Drawing.Point(365, 22);
            this.btnBrowse.Size = new System.Drawing.Size(70, 27);
            this.btnBrowse.Text = "浏览...";
            this.btnBrowse.Click += new EventHandler(this.btnBrowse_Click);
            this.btnBak.Location = new System.Drawing.Point(245, 70);
            this.btnBak.Size = new System.Drawing.Size(90, 28);
            this.btnBak.Text = "开始备份";
            this.btnBak.Click += new EventHandler(this.btnBak_Click);
            this.btnClose.Location = new System.Drawing.Point(345, 70);
            this.btnClose.Size = new System.Drawing.Size(90, 28);
            this.btnClose.Text = "关闭";
            this.btnClose.Click += new EventHandler(this.btnClose_Click);
            this.ClientSize = new System.Drawing.Size(460, 120);
            this.Controls.AddRange(new Control[] { this.label1, this.txtPath, this.btnBrowse, this.btnBak, this.btnClose });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmDataBak";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "数据备份";
            this.ResumeLayout(false);
        }
    }
}
