/*
 * Tests the business classes (users, patients, studies and their diagnosis reports) against a
 * database set up with TempDatabase inside a using block in each test. User tests cover table
 * creation, duplicate checks, login by name or phone and password reset; patient tests cover key
 * search and paging; study tests cover the next number, ordering, the report upsert and the
 * date-range export.
 */
using System;
using System.Data;
using ImpedanceBusiness;
using Model;
using Xunit;

namespace Impedance.Tests
{
    public class BusinessTests
    {
        private static UserEntity User(string name, string phone)
        {
            // The apostrophe in the password means inserting the user and logging in must handle a
            // quote character.
            return new UserEntity { UserName = name, PassWord = "pw'1", PhoneNumber = phone, RealName = "张三", Gender = "男", Birthday = "1980-01-01", Remark = "" };
        }

        private static StudyEntity Study(string code, string patient, string date)
        {
            return new StudyEntity { OperateCode = code, PatientCode = patient, OperateType = "24ph监测", DataPath = code + ".phm", OperateDate = date, StartTime = "20240105093015" };
        }

        [Fact]
        public void RegisterAndLogIn()
        {
            using (new TempDatabase())
            {
                var users = new UserBusiness();
                // A fresh database has no user table until CreateUserTable runs.
                Assert.False(users.ExistsUserTable());
                Assert.True(users.CreateUserTable());
                Assert.True(users.CreateLogTable());
                Assert.True(users.ExistsUserTable() && users.ExistsLogTable());
                string msg;
                // ExistsUser returns 0 when neither the name nor the phone is taken, 1 for a taken
                // phone and 2 for a taken name, each with its message.
                Assert.Equal(0, users.ExistsUser("doc", "13800000000", out msg));
                Assert.Equal(1, users.AddUser(User("doc", "13800000000")));

                Assert.True(users.LoginUser("doc", "pw'1"));
                Assert.True(users.LoginUser("13800000000", "pw'1"));
                // A login with the upper-case name succeeds, so names are matched without regard
                // to case.
                Assert.True(users.LoginUser("DOC", "pw'1"));
                Assert.False(users.LoginUser("doc", "wrong"));
                Assert.Equal(1, users.ExistsUser("other", "13800000000", out msg));
                Assert.Equal("手机号已注册!", msg);
                Assert.Equal(2, users.ExistsUser("doc", "13900000000", out msg));
                Assert.Equal("用户名已注册!", msg);

                Assert.True(users.ResetUserPassword("13800000000", "new"));
                Assert.True(users.LoginUser("doc", "new"));
                Assert.False(users.LoginUser("doc", "pw'1"));
                // Passing the hashed form from GetPassword must not log in.
                Assert.False(users.LoginUser("doc", CommonHelper.GetPassword("doc", "new")));
                // A reset for an unknown phone returns false.
                Assert.False(users.ResetUserPassword("13700000000", "new"));
            }
        }

        [Fact]
        public void PatientsFoundByKeyAndPaged()
        {
            using (new TempDatabase())
            {
                var patients = new PatientBusiness();
                for (int i = 1; i <= 3; i++)
                    Assert.Equal(1, patients.AddPatient(new PatientEntity { Code = "P0" + i, Name = "王" + i, Age = 40 + i, HospitalNo = "H" + i, Children = i == 1 }));
                Assert.True(patients.ExistsPatient("P01"));
                Assert.False(patients.ExistsPatient("P09"));
                DataRow row = patients.GetPatientByID("P01").Rows[0];
                Assert.Equal("41", row["年龄"].ToString());
                Assert.Equal("True", row["婴幼儿"].ToString());

                string today = DateTime.Today.ToString("yyyy-MM-dd");
                // Name fragment, today's range, page 2 of size 2: 3 matches give 2 pages, and the
                // second page holds 1 row.
                Page page = patients.GetPatientByKey("", "王", "", today, today, 2, 2);
                Assert.Equal(3, page.recordCount);
                Assert.Equal(2, page.pageCount);
                Assert.Single(page.data.Rows);
                Page byKey = patients.GetPatientByKey("P02", "", "H2", "", "", 1, 10);
                Assert.Equal("王2", byKey.data.Rows[0]["病人名称"]);
                // No patient was created in that range.
                Assert.Equal(0, patients.GetPatientByKey("", "", "", "2000-01-01", "2000-12-31", 1, 10).recordCount);
            }
        }

        [Fact]
        public void StudiesInOrderWithTreatmentTimeAndNextNumber()
        {
            using (new TempDatabase())
            {
                var studies = new StudyBusiness();
                // With no studies the next number is 10000; after codes 9999 and 10000 it is
                // 10001.
                Assert.Equal(10000, studies.GetStudyID());
                studies.AddStudy(Study("9999", "P01", "2024-01-05"));
                studies.AddStudy(Study("10000", "P01", "2024-01-05"));
                Assert.Equal(10001, studies.GetStudyID());
                DataTable dt = studies.GetStudyByPID("P01");
                // The second study added, which also has the higher code, comes first.
                Assert.Equal("10000", dt.Rows[0]["操作编号"]);
                Assert.Equal("9999", dt.Rows[1]["操作编号"]);
                // StartTime's 14 digits come back as a date and time with dashes and colons.
                Assert.Equal("2024-01-05 09:30:15", dt.Rows[0]["治疗时间"]);
            }
        }

        [Fact]
        public void DiagnoseReportInsertedThenUpdated()
        {
            using (new TempDatabase())
            {
                var studies = new StudyBusiness();
                Assert.False(studies.ExistsDiagnoseReport("10000"));
                Assert.Equal(1, studies.SetDiagnoseReportByID("P01", "王1", "李医生", "描述", "结论", "建议", "10000"));
                // The same study number updates the report instead of adding one, and the
                // 400-character conclusion is kept whole.
                Assert.Equal(1, studies.SetDiagnoseReportByID("P01", "王1", "李医生", "新描述", new string('长', 400), "建议", "10000"));
                DataTable dt = studies.GetDiagnoseReportByID("10000");
                Assert.Single(dt.Rows);
                Assert.Equal("新描述", dt.Rows[0]["诊断结果"]);
                Assert.Equal(400, dt.Rows[0]["诊断结论"].ToString().Length);
            }
        }

        [Fact]
        public void StudiesExportedForDateRange()
        {
            using (new TempDatabase())
            {
                new PatientBusiness().AddPatient(new PatientEntity { Code = "P01", Name = "王1" });
                var studies = new StudyBusiness();
                studies.AddStudy(Study("10000", "P01", "2024-01-05"));
                studies.AddStudy(Study("10001", "P01", "2024-01-31"));
                studies.AddStudy(Study("10002", "P01", "2024-02-01"));
                studies.AddStudy(Study("10003", "P02", "2024-01-10"));
                // The end falls at 08:00 on the second study's day, yet that study is returned;
                // the next month's study is not, and P02's study is not either, though in range,
                // since P02 was never added as a patient.
                DataTable dt = studies.exportPatientStudy(new DateTime(2024, 1, 1), new DateTime(2024, 1, 31, 8, 0, 0));
                Assert.Equal(new[] { "10000", "10001" }, new[] { dt.Rows[0]["操作编号"], dt.Rows[1]["操作编号"] });
                Assert.Equal(2, dt.Rows.Count);
                // ExistsTable is true for Study and false for userinfo.
                Assert.True(SystemBusiness.ExistsTable("Study"));
                Assert.False(SystemBusiness.ExistsTable("userinfo"));
            }
        }
    }
}
