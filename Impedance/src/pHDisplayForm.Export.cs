/*
 * Writes the pH and impedance recordings held in ModulePublic to a comma-separated file the user
 * picks, and adds small helpers for tab-to-comma conversion, message boxes and disposal. The
 * export first writes everything to a temporary file under the application's startup folder. It
 * then closes that file, replaces the chosen file with a copy of it and deletes the temporary
 * file. A failure in either stage is shown in a message and ends the export.
 */
using System;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Newtonsoft.Json.Linq;
using System.IO;
using Impedance;

using DevExpress.XtraEditors;
using Newtonsoft.Json;

using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid;

namespace Impedance 
{
    public partial class pHDisplayForm : DevExpress.XtraEditors.XtraForm
    {
        private void barExportExcel_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            SaveFileDialog pdfDialog = new SaveFileDialog();
            pdfDialog.Filter = "Excle files (*.csv)|*.csv";
            // The suggested name joins the patient ID and name with no separator between them.
            pdfDialog.FileName = ModulePublic.p_PatientID + ModulePublic.PatientName + ".csv";
            pdfDialog.FilterIndex = 1;
            pdfDialog.RestoreDirectory = true;
            if (pdfDialog.ShowDialog() == DialogResult.OK)
            {
                try
                {
                    string path = System.Windows.Forms.Application.StartupPath + "\\temp";
                    if (!Directory.Exists(path))
                        Directory.CreateDirectory(path);
                    // The temporary file has a fixed name, so each export overwrites the previous
                    // one.
                    string tmpfile = path + "\\tmpfile.txt";
                    StreamWriter streamWriter = null;
                    streamWriter = File.CreateText(tmpfile);
                    string str = "";
                 
                    streamWriter.WriteLine("pH and impedance information");
                    streamWriter.WriteLine("pH:1Hz, Impedance:50Hz");
                    streamWriter.WriteLine("pH Array");

                    // Integer division gives the header row count; for example, 500 samples with
                    // Impedance_fz 50 gives 10. An Impedance_fz of zero throws here, and the outer
                    // handler reports it.
                    str = (ModulePublic.pH_data[0].Length / ModulePublic.Impedance_fz).ToString() + "," + ModulePublic.pH_channel_number.ToString();
                    streamWriter.WriteLine(str);
                    streamWriter.WriteLine("");
                    if (streamWriter != null)
                    {
                        // Only channel 0 is written, one sample every Impedance_fz values. With
                        // 510 samples and a step of 50, indexes 0 to 500 give 11 rows while the
                        // header says 10.
                        for (int i = 0; i <= ModulePublic.pH_data[0].Length - 1; i = i + ModulePublic.Impedance_fz)
                        {
                            // The row key is 50000000 plus the source index rather than the row
                            // number, so index 100 gives 50000100.
                            str = (50000000 + i).ToString() + "," + ModulePublic.pH_data[0][i].ToString();
                            streamWriter.WriteLine(str);
                        }
                        streamWriter.WriteLine("");
                        streamWriter.WriteLine("");
                        streamWriter.WriteLine("");

                        streamWriter.WriteLine("Impedance Array");
                        str = ModulePublic.Impedance_data[0].Length.ToString() + "," + ModulePublic.Impedance_channel_number.ToString();
                        streamWriter.WriteLine(str);
                        streamWriter.WriteLine("");
                        // Each row holds one value per impedance channel, so every channel array
                        // must be at least as long as channel 0. Otherwise an index exception ends
                        // the export through the outer handler.
                        for (int j = 0; j < ModulePublic.Impedance_data[0].Length; ++j)
                        {
                            str = (60000000 + j).ToString() ;
                            for (int i = 0; i <= ModulePublic.Impedance_channel_number - 1; i++)
                            {
                                str = str + "," + Convert.ToInt32(ModulePublic.Impedance_data[i][j]).ToString();
                            }
                            streamWriter.WriteLine(str);
                        }
                    }

              
                    // Closing flushes buffered text and releases the handle; File.Copy needs both
                    // before it can read the complete file.
                    streamWriter.Close();
                    try
                    {
                        string strfilepath = pdfDialog.FileName;
                        // The existing target is deleted first because File.Copy without the
                        // overwrite flag throws when the destination exists.
                        if (File.Exists(strfilepath))
                            File.Delete(strfilepath);
                        File.Copy(tmpfile, strfilepath);
                        if (File.Exists(tmpfile))
                            File.Delete(tmpfile);
                        CommonHelper.ShowMessage("导出成功：" + strfilepath, "信息提示");

                    }
                    catch (Exception ex)
                    {
                        // On a copy failure the temporary file is left in place, and the error
                        // appears in a plain message box.
                        MessageBox.Show(ex.Message.ToString());
                        return;
                    }
                }
                catch (Exception ex)
                {
                    CommonHelper.ShowMessage("导出错误：" + ex.Message, "信息提示");
                    return;
                }
            }
        }
        /// <summary>
        /// Replaces every tab with a comma line by line, holding the whole file in memory. Fields
        /// that already contain commas are not quoted.
        /// </summary>
        private void ConvertFixedColumnTextFileToCsv(string inputFilePath, string outputFilePath)
        {

            string[] lines = System.IO.File.ReadAllLines(inputFilePath);
            System.Text.StringBuilder newLines = new System.Text.StringBuilder();

            foreach (string line in lines)
            {
                string[] columns = line.Split('\t');
                string newLine = string.Join(",", columns);
                newLines.AppendLine(newLine);
            }
            // Create and write new text file
            System.IO.File.WriteAllText(outputFilePath, newLines.ToString());
        }

        /// <summary>
        /// Same as MessageBoxShow_F4, but the icon is always Asterisk.
        /// </summary>
        private DialogResult MessageBoxShow_F3(string msg, string flag, MessageBoxButtons ok)
        {
            DialogResult yes = MessageBox.Show(msg, flag, ok
                                    , MessageBoxIcon.Asterisk);//对话框 
            return yes;
        }
        private DialogResult MessageBoxShow_F4(string msg, string flag, MessageBoxButtons ok, MessageBoxIcon icon)
        {
            DialogResult yes = MessageBox.Show(msg, flag, ok
                                    , icon);//对话框 
            return yes;
        }

        /// <summary> 
        /// 清理所有正在使用的资源。 
        /// </summary> 
        /// <param name="disposing">如果应释放托管资源，为 true；否则为 false。</param> 
        protected override void Dispose(bool disposing)
        {
            // components may be null when the designer created no components, so it is only
            // disposed when present.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }


    }
}
