using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Impedance;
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
        const int Fz = 50;
        // Reflux starts (seconds): three acid ones (pH falls below 4) and two with pH 6.
        static readonly int[] AcidStarts = { 2000, 2300, 2600 };
        static readonly int[] WeakStarts = { 2900, 3200 };

        readonly string dir = Path.Combine(Path.GetTempPath(), "analysis-" + Guid.NewGuid().ToString("N"));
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
                for (int i = 0; i < n; i++) z[i] = 2600 + 60 * (float)Math.Sin(i / (Fz * 40.0) + ch) + rnd.Next(-30, 30);
                foreach (int s in AcidStarts.Concat(WeakStarts))
                    for (int i = s * Fz + (5 - ch) * 15, k = 0; i < (s + 12) * Fz; i++, k++)
                        z[i] = Math.Min(z[i], 650 + 2000 * Math.Max(0, 1 - k / 10f) + rnd.Next(-30, 30));
            }
            ModulePublic.pH_data = new[] { new float[n] };
            ModulePublic.pH_voltage = new[] { new float[n] };
            for (int i = 0; i < n; i++)
            {
                int t = i / Fz;
                ModulePublic.pH_data[0][i] = AcidStarts.Any(s => t >= s && t < s + 60) ? 2.5f : 6.0f;
                ModulePublic.pH_voltage[0][i] = 100 * ModulePublic.pH_data[0][i];
            }
            ModulePublic.Impedance_data_length = n;
            ModulePublic.pH_data_length = n;
            long t0 = new ClsData().DateTimeToStamp(new DateTime(2024, 1, 5, 20, 0, 0));
            ModulePublic.data_time = Enumerable.Range(0, seconds).Select(s => t0 + s).ToArray();
            ModulePublic.temperatureData = null; ModulePublic.CurrentA = null; ModulePublic.Invalid_data = new bool[seconds];
            ModulePublic.Event_array = new[] { Event(1800, 1001, "卧位"), Event(3500, 1002, "卧位结束"), Event(2610, 1010, "烧心") };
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

        /// <summary>Reads the recording the way the main window does and opens the window on it.</summary>
        pHDisplayForm Open(string path)
        {
            var cls = new ClsData();
            ModulePublic.bCalBaseLine = false;
            Assert.True(cls.SolmenoRead_DataV14(path));
            Assert.True(cls.InsertDataphmFile(ModulePublic.pH_fz, ModulePublic.Impedance_fz));
            ModulePublic.current_patient.studyId = "";
            form = new pHDisplayForm();
            form.Show();
            Application.DoEvents();
            // Settings the code's defaults and the settings form give, with the whole hour valid.
            ModulePublic.DefineRefluxCircle = 2; ModulePublic.RefluxCircleAlternation = 2;
            ModulePublic.DefineRegurgitationCircle = 4; ModulePublic.RegurgitationCircleAlternation = 3;
            ModulePublic.fAcidReflux = 4; ModulePublic.fWeaklyAcidReflux = 7; ModulePublic.fWeaklyAlkaline = 7;
            ModulePublic.bValidAnalysisAllTimes = false;
            return form;
        }

        static object Call(object target, string name, params object[] args)
        {
            var m = target.GetType().GetMethod(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public);
            return m.Invoke(target, args);
        }

        static void Analyse(pHDisplayForm f)
        {
            Call(f, "AnalyseFun");
        }

        [Fact]
        public void AnalysisFindsEpisodesAndFillsReportTables()
        {
            var f = Open(WriteRecording(dir));
            Analyse(f);
            Assert.True(ModulePublic.bRefluxState);
            Assert.Equal("5", ModulePublic.szImpedanceReflux[3, 3]);
            Assert.Equal("3", ModulePublic.szRefluxResultNormalValue1[0, 2]);
            Assert.Equal("2", ModulePublic.szRefluxResultNormalValue1[1, 2]);
            Assert.Equal("正常", ModulePublic.szRefluxResultNormalValue1[0, 4]);
            Assert.Equal("5", ModulePublic.szRefluxResultNormalValue2[0, 2]);
        }
    }
}
