/*
 * Tests the viewer's automatic analysis from start to finish. Each test builds a synthetic
 * one-hour recording in the static ModulePublic fields and writes it to a file with ClsData. The
 * test then reads the file back as the main window does, opens pHDisplayForm and calls its private
 * handlers through reflection. Assertions check the tables and texts that analysis leaves in
 * ModulePublic. Because that state is static, the class belongs to an xUnit collection, and tests
 * in one collection do not run in parallel.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Impedance;
using ImpedanceBusiness;
using Model;
using Xunit;

namespace Impedance.Tests
{
    /// <summary>
    /// Automatic analysis, its settings, marks, measuring and the report, through pHDisplayForm's
    /// own handlers on a recording written by ClsData's writer.
    /// </summary>
    [Collection("Analysis")]
    public class AnalysisTests : IDisposable
    {
        /// <summary>
        /// Impedance samples per second. It is used both to build the traces and to turn sample
        /// indices back into seconds in the assertions.
        /// </summary>
        const int Fz = 50;
        // Reflux starts (seconds): three acid ones (pH falls below 4) and two with pH 6.
        static readonly int[] AcidStarts = { 2000, 2300, 2600 };
        /// <summary>
        /// Together these make the five refluxes behind the expected counts: 5 in total, 3 acid and
        /// 2 others.
        /// </summary>
        static readonly int[] WeakStarts = { 2900, 3200 };

        /// <summary>
        /// xUnit makes a new instance for each test, so each test writes to its own folder.
        /// </summary>
        readonly string dir = Path.Combine(Path.GetTempPath(), "analysis-" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// Holds the last window opened. Open disposes the previous one so only one is live, and
        /// Dispose closes the last.
        /// </summary>
        pHDisplayForm form;

        public AnalysisTests()
        {
            Directory.CreateDirectory(dir);
        }

        public void Dispose()
        {
            if (form != null) { form.Hide(); form.Dispose(); }
            Directory.Delete(dir, true);
        }

        /// <summary>One hour, one pH and six impedance channels. Each reflux drops impedance
        /// from the distal channel (5) up to channel 0, 0.3 s apart, to a quarter for 12 s.</summary>
        static string WriteRecording(string dir)
        {
            // The writer serializes ModulePublic's static fields, so every assignment below is
            // input to the file.
            var cls = new ClsData();
            cls.NewCatheter();
            ModulePublic.MedPICatheter.sCatheterType = "MS-p1-I8-01";
            ModulePublic.mainVersion = "V1.0"; ModulePublic.subVersion = "V1.0"; ModulePublic.file_type = 0;
            ModulePublic.current_patient = new ModulePublic.Patient { ID = "A001", PatientName = "张三", Gender = "男", Age = 45, p_Birthday = "1980-01-01", p_symptom = "反酸" };
            ModulePublic.pH_fz = 1; ModulePublic.Impedance_fz = Fz;
            int seconds = 3600, n = seconds * Fz;
            ModulePublic.Impedance_data = new float[6][];
            for (int ch = 0; ch < 6; ch++)
            {
                var z = ModulePublic.Impedance_data[ch] = new float[n];
                var rnd = new Random(ch);
                // The baseline is about 2600 with a slow sine of ±60 whose phase shifts by
                // channel, plus noise from -30 to 29. Seeding Random with ch makes every run
                // identical.
                for (int i = 0; i < n; i++) z[i] = 2600 + 60 * (float)Math.Sin(i / (Fz * 40.0) + ch) + rnd.Next(-30, 30);
                // Channel ch starts (5 - ch) * 15 samples, or 0.3 s per step, after second s. Its
                // ceiling falls from 2650 at k = 0 to 650 by k = 10, so k = 5 gives 1650, and it
                // stays there until s + 12 s. Math.Min keeps any lower baseline value.
                foreach (int s in AcidStarts.Concat(WeakStarts))
                    for (int i = s * Fz + (5 - ch) * 15, k = 0; i < (s + 12) * Fz; i++, k++)
                        z[i] = Math.Min(z[i], 650 + 2000 * Math.Max(0, 1 - k / 10f) + rnd.Next(-30, 30));
            }
            ModulePublic.pH_data = new[] { new float[n] };
            ModulePublic.pH_voltage = new[] { new float[n] };
            for (int i = 0; i < n; i++)
            {
                int t = i / Fz;
                // pH is 2.5 for the 60 seconds after each acid start and 6.0 at every other time.
                // Because t is i / Fz, it changes only at whole seconds.
                ModulePublic.pH_data[0][i] = AcidStarts.Any(s => t >= s && t < s + 60) ? 2.5f : 6.0f;
                // The voltage is linear in pH: 2.5 gives 950 and 6.0 gives 1160.
                ModulePublic.pH_voltage[0][i] = 800 + 60 * ModulePublic.pH_data[0][i];
            }
            ModulePublic.Impedance_data_length = n;
            ModulePublic.pH_data_length = n;
            // There is one timestamp per second, counting up from the start time for 3600 entries.
            long t0 = new ClsData().DateTimeToStamp(new DateTime(2024, 1, 5, 20, 0, 0));
            ModulePublic.data_time = Enumerable.Range(0, seconds).Select(s => t0 + s).ToArray();
            // An all-false array marks every second as valid monitoring. The failure test later
            // sets it to null.
            ModulePublic.temperatureData = null; ModulePublic.CurrentA = null; ModulePublic.Invalid_data = new bool[seconds];
            // A supine period runs from 1800 to 3500 s, and a heartburn event at 2610 s falls
            // inside the third acid reflux's low pH.
            ModulePublic.Event_array = new[] { Event(1800, 1001, "卧位"), Event(3500, 1002, "卧位结束"), Event(2610, 1010, "烧心") };
            // Clears results an earlier test may have left, so they are not written into this
            // file.
            ModulePublic.m_ImpedanceReflux = null; ModulePublic.m_ImpedanceRefluxResult = null;
            ModulePublic.sumImpedanceReflux = null; ModulePublic.AciRefluxImpedance = null;
            ModulePublic.bCalBaseLine = false;
            ModulePublic.ImportCatheterDeep = new[] { 40, 40 };
            string path = Path.Combine(dir, "rec.phm");
            using (var fs = File.Create(path))
                Assert.True(cls.SolmenoWrite_DataV14("1", null, "SaveAs", fs));
            return path;
        }

        static ModulePublic.EventArray Event(long second, int id, string name)
        {
            return new ModulePublic.EventArray { index = second, event_id = id, sEventName = name, sDaytime = "", iday = 5, bflag = true };
        }

        /// <summary>Reads the recording the way the main window does (parameters first) and opens the window on it.</summary>
        pHDisplayForm Open(string path)
        {
            var cls = new ClsData();
            // Analysis parameters are loaded before the data, so an edited settings file takes
            // effect on the next Open.
            Assert.True(cls.SetAnalyseParameter(true));
            ModulePublic.bCalBaseLine = false;
            Assert.True(cls.SolmenoRead_DataV14(path));
            Assert.True(cls.InsertDataphmFile(ModulePublic.pH_fz, ModulePublic.Impedance_fz));
            // Tests that need a database study set the id after Open.
            ModulePublic.current_patient.studyId = "";
            if (form != null) { form.Hide(); form.Dispose(); }
            form = new pHDisplayForm();
            form.Show();
            // Lets the window's load and first paint run before any handler is called.
            Application.DoEvents();
            return form;
        }

        /// <summary>
        /// Reads a public or private instance field. A wrong name makes GetField return null, so
        /// GetValue then throws NullReferenceException.
        /// </summary>
        static T Get<T>(object target, string name)
        {
            return (T)target.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).GetValue(target);
        }

        static object Call(object target, string name, params object[] args)
        {
            // Looks up the method by name only, so an overloaded name throws
            // AmbiguousMatchException. Exceptions from the handler come wrapped in
            // TargetInvocationException.
            var m = target.GetType().GetMethod(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public);
            return m.Invoke(target, args);
        }

        static void Analyse(pHDisplayForm f)
        {
            Call(f, "AnalyseFun");
        }

        /// <summary>
        /// Converts whatever numeric type the field has to double for the pixel arithmetic.
        /// </summary>
        static double Num(object target, string name)
        {
            return Convert.ToDouble(Get<object>(target, name));
        }

        static MouseEventArgs At(int x, int y)
        {
            // A single left-button click at form coordinates (x, y).
            return new MouseEventArgs(MouseButtons.Left, 1, x, y, 0);
        }

        [Fact]
        public void AnalysisFindsEpisodesAndFillsReportTables()
        {
            var f = Open(WriteRecording(dir));
            Analyse(f);
            Assert.True(ModulePublic.bRefluxState);
            // All five refluxes are expected in cell [3, 3].
            Assert.Equal("5", ModulePublic.szImpedanceReflux[3, 3]);
            // Expected: three acid refluxes and two others, with five in total in the second
            // table.
            Assert.Equal("3", ModulePublic.szRefluxResultNormalValue1[0, 2]);
            Assert.Equal("2", ModulePublic.szRefluxResultNormalValue1[1, 2]);
            Assert.Equal("5", ModulePublic.szRefluxResultNormalValue2[0, 2]);
        }

        [Fact]
        public void ShortRecordingIsJudgedByItsRatePerDay()
        {
            var f = Open(WriteRecording(dir));
            Analyse(f);
            // Builds the diagnosis text from the analysis results just computed.
            Call(f, "SetDiagnoseReport");
            // Five refluxes in half an hour of valid monitoring are 240 a day.
            Assert.Contains("反流次数5次，大于正常", ModulePublic.diagnose_result);
        }

        [Fact]
        public void FailedAnalysisEndsTheProgressAndTellsWhy()
        {
            var f = Open(WriteRecording(dir));
            // Setting the validity array to null after Open makes the analysis fail partway.
            ModulePublic.Invalid_data = null;
            using (var closer = new DialogCloser())
            {
                Analyse(f);
                Assert.StartsWith("自动分析错误", closer.Texts.Last());
            }
            // The progress bar must still reach its end value of 1000 after the error.
            Assert.Equal(1000, clsCloud.progressBarAnalysisValue);
        }

        [Fact]
        public void ChangedSettingChangesNextAnalysis()
        {
            // frmAnalyseSet writes this settings file, so its text is saved and restored in
            // finally.
            string file = Path.Combine(Application.StartupPath, "MedIni", "AnalyseParameter");
            string saved = File.ReadAllText(file);
            try
            {
                using (var closer = new DialogCloser())
                using (var set = new frmAnalyseSet())
                {
                    // Calling Load directly fills the text boxes from the current settings without
                    // showing the dialog.
                    set.frmAnalyseSet_Load(null, null);
                    Get<TextBox>(set, "txtPHCorrectionValue").Text = "2";
                    set.Bt_OK_Click(null, null);
                    Assert.Equal("参数设置成功！", closer.Texts.Single());
                }
                Analyse(Open(WriteRecording(dir)));
                // pH read 2 higher: the acid refluxes (2.5) become weakly acid, the others (6) non-acid.
                Assert.Equal("0", ModulePublic.szImpedanceReflux[3, 0]);
                Assert.Equal("3", ModulePublic.szImpedanceReflux[3, 1]);
                Assert.Equal("2", ModulePublic.szImpedanceReflux[3, 2]);
            }
            finally
            {
                File.WriteAllText(file, saved);
            }
        }

        [Fact]
        public void DeletedRefluxMarkIsGoneFromResults()
        {
            var f = Open(WriteRecording(dir));
            Analyse(f);
            // The distal channel's mark of the second reflux, shown on screen, is clicked and deleted.
            var mark = ModulePublic.m_ImpedanceReflux[5].First(r => r.istart / Fz == 2300);
            // Starts the view 10 s before the mark so the mark is drawn on screen.
            ModulePublic.r_dataStart = (int)mark.istart - 10 * Fz;
            Call(f, "WaveDrawPic");
            // Data samples per screen pixel.
            double perPixel = Num(f, "fdisplayDatalength") / Num(f, "disp_width");
            double chan_h = Num(f, "chan_h");
            // The x position is the mark's middle sample in pixels, offset by 100; the y position
            // is 5.5 channel heights down, on channel 5's trace.
            Call(f, "PictureWave_MouseClick", f, At(100 + (int)((mark.istart + mark.ilength / 2 - ModulePublic.r_dataStart) / perPixel), (int)(chan_h * 5.5)));
            using (new DialogCloser(DialogResult.Yes))
                Call(f, "DeletePicture_Click", null, EventArgs.Empty);
            Call(f, "WaveDrawPic");
            // Only channel 5's mark is switched off; channel 4's mark of the same reflux stays.
            Assert.False(ModulePublic.m_ImpedanceReflux[5].First(r => r.istart == mark.istart).bflag);
            Assert.True(ModulePublic.m_ImpedanceReflux[4].First(r => r.istart / Fz == 2300).bflag);
            Analyse(f);
            // After analysing again, the deleted reflux no longer counts: 4 remain, and none
            // starts at 2300 s.
            Assert.Equal("4", ModulePublic.szImpedanceReflux[3, 3]);
            Assert.DoesNotContain(ModulePublic.sumImpedanceReflux, r => r.istart / Fz == 2300);
        }

        [Fact]
        public void MeasureOfRangeGivesItsFigures()
        {
            var f = Open(WriteRecording(dir));
            // The view opens at 2290 s, just before the second reflux.
            ModulePublic.r_dataStart = 2290 * Fz;
            Call(f, "WaveDrawPic");
            Call(f, "btnMean_ItemClick", null, null);
            var mean = Get<meanForm>(f, "frmMean");
            Call(f, "PictureWave_MouseDown", f, At(300, 50));
            Call(f, "PictureWave_MouseUp", f, At(500, 50));
            double perPixel = Num(f, "fdisplayDatalength") / Num(f, "disp_width");
            // Pixels 300 and 500 map to samples 200 and 400 pixel-widths from the view start, the
            // same 100-pixel offset used for the mark click.
            int from = (int)(ModulePublic.r_dataStart + 200 * perPixel), to = (int)(ModulePublic.r_dataStart + 400 * perPixel);
            // P_data holds the displayed traces; index 5 is the distal channel.
            var z6 = ModulePublic.P_data[5].Skip(from).Take(to - from).ToArray();
            Assert.Equal(z6.Min(), ModulePublic.meanMaxMinData[5].fMin);
            Assert.Equal(z6.Average(), ModulePublic.meanMaxMinData[5].fMean, 2);
            Application.DoEvents();
            mean.ShowMeanData();
            // The list shows the maximum rounded to a whole number.
            Assert.Equal(z6.Max().ToString("0"), Get<ListView>(mean, "lvMean").Items[5].SubItems[1].Text);
            mean.Close();
            // Closing the measuring window ends measuring mode.
            Assert.False(ModulePublic.bGetMeaning);
        }

        [Fact]
        public void MovingAverageStaysWithinTheTrace()
        {
            var f = Open(WriteRecording(dir));
            using (new DialogCloser(DialogResult.Yes))
                Call(f, "tsbMoveFilter_Click", null, EventArgs.Empty);
            // A moving average of steps between pH 6 and 2.5 only ramps between them.
            var ph = ModulePublic.pH_data[0];
            // The small tolerances allow for float rounding in the averaged values.
            Assert.InRange(ph.Min(), 2.5f - 1e-3f, 6f);
            Assert.InRange(ph.Max(), 2.5f, 6f + 1e-3f);
            // At the first acid start the average has begun to fall, so it is strictly between the
            // two levels.
            Assert.InRange(ph[AcidStarts[0] * Fz], 2.6f, 5.9f);
            // Each filtered impedance sample is the mean of the window that ends at it.
            int w = ModulePublic.iMoveFilterWindowlength, j = 10 * Fz;
            Assert.Equal(ModulePublic.Impedance_data[0].Skip(j - w + 1).Take(w).Average(), ModulePublic.P_data[0][j], 1);
        }

        [Fact]
        public void ReportOfAnalysedStudyHoldsPatientAndCounts()
        {
            using (new TempDatabase())
            {
                var studies = new StudyBusiness();
                studies.AddStudy(new StudyEntity { OperateCode = "90001", PatientCode = "A001", DataPath = "rec.phm" });
                var f = Open(WriteRecording(dir));
                ModulePublic.current_patient.studyId = "90001";
                // Also clears Event_array, so the diary event added below is the only one.
                ModulePublic.bValidAnalysisAllTimes = false;
                // The first diary event is added by hand on the curve.
                ModulePublic.Event_array = null;
                // Sets the diary type so the key handler adds that event at x = 400.
                typeof(pHDisplayForm).GetField("sDailyNoteFlag", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(f, "1006");
                Call(f, "AddDailyNoteKeyup", At(400, 50));
                using (new DialogCloser(DialogResult.Yes))
                {
                    // The toolbar's analysis: its worker ends by saving the diagnosis text.
                    Call(f, "btnAnalyse_ItemClick", null, null);
                    // Polls for up to 600 × 50 ms = 30 s, pumping messages so the worker's
                    // completion can run on this thread.
                    for (int i = 0; i < 600 && !studies.ExistsDiagnoseReport("90001"); i++) { Application.DoEvents(); System.Threading.Thread.Sleep(50); }
                    Call(f, "btnPictureCut_ItemClick", null, null);
                    // The report settings dialog, opened and closed first, leaves the report filled.
                    Call(f, "btnItemPrintSet_ItemClick", null, null);
                }
                Assert.Equal("是", studies.GetStudyByID("90001").Rows[0]["分析"]);
                string text = null;
                // The print window is modal, so a timer on this thread reads its report fields,
                // then closes it and lets btnPrint_ItemClick return.
                var timer = new Timer { Interval = 50 };
                timer.Tick += (s, e) =>
                {
                    var print = Application.OpenForms.OfType<PH_Report.FrmPrint>().FirstOrDefault();
                    if (print == null || !print.Visible) return;
                    timer.Stop();
                    var report = (grproLib.GridppReport)print.GetType().GetField("Report", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(print);
                    // Joins fields FH01 to FH18, then Imp33 and Ress02. The test expects these
                    // last two to be 5 and 3.
                    text = string.Join("|", Enumerable.Range(1, 18).Select(i => report.ControlByName("FH" + i.ToString("00")).AsStaticBox.Text))
                        + "|" + report.ControlByName("Imp33").AsStaticBox.Text + "|" + report.ControlByName("Ress02").AsStaticBox.Text;
                    print.Close();
                };
                timer.Start();
                Call(f, "btnPrint_ItemClick", null, null);
                timer.Dispose();
                Assert.Contains("张三", text);
                Assert.EndsWith("|5|3", text);
                // The diary event added by hand is the first row of the patient log.
                Assert.Equal("烧心", ModulePublic.PatientLogs[0, 0]);
                // Printing marks the study as printed in the database.
                Assert.Equal("是", studies.GetStudyByID("90001").Rows[0]["打印"]);
            }
        }
    }
}
