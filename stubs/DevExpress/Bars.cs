// Stand-in for the DevExpress WinForms controls (DevExpress.XtraBars): the bar manager lays out its
// main menu, toolbars and status bar as Windows Forms MenuStrip, ToolStrip and StatusStrip; bar items
// show as ToolStrip items on every link and raise ItemClick; a popup menu is a ContextMenuStrip.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraEditors.Controls;

namespace DevExpress.XtraBars
{
    /// <summary>
    /// DevExpress's BarButtonStyle also has CheckDropDown. This stub has only these three values.
    /// </summary>
    public enum BarButtonStyle { Default, Check, DropDown }
    public enum BarItemPaintStyle { Standard, CaptionGlyph }
    public enum BarLinkUserDefines { None, PaintStyle, Caption }
    /// <summary>
    /// DevExpress's BarItemVisibility also has OnlyInCustomizing and OnlyInRuntime. Here an item is
    /// either shown (Always) or hidden (Never).
    /// </summary>
    public enum BarItemVisibility { Always, Never }
    /// <summary>
    /// DevExpress's BarDockStyle also has Left, Right and Standalone, and uses None for a floating
    /// bar. In this stub EndInit docks every bar at the top unless its style is Bottom.
    /// </summary>
    public enum BarDockStyle { None, Top, Bottom }
    public enum BarCanDockStyle { Top, Bottom }

    internal enum StripKind { MainMenu, Menu, Toolbar, Status }

    public class ItemClickEventArgs : EventArgs
    {
        internal ItemClickEventArgs(BarItem item) { Item = item; }
        public BarItem Item { get; private set; }
    }

    public delegate void ItemClickEventHandler(object sender, ItemClickEventArgs e);

    /// <summary>How one item shows on a bar, submenu or popup menu.</summary>
    public class LinkPersistInfo
    {
        internal BarItem Item;
        internal bool BeginGroup;
        internal string Caption;
        internal BarItemPaintStyle PaintStyle;

        public LinkPersistInfo(BarItem item) { Item = item; }
        public LinkPersistInfo(BarItem item, bool beginGroup) : this(item) { BeginGroup = beginGroup; }
        public LinkPersistInfo(BarLinkUserDefines userDefines, BarItem item, BarItemPaintStyle paintStyle) : this(item) { PaintStyle = paintStyle; }
        public LinkPersistInfo(BarLinkUserDefines userDefines, BarItem item, string caption) : this(item) { Caption = caption; }
        public LinkPersistInfo(BarLinkUserDefines userDefines, BarItem item, string caption, bool beginGroup, bool visible, bool mostRecentlyUsed, int width, object userData, BarItemPaintStyle paintStyle)
            : this(item)
        {
            if (userDefines == BarLinkUserDefines.Caption) Caption = caption;
            BeginGroup = beginGroup;
            PaintStyle = paintStyle;
        }
    }

    public class LinksInfo : Collection<LinkPersistInfo>
    {
        internal event Action<LinkPersistInfo> Added;

        public void AddRange(LinkPersistInfo[] links)
        {
            foreach (LinkPersistInfo link in links) Add(link);
        }

        protected override void InsertItem(int index, LinkPersistInfo item)
        {
            base.InsertItem(index, item);
            Added?.Invoke(item);
        }
    }

    public class BarItemLink
    {
        internal LinkPersistInfo Info;
        internal StripKind Kind;
        internal ToolStripItem Visual;
        internal string UserCaption;

        internal BarItemLink(BarItem item, LinkPersistInfo info, StripKind kind)
        {
            Item = item;
            Info = info;
            Kind = kind;
            UserCaption = info.Caption;
        }

        public BarItem Item { get; private set; }
    }

    public class BarButtonItemLink : BarItemLink
    {
        internal BarButtonItemLink(BarItem item, LinkPersistInfo info, StripKind kind) : base(item, info, kind) { }
    }

    public class BarItemLinkCollection : ReadOnlyCollection<BarItemLink>
    {
        internal BarItemLinkCollection() : base(new List<BarItemLink>()) { }
        internal void Add(BarItemLink link) { Items.Add(link); }
    }

    public class BarItemImageOptions
    {
        private Image image, largeImage;
        private int largeImageIndex = -1;
        internal Action Changed;
        public Image Image { get { return image; } set { image = value; Changed?.Invoke(); } }
        public Image LargeImage { get { return largeImage; } set { largeImage = value; Changed?.Invoke(); } }
        public int LargeImageIndex { get { return largeImageIndex; } set { largeImageIndex = value; Changed?.Invoke(); } }
    }

