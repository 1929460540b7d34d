/*
 * Exercises the patient, person and main windows by setting their controls and calling their
 * handlers through reflection, with a temporary database behind them. Field, Set and Click are
 * internal so that the other test classes can import them. DialogCloser built with
 * DialogResult.Yes answers confirmations with Yes, and the last entry of its Texts is checked
 * after each action. The Excel tests build import sheets from the template with
 * mainForm.InputExcel and OutputExcel, and read exports back the same way.
 */
using System;
using System.Data;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using ImpedanceBusiness;
using Model;
using Xunit;

namespace Impedance.Tests
{
    public class PatientFormTests
    {
        /// <summary>
        /// Searches public and non-public instance fields, so designer-created private controls are
        /// found; an unknown name makes GetField return null and GetValue throw.
        /// </summary>
        internal static object Field(object form, string field)
        {
            return form.GetType().GetField(field, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).GetValue(form);
        }

        /// <summary>
        /// The cast to Control means only controls can be set; for a combo box this sets its text
        /// rather than choosing an item by index.
        /// </summary>
        internal static void Set(object form, string field, string text)
        {
            ((Control)Field(form, field)).Text = text;
        }

        /// <summary>
        /// The sender and event arguments are both null, so only handlers that read neither can be
        /// called this way.
        /// </summary>
        internal static void Click(object form, string handler)
        {
            form.GetType().GetMethod(handler, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(form, new object[] { null, null });
        }

        private static patientForm NewPatient(string code, string name, string age)
        {
            // Gender, birthday and symptom are fixed, so callers vary only the code, name and age.
            patientForm form = new patientForm();
            Set(form, "txtCode", code);
            Set(form, "txtName", name);
            Set(form, "cmbGender", "男");
            Set(form, "txtAge", age);
            Set(form, "txtBirthday", "1980-05-01");
            Set(form, "txtSymptom", "反酸");
            return form;
        }

        [Fact]
        public void PatientAddedChangedAndDeleted()
        {
            using (new TempDatabase())
            using (DialogCloser closer = new DialogCloser(DialogResult.Yes))
            using (patientForm form = NewPatient("P01", "李四", "45"))
            {
                PatientBusiness patients = new PatientBusiness();
                Click(form, "btnAdd_Click");
                Assert.Equal("李四", patients.GetPatientByID("P01").Rows[0]["病人名称"]);
                // Adding the same code again is refused with a message naming the code.
                Click(form, "btnAdd_Click");
                Assert.Equal("患者信息[P01]已存在，请修改！", closer.Texts[closer.Texts.Count - 1]);

                Set(form, "txtName", "王五");
                // "4x" is not a number, so the update stops at the age check.
                Set(form, "txtAge", "4x");
                Click(form, "btnUpdate_Click");
                Assert.Equal("年龄输入不规范", closer.Texts[closer.Texts.Count - 1]);
                Set(form, "txtAge", "46");
                // A birthday after the current date is refused as out of range.
                Set(form, "txtBirthday", "2199-01-01");
                Click(form, "btnUpdate_Click");
                Assert.Equal("出生年月超出范围", closer.Texts[closer.Texts.Count - 1]);
                Set(form, "txtBirthday", "1979-05-01");
                Click(form, "btnUpdate_Click");
                DataRow row = patients.GetPatientByID("P01").Rows[0];
                Assert.Equal("王五", row["病人名称"]);
                // The age is compared through ToString so the test does not depend on the column's
                // numeric type.
                Assert.Equal("46", row["年龄"].ToString());

                // The Yes answer from the closer confirms the deletion.
                Click(form, "btnDelete_Click");
                Assert.False(patients.ExistsPatient("P01"));
            }
        }

        [Fact]
        public void PatientWithStudyNotDeleted()
        {
            using (new TempDatabase())
            using (DialogCloser closer = new DialogCloser(DialogResult.Yes))
            {
                PatientBusiness patients = new PatientBusiness();
                patients.AddPatient(new PatientEntity { Code = "P02", Name = "赵六", Gender = "女", Age = 50, MainStatue = "烧心" });
                new StudyBusiness().AddStudy(new StudyEntity { OperateCode = "10000", PatientCode = "P02", DataPath = "10000.phm", OperateDate = "2024-01-05", StartTime = "20240105093015" });
                // The form's load handler reads the patient code from this static field, so it
                // must be set before the form is created.
                ModulePublic.current_patient.ID = "P02";
                using (patientForm form = new patientForm())
                {
                    Click(form, "patientForm_Load");
                    Assert.Equal("赵六", ((Control)Field(form, "txtName")).Text);
                    Click(form, "btnDelete_Click");
                }
                // Checked after the form is disposed: the patient with a study survives, and the
                // last message gives the reason.
                Assert.True(patients.ExistsPatient("P02"));
                Assert.Equal("患者[P02]有检查记录，不能删除！", closer.Texts[closer.Texts.Count - 1]);
            }
        }

        [Fact]
        public void DoctorAddedThroughPersonForm()
        {
            using (new TempDatabase())
            using (new DialogCloser())
            using (personForm form = new personForm())
            {
                // The position chosen in the combo box decides the group under which the person is
                // stored, so the second query returns no rows.
                Set(form, "cmbPosition", "医师");
                Set(form, "txtCode", "D01");
                Set(form, "txtName", "孙医生");
                Click(form, "btnAdd_Click");
                PersonBusiness persons = new PersonBusiness();
                using (var reader = persons.GetPerson("医师"))
                {
                    Assert.True(reader.Read());
                    Assert.Equal("孙医生", reader["医生姓名"]);
                }
                using (var reader = persons.GetPerson("操作者"))
                    Assert.False(reader.Read());
            }
        }

        /// <summary>
        /// The shipped template read back, with the given rows added under its header row, written
        /// to a new sheet.
        /// </summary>
        private static string Sheet(string folder, params string[][] rows)
        {
            // The template sits in Hlp beside the test assembly; its rows are kept, so added rows
            // follow the header row.
            DataTable dt = mainForm.InputExcel(Path.Combine(Path.GetDirectoryName(typeof(PatientFormTests).Assembly.Location), "Hlp", "Patients_Import.xls"));
            foreach (string[] row in rows)
                dt.Rows.Add(row);
            // Every call writes the same file name in the database folder, which overwrites the
            // previous sheet and is removed with that folder.
            string file = Path.Combine(folder, "import.xls");
            mainForm.OutputExcel(dt, file);
            return file;
        }

        [Fact]
        public void ImportAddsGoodSheetOnly()
        {
            using (TempDatabase db = new TempDatabase())
            using (DialogCloser closer = new DialogCloser())
            using (mainForm main = new mainForm())
            {
                PatientBusiness patients = new PatientBusiness();
                // closer.FileName is set before the import handler runs, so the import reads this
                // sheet; the second row fills only code, name, gender, age and symptom.
                closer.FileName = Sheet(db.Folder,
                    new[] { "I01", "钱一", "男", "40", "170", "65", "已婚", "1984-03-02", "", "", "咳嗽", "", "", "", "", "" },
                    new[] { "I02", "钱二", "女", "35", "", "", "", "", "", "", "反酸", "", "", "", "", "" });
                Click(main, "btnPatientImport_ItemClick");
                Assert.True(patients.ExistsPatient("I01") && patients.ExistsPatient("I02"));

                closer.FileName = Sheet(db.Folder,
                    new[] { "I03", "钱三", "男", "40", "", "", "", "", "", "", "咳嗽", "", "", "", "", "" },
                    new[] { "I04", "钱四", "", "35", "", "", "", "", "", "", "反酸", "", "", "", "", "" });
                Click(main, "btnPatientImport_ItemClick");
                // Sheet rows are counted with the header as row 1, so I04, the second data row, is
                // row 3.
                Assert.Equal("第3行，性别为空", closer.Texts[closer.Texts.Count - 1]);
                // I03 is valid but absent, so one bad row stops the whole sheet from being
                // imported.
                Assert.False(patients.ExistsPatient("I03"));
            }
        }

        [Fact]
        public void ExportHoldsStudiesOfTheRange()
        {
            using (TempDatabase db = new TempDatabase())
            using (DialogCloser closer = new DialogCloser())
            using (mainForm main = new mainForm())
            {
                new PatientBusiness().AddPatient(new PatientEntity { Code = "P03", Name = "周七", Gender = "男", Age = 60 });
                StudyBusiness studies = new StudyBusiness();
                // One study on the last day of the range and one on the day after show that the
                // end date is inclusive.
                studies.AddStudy(new StudyEntity { OperateCode = "10000", PatientCode = "P03", DataPath = "a.phm", OperateDate = "2024-01-31", StartTime = "20240131080000" });
                studies.AddStudy(new StudyEntity { OperateCode = "10001", PatientCode = "P03", DataPath = "b.phm", OperateDate = "2024-02-01", StartTime = "20240201080000" });
                Set(main, "edtDate1", "2024-01-01");
                Set(main, "edtDate2", "2024-01-31");
                closer.FileName = Path.Combine(db.Folder, "studies.xls");
                Click(main, "submenuExport_ItemClick");

                // The export is read back with the same reader, so its columns carry the names of
                // the study listing.
                DataTable dt = mainForm.InputExcel(closer.FileName);
                Assert.Single(dt.Rows);
                Assert.Equal("10000", dt.Rows[0]["操作编号"]);
                Assert.Equal("周七", dt.Rows[0]["病人名称"]);
            }
        }
    }
}
