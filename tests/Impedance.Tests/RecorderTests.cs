/*
 * Writes a recorder card into a per-test temporary folder with SyntheticCard, points the
 * Card_folder setting at it, and drives the download, hardware diagnosis and event entry windows
 * through reflection. Results are checked by reading the saved study file back with ClsData, which
 * fills static ModulePublic arrays that the assertions compare with SyntheticCard's values. xUnit
 * makes a new instance for each test, so the constructor and Dispose surround every test: they set
 * the card folder, current patient and program defaults, then remove the card, the study files,
 * the copies under Datafile and the database. Modal windows are answered by WinForms timers, which
 * tick inside the modal message loop.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Card;
using ImpedanceBusiness;
using Xunit;

namespace Impedance.Tests
{
    /// <summary>
    /// The recorder's card (written by the stand-in generator into a folder named by the
    /// Card_folder setting): download into a study, settings summary, hardware diagnosis and
    /// event entry.
    /// </summary>
    public class RecorderTests : IDisposable
    {
        /// <summary>
        /// The recording start; the expected study start "20240305080000" and the diagnosis window
        /// times are derived from it.
        /// </summary>
        private static readonly DateTime Start = new DateTime(2024, 3, 5, 8, 0, 0);
        /// <summary>
        /// Created by a field initializer, so the temporary database is in place before the
        /// constructor body runs; Dispose releases it last.
        /// </summary>
        private readonly TempDatabase db = new TempDatabase();
        private readonly string card = Path.Combine(Path.GetTempPath(), "card-" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// Filled by Download from the study rows and deleted in Dispose.
        /// </summary>
        private readonly List<string> phmFiles = new List<string>();

        public RecorderTests()
        {
            SetCardFolder(card);
            // Download looks studies up by "P1", so the current patient must carry that ID.
            ModulePublic.current_patient = new ModulePublic.Patient { ID = "P1", PatientName = "张三", Gender = "男", Age = 40, p_Birthday = "", p_symptom = "" };
            // The program's defaults, which other files' readers may have changed.
            ModulePublic.Device_fz = 1;
            ModulePublic.Impedance_fz = 50;
            ModulePublic.fImpendanceCorrectionValue = 100;
            ModulePublic.bDeleteDeviceData = true;
        }

        /// <summary>
        /// Card_folder is cleared first so that no later reader finds this test's folder.
        /// </summary>
        public void Dispose()
        {
            SetCardFolder("");
            foreach (string f in phmFiles) File.Delete(f);
            // The Datafile folder under the startup path is emptied but left in place.
            string copies = Path.Combine(Application.StartupPath, "Datafile");
            if (Directory.Exists(copies))
                foreach (string f in Directory.GetFiles(copies)) File.Delete(f);
            if (Directory.Exists(card)) Directory.Delete(card, true);
            db.Dispose();
        }

        /// <summary>Sets Card_folder in the loaded configuration (Mono keeps it in its configuration system).</summary>
        private static void SetCardFolder(string folder)
        {
            // Reaches the non-public static configSystem of ConfigurationManager and its
            // non-public Configuration property; the change lives only in memory, as nothing is
            // saved.
            object system = typeof(ConfigurationManager).GetField("configSystem", BindingFlags.Static | BindingFlags.NonPublic).GetValue(null);
            var config = (Configuration)system.GetType().GetProperty("Configuration", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(system);
            // Removing first leaves the key holding only the new value.
            config.AppSettings.Settings.Remove("Card_folder");
            config.AppSettings.Settings.Add("Card_folder", folder);
        }

        /// <summary>
        /// Unlike the other classes' helper, this also finds public methods and returns the call's
        /// result.
        /// </summary>
        private static object Call(object target, string method, params object[] args)
        {
            return target.GetType().GetMethod(method, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).Invoke(target, args);
        }

        private static object Get(object target, string field)
        {
            return target.GetType().GetField(field, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).GetValue(target);
        }

        /// <summary>Downloads the card as the download window does; returns the messages shown.</summary>
        private List<string> Download()
        {
            using (var closer = new DialogCloser())
            using (var form = new dataDownloadForm())
            {
                // Load runs before the download click, as it would when the window opens.
                Call(form, "dataDownloadForm_Load", form, EventArgs.Empty);
                Call(form, "btnDownload_Click", form, EventArgs.Empty);
                ((Thread)Get(form, "runThread")).Join();
                // One file is parsed a tick: system.conf, then the .dat files.
                for (int i = (int)Get(form, "file_sum"); i > 0; i--)
                    Call(form, "tmDown_Tick", form, EventArgs.Empty);
                // The saved file name of each study is resolved under phfiles in the startup path
                // and recorded for removal.
                DataTable studies = new StudyBusiness().GetStudyByPID("P1");
                foreach (DataRow row in studies.Rows)
                    phmFiles.Add(Path.Combine(Application.StartupPath, "phfiles", row["数据路径"].ToString()));
                return closer.Texts;
            }
        }

        /// <summary>Downloads a card and returns the study row the main window lists.</summary>
        private DataRow DownloadStudy(double minutes, int phChannels)
        {
            // Single fails unless the download made exactly one study for P1.
            SyntheticCard.Write(card, minutes, phChannels, 6, Start);
            Assert.Contains("数据下载完成！", Download());
            return new StudyBusiness().GetStudyByPID("P1").Rows.Cast<DataRow>().Single();
        }

        [Fact]
        public void DownloadMakesAStudyWithTheCardsRecording()
        {
            // 12 minutes with 2 pH channels.
            DataRow study = DownloadStudy(12, 2);
            Assert.Equal("20240305080000", study["开始时间"].ToString());
            // No .dat file is left on the card after a successful download.
            Assert.Empty(Directory.GetFiles(card, "*.dat"));

            Assert.True(new ClsData().SolmenoRead_DataV14(phmFiles.Single()));
            // 12 minutes is 720 seconds: one pH value per second, and 720 * 50 = 36000 impedance
            // samples, so 35999 is the last index.
            Assert.Equal(720, ModulePublic.pH_data_length);
            Assert.Equal(720 * 50, ModulePublic.Impedance_data_length);
            // Seconds 0, 300, 610 and 719 are spot-checked to 2 decimal places.
            foreach (int t in new[] { 0, 300, 610, 719 })
                for (int ch = 0; ch < 2; ch++)
                    Assert.Equal(SyntheticCard.PH(ch, t), ModulePublic.pH_data[ch][t], 2);
            // The download keeps the rings in reverse: the card's last channel is the first read.
            foreach (int n in new[] { 0, 17, 29950, 35999 })
                for (int ch = 0; ch < 6; ch++)
                    Assert.Equal(SyntheticCard.Impedance(ch, n), ModulePublic.Impedance_data[5 - ch][n]);
            Assert.Equal(new[] { "开始记录", "进餐", "进餐结束", "咳嗽", "烧心", "吃药", "卧位", "自定义", "卧位结束" },
                ModulePublic.Event_array.Select(e => e.sEventName));
            // Each event index is the second given by EventSecond for a 720-second recording.
            Assert.Equal(Enumerable.Range(0, 9).Select(k => (long)SyntheticCard.EventSecond(k, 720)), ModulePublic.Event_array.Select(e => e.index));
        }

        [Fact]
        public void CardOfUnderAMinuteIsRefused()
        {
            // A card of exactly one minute is refused as too short.
            SyntheticCard.Write(card, 1, 2, 6, Start);
            Assert.Contains("数据长度少于1分钟将不存储数据！", Download());
            // No study is made, and the card's single .dat file is left in place.
            Assert.Empty(new StudyBusiness().GetStudyByPID("P1").Rows);
            Assert.Single(Directory.GetFiles(card, "*.dat"));
        }

        [Fact]
        public void SettingsSummaryNamesCatheterAndChannels()
        {
            // 3 minutes, 1 pH channel and 0 in the third count.
            SyntheticCard.Write(card, 3, 1, 0, Start);
            var data = new ClsData();
            string drive = "", info = "";
            // The drive string returned is joined directly with "system.conf", so it ends with a
            // separator.
            Assert.True(data.GetDrivesFile(ref drive, ref info));
            char[] chars = null;
            byte[] bytes = null;
            string summary = "";
            Assert.True(data.Read_SD_system(drive + "system.conf", ref chars, ref bytes));
            // Each summary line ends in "\r", which the Contains checks include.
            Assert.True(data.ExplainChars(chars, bytes, ref summary));
            Assert.Contains("当前导管选项:IT0100\r", summary);
            Assert.Contains("ph传感器数:1\r", summary);
            Assert.Contains("采样时间总数(分钟):3\r", summary);

            // A folder that does not exist makes the drive search fail with a message.
            SetCardFolder(Path.Combine(card, "missing"));
            Assert.False(data.GetDrivesFile(ref drive, ref info));
            Assert.Equal("未发现pH阻抗盘符，请连接设备", info);
        }

        [Fact]
        public void HardwareDiagnosisOfAWindowGivesTheChannelFigures()
        {
            DataRow study = DownloadStudy(12, 1);
            // Reading the file first fills the static arrays that the diagnosis window works from.
            Assert.True(new ClsData().SolmenoRead_DataV14(phmFiles.Single()));
            using (var form = new hardwareDiagnoseForm { startTime = study["开始时间"].ToString() })
            using (var timer = new System.Windows.Forms.Timer { Interval = 20 })
            {
                // Picks 08:09:00 to 08:12:00 in the time-window dialog.
                timer.Tick += (s, e) =>
                {
                    var sel = Application.OpenForms.OfType<seltimeForm>().FirstOrDefault(f => f.Visible);
                    // The timer runs until the modal dialog is visible; after OK the dialog is no
                    // longer visible, so later ticks do nothing.
                    if (sel == null) return;
                    ((DateTimePicker)Get(sel, "dtpStart")).Value = Start.AddSeconds(540);
                    ((DateTimePicker)Get(sel, "dtpEnd")).Value = Start.AddSeconds(720);
                    // The window from second 540 to 720 is 180 seconds, which the summary reports
                    // as the total.
                    sel.btnOK_Click(sel, EventArgs.Empty);
                };
                timer.Start();
                form.frmHardwareDiagnose_Load(form, EventArgs.Empty);
                form.Button2_Click(form, EventArgs.Empty);
                timer.Stop();
                string figures = ((RichTextBox)Get(form, "RichTextBox4")).Text;
                Assert.Contains("总采集时间(秒)：180\n", ((RichTextBox)Get(form, "RichTextBox1")).Text);
                Assert.Contains("第1道pH：最大值", figures);
                // The pH minimum over this window is 3.0.
                Assert.Contains("；最小值3.0；", figures);
                for (int ch = 0; ch < 6; ch++)
                {
                    // Impedance index 540 * 50 = 27000 starts the window, and 180 * 50 = 9000
                    // samples cover it; channels are reversed as in the download.
                    var z = Enumerable.Range(540 * 50, 180 * 50).Select(n => SyntheticCard.Impedance(5 - ch, n)).ToList();
                    Assert.Contains("第" + (ch + 1) + "道阻抗：最大值" + z.Max() + "；最小值" + z.Min() + "；", figures);
                }
            }
        }

        [Fact]
        public void RenamedEventIsInTheSavedFile()
        {
            DownloadStudy(12, 2);
            using (var main = new mainForm())
            using (var timer = new System.Windows.Forms.Timer { Interval = 20 })
            {
                var studies = (BindingSource)Get(main, "bdsStudy");
                // The study binding is loaded directly, so the current study is the one just
                // downloaded.
                studies.DataSource = new StudyBusiness().GetStudyByPID("P1");
                bool started = false, done = false;
                // Message boxes are answered Yes; the event window's steps run from its own loop.
                timer.Tick += (s, e) =>
                {
                    foreach (Form f in Application.OpenForms.OfType<Form>().Where(f => f.Modal && f.Visible).ToList())
                    {
                        // Any other modal window, such as a message box, is closed by setting its
                        // DialogResult to Yes.
                        if (!(f is eventEnterForm events)) { f.DialogResult = DialogResult.Yes; continue; }
                        // The event window's steps are queued only once, although the timer keeps
                        // ticking while it is open.
                        if (started) continue;
                        started = true;
                        // BeginInvoke runs the steps from the event window's own message loop
                        // rather than inside this tick.
                        events.BeginInvoke((Action)(() =>
                        {
                            try
                            {
                                // The custom event is marked as a cough through the grid's menu, then saved.
                                var log = (BindingSource)Get(events, "bdsEventLog");
                                // In the download order, "自定义" is event 7.
                                log.Position = log.List.Cast<Model.EventLogEntity>().ToList().FindIndex(x => x.Event_str == "自定义");
                                // The smKS menu item is passed as the sender, and the handler acts
                                // on the selected row.
                                Call(events, "tsbChangeLog_Click", Get(events, "smKS"), EventArgs.Empty);
                                ((TextBox)Get(events, "txtDeep1")).Text = "30";
                                ((TextBox)Get(events, "txtDeep2")).Text = "35";
                                // save_success is read after saving and carried out through done.
                                Call(events, "btn_Save_Click", events, EventArgs.Empty);
                                done = events.save_success;
                            }
                            finally { events.Close(); }
                        }));
                    }
                };
                timer.Start();
                // The handler gets main as sender and null event arguments, and returns only when
                // the event window closes.
                Call(main, "toolbarEvententry_ItemClick", main, null);
                timer.Stop();
                Assert.True(done);
            }
            Assert.True(new ClsData().SolmenoRead_DataV14(phmFiles.Single()));
            // EventSecond(7, 720) is where the custom event stood, and the event there is now a
            // cough.
            var cough = ModulePublic.Event_array.Single(e => e.index == SyntheticCard.EventSecond(7, 720));
            Assert.Equal("咳嗽", cough.sEventName);
            Assert.Equal(1500, cough.event_id);
            // The count is still 9, so the rename replaces the event rather than adding one.
            Assert.Equal(9, ModulePublic.Event_array.Length);
            // The first catheter depth read back is the 30 typed into txtDeep1.
            Assert.Equal(30, ModulePublic.ImportCatheterDeep[0]);
        }
    }
}