    public class BarItem : Component
    {
        private string caption = "";
        private BarItemVisibility visibility;
        private BarItemPaintStyle paintStyle;
        internal readonly List<BarItemLink> Links = new List<BarItemLink>();

        public BarItem()
        {
            ImageOptions = new BarItemImageOptions();
            ImageOptions.Changed = Update;
        }

        public string Name { get; set; }
        public int Id { get; set; }
        public object Tag { get; set; }
        public BorderStyles Border { get; set; }
        public DefaultBoolean AllowHtmlText { get; set; }
        public BarItemImageOptions ImageOptions { get; private set; }

        /// <summary>A caption set once the item shows replaces the caption its links were given.</summary>
        public string Caption
        {
            get { return caption; }
            set
            {
                caption = value ?? "";
                foreach (BarItemLink link in Links) link.UserCaption = null;
                Update();
            }
        }

        public BarItemVisibility Visibility { get { return visibility; } set { visibility = value; Update(); } }
        public BarItemPaintStyle PaintStyle { get { return paintStyle; } set { paintStyle = value; Update(); } }

        public event ItemClickEventHandler ItemClick;

        public void PerformClick()
        {
            OnClick();
        }

        internal virtual void OnClick()
        {
            ItemClick?.Invoke(this, new ItemClickEventArgs(this));
        }

        internal BarItemLink Attach(LinkPersistInfo info, StripKind kind)
        {
            BarItemLink link = this is BarButtonItem ? new BarButtonItemLink(this, info, kind) : new BarItemLink(this, info, kind);
            link.Visual = CreateVisual(kind);
            Links.Add(link);
            UpdateVisual(link);
            return link;
        }

        /// <summary>Makes the ToolStrip item that shows this item on a strip of the given kind.</summary>
        internal virtual ToolStripItem CreateVisual(StripKind kind)
        {
            ToolStripItem v = kind == StripKind.MainMenu || kind == StripKind.Menu ? (ToolStripItem)new ToolStripMenuItem() : new ToolStripButton();
            v.Click += (s, e) => OnClick();
            return v;
        }

        internal void Update()
        {
            foreach (BarItemLink link in Links) UpdateVisual(link);
        }

        internal virtual void UpdateVisual(BarItemLink link)
        {
            ToolStripItem v = link.Visual;
            v.Text = link.UserCaption ?? caption;
            v.Available = visibility != BarItemVisibility.Never;
            bool large = this is BarLargeButtonItem && link.Kind == StripKind.Toolbar;
            Image image = large ? ImageOptions.LargeImage ?? ImageOptions.Image : ImageOptions.Image;
            if (image == null && link.Kind == StripKind.Toolbar) image = ImageOptions.LargeImage;
            v.Image = image;
            if (link.Kind == StripKind.Toolbar || link.Kind == StripKind.Status)
            {
                bool caption = large || image == null || paintStyle == BarItemPaintStyle.CaptionGlyph || link.Info.PaintStyle == BarItemPaintStyle.CaptionGlyph;
                v.AutoToolTip = false;
                v.ToolTipText = caption ? null : v.Text;
                v.DisplayStyle = image == null ? ToolStripItemDisplayStyle.Text : caption ? ToolStripItemDisplayStyle.ImageAndText : ToolStripItemDisplayStyle.Image;
                if (large)
                {
                    v.TextImageRelation = TextImageRelation.ImageAboveText;
                    v.ImageScaling = ToolStripItemImageScaling.None;
                }
            }
        }
    }

    public class BarBaseButtonItem : BarItem
    {
        private bool down;

        /// <summary>Pressed state, shown as a checked button or menu entry.</summary>
        public bool Down { get { return down; } set { down = value; Update(); } }

        internal virtual bool ToggleOnClick { get { return false; } }

        internal override void OnClick()
        {
            if (ToggleOnClick) Down = !Down;
            base.OnClick();
        }

        internal override void UpdateVisual(BarItemLink link)
        {
            base.UpdateVisual(link);
            ToolStripButton b = link.Visual as ToolStripButton;
            ToolStripMenuItem m = link.Visual as ToolStripMenuItem;
            if (b != null) b.Checked = down;
            if (m != null) m.Checked = down;
        }
    }

