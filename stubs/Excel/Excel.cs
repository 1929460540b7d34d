// Stand-in for Microsoft.Office.Interop.Excel (the Excel automation library, which needs Excel
// installed on Windows). It holds only the members hardwareDiagnoseForm.SignalOutput_Click calls.
// A worksheet keeps the cells it is given; SaveAs writes them as tab-separated text (one line a
// row), Open reads such a file back, and a visible application shows its opened sheet in a grid.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;

namespace Microsoft.Office.Interop.Excel
{
    public enum XlSaveAsAccessMode { xlExclusive = 3 }

    public class Application
    {
        public bool Visible { get; set; }
        public bool DisplayAlerts { get; set; }
        public Workbooks Workbooks { get; }
        public Application() { Workbooks = new Workbooks(this); }
        // A hidden instance holds no window, so there is nothing to close.
        public void Quit() { }
    }

    public class Workbooks
    {
        private readonly Application app;
        internal Workbooks(Application app) { this.app = app; }

        /// <summary>
        /// Template is ignored and a blank one-sheet workbook is returned; Excel would use a
        /// template file name or XlWBATemplate value to decide the new workbook's sheets.
        /// </summary>
        public Workbook Add(object Template) => new Workbook();

        /// <summary>
        /// Only tab-separated UTF-8 text is read, and every argument but Filename is ignored; Excel
        /// opens its own workbook formats and applies ReadOnly, Password and the other options. A
        /// visible application shows the sheet in a read-only grid window, not in Excel.
        /// </summary>
        public Workbook Open(string Filename, object UpdateLinks, object ReadOnly, object Format, object Password, object WriteResPassword,
            object IgnoreReadOnlyRecommended, object Origin, object Delimiter, object Editable, object Notify, object Converter,
            object AddToMru, object Local, object CorruptLoad)
        {
            var book = new Workbook();
            var cells = ((Worksheet)book.Sheets[1]).Cells;
            var lines = File.ReadAllLines(Filename, Encoding.UTF8);
            for (int r = 0; r < lines.Length; r++)
            {
                var parts = lines[r].Split('\t');
                for (int c = 0; c < parts.Length; c++)
                    if (parts[c].Length > 0) cells[r + 1, c + 1] = parts[c];
            }
            if (app.Visible) cells.Show(Path.GetFileName(Filename));
            return book;
        }
    }

    public interface _Workbook
    {
        void SaveAs(object Filename, object FileFormat, object Password, object WriteResPassword, object ReadOnlyRecommended, object CreateBackup,
            XlSaveAsAccessMode AccessMode, object ConflictResolution, object AddToMru, object TextCodepage, object TextVisualLayout, object Local);
        void Close(object SaveChanges, object Filename, object RouteWorkbook);
    }

    public class Workbook : _Workbook
    {
        public Sheets Sheets { get; } = new Sheets();

        /// <summary>
        /// FileFormat, AccessMode and the password arguments are ignored, so the first sheet is
        /// always written as tab-separated UTF-8 text; Excel saves in the format that FileFormat
        /// names.
        /// </summary>
        public void SaveAs(object Filename, object FileFormat, object Password, object WriteResPassword, object ReadOnlyRecommended, object CreateBackup,
            XlSaveAsAccessMode AccessMode, object ConflictResolution, object AddToMru, object TextCodepage, object TextVisualLayout, object Local)
        {
            File.WriteAllText((string)Filename, ((Worksheet)Sheets[1]).Cells.ToText(), Encoding.UTF8);
        }

        /// <summary>
        /// SaveChanges is ignored here, whereas Excel saves the workbook on Close when it is true.
        /// </summary>
        public void Close(object SaveChanges, object Filename, object RouteWorkbook) { }
    }

    public class Sheets
    {
        private readonly List<Worksheet> sheets = new List<Worksheet> { new Worksheet() };
        public object this[object Index] => sheets[Convert.ToInt32(Index) - 1];
    }

    public class Worksheet
    {
        public Range Cells { get; } = new Range();
    }

    public class Range
    {
        private readonly SortedDictionary<int, SortedDictionary<int, object>> rows = new SortedDictionary<int, SortedDictionary<int, object>>();

        /// <summary>
        /// Reading a cell gives the stored value itself, or null for an empty cell, unlike Excel,
        /// where Cells[row, column] gives a Range object whose Value holds the value.
        /// </summary>
        public object this[object RowIndex, object ColumnIndex]
        {
            get
            {
                return rows.TryGetValue(Convert.ToInt32(RowIndex), out var row) && row.TryGetValue(Convert.ToInt32(ColumnIndex), out var v) ? v : null;
            }
            set
            {
                int r = Convert.ToInt32(RowIndex);
                if (!rows.TryGetValue(r, out var row)) rows[r] = row = new SortedDictionary<int, object>();
                row[Convert.ToInt32(ColumnIndex)] = value;
            }
        }

        internal string ToText()
        {
            var sb = new StringBuilder();
            int last = rows.Count == 0 ? 0 : rows.Keys.Max();
            for (int r = 1; r <= last; r++)
            {
                if (rows.TryGetValue(r, out var row))
                    sb.Append(string.Join("\t", Enumerable.Range(1, row.Keys.Max()).Select(c => row.TryGetValue(c, out var v) ? Convert.ToString(v) : "")));
                sb.Append("\r\n");
            }
            return sb.ToString();
        }

        internal void Show(string title)
        {
            int cols = rows.Count == 0 ? 0 : rows.Values.Max(r => r.Keys.Max());
            var grid = new DataGridView { Dock = DockStyle.Fill, ReadOnly = true, AllowUserToAddRows = false };
            for (int c = 1; c <= cols; c++) grid.Columns.Add("C" + c, c.ToString());
            foreach (var row in rows)
                grid.Rows.Add(Enumerable.Range(1, cols).Select(c => row.Value.TryGetValue(c, out var v) ? v : null).ToArray());
            var form = new Form { Text = title, Width = 800, Height = 600 };
            form.Controls.Add(grid);
            form.Show();
        }
    }
}
