/*
 * Runs the calibration form through its private handlers: Start, then four steps, each run by
 * firing the timer's tick by hand until the timer stops, with Next pressed between steps. It then
 * checks the slope and offset found for each of the two channels and the single completion
 * message. A second test gives a device name that is not found and expects only a message, with
 * the timer left off. Click and Field come from PatientFormTests.
 */
using System;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Xunit;
using static Impedance.Tests.PatientFormTests;

namespace Impedance.Tests
{
    public class CalibrationTests
    {
        [Fact]
        public void CalibratesEachChannelFromTheTwoSolutions()
        {
            // Collection times are set before the form is made.
            ModulePublic.coll_time1 = 1;
            ModulePublic.coll_time2 = 2;
            ModulePublic.CalibrationSuccess = false;
            using (var closer = new DialogCloser())
            using (var frm = new calibrationForm())
            {
                // The device name is set after construction and before Start.
                typeof(calibrationForm).GetField("szDeviceName", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(frm, "pH Impedance Recorder");
                Click(frm, "btnStart_Click");
                for (int step = 0; step < 4; step++)
                {
                    if (step > 0)
                    {
                        // Next must be enabled once the previous step has finished.
                        Assert.True(((Control)Field(frm, "btnNext")).Enabled);
                        Click(frm, "btnNext_Click");
                    }
                    // Each pass waits 100 ms, fires the tick, and pumps messages so the closer's
                    // timer and its BeginInvoke calls can run.
                    while (((System.Windows.Forms.Timer)Field(frm, "tmCalibration")).Enabled)
                    {
                        Thread.Sleep(100);
                        Click(frm, "tmCalibration_Tick");
                        Application.DoEvents();
                    }
                }
                Assert.True(ModulePublic.CalibrationSuccess);
                Assert.Equal(new[] { "校准完成！" }, closer.Texts);
                // the stand-in's electrode: 2365 - 52.19 pH mV and 2330 - 49.5 pH mV, read in whole mV
                float[] slope = (float[])Field(frm, "fSlope"), offset = (float[])Field(frm, "fOffset");
                // One slope and offset for each of the two channels.
                Assert.Equal(2, slope.Length);
                Assert.InRange(slope[0], -52.6f, -51.8f);
                Assert.InRange(offset[0], 2363f, 2367f);
                Assert.InRange(slope[1], -49.9f, -49.1f);
                Assert.InRange(offset[1], 2328f, 2332f);
                // The recorder link is closed by the end of calibration.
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
                Click(frm, "btnStart_Click");
                // Only this message is shown, and calibration does not start.
                Assert.Equal(new[] { "未连接记录仪，请连接记录仪后再校准！" }, closer.Texts);
                Assert.False(((System.Windows.Forms.Timer)Field(frm, "tmCalibration")).Enabled);
                Assert.False(ModulePublic.CalibrationSuccess);
            }
        }
    }
}
