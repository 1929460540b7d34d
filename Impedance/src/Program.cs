/*
 * Starts the Windows Forms app: it fixes the thread culture to Simplified Chinese and applies the
 * DevExpress skin and default font. It then either runs loginForm as the main window or, when
 * another process of the same name is found, raises that process's window and exits.
 */
using DevExpress.Skins;
using DevExpress.UserSkins;
using DevExpress.Utils;
using DevExpress.LookAndFeel;
using Impedance.Forms;
using System;
using System.Diagnostics;
using System.Globalization;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Threading;
using DevExpress.XtraEditors;
using System.Windows.Forms;

namespace Impedance
{
    static class Program
    {

        [DllImport("User32.dll")]
        private static extern bool ShowWindowAsync(IntPtr hWnd, int cmdShow);
        [DllImport("User32.dll")]
        private static extern bool SetForegroundWindow(IntPtr hWnd);
        /// <summary>
        /// 应用程序的主入口点。
        /// </summary>
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);

            // Both the formatting culture and the UI culture are set on this thread before any
            // form exists, so resource lookups and number or date text in later forms follow it.
            CultureInfo ci = new CultureInfo("zh-CHS");
            Thread.CurrentThread.CurrentCulture = ci;
            Thread.CurrentThread.CurrentUICulture = ci;

            BonusSkins.Register();
            AppearanceObject.DefaultFont =
            new System.Drawing.Font(
            "Segoe UI", 8F);
            UserLookAndFeel.Default.SetSkinStyle("Blue");
            SkinManager.EnableFormSkins();
            BonusSkins.Register();

            // A second copy brings the running window to the front instead of starting.
            var instance = RunningInstance();
            if (instance == null)
                Application.Run(new loginForm());
            else
                HandleRunningInstance(instance);

        }
        /// <summary>
        /// Scans the processes that share this executable's process name and returns the first one
        /// whose Id differs from this process when the path comparison holds, otherwise null.
        /// </summary>
        private static Process RunningInstance()
        {
            var current = Process.GetCurrentProcess();
            var processes = Process.GetProcessesByName(current.ProcessName);

            foreach (var process in processes)
            {
                if (process.Id != current.Id)
                {
                    if (Assembly.GetExecutingAssembly().Location.Replace("/", "\\") == current.MainModule.FileName)
                    {
                        return process;
                    }
                }
            }
            return null;
        }
        private static void HandleRunningInstance(Process instance)
        {
            // 1 is SW_SHOWNORMAL, which restores a minimized window before it is brought to the
            // foreground.
            ShowWindowAsync(instance.MainWindowHandle, 1);
            SetForegroundWindow(instance.MainWindowHandle);
        }
    }
}
