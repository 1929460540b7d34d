// Stand-in for the Grid++Report engine's output: lays a generated report out on A4 pages (sections in
// order, sub-reports inline, detail rows with their group headers) and draws, prints and exports it.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;

namespace grproLib
{
    class DrawOp
    {
        public float X, Y, W, H, Size;
        public string Text;
        public byte[] Image;
        public bool Stretch, Bold, Center, Border, LeftLine;
    }

    class Block
    {
        public float Height;
        public readonly List<DrawOp> Ops = new List<DrawOp>();
    }

    static class GRRender
    {
        /// <summary>
        /// The page is always A4 portrait with fixed margins in centimetres, whatever paper size,
        /// orientation and margins the report's printer settings name.
        /// </summary>
        const float PageW = 21f, PageH = 29.7f, MarginX = 1.5f, MarginY = 1f;

        static List<Block> Blocks(GridppReport r, float left)
        {
            var list = new List<Block>();
            foreach (var s in r.Headers.Where(s => s.Visible)) AddSection(list, s, left, null, null);
            AddGrid(list, r.DetailGrid, left);
            foreach (var s in r.Footers.Where(s => s.Visible)) AddSection(list, s, left, null, null);
            return list;
        }

        static void AddSection(List<Block> list, GRSection s, float left, GRRecordset rs, object[] record)
        {
            var b = new Block { Height = (float)s.Height };
            foreach (var c in s.Controls.Where(c => c.Visible && c.Report == null))
            {
                var op = new DrawOp
                {
                    X = left + (float)c.Left, Y = (float)c.Top, W = (float)c.Width, H = (float)c.Height,
                    Size = (float)c.Font.Size, Bold = c.Font.Bold || s.Font.Bold, Border = c.Border,
                    Center = c.TextAlign == GRTextAlign.grtaMiddleCenter,
                    LeftLine = (c.BorderStyles & GRBorderStyles.grbsDrawLeft) != 0
                };
                if (c.Kind == "PictureBox")
                {
                    op.Image = c.Picture();
                    op.Stretch = c.SizeMode == GRPictureSizeMode.grpszmStretch;
                }
                else op.Text = c.Kind == "FieldBox" ? rs?.Text(record, c.DataField) : c.Text;
                b.Ops.Add(op);
            }
            if (b.Height > 0) list.Add(b);
            foreach (var c in s.Controls.Where(c => c.Visible && c.Report != null))
                list.AddRange(Blocks(c.Report, left + (float)c.Left));
        }

        static void AddGrid(List<Block> list, GRDetailGrid g, float left)
        {
            if (g.Columns.Count == 0) return;
            if (g.ColumnTitle.Visible) list.Add(Row(g.Columns, left, g.ColumnTitle.Height, c => c.Title, c => c.TitleCell));
            if (!g.ColumnContent.Visible) return;
            var keys = new string[g.Groups.List.Count];
            foreach (var record in g.Recordset.Records)
            {
                for (int i = 0; i < keys.Length; i++)
                {
                    var grp = g.Groups.List[i];
                    var key = string.Join("\u0001", (grp.ByFields ?? "").Split(';').Select(f => g.Recordset.Text(record, f.Trim())));
                    if (key == keys[i]) continue;
                    keys[i] = key;
                    AddSection(list, grp.Header, left, g.Recordset, record);
                }
                list.Add(Row(g.Columns, left, g.ColumnContent.Height, c => g.Recordset.Text(record, c.DataField), c => c.ContentCell));
            }
        }

        static Block Row(List<GRColumn> columns, float left, double height, Func<GRColumn, string> text, Func<GRColumn, GRCell> cell)
        {
            var b = new Block { Height = (float)height };
            float x = left;
            foreach (var c in columns)
            {
                b.Ops.Add(new DrawOp
                {
                    X = x, W = (float)c.Width, H = b.Height, Text = text(c), Border = true, Size = (float)cell(c).Font.Size,
                    Bold = cell(c).Font.Bold, Center = cell(c).TextAlign == GRTextAlign.grtaMiddleCenter
                });
                x += (float)c.Width;
            }
            return b;
        }

