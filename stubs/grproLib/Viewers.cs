// Stand-in for the Grid++Report viewers (the ActiveX controls of AxgrproLib and the engine's preview
// window): a scrolling view of the generated report's pages under a toolbar with print setup and print.
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Printing;
using System.Linq;
using System.Windows.Forms;

namespace grproLib
{
    public partial class GridppReport
    {
        PrinterSettings printerSettings;

        public void Print(bool showPrintDialog)
        {
            Generate();
            GRRender.Print(this, showPrintDialog);
        }

        public void PrintPreview(bool showModal)
        {
            var form = new Form { Text = "打印预览", WindowState = FormWindowState.Maximized, ShowInTaskbar = false };
            var viewer = new GRPrintViewer { Dock = DockStyle.Fill, Report = this };
            form.Controls.Add(viewer);
            viewer.Start();
            if (showModal) { form.ShowDialog(); form.Dispose(); }
            else form.Show();
        }

        internal void PrintSetup()
        {
            using (var dlg = new PrintDialog { PrinterSettings = printerSettings ?? new PrinterSettings() })
                if (dlg.ShowDialog() == DialogResult.OK) printerSettings = dlg.PrinterSettings;
        }
    }

    public class GRPrintViewer : UserControl, ISupportInitialize
    {
        readonly ToolStrip toolbar = new ToolStrip();
        readonly Panel pages = new Panel { Dock = DockStyle.Fill, AutoScroll = true, BackColor = Color.Gray };
        /// <summary>False for a display viewer, which has no toolbar and raises no ShowPreviewWnd.</summary>
        protected bool IsPreview = true;

        public GRPrintViewer()
        {
            var setup = new ToolStripButton("打印设置") { Tag = GRToolControlType.grctPrintSetup };
            setup.Click += (s, e) => Report?.PrintSetup();
            var print = new ToolStripButton("打印") { Tag = GRToolControlType.grctPrint };
            print.Click += (s, e) => Report?.Print(true);
            toolbar.Items.AddRange(new ToolStripItem[] { setup, print });
            Controls.Add(pages);
            Controls.Add(toolbar);
        }

        public GridppReport Report { get; set; }
        public AxHost.State OcxState { get; set; }

        /// <summary>Generates the report (running the code's handlers) and shows its pages.</summary>
        public void Start()
        {
            Stop();
            if (Report == null) return;
            toolbar.Visible = IsPreview;
            Report.Generate();
            if (IsPreview) Report.RaiseShowPreviewWnd(this);
            int y = 8;
            foreach (var page in GRRender.RenderPages(Report, 96))
            {
                pages.Controls.Add(new PictureBox { Image = page, SizeMode = PictureBoxSizeMode.AutoSize, Location = new Point(8, y) });
                y += page.Height + 8;
            }
        }

        public void Stop()
        {
            foreach (var c in pages.Controls.OfType<PictureBox>().ToArray())
            {
                c.Image?.Dispose();
                c.Dispose();
            }
        }

        public void RemoveToolbarControl(GRToolControlType type)
        {
            foreach (var item in toolbar.Items.OfType<ToolStripItem>().Where(i => Equals(i.Tag, type)).ToArray())
                toolbar.Items.Remove(item);
            toolbar.Visible = toolbar.Items.Count > 0;
        }

        public void BeginInit() { }
        public void EndInit() { }
    }
}

namespace AxgrproLib
{
    public class AxGRPrintViewer : grproLib.GRPrintViewer { }

    public class AxGRDisplayViewer : grproLib.GRPrintViewer
    {
        public AxGRDisplayViewer() { IsPreview = false; }
    }
}
