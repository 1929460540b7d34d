using System.IO;
using System.Windows.Forms;
using EvtatroDataAccess;
using Impedance.Forms;
using ImpedanceBusiness;
using Model;
using Xunit;
using static Impedance.Tests.PatientFormTests;

namespace Impedance.Tests
{
    public class AccountFormTests
    {
        private static UserBusiness LoggedIn()
        {
            UserBusiness users = new UserBusiness();
            users.CreateUserTable();
            users.AddUser(new UserEntity { UserName = "doc", PassWord = "old", PhoneNumber = "13800000000" });
            ModulePublic.currentLoginUser = "doc";
            ModulePublic.currentLoginPhoneNumber = "13800000000";
            return users;
        }

        [Fact]
        public void PasswordChanged()
        {
            using (new TempDatabase())
            using (DialogCloser closer = new DialogCloser())
            using (changePasswordForm form = new changePasswordForm())
            {
                UserBusiness users = LoggedIn();
                Set(form, "txtOldPassword", "old");
                Set(form, "txtNewPassword", "new");
                Set(form, "txtConfirmPassword", "neW");
                Click(form, "btnOK_Click");
                Assert.False(form.bRestart);
                Assert.Equal("两次输入的新密码不一致！", closer.Texts[0]);

                Set(form, "txtConfirmPassword", "new");
                Click(form, "btnOK_Click");
                Assert.True(form.bRestart);
                Assert.True(users.LoginUser("doc", "new"));
                Assert.False(users.LoginUser("doc", "old"));
            }
        }

        [Fact]
        public void UnlockNeedsThePassword()
        {
            using (new TempDatabase())
            using (new DialogCloser())
            using (loginLockForm form = new loginLockForm())
            {
                LoggedIn();
                Set(form, "txtPassword", "wrong");
                Click(form, "btnUnlock_Click");
                Assert.False(form.bLoginOK);
                Set(form, "txtPassword", "old");
                Click(form, "btnUnlock_Click");
                Assert.True(form.bLoginOK);
            }
        }

        [Fact]
        public void BackupCopiesDatabaseAndRecordings()
        {
            using (TempDatabase db = new TempDatabase())
            using (DialogCloser closer = new DialogCloser())
            using (frmDataBak form = new frmDataBak())
            {
                // the program's layout: <folder>\Data\GI.mdb and <folder>\phfiles
                OleHelper.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Path.Combine(db.Folder, "Data", "GI.mdb");
                Directory.CreateDirectory(Path.Combine(db.Folder, "Data"));
                new PatientBusiness().ExistsPatient("P01");
                Directory.CreateDirectory(Path.Combine(db.Folder, "phfiles"));
                File.WriteAllText(Path.Combine(db.Folder, "phfiles", "10000.phm"), "data");
                string target = Directory.CreateDirectory(Path.Combine(db.Folder, "bak")).FullName;
                Set(form, "txtPath", target);
                Click(form, "btnBak_Click");

                string bak = Directory.GetDirectories(target)[0];
                Assert.Equal("数据已备份到：" + bak, closer.Texts[0]);
                Assert.True(File.Exists(Path.Combine(bak, "Data", "GI.mdb")));
                Assert.Equal("data", File.ReadAllText(Path.Combine(bak, "phfiles", "10000.phm")));
            }
        }
    }
}