    public class BarButtonItem : BarBaseButtonItem
    {
        public BarButtonStyle ButtonStyle { get; set; }
        public bool ActAsDropDown { get; set; }
        public PopupMenu DropDownControl { get; set; }

        internal override bool ToggleOnClick { get { return ButtonStyle == BarButtonStyle.Check; } }

        internal override ToolStripItem CreateVisual(StripKind kind)
        {
            // The drop-down is chosen by DropDownControl alone, so ButtonStyle is never checked
            // here. In DevExpress a BarButtonItem shows its DropDownControl only when ButtonStyle
            // is DropDown.
            if (DropDownControl == null) return base.CreateVisual(kind);
            // A drop-down button opens its popup menu; acting as a drop-down it raises no ItemClick itself.
            ToolStripDropDownItem v;
            if (kind == StripKind.MainMenu || kind == StripKind.Menu) v = new ToolStripMenuItem();
            else if (ActAsDropDown) v = new ToolStripDropDownButton();
            else
            {
                ToolStripSplitButton split = new ToolStripSplitButton();
                split.ButtonClick += (s, e) => OnClick();
                v = split;
            }
            v.DropDown = DropDownControl.Strip;
            return v;
        }
    }

    public class BarLargeButtonItem : BarButtonItem
    {
    }

    public class BarCheckItem : BarBaseButtonItem
    {
        internal override bool ToggleOnClick { get { return true; } }
    }

    public class BarSubItem : BarItem
    {
        public BarSubItem()
        {
            LinksPersistInfo = new LinksInfo();
        }

        public LinksInfo LinksPersistInfo { get; private set; }

        internal override ToolStripItem CreateVisual(StripKind kind)
        {
            ToolStripDropDownItem v = kind == StripKind.MainMenu || kind == StripKind.Menu
                ? (ToolStripDropDownItem)new ToolStripMenuItem() : new ToolStripDropDownButton();
            foreach (LinkPersistInfo info in LinksPersistInfo) BarManager.AddLink(v.DropDownItems, info, StripKind.Menu);
            return v;
        }
    }

    public class BarStaticItem : BarItem
    {
        internal override ToolStripItem CreateVisual(StripKind kind)
        {
            if (kind == StripKind.MainMenu || kind == StripKind.Menu) return base.CreateVisual(kind);
            ToolStripItem v = kind == StripKind.Status ? new ToolStripStatusLabel() : new ToolStripLabel();
            v.Click += (s, e) => OnClick();
            return v;
        }
    }

    public class PopupMenu : Component, ISupportInitialize
    {
        internal readonly ContextMenuStrip Strip = new ContextMenuStrip();

        public PopupMenu(IContainer container)
        {
            if (container != null) container.Add(this);
            ItemLinks = new BarItemLinkCollection();
            LinksPersistInfo = new LinksInfo();
            LinksPersistInfo.Added += info => ItemLinks.Add(BarManager.AddLink(Strip.Items, info, StripKind.Menu));
        }