        /// <summary>The blocks of each page with their place from the top of the page's content.</summary>
        static List<List<KeyValuePair<float, Block>>> Pages(GridppReport r)
        {
            var pages = new List<List<KeyValuePair<float, Block>>> { new List<KeyValuePair<float, Block>>() };
            float y = 0;
            foreach (var b in Blocks(r, MarginX))
            {
                if (y + b.Height > PageH - 2 * MarginY && y > 0) { pages.Add(new List<KeyValuePair<float, Block>>()); y = 0; }
                pages[pages.Count - 1].Add(new KeyValuePair<float, Block>(y, b));
                y += b.Height;
            }
            return pages;
        }

        internal static List<Bitmap> RenderPages(GridppReport r, float dpi)
        {
            float k = dpi / 2.54f;
            var result = new List<Bitmap>();
            foreach (var page in Pages(r))
            {
                var bmp = new Bitmap((int)(PageW * k), (int)(PageH * k));
                bmp.SetResolution(dpi, dpi);
                using (var g = Graphics.FromImage(bmp))
                {
                    g.Clear(Color.White);
                    g.PageUnit = GraphicsUnit.Pixel;
                    foreach (var item in page)
                        foreach (var op in item.Value.Ops) Draw(g, op, MarginY + item.Key, k, dpi);
                }
                result.Add(bmp);
            }
            return result;
        }

        static void Draw(Graphics g, DrawOp op, float top, float k, float dpi)
        {
            var rect = new RectangleF(op.X * k, (top + op.Y) * k, op.W * k, op.H * k);
            if (op.Image != null)
            {
                try
                {
                    using (var img = Image.FromStream(new MemoryStream(op.Image)))
                    {
                        var r = rect;
                        if (!op.Stretch)
                        {
                            float f = Math.Min(rect.Width / img.Width, rect.Height / img.Height);
                            r = new RectangleF(rect.X, rect.Y, img.Width * f, img.Height * f);
                        }
                        g.DrawImage(img, r);
                    }
                }
                catch (ArgumentException) { }
            }
            if (!string.IsNullOrEmpty(op.Text))
            {
                // Every text is drawn in black SimSun whatever font face and colour the box sets;
                // only size and bold are kept, and only middle-centre alignment is honoured, so
                // right-aligned boxes come out left-aligned.
                using (var font = new Font("宋体", op.Size * dpi / 72f, op.Bold ? FontStyle.Bold : FontStyle.Regular, GraphicsUnit.Pixel))
                using (var sf = new StringFormat { Alignment = op.Center ? StringAlignment.Center : StringAlignment.Near, LineAlignment = StringAlignment.Center })
                    g.DrawString(op.Text, font, Brushes.Black, RectangleF.Inflate(rect, -0.1f * k, 0), sf);
            }
            if (op.Border) g.DrawRectangle(Pens.Black, rect.X, rect.Y, rect.Width, rect.Height);
            if (op.LeftLine) g.DrawLine(Pens.Black, rect.X, rect.Y, rect.X, rect.Bottom);
        }

        internal static void Print(GridppReport r, bool showPrintDialog)
        {
            var pages = RenderPages(r, 150);
            using (var doc = new PrintDocument())
            {
                if (showPrintDialog)
                    using (var dlg = new PrintDialog { Document = doc })
                        if (dlg.ShowDialog() != DialogResult.OK) return;
                int i = 0;
                doc.PrintPage += (s, e) =>
                {
                    e.Graphics.DrawImage(pages[i], e.PageBounds);
                    e.HasMorePages = ++i < pages.Count;
                };
                try { doc.Print(); }
                catch (Exception ex) { MessageBox.Show(ex.Message, "打印"); }
            }
        }

