/*
 * Drives the analysis window (pHDisplayForm) and the main window through their private handlers,
 * called by reflection, against a synthetic recording in a temporary folder. Most tests write a
 * recording with WriteRecording, open it with Open (read, stretch, then the window's Load), and
 * then zoom, export, insert events, save or move files. The state under test lives mostly in
 * ModulePublic's static fields, which tests set before a call and reset after it so later tests do
 * not inherit it. A DialogCloser made with each instance answers modal dialogs and keeps their
 * texts for asserts, and Dispose stops it, clears the data buffer and deletes the folder.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ImpedanceBusiness;
using Model;
using Xunit;

namespace Impedance.Tests
{
    /// <summary>
    /// xUnit makes a new instance for each test, so each test gets its own folder and dialog
    /// closer, and Dispose runs when that test ends.
    /// </summary>
    public class AnalysisWindowTests : IDisposable
    {
        /// <summary>
        /// Recording length; at the 50 Hz rates set below each channel holds 900 × 50 = 45000
        /// samples.
        /// </summary>
        const int Seconds = 900;
        /// <summary>
        /// The GUID in "N" form (32 hex digits, no dashes) makes a fresh folder name each run, so
        /// tests never share files.
        /// </summary>
        readonly string dir = Path.Combine(Path.GetTempPath(), "aw" + Guid.NewGuid().ToString("N"));

        /// <summary>
        /// Built on the test's thread together with the instance, so its timer can answer dialogs
        /// that handlers open during the test; tests set its FileName and Answer before such calls.
        /// </summary>
        readonly DialogCloser closer = new DialogCloser();

        public AnalysisWindowTests() { Directory.CreateDirectory(dir); }

        public void Dispose()
        {
            // Stop answering dialogs first, before any state is torn down.
            closer.Dispose();
            // Clears the data buffer left by the opened recording so it does not carry into the
            // next test.
            new ClsData().ClearDataBuffer();
            // Deleting the folder is best effort: an IOException, such as a file still held open,
            // is swallowed so cleanup cannot fail a test, while other exceptions still propagate.
            try { Directory.Delete(dir, true); } catch (IOException) { }
        }

        /// <summary>
        /// Calls the first instance method, public or not, that has this name and this number of
        /// parameters; overloads are told apart only by count. First throws when nothing matches,
        /// and an exception inside the target arrives wrapped in a TargetInvocationException.
        /// </summary>
        static object Call(object o, string name, params object[] args) =>
            o.GetType().GetMethods(BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public)
                .First(m => m.Name == name && m.GetParameters().Length == args.Length).Invoke(o, args);

        /// <summary>
        /// Reads a non-public instance field of the object's runtime type; a private field declared
        /// on a base class is not found, so GetValue is then called on null and throws.
        /// </summary>
        static object Field(object o, string name) =>
            o.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(o);

        // Seconds of pH 7 with an acid span at 300-360 s and a heartburn event at 120 s, written by the
        // program's own writer for patient code/name.
        static void WriteRecording(string path, string code = "P01", string name = "王1")
        {
            var cls = new ClsData();
            // Start from empty buffers, and null the invalid, temperature and current arrays, so
            // the writer does not pick up data left by an earlier test.
            cls.ClearDataBuffer();
            ModulePublic.Invalid_data = null; ModulePublic.temperatureData = null; ModulePublic.CurrentA = null;
            cls.NewCatheter();
            ModulePublic.MedPICatheter.sCatheterType = "MS-p1-I8-01";
            // Both rates are 50 samples per second, so a sample index is seconds × 50 throughout
            // these tests.
            ModulePublic.pH_fz = 1;
            ModulePublic.Impedance_fz = 50;
            int n = Seconds * 50;
            ModulePublic.Impedance_data_length = n;
            ModulePublic.pH_data_length = n;
            // Six impedance channels; channel c at sample i is 2000 + 100c + i mod 50, e.g.
            // channel 2 at sample 51 is 2201, a sawtooth that repeats every second.
            ModulePublic.Impedance_data = Enumerable.Range(0, 6).Select(c => Enumerable.Range(0, n).Select(i => 2000f + 100 * c + i % 50).ToArray()).ToArray();
            // One pH channel at 7 except where the second i / 50 is in [300, 360): sample 15000
            // (300 s) is 2.5, and sample 18000 (360 s) is back to 7.
            ModulePublic.pH_data = new[] { Enumerable.Range(0, n).Select(i => i / 50 >= 300 && i / 50 < 360 ? 2.5f : 7f).ToArray() };
            ModulePublic.pH_voltage = new[] { Enumerable.Repeat(1000f, n).ToArray() };
            // One timestamp per second, 900 in all, each one greater than the last by 1.
            ModulePublic.data_time = Enumerable.Range(0, Seconds).Select(s => 1700000000L + s).ToArray();
            // The event's index is 120 here; the .sph round-trip test expects it back as 120 × 50
            // = 6000.
            ModulePublic.Event_array = new[] { new ModulePublic.EventArray { index = 120, event_id = 1006, sEventName = "烧心", sDaytime = "08:15:20", iday = 15, bflag = true } };
            ModulePublic.current_patient = new ModulePublic.Patient { ID = code, PatientName = name, Gender = "男", Age = 40, p_Birthday = "", p_symptom = "" };
            ModulePublic.bCalBaseLine = false;
            // The writer's return value must be true, or the test stops here before any window is
            // opened.
            Assert.True(cls.SolmenoWrite_DataV14("", "", "SaveAs", File.Create(path)));
        }

        // The main window's File>Open path: read, stretch, then the window loads what was read.
        static pHDisplayForm Open(string path)
        {
            var cls = new ClsData();
            Assert.True(cls.SolmenoRead_DataV14(path));
            // The stretch step; the first test checks that the pH channel still holds 900 × 50
            // samples after it.
            Assert.True(cls.InsertDataphmFile(ModulePublic.pH_fz, ModulePublic.Impedance_fz));
            // Set before Load; SaveFile later writes back to this path, which the byte comparison
            // in the save test depends on.
            ModulePublic.Open_datapath = path;
            // isOpenFile must be set before Load; the form is not shown here, so Load runs only
            // through the direct call below.
            var frm = new pHDisplayForm { isOpenFile = true };
            Call(frm, "pHDisplayForm_Load", frm, EventArgs.Empty);
            return frm;
        }

        [Fact]
        public void RecordingOpensWithItsLengthChannelsAndEvents()
        {
            string path = Path.Combine(dir, "rec.phm");
            WriteRecording(path);
            using (var frm = Open(path))
            {
                Assert.Equal(Seconds * 50, ModulePublic.pH_data[0].Length);
                Assert.Equal(Seconds * 50, ModulePublic.Impedance_data_length);
                // Seven channels: the six impedance channels plus the one pH channel written.
                Assert.Equal(7, ModulePublic.RunChannels);
                Assert.Equal(1006, ModulePublic.Event_array.Single().event_id);
                // Sample 330 × 50 = 16500 lies inside the 300–360 s acid span, so it must read
                // 2.5.
                Assert.Equal(2.5f, ModulePublic.pH_data[0][330 * 50]);
            }
        }

        [Fact]
        public void ZoomAndScrollChangeTheShownRange()
        {
            string path = Path.Combine(dir, "rec.phm");
            WriteRecording(path);
            using (var frm = Open(path))
            {
                // Samples shown across the plot; zooming in must shrink it.
                long shown = (long)Field(frm, "fdisplayDatalength");
                Call(frm, "ChangeDisplayZoom", "ZoomIn");
                Assert.True((long)Field(frm, "fdisplayDatalength") < shown);
                int start = ModulePublic.r_dataStart;
                // One wheel notch (delta 120) must move the view's start forward.
                Call(frm, "PictureWave_MouseWheel", frm, new MouseEventArgs(MouseButtons.None, 0, 0, 0, 120));
                Assert.True(ModulePublic.r_dataStart > start);

                // Near the end, a zoom-out pulls the start back and still shows the new scale.
                long last = ModulePublic.pH_data[0].Length - 10;
                var bar = (HScrollBar)Field(frm, "HScrollBar1");
                // Puts the view's end exactly at last, so the zoom-out must pull the start back
                // instead of running past the data.
                ModulePublic.r_dataStart = (int)(last - (long)Field(frm, "fdisplayDatalength"));
                Assert.True((bool)Call(frm, "ChangeDisplayZoom", "ZoomOut"));
                Assert.Equal(last, ModulePublic.r_dataStart + (long)Field(frm, "fdisplayDatalength"));
                // With the view at the far end, the scroll bar's maximum equals the start.
                Assert.Equal(ModulePublic.r_dataStart, bar.Maximum);

                // So does a box of 1.9 widths at the end.
                int width = (int)Field(frm, "disp_width");
                ModulePublic.r_dataStart = (int)(last - (long)Field(frm, "fdisplayDatalength"));
                // The box in pixels that spans 1.9 × disp_width samples: with width 1000 and 4000
                // samples shown it is 1.9 × 1000 × 1000 / 4000 = 475 px, which covers 475 × 4 =
                // 1900 samples.
                long box = (long)(width * 1.9 * width / (long)Field(frm, "fdisplayDatalength"));
                // The box ends at pixel 100 + width, the plot's right edge, using the same 100 px
                // left offset as select_x below.
                Call(frm, "MoveChangeDisplayZoom", "ZoomIn", 100L + width - box, 100L + width);
                Assert.Equal(last, ModulePublic.r_dataStart + (long)Field(frm, "fdisplayDatalength"));
                Assert.Equal(ModulePublic.r_dataStart, bar.Maximum);

                // Zooming out to the whole record leaves the wheel a start inside the data.
                while ((long)Field(frm, "fdisplayDatalength") < last)
                    Assert.True((bool)Call(frm, "ChangeDisplayZoom", "ZoomOut"));
                // Zooming out stops at exactly last, without overshooting.
                Assert.Equal(last, (long)Field(frm, "fdisplayDatalength"));
                Call(frm, "PictureWave_MouseWheel", frm, new MouseEventArgs(MouseButtons.None, 0, 0, 0, 120));
                // With the whole record shown, a wheel scroll must not drive the start below zero.
                Assert.True(ModulePublic.r_dataStart >= 0);
            }
        }

        [Fact]
        public void CloudViewDrawsInTheMaximisedWindow()
        {
            string path = Path.Combine(dir, "rec.phm");
            WriteRecording(path);
            using (var frm = Open(path))
            {
                // The first size is lower than the maximised one but the same width.
                frm.Size = new System.Drawing.Size(1920, 800);
                // Switches to the cloud view; the handler is called with a null EventArgs.
                Call(frm, "btnShowMode_ItemClick", frm, null);
                // The timer tick draws the cloud bitmap at the current window size.
                Call(frm, "Timer1_Tick", frm, EventArgs.Empty);
                int lowHeight = ClsShowCloundImage.bitmap.Height;
                // Maximised: as wide as before, but taller.
                frm.Size = new System.Drawing.Size(1920, 1040);
                Call(frm, "Timer1_Tick", frm, EventArgs.Empty);
                // After the resize the bitmap matches the plot width again and is taller than
                // before.
                Assert.Equal((int)Field(frm, "disp_width"), ClsShowCloundImage.bitmap.Width);
                Assert.True(ClsShowCloundImage.bitmap.Height > lowHeight);
            }
        }

        [Fact]
        public void CsvHoldsEveryImpedanceSample()
        {
            string path = Path.Combine(dir, "rec.phm"), csv = Path.Combine(dir, "rec.csv");
            WriteRecording(path);
            using (var frm = Open(path))
            {
                // The closer types this name into the save dialog and accepts it.
                closer.FileName = csv;
                Call(frm, "barExportExcel_ItemClick", frm, null);
            }
            var lines = File.ReadAllLines(csv).ToList();
            // The line after the "Impedance Array" marker is a header whose first field is a
            // count.
            string header = lines[lines.IndexOf("Impedance Array") + 1];
            // That count must equal the number of lines in the file that begin with "6".
            Assert.Equal(header.Split(',')[0], lines.Count(l => l.StartsWith("6")).ToString());
        }

        [Fact]
        public void EventInsertedOnTheCurveIsInTheFileAfterSave()
        {
            string path = Path.Combine(dir, "rec.phm");
            WriteRecording(path);
            using (var frm = Open(path))
            {
                // The menu item's Tag carries the event code 1500 that the next click inserts.
                Call(frm, "AddDailyNote_Click", new ToolStripMenuItem { Tag = "1500" }, EventArgs.Empty);
                // A left click at (150, 50) on the curve places the pending event.
                Call(frm, "AddDailyNoteKeyup", new MouseEventArgs(MouseButtons.Left, 1, 150, 50, 0));
                Call(frm, "SaveFile");
            }
            // The file is read back from disk, so the event must have been saved, not just held in
            // memory.
            Assert.True(new ClsData().SolmenoRead_DataV14(path));
            var cough = ModulePublic.Event_array.Single(ev => ev.event_id == 1500);
            Assert.True(cough.bflag);
            Assert.Equal("咳嗽", cough.sEventName);
            // An event code that no member has is refused as an unknown name is.
            Assert.Throws<ArgumentException>(() => pHDisplayForm.GetDescription("1234"));
        }

        [Fact]
        public void SaveAfterDeletingEventsLeavesNoOldTail()
        {
            string path = Path.Combine(dir, "rec.phm"), fresh = Path.Combine(dir, "fresh.phm");
            WriteRecording(path);
            using (var frm = Open(path))
            {
                // The first save writes the file with its event.
                Call(frm, "SaveFile");
                // Remove every event, so the next save writes a shorter file.
                ModulePublic.Event_array = new ModulePublic.EventArray[0];
                Call(frm, "SaveFile");
                // A fresh file written from the same state is the reference for what the second
                // save should contain.
                Assert.True(new ClsData().SolmenoWrite_DataV14(ModulePublic.CurrentlyFileOptionTime, "", "SaveAs", File.Create(fresh)));
            }
            // Equal bytes show that the second save truncated the longer first file instead of
            // leaving its old tail.
            Assert.Equal(File.ReadAllBytes(fresh), File.ReadAllBytes(path));
        }

        [Fact]
        public void OhmsPresetLeavesAPHChannelsScale()
        {
            string path = Path.Combine(dir, "rec.phm");
            WriteRecording(path);
            using (var frm = Open(path))
            using (var scale = new frmAdjustOhms())
            {
                // Marks channel 6 as selected before the dialog loads.
                ModulePublic.BRect[6].bLeftMouseDown = true;
                scale.frmAdjustOhms_Load(scale, EventArgs.Empty);
                int max = ModulePublic.BRect[6].MaxValue;
                Call(scale, "btn3000_Click", scale, EventArgs.Empty);
                // Cleared so later tests do not see channel 6 selected.
                ModulePublic.BRect[6].bLeftMouseDown = false;
                // The 3000 preset must not change channel 6's MaxValue.
                Assert.Equal(max, ModulePublic.BRect[6].MaxValue);
            }
        }

        [Fact]
        public void MarkInsertedIntoAChannelWithoutMarks()
        {
            string path = Path.Combine(dir, "rec.phm");
            WriteRecording(path);
            using (var frm = Open(path))
            {
                // Shown before the click.
                frm.Show();
                // Reflux mode on, with no marks in any channel yet.
                ModulePublic.bRefluxState = true;
                ModulePublic.m_ImpedanceReflux = null;
                // Yes answers the confirmation that the click raises.
                closer.Answer = DialogResult.Yes;
                Call(frm, "InputPicture_Click", frm, EventArgs.Empty);
                ModulePublic.bRefluxState = false;
                // Insertion mode lasts until the next click on the curve; the next test's drawing must not move its marks.
                ModulePublic.insertEnsure = false;
                // Channel 0 now holds exactly one mark, and it is flagged.
                Assert.True(ModulePublic.m_ImpedanceReflux[0].Single().bflag);
            }
        }

        [Fact]
        public void PSPWAddedBehindARefluxOfTheOpenedFile()
        {
            string path = Path.Combine(dir, "rec.phm");
            WriteRecording(path);
            using (var frm = Open(path))
            {
                // The cursor stands 20 s after the end of the recording's one reflux mark.
                ModulePublic.r_dataStart = 0;
                // With the start at 0, half the shown length is the sample at the middle of the
                // plot.
                long cursor = (long)Field(frm, "fdisplayDatalength") / 2;
                // Sets select_x to the pixel at the plot's middle (100 px offset plus half the
                // width), matching cursor.
                typeof(pHDisplayForm).GetField("select_x", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(frm, 100f + (int)Field(frm, "disp_width") / 2);
                // The mark ends at cursor − 20 × 50; e.g. with 40000 samples shown, cursor is
                // 20000, istart 18900, and the end 19000.
                ModulePublic.sumImpedanceReflux = new[] { new ModulePublic.ImpedanceReflux { istart = cursor - 20 * 50 - 100, ilength = 100, bflag = true, bShow = true } };
                ModulePublic.sumImpedancePSPW = null;
                Call(frm, "AddPSPW");
                Assert.True(ModulePublic.sumImpedancePSPW.Single().bflag);
                // Cleared so later tests start without these marks.
                ModulePublic.sumImpedanceReflux = null;
                ModulePublic.sumImpedancePSPW = null;
            }
        }

        [Fact]
        public void SaveAsSphThenOpenGivesTheSamePH()
        {
            string path = Path.Combine(dir, "rec.phm"), sph = Path.Combine(dir, "rec.sph");
            WriteRecording(path);
            using (var frm = Open(path))
            {
                closer.FileName = sph;
                // The pH is copied before the save so the comparison after reopening uses the old
                // values.
                float[] pH = (float[])ModulePublic.pH_data[0].Clone();
                Assert.True(new ClsData().SaveAs_SSIdata(File.Create(sph)));
                // Nulled so that what is checked afterwards comes from opening the .sph file.
                ModulePublic.P_data = null;
                ModulePublic.Invalid_data = null;
                // The closer gives the open dialog the .sph path and accepts it.
                Call(frm, "btnOpenFile_ItemClick", frm, null);
                // Opening must raise no message box.
                Assert.Empty(closer.Texts);
                frm.Show();
                Call(frm, "AnalyseFun");
                Assert.Empty(closer.Texts);
                Assert.Equal(pH, ModulePublic.pH_data[0]);
                Assert.Equal(50, ModulePublic.Impedance_fz);
                // The event comes back as sample 6000, i.e. 120 s at 50 Hz.
                Assert.Equal(120 * 50, ModulePublic.Event_array.Single().index);
                // The window's caption shows the file that was opened.
                Assert.Contains(sph, ((DevExpress.XtraBars.BarItem)Field(frm, "FilePath")).Caption);
            }
        }

        [Fact]
        public void MovedStudyIsUnderTheNewPatient()
        {
            // The main window's handlers look for recordings in the phfiles folder under the
            // startup path.
            string phfiles = Path.Combine(Application.StartupPath, "phfiles");
            Directory.CreateDirectory(phfiles);
            // The moved file's name is the study code followed by the new patient's name.
            string src = Path.Combine(phfiles, "90001.phm"), moved = Path.Combine(phfiles, "90001王2.phm");
            WriteRecording(src);
            try
            {
                // Yes answers the move's confirmation dialogs.
                closer.Answer = DialogResult.Yes;
                using (new TempDatabase())
                using (var main = new mainForm())
                {
                    var patients = new PatientBusiness();
                    patients.AddPatient(new PatientEntity { Code = "P01", Name = "王1", Age = 40 });
                    patients.AddPatient(new PatientEntity { Code = "P02", Name = "王2", Age = 41 });
                    new StudyBusiness().AddStudy(new StudyEntity { OperateCode = "90001", PatientCode = "P01", DataPath = "90001.phm", StartTime = "20240105093015" });
                    main.getLoadData();
                    var bdsPatient = (BindingSource)Field(main, "bdsPatient");
                    // Selects patient P01's row, whose study is the one moved.
                    bdsPatient.Position = bdsPatient.Find("病人编号", "P01");

                    // A move that can't write the new file says why and leaves the study where it was.
                    Directory.CreateDirectory(moved);
                    Call(main, "ToolStripMenuItem_MoveTo_Click", main, EventArgs.Empty);
                    // Removed before the second attempt so that attempt can write.
                    Directory.Delete(moved);
                    Assert.Contains(moved, closer.Texts.Last());
                    // After the failed move the study still belongs to P01 with its old path.
                    Assert.Equal("90001.phm", new StudyBusiness().GetStudyByPID("P01").Rows[0]["数据路径"]);

                    Call(main, "ToolStripMenuItem_MoveTo_Click", main, EventArgs.Empty);

                    Assert.Contains("数据转移成功！", closer.Texts);
                    var row = new StudyBusiness().GetStudyByPID("P02").Rows.Cast<System.Data.DataRow>().Single();
                    Assert.Equal("90001王2.phm", row["数据路径"]);
                    // The moved file itself now names P02 as its patient.
                    Assert.True(new ClsData().SolmenoRead_DataV14(moved));
                    Assert.Equal("P02", ModulePublic.current_patient.ID);
                }
            }
            finally
            {
                // File.Delete does not throw when the file is missing, so cleanup works whichever
                // step failed.
                File.Delete(src);
                File.Delete(moved);
            }
        }

        [Fact]
        public void RecordingExportedAsACopy()
        {
            string phfiles = Path.Combine(Application.StartupPath, "phfiles");
            Directory.CreateDirectory(phfiles);
            string src = Path.Combine(phfiles, "90002.phm");
            WriteRecording(src);
            try
            {
                using (new TempDatabase())
                using (var main = new mainForm())
                {
                    new PatientBusiness().AddPatient(new PatientEntity { Code = "P01", Name = "王1", Age = 40 });
                    new StudyBusiness().AddStudy(new StudyEntity { OperateCode = "90002", PatientCode = "P01", DataPath = "90002.phm", StartTime = "20240105093015" });
                    main.getLoadData();
                    // The closer accepts the save dialog with this target.
                    closer.FileName = Path.Combine(dir, "copy.phm");
                    Call(main, "ToolStripMenuItem_Export_Click", main, EventArgs.Empty);
                    Assert.Equal("数据导出成功！", closer.Texts.Last());
                    // Equal bytes show the export is a plain copy.
                    Assert.Equal(File.ReadAllBytes(src), File.ReadAllBytes(closer.FileName));

                    // A recording gone from its folder is reported, and the handler ends.
                    File.Delete(src);
                    closer.FileName = Path.Combine(dir, "copy2.phm");
                    Call(main, "ToolStripMenuItem_Export_Click", main, EventArgs.Empty);
                    // The report names the missing recording's file.
                    Assert.Contains("90002.phm", closer.Texts.Last());
                }
            }
            finally
            {
                File.Delete(src);
            }
        }
    }
}
