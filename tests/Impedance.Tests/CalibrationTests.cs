using System;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Xunit;

namespace Impedance.Tests
{
    public class CalibrationTests
    {
        private static object Call(calibrationForm frm, string name)
        {
            return typeof(calibrationForm).GetMethod(name, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(frm, new object[] { frm, EventArgs.Empty });
        }

        private static T Field<T>(calibrationForm frm, string name)
        {
            return (T)typeof(calibrationForm).GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(frm);
        }

        [Fact]
        public void CalibratesEachChannelFromTheTwoSolutions()
        {
            ModulePublic.coll_time1 = 1;
            ModulePublic.coll_time2 = 2;
            ModulePublic.CalibrationSuccess = false;
            using (var closer = new DialogCloser())
            using (var frm = new calibrationForm())
            {
                typeof(calibrationForm).GetField("szDeviceName", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(frm, "pH Impedance Recorder");
                Call(frm, "btnStart_Click");
                for (int step = 0; step < 4; step++)
                {
                    if (step > 0)
                    {
                        Assert.True(Field<Control>(frm, "btnNext").Enabled);
                        Call(frm, "btnNext_Click");
                    }
                    while (Field<System.Windows.Forms.Timer>(frm, "tmCalibration").Enabled)
                    {
                        Thread.Sleep(100);
                        Call(frm, "tmCalibration_Tick");
                        Application.DoEvents();
                    }
                }
                Assert.True(ModulePublic.CalibrationSuccess);
                Assert.Equal(new[] { "校准完成！" }, closer.Texts);
                // the stand-in's electrode: 2365 - 52.19 pH mV and 2330 - 49.5 pH mV, read in whole mV
                float[] slope = Field<float[]>(frm, "fSlope"), offset = Field<float[]>(frm, "fOffset");
                Assert.Equal(2, slope.Length);
                Assert.InRange(slope[0], -52.6f, -51.8f);
                Assert.InRange(offset[0], 2363f, 2367f);
                Assert.InRange(slope[1], -49.9f, -49.1f);
                Assert.InRange(offset[1], 2328f, 2332f);
                Assert.False(ModulFtd2XX.bLinkDevice);
            }
        }

        [Fact]
        public void SaysSoWhenNoRecorderIsLinked()
        {
            ModulePublic.CalibrationSuccess = false;
            using (var closer = new DialogCloser())
            using (var frm = new calibrationForm())
            {
                typeof(calibrationForm).GetField("szDeviceName", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(frm, "no such recorder");
                Call(frm, "btnStart_Click");
                Assert.Equal(new[] { "未连接记录仪，请连接记录仪后再校准！" }, closer.Texts);
                Assert.False(Field<System.Windows.Forms.Timer>(frm, "tmCalibration").Enabled);
                Assert.False(ModulePublic.CalibrationSuccess);
            }
        }
    }
}
