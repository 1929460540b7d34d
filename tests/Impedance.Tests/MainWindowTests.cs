/*
 * Drives the login and main windows through their private handlers against a fresh temporary
 * database, reading and writing their controls with the Field and Set helpers imported from
 * PatientFormTests. Each test sets control text, invokes a handler by name, then checks the bound
 * data, the static ModulePublic login and patient state, and the messages gathered in
 * closer.Texts. closer.Texts keeps messages in the order they were shown, so the indexed checks
 * depend on the exact sequence of handler calls.
 */
using System;
using System.Reflection;
using System.Windows.Forms;
using Impedance.Forms;
using ImpedanceBusiness;
using Model;
using Xunit;
using static Impedance.Tests.PatientFormTests;

namespace Impedance.Tests
{
    public class MainWindowTests
    {
        /// <summary>
        /// Looks up a non-public instance method by name; a wrong name yields null and a
        /// NullReferenceException, and an exception thrown by the handler arrives wrapped in
        /// TargetInvocationException.
        /// </summary>
        private static void Call(object form, string name, params object[] args)
        {
            form.GetType().GetMethod(name, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(form, args);
        }

        [Fact]
        public void RegisteredUserLogsInByPhoneAndWrongPasswordIsRefused()
        {
            using (new TempDatabase())
            using (var closer = new DialogCloser())
            using (var login = new loginForm())
            {
                Call(login, "loginForm_Load", login, EventArgs.Empty);
                // The user table is expected to exist once the load handler has run, before any
                // registration.
                Assert.True(new UserBusiness().ExistsUserTable());
                Set(login, "txtRegUserName", "doc");
                Set(login, "txtRegPhone", "13800000000");
                Set(login, "txtRegPassword", "pw1");
                Set(login, "txtRegPassword2", "pw1");
                Call(login, "btnRegOK_Click", login, EventArgs.Empty);
                // Registration is the first message shown, so it sits at index 0.
                Assert.Equal("注册成功，请登录！", closer.Texts[0]);

                // ModulePublic is static and shared between tests, so it is cleared to show that
                // the failed login below leaves it unset.
                ModulePublic.currentLoginUser = "";
                // The phone number is entered in the user-name box, so login is expected to accept
                // a phone number as the user name.
                Set(login, "txtUserName", "13800000000");
                Set(login, "txtPassword", "wrong");
                Call(login, "btnLogin_Click", login, EventArgs.Empty);
                Assert.Equal("用户名或密码错误！", closer.Texts[1]);
                Assert.Equal("", ModulePublic.currentLoginUser);

                Set(login, "txtPassword", "pw1");
                Call(login, "btnLogin_Click", login, EventArgs.Empty);
                Assert.Equal("doc", ModulePublic.currentLoginUser);
                Assert.Equal("13800000000", ModulePublic.currentLoginPhoneNumber);
                // Contains is used because the position of the exit question in Texts is not
                // pinned; the successful login must also leave the login form disposed.
                Assert.Contains("确认要退出系统吗?", closer.Texts);
                Assert.True(login.IsDisposed);
            }
        }

        [Fact]
        public void SearchFindsPatientAndNextPageButtonMovesPage()
        {
            using (new TempDatabase())
            using (var closer = new DialogCloser())
            using (var main = new mainForm())
            {
                var patients = new PatientBusiness();
                // 101 patients fill one 100-row page plus one row; the "000" format gives codes
                // P001 to P101, so i = 7 gives P007.
                for (int i = 1; i <= 101; i++)
                    patients.AddPatient(new PatientEntity { Code = "P" + i.ToString("000"), Name = "王" + i, Age = 40 });

                Set(main, "edtCode", "P007");
                Call(main, "btnSearch_Click", main, EventArgs.Empty);
                // The search narrows the list to one row, and the code label follows that current
                // row.
                Assert.Equal(1, ((BindingSource)Field(main, "bdsPatient")).Count);
                Assert.Equal("P007", ((Label)Field(main, "lblCode")).Text);

                Set(main, "edtCode", "");
                // With the code box empty, the reload lists the first page of 100 rows.
                main.getLoadData();
                Assert.Equal(100, ((BindingSource)Field(main, "bdsPatient")).Count);
                var next = (ToolStripItem)Field(main, "bindingNavigatorMoveNextItem");
                // The handler is given the MoveNext item as the clicked item; page 2 holds only
                // the 101st patient, so Count is 1 and the position box reads "2".
                Call(main, "bdnPatient_ItemClicked", main, new ToolStripItemClickedEventArgs(next));
                Assert.Equal(1, ((BindingSource)Field(main, "bdsPatient")).Count);
                Assert.Equal("2", ((ToolStripItem)Field(main, "bindingNavigatorPositionItem")).Text);
                // Neither searching nor paging may show a message.
                Assert.Empty(closer.Texts);

                // A new search from page 2 shows its one page of matches.
                Set(main, "edtCode", "P007");
                Call(main, "btnSearch_Click", main, EventArgs.Empty);
                Assert.Equal("P007", ((Label)Field(main, "lblCode")).Text);
            }
        }

        [Fact]
        public void SelectedPatientShowsStudies()
        {
            using (new TempDatabase())
            using (var main = new mainForm())
            {
                new PatientBusiness().AddPatient(new PatientEntity { Code = "P01", Name = "王1", Age = 40 });
                new PatientBusiness().AddPatient(new PatientEntity { Code = "P02", Name = "王2", Age = 41 });
                var studies = new StudyBusiness();
                // Each patient gets one study, so the study list is expected to filter by the
                // selected patient.
                studies.AddStudy(new StudyEntity { OperateCode = "10000", PatientCode = "P02", DataPath = "10000.phm", StartTime = "20240105093015" });
                studies.AddStudy(new StudyEntity { OperateCode = "10001", PatientCode = "P01", DataPath = "10001.phm", StartTime = "20240106093015" });
                main.getLoadData();
                var bdsPatient = (BindingSource)Field(main, "bdsPatient");
                // Find searches the named column; setting Position to its result selects P02,
                // which should refresh the study list and the current patient.
                bdsPatient.Position = bdsPatient.Find("病人编号", "P02");
                var bdsStudy = (BindingSource)Field(main, "bdsStudy");
                Assert.Equal(1, bdsStudy.Count);
                // The stored start "20240105093015" is yyyyMMddHHmmss and is listed as "2024-01-05
                // 09:30:15".
                Assert.Equal("2024-01-05 09:30:15", ((System.Data.DataRowView)bdsStudy.Current)["治疗时间"]);
                Assert.Equal("王2", ModulePublic.current_patient.PatientName);
            }
        }
    }
}