        /// <summary>A PDF of A4 pages, each the drawn page as a JPEG picture.</summary>
        internal static void WritePdf(GridppReport r, Stream s)
        {
            var offsets = new List<long>();
            Action<string> text = t => { var b = Encoding.ASCII.GetBytes(t); s.Write(b, 0, b.Length); };
            Action<int, string, byte[]> obj = (n, dict, stream) =>
            {
                offsets.Add(s.Position);
                text(n + " 0 obj\n" + dict);
                if (stream != null) { text("\nstream\n"); s.Write(stream, 0, stream.Length); text("\nendstream"); }
                text("\nendobj\n");
            };
            var pages = RenderPages(r, 150);
            text("%PDF-1.4\n");
            obj(1, "<< /Type /Catalog /Pages 2 0 R >>", null);
            obj(2, "<< /Type /Pages /Count " + pages.Count + " /Kids [" +
                string.Join(" ", pages.Select((p, i) => (3 + 3 * i) + " 0 R")) + "] >>", null);
            for (int i = 0; i < pages.Count; i++)
            {
                int n = 3 + 3 * i;
                byte[] jpeg;
                using (var ms = new MemoryStream()) { pages[i].Save(ms, ImageFormat.Jpeg); jpeg = ms.ToArray(); }
                byte[] content = Encoding.ASCII.GetBytes("q 595.28 0 0 841.89 0 0 cm /Im0 Do Q");
                obj(n, "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595.28 841.89] /Resources << /XObject << /Im0 " +
                    (n + 2) + " 0 R >> >> /Contents " + (n + 1) + " 0 R >>", null);
                obj(n + 1, "<< /Length " + content.Length + " >>", content);
                obj(n + 2, "<< /Type /XObject /Subtype /Image /Width " + pages[i].Width + " /Height " + pages[i].Height +
                    " /ColorSpace /DeviceRGB /BitsPerComponent 8 /Filter /DCTDecode /Length " + jpeg.Length + " >>", jpeg);
            }
            long xref = s.Position;
            text("xref\n0 " + (offsets.Count + 1) + "\n0000000000 65535 f \n");
            foreach (var o in offsets) text(o.ToString("D10") + " 00000 n \n");
            text("trailer\n<< /Size " + (offsets.Count + 1) + " /Root 1 0 R >>\nstartxref\n" + xref + "\n%%EOF\n");
        }

        /// <summary>An RTF document: the texts of each block line by line (a row's boxes split by tabs)
        /// and its pictures.</summary>
        internal static void WriteRtf(GridppReport r, Stream s)
        {
            var sb = new StringBuilder(@"{\rtf1\ansi\deff0{\fonttbl{\f0 SimSun;}}\fs21" + "\n");
            foreach (var b in Blocks(r, 0))
                foreach (var line in b.Ops.GroupBy(o => Math.Round(o.Y, 1)).OrderBy(l => l.Key))
                {
                    var parts = new List<string>();
                    foreach (var op in line.OrderBy(o => o.X))
                    {
                        if (op.Image != null) parts.Add(RtfPicture(op));
                        if (!string.IsNullOrEmpty(op.Text)) parts.Add(RtfText(op.Text));
                    }
                    if (parts.Count > 0) sb.Append(string.Join(@"\tab ", parts)).Append("\\par\n");
                }
            sb.Append("}");
            var bytes = Encoding.ASCII.GetBytes(sb.ToString());
            s.Write(bytes, 0, bytes.Length);
        }

        static string RtfText(string t)
        {
            var sb = new StringBuilder();
            foreach (char c in t.Replace("\r\n", "\n"))
                if (c == '\\' || c == '{' || c == '}') sb.Append('\\').Append(c);
                else if (c == '\n') sb.Append(@"\line ");
                else if (c > 127) sb.Append(@"\u").Append((short)c).Append('?');
                else sb.Append(c);
            return sb.ToString();
        }

        static string RtfPicture(DrawOp op)
        {
            try
            {
                using (var img = Image.FromStream(new MemoryStream(op.Image)))
                using (var ms = new MemoryStream())
                {
                    img.Save(ms, ImageFormat.Png);
                    return @"{\pict\pngblip\picwgoal" + (int)(op.W * 567) + @"\pichgoal" + (int)(op.H * 567) + " " +
                        BitConverter.ToString(ms.ToArray()).Replace("-", "") + "}";
                }
            }
            catch (ArgumentException) { return ""; }
        }
    }
}