        public LinksInfo LinksPersistInfo { get; private set; }
        /// <summary>One link per entry, in the order the entries were given.</summary>
        public BarItemLinkCollection ItemLinks { get; private set; }
        public BarManager Manager { get; set; }
        public string Name { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class BarOptions
    {
        public bool UseWholeRow { get; set; }
        public bool DrawDragBorder { get; set; }
        public bool AllowQuickCustomization { get; set; }
        public bool DisableCustomization { get; set; }
        public bool DisableClose { get; set; }
        public bool AllowCollapse { get; set; }
    }

    public class Bar
    {
        public Bar()
        {
            LinksPersistInfo = new LinksInfo();
            OptionsBar = new BarOptions();
        }

        public string BarName { get; set; }
        public string Text { get; set; }
        public BarDockStyle DockStyle { get; set; }
        public int DockRow { get; set; }
        /// <summary>
        /// DockCol and FloatLocation are ignored, as are the bar options. Each bar takes a whole
        /// strip row of its own here. DevExpress can place several bars side by side in one row by
        /// their DockCol.
        /// </summary>
        public int DockCol { get; set; }
        public BarCanDockStyle CanDockStyle { get; set; }
        public Point FloatLocation { get; set; }
        public LinksInfo LinksPersistInfo { get; private set; }
        public BarOptions OptionsBar { get; private set; }
    }

    public class Bars : Collection<Bar>
    {
        public void AddRange(Bar[] bars)
        {
            foreach (Bar bar in bars) Add(bar);
        }
    }

    public class BarItems : Collection<BarItem>
    {
        public void AddRange(BarItem[] items)
        {
            foreach (BarItem item in items) Add(item);
        }
    }

    public class BarManagerOptionsStubGlyphs
    {
        public DefaultBoolean AllowStubGlyphs { get; set; }
    }

    /// <summary>Host on the form's edge for the strips of the bars docked there.</summary>
    public class BarDockControl : Control
    {
        public BarManager Manager { get; set; }

        internal void Fit()
        {
            int h = Controls.Cast<Control>().Where(c => c.Visible || !IsHandleCreated).Sum(c => c.Height);
            if (Dock == DockStyle.Top || Dock == DockStyle.Bottom) Height = h;
        }
    }

    public class BarManager : Component, ISupportInitialize
    {
        private bool built;

        public BarManager(IContainer container)
        {
            if (container != null) container.Add(this);
            Bars = new Bars();
            DockControls = new Collection<BarDockControl>();
            Items = new BarItems();
            OptionsStubGlyphs = new BarManagerOptionsStubGlyphs();
        }

        /// <summary>
        /// These switches are stored and never read. This stub offers no customization window and
        /// no toolbars popup, which the DevExpress BarManager shows when AllowCustomization or
        /// AllowShowToolbarsPopup is on.
        /// </summary>
        public bool AllowCustomization { get; set; }
        public bool AllowMoveBarOnToolbar { get; set; }
        public bool AllowQuickCustomization { get; set; }
        public bool AllowShowToolbarsPopup { get; set; }
        public Bars Bars { get; private set; }
        public Collection<BarDockControl> DockControls { get; private set; }
        public Form Form { get; set; }
        public BarItems Items { get; private set; }
        public Bar MainMenu { get; set; }
        public Bar StatusBar { get; set; }
        public int MaxItemId { get; set; }
        public BarManagerOptionsStubGlyphs OptionsStubGlyphs { get; private set; }

        public void BeginInit() { }

        /// <summary>Lays the bars out on the form once the designer code has given them.</summary>
        public void EndInit()
        {
            if (built) return;
            built = true;
            // Within one edge, the strip added last docks first: lower rows are added last.
            foreach (Bar bar in Bars.OrderByDescending(b => b.DockRow))
            {
                StripKind kind = bar == MainMenu ? StripKind.MainMenu : bar == StatusBar ? StripKind.Status : StripKind.Toolbar;
                ToolStrip strip = kind == StripKind.MainMenu ? new MenuStrip() : kind == StripKind.Status ? new StatusStrip { SizingGrip = false } : new ToolStrip();
                strip.GripStyle = ToolStripGripStyle.Hidden;
                strip.Text = bar.Text;
                strip.Dock = DockStyle.Top;
                foreach (LinkPersistInfo info in bar.LinksPersistInfo) AddLink(strip.Items, info, kind);
                if (kind == StripKind.Toolbar)
                {
                    // The strip does not grow by itself to its tallest (large-image) button.
                    strip.AutoSize = false;
                    strip.Height = strip.Items.Cast<ToolStripItem>().Select(i => i.GetPreferredSize(Size.Empty).Height + 6).DefaultIfEmpty(25).Max();
                }
                // A bar whose DockStyle is None is docked at the top here, not floated at
                // FloatLocation as it would be in DevExpress.
                DockStyle edge = bar.DockStyle == BarDockStyle.Bottom ? DockStyle.Bottom : DockStyle.Top;
                BarDockControl host = DockControls.FirstOrDefault(d => d.Dock == edge);
                if (host != null)
                {
                    host.Controls.Add(strip);
                    strip.SizeChanged += (s, e) => host.Fit();
                    host.Fit();
                }
                else if (Form != null)
                {
                    strip.Dock = edge;
                    Form.Controls.Add(strip);
                }
                if (kind == StripKind.MainMenu && Form != null) Form.MainMenuStrip = (MenuStrip)strip;
            }
        }

        internal static BarItemLink AddLink(ToolStripItemCollection items, LinkPersistInfo info, StripKind kind)
        {
            if (info.BeginGroup && items.Count > 0) items.Add(new ToolStripSeparator());
            BarItemLink link = info.Item.Attach(info, kind);
            items.Add(link.Visual);
            info.Item.UpdateVisual(link);
            return link;
        }
    }
}
