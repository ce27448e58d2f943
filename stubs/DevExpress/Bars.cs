// Stand-in for DevExpress's XtraBars part (bar manager, bars, bar items, popup menus, ribbon), drawn with WinForms tool strips and buttons.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraBars.Ribbon;

namespace DevExpress.XtraBars
{
    public enum BarDockStyle { None, Left, Top, Right, Bottom, Standalone }
    [Flags] public enum BarCanDockStyle { None = 0, Floating = 1, Left = 2, Top = 4, Right = 8, Bottom = 16, Standalone = 32, All = 63 }
    public enum BarItemVisibility { Always, Never, OnlyInCustomizing, OnlyInRuntime }
    public enum BarButtonStyle { Default, Check, DropDown, CheckDropDown }
    [Flags] public enum RibbonItemStyles { Default = 0, Large = 1, SmallWithText = 2, SmallWithoutText = 4, All = 7 }
    public enum BarStaticItemSize { None, Content, Spring }

    public class BarItemEventArgs : EventArgs
    {
        public BarItemEventArgs(BarItem item) { Item = item; }
        public BarItem Item { get; }
    }
    public class ItemClickEventArgs : BarItemEventArgs
    {
        public ItemClickEventArgs(BarItem item, BarItemLink link) : base(item) { Link = link; }
        public BarItemLink Link { get; }
    }
    public delegate void ItemClickEventHandler(object sender, ItemClickEventArgs e);

    public class BarItemImageOptions
    {
        internal event EventHandler Changed;
        Image image, large;
        public Image Image { get => image; set { image = value; Changed?.Invoke(this, EventArgs.Empty); } }
        public Image LargeImage { get => large; set { large = value; Changed?.Invoke(this, EventArgs.Empty); } }
        public int ImageIndex { get; set; } = -1;
        public int LargeImageIndex { get; set; } = -1;
    }
    public class BarShortcut
    {
        public BarShortcut() { }
        public BarShortcut(Keys key) { Key = key; }
        public Keys Key { get; }
        public static readonly BarShortcut Empty = new BarShortcut();
    }

    /// <summary>A command shown through its links in bars, menus and ribbon groups; a click raises ItemClick.</summary>
    public class BarItem : Component
    {
        string caption = "";
        bool enabled = true;
        BarItemVisibility visibility;
        BarManager manager;
        internal event EventHandler Changed;
        protected void OnChanged() => Changed?.Invoke(this, EventArgs.Empty);
        public BarItem() { ImageOptions.Changed += (s, e) => OnChanged(); }
        public string Caption { get => caption; set { caption = value ?? ""; OnChanged(); } }
        public string Name { get; set; }
        public int Id { get; set; } = -1;
        public bool Enabled { get => enabled; set { enabled = value; OnChanged(); } }
        public BarItemVisibility Visibility { get => visibility; set { visibility = value; OnChanged(); } }
        internal bool IsVisible => visibility == BarItemVisibility.Always || visibility == BarItemVisibility.OnlyInRuntime;
        public object Tag { get; set; }
        public string Hint { get; set; }
        public string AccessibleName { get; set; }
        public string AccessibleDescription { get; set; }
        public string Description { get; set; }
        public SuperToolTip SuperTip { get; set; }
        public BarItemImageOptions ImageOptions { get; } = new BarItemImageOptions();
        public Image Glyph { get => ImageOptions.Image; set => ImageOptions.Image = value; }
        public int ImageIndex { get => ImageOptions.ImageIndex; set => ImageOptions.ImageIndex = value; }
        public int LargeImageIndex { get => ImageOptions.LargeImageIndex; set => ImageOptions.LargeImageIndex = value; }
        public RibbonItemStyles RibbonStyle { get; set; }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public BarManager Manager { get => manager; set { manager = value; if (value != null && !value.Items.Contains(this)) value.Items.Add(this); } }
        public List<BarItemLink> Links { get; } = new List<BarItemLink>();
        public event ItemClickEventHandler ItemClick;
        public event ItemClickEventHandler ItemPress;
        public virtual void PerformClick() => OnClick(null);
        public void PerformClick(BarItemLink link) => OnClick(link);
        protected internal virtual void OnClick(BarItemLink link)
        {
            if (!enabled) return;
            var e = new ItemClickEventArgs(this, link);
            ItemPress?.Invoke(this, e);
            ItemClick?.Invoke(this, e);
            manager?.RaiseItemClick(e);
            link?.Ribbon?.RaiseItemClick(e);
        }
        internal virtual ToolStripItem CreateToolStripItem(BarItemLink link, bool inMenu)
        {
            ToolStripItem ti = inMenu ? (ToolStripItem)new ToolStripMenuItem() : new ToolStripButton();
            Bind(ti, link);
            ti.Click += (s, e) => OnClick(link);
            return ti;
        }
        protected void Bind(ToolStripItem ti, BarItemLink link)
        {
            void Apply()
            {
                // The shown image is Glyph alone. ImageIndex, LargeImage and the manager's or
                // ribbon's Images are never looked up in this stub, whereas DevExpress draws the
                // image at ImageIndex from the Images collection.
                ti.Text = caption; ti.Image = Glyph; ti.Enabled = enabled; ti.Visible = IsVisible && (link == null || link.Visible);
                ti.ToolTipText = SuperTip?.ToString() ?? Hint;
                ti.DisplayStyle = Glyph != null && !string.IsNullOrEmpty(caption) ? ToolStripItemDisplayStyle.ImageAndText : Glyph != null ? ToolStripItemDisplayStyle.Image : ToolStripItemDisplayStyle.Text;
                if (ti is ToolStripMenuItem mi && this is BarCheckItem ci) mi.Checked = ci.Checked;
                if (ti is ToolStripButton tb && this is BarCheckItem cb) tb.Checked = cb.Checked;
            }
            Apply();
            EventHandler h = (s, e) => { if (!ti.IsDisposed) Apply(); };
            Changed += h;
            ti.Disposed += (s, e) => Changed -= h;
        }
        public override string ToString() => caption;
    }

    public class BarButtonItem : BarItem
    {
        public BarButtonItem() { }
        public BarButtonItem(BarManager manager, string caption) { Manager = manager; Caption = caption; }
        public BarButtonItem(BarManager manager, string caption, int imageIndex) : this(manager, caption) { ImageIndex = imageIndex; }
        BarButtonStyle style;
        bool down;
        public BarButtonStyle ButtonStyle { get => style; set { style = value; OnChanged(); } }
        public IComponent DropDownControl { get; set; }
        public bool ActAsDropDown { get; set; }
        public bool Down { get => down; set { down = value; OnChanged(); } }
        /// <summary>
        /// GroupIndex is stored only. Check-style buttons sharing a group index don't release one
        /// another here, unlike DevExpress, where pressing one button of a group releases the
        /// others.
        /// </summary>
        public int GroupIndex { get; set; }
        protected internal override void OnClick(BarItemLink link)
        {
            if (style == BarButtonStyle.Check || style == BarButtonStyle.CheckDropDown) Down = !down;
            // The drop-down opens at the mouse pointer, not under the button as in DevExpress.
            // Only a PopupMenu opens; a PopupControlContainer or any other DropDownControl is
            // ignored in this stub.
            if (ActAsDropDown && DropDownControl is PopupMenu pm) { pm.ShowPopup(Cursor.Position); return; }
            base.OnClick(link);
        }
        internal override ToolStripItem CreateToolStripItem(BarItemLink link, bool inMenu)
        {
            if (inMenu || !(DropDownControl is PopupMenu pm)) return base.CreateToolStripItem(link, inMenu);
            var sb = new ToolStripSplitButton();
            Bind(sb, link);
            sb.ButtonClick += (s, e) => OnClick(link);
            sb.DropDownOpening += (s, e) => { sb.DropDownItems.Clear(); pm.Fill(sb.DropDownItems); };
            sb.DropDownItems.Add(new ToolStripMenuItem(" "));
            return sb;
        }
    }
    public class BarCheckItem : BarItem
    {
        bool isChecked;
        public bool Checked { get => isChecked; set { if (isChecked == value) return; isChecked = value; OnChanged(); CheckedChanged?.Invoke(this, new ItemClickEventArgs(this, null)); } }
        /// <summary>
        /// GroupIndex is stored only. Checking one item never unchecks others of the same group in
        /// this stub, unlike DevExpress, where such items act as a radio group.
        /// </summary>
        public int GroupIndex { get; set; }
        public event ItemClickEventHandler CheckedChanged;
        protected internal override void OnClick(BarItemLink link) { Checked = !isChecked; base.OnClick(link); }
    }
    public class BarStaticItem : BarItem
    {
        /// <summary>
        /// AutoSize and Width are stored only, so the label is always sized by its text in this
        /// stub.
        /// </summary>
        public BarStaticItemSize AutoSize { get; set; }
        public int Width { get; set; }
        internal override ToolStripItem CreateToolStripItem(BarItemLink link, bool inMenu)
        {
            var l = new ToolStripLabel(); Bind(l, link); l.Click += (s, e) => OnClick(link); return l;
        }
    }
    /// <summary>An item holding an editor; shown as its caption with the value.</summary>
    public class BarEditItem : BarItem
    {
        object value;
        public DevExpress.XtraEditors.Repository.RepositoryItem Edit { get; set; }
        public object EditValue { get => value; set { this.value = value; OnChanged(); EditValueChanged?.Invoke(this, EventArgs.Empty); } }
        public int EditWidth { get; set; } = 100;
        public event EventHandler EditValueChanged;
        internal override ToolStripItem CreateToolStripItem(BarItemLink link, bool inMenu)
        {
            // A plain text box is shown whatever repository item Edit holds, and its value comes
            // back as the typed string. DevExpress instead shows the editor that Edit describes,
            // such as a combo box or spin edit.
            var tb = new ToolStripTextBox { Width = EditWidth, Text = Convert.ToString(value), ToolTipText = Caption };
            tb.TextChanged += (s, e) => { this.value = tb.Text; EditValueChanged?.Invoke(this, EventArgs.Empty); };
            return tb;
        }
    }
    /// <summary>A menu of item links.</summary>
    public class BarSubItem : BarItem
    {
        public BarSubItem() { ItemLinks = new BarItemLinkCollection(null); }
        public BarSubItem(BarManager manager, string caption) : this() { Manager = manager; Caption = caption; }
        public BarItemLinkCollection ItemLinks { get; }
        public LinksInfo LinksPersistInfo => new LinksInfo(ItemLinks);
        public event EventHandler Popup;
        public void AddItem(BarItem item) => ItemLinks.Add(item);
        public void AddItems(BarItem[] items) => ItemLinks.AddRange(items);
        internal override ToolStripItem CreateToolStripItem(BarItemLink link, bool inMenu)
        {
            ToolStripDropDownItem dd = inMenu ? (ToolStripDropDownItem)new ToolStripMenuItem() : new ToolStripDropDownButton();
            Bind(dd, link);
            dd.DropDownItems.Add(new ToolStripMenuItem(" "));
            dd.DropDownOpening += (s, e) => { Popup?.Invoke(this, EventArgs.Empty); dd.DropDownItems.Clear(); PopupMenu.FillFrom(ItemLinks, dd.DropDownItems); };
            return dd;
        }
    }
    public class BarButtonGroup : BarSubItem
    {
        internal override ToolStripItem CreateToolStripItem(BarItemLink link, bool inMenu) => base.CreateToolStripItem(link, true);
    }
    public class RibbonGalleryBarItem : BarItem
    {
        /// <summary>
        /// The gallery is never drawn. The item shows as a plain button with its caption in this
        /// stub, where DevExpress shows the gallery's items.
        /// </summary>
        public DevExpress.XtraBars.Ribbon.RibbonGalleryBarItemGallery Gallery { get; } = new DevExpress.XtraBars.Ribbon.RibbonGalleryBarItemGallery();
    }

    /// <summary>A link placing an item in a bar, menu or ribbon group.</summary>
    public class BarItemLink
    {
        internal BarItemLink(BarItem item) { Item = item; item.Links.Add(this); }
        public BarItem Item { get; }
        bool beginGroup, visible = true;
        public bool BeginGroup { get => beginGroup; set { beginGroup = value; Owner?.OnChanged(); } }
        public bool Visible { get => visible; set { visible = value; Owner?.OnChanged(); } }
        public string Caption { get => Item.Caption; set => Item.Caption = value; }
        public bool Enabled => Item.Enabled;
        public RibbonItemStyles RibbonStyle { get; set; }
        internal BarItemLinkCollection Owner;
        public RibbonControl Ribbon => Owner?.Ribbon;
        public object Data { get; set; }
    }
    public class BarItemLinkCollection : System.Collections.ObjectModel.Collection<BarItemLink>
    {
        internal BarItemLinkCollection(Func<RibbonControl> ribbon) { ribbonOf = ribbon; }
        readonly Func<RibbonControl> ribbonOf;
        internal RibbonControl Ribbon => ribbonOf?.Invoke();
        internal event EventHandler Changed;
        internal void OnChanged() => Changed?.Invoke(this, EventArgs.Empty);
        public BarItemLink Add(BarItem item) { var l = new BarItemLink(item); Add(l); return l; }
        public BarItemLink Add(BarItem item, bool beginGroup) { var l = Add(item); l.BeginGroup = beginGroup; return l; }
        public void AddRange(BarItem[] items) { foreach (var i in items) Add(i); }
        public void Remove(BarItem item) { foreach (var l in this.Where(l => l.Item == item).ToList()) Remove(l); }
        public BarItemLink Insert(int index, BarItem item) { var l = new BarItemLink(item); Insert(index, l); return l; }
        public BarItemLink Insert(BarItemLink beforeLink, BarItem item) { int i = IndexOf(beforeLink); return Insert(i < 0 ? Count : i, item); }
        protected override void InsertItem(int index, BarItemLink item) { item.Owner = this; base.InsertItem(index, item); OnChanged(); }
        protected override void RemoveItem(int index) { this[index].Item.Links.Remove(this[index]); base.RemoveItem(index); OnChanged(); }
        protected override void ClearItems() { foreach (var l in this) l.Item.Links.Remove(l); base.ClearItems(); OnChanged(); }
    }
    public class LinkPersistInfo
    {
        public LinkPersistInfo(BarItem item) { Item = item; }
        public LinkPersistInfo(BarItem item, bool beginGroup) : this(item) { BeginGroup = beginGroup; }
        public BarItem Item { get; }
        public bool BeginGroup { get; }
    }
    public class LinksInfo
    {
        readonly BarItemLinkCollection links;
        internal LinksInfo(BarItemLinkCollection links) { this.links = links; }
        public void AddRange(LinkPersistInfo[] infos) { foreach (var i in infos) links.Add(i.Item, i.BeginGroup); }
        public void Add(LinkPersistInfo info) => links.Add(info.Item, info.BeginGroup);
    }
    public class BarItems : System.Collections.ObjectModel.Collection<BarItem>
    {
        public void AddRange(BarItem[] items) { foreach (var i in items) if (!Contains(i)) Add(i); }
        public BarItem this[string name] => this.FirstOrDefault(i => i.Name == name);
    }

    public class BarOptions
    {
        public bool AllowQuickCustomization { get; set; } = true;
        public bool DisableClose { get; set; }
        public bool DisableCustomization { get; set; }
        public bool DrawBorder { get; set; } = true;
        public bool DrawDragBorder { get; set; } = true;
        /// <summary>
        /// None of these options change the layout in this stub. For example, UseWholeRow does not
        /// stretch a bar across its row and MultiLine does not wrap its items, as they do in
        /// DevExpress.
        /// </summary>
        public bool MultiLine { get; set; }
        public bool RotateWhenVertical { get; set; } = true;
        public bool UseWholeRow { get; set; }
    }
    /// <summary>A tool bar: its item links drawn as a ToolStrip in its dock control.</summary>
    public class Bar
    {
        public Bar() { ItemLinks = new BarItemLinkCollection(null); ItemLinks.Changed += (s, e) => Manager?.Build(); }
        public Bar(BarManager manager, string name) : this() { BarName = name; Text = name; manager?.Bars.Add(this); }
        public BarItemLinkCollection ItemLinks { get; }
        public LinksInfo LinksPersistInfo => new LinksInfo(ItemLinks);
        public string BarName { get; set; }
        public string Text { get; set; }
        public BarDockStyle DockStyle { get; set; } = BarDockStyle.Top;
        /// <summary>
        /// DockCol is stored only. Bars of one dock row are placed in the order they were added,
        /// not by DockCol.
        /// </summary>
        public int DockCol { get; set; }
        public int DockRow { get; set; }
        /// <summary>
        /// FloatLocation is stored only, because no bar floats in this stub.
        /// </summary>
        public Point FloatLocation { get; set; }
        public BarCanDockStyle CanDockStyle { get; set; } = BarCanDockStyle.All;
        public BarOptions OptionsBar { get; } = new BarOptions();
        public StandaloneBarDockControl StandaloneBarDockControl { get; set; }
        public BarManager Manager { get; internal set; }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public bool Visible { get; set; } = true;
        public void AddItem(BarItem item) => ItemLinks.Add(item);
        public void AddItems(BarItem[] items) => ItemLinks.AddRange(items);
        internal ToolStrip Strip;
    }
    public class Bars : System.Collections.ObjectModel.Collection<Bar>
    {
        readonly BarManager manager;
        internal Bars(BarManager m) { manager = m; }
        public void AddRange(Bar[] bars) { foreach (var b in bars) Add(b); }
        public Bar this[string name] => this.FirstOrDefault(b => b.BarName == name);
        protected override void InsertItem(int index, Bar item) { item.Manager = manager; base.InsertItem(index, item); manager.Build(); }
    }
    public class BarDockControls : System.Collections.ObjectModel.Collection<BarDockControl>
    {
        protected override void InsertItem(int index, BarDockControl item) { if (item != null && !Contains(item)) base.InsertItem(index, item); }
    }

    public class BarAndDockingController : Component
    {
        public BarAndDockingController() { }
        public BarAndDockingController(IContainer c) { c?.Add(this); }
    }

    /// <summary>Owns the bars and items of a form and puts each bar into its dock control.</summary>
    public class BarManager : Component, ISupportInitialize
    {
        int initializing;
        Control form;
        public BarManager() { Bars = new Bars(this); }
        public BarManager(IContainer container) : this() { container?.Add(this); }
        public Bars Bars { get; }
        public BarItems Items { get; } = new BarItems();
        public BarDockControls DockControls { get; } = new BarDockControls();
        public Control Form { get => form; set { form = value; Build(); } }
        /// <summary>
        /// MainMenu and StatusBar are stored only. Those bars are laid out like any other bar, so a
        /// main menu's sub-items show as drop-down buttons rather than as a menu strip spanning the
        /// form.
        /// </summary>
        public Bar MainMenu { get; set; }
        public Bar StatusBar { get; set; }
        public int MaxItemId { get; set; }
        public bool AllowShowToolbarsPopup { get; set; } = true;
        public bool AllowQuickCustomization { get; set; } = true;
        public BarAndDockingController Controller { get; set; }
        public object Images { get; set; }
        public object LargeImages { get; set; }
        public ToolTipController ToolTipController { get; set; }
        public event ItemClickEventHandler ItemClick;
        internal void RaiseItemClick(ItemClickEventArgs e) => ItemClick?.Invoke(this, e);
        public void BeginInit() { initializing++; }
        public void EndInit() { if (--initializing <= 0) { initializing = 0; Build(); } }
        public void BeginUpdate() => BeginInit();
        public void EndUpdate() => EndInit();
        internal void Build()
        {
            if (initializing > 0) return;
            // Dock controls without a dock side take Top, Bottom, Left, Right in the order they were added.
            var sides = new[] { DockStyle.Top, DockStyle.Bottom, DockStyle.Left, DockStyle.Right };
            var plain = DockControls.Where(d => !(d is StandaloneBarDockControl)).ToList();
            // A manager given none makes its own four on its form, added after the form's content (behind it) as designers add them.
            if (plain.Count == 0 && form != null)
                foreach (var side in new[] { DockStyle.Left, DockStyle.Right, DockStyle.Bottom, DockStyle.Top }) { var d = new BarDockControl { Dock = side }; DockControls.Add(d); form.Controls.Add(d); plain.Add(d); }
            for (int i = 0; i < plain.Count && i < 4; i++) if (plain[i].Dock == DockStyle.None) plain[i].Dock = sides[i];
            foreach (var d in DockControls) d.Fit();
            foreach (var bar in Bars)
            {
                BarDockControl host = bar.StandaloneBarDockControl;
                if (host == null)
                {
                    // BarDockStyle.None (a floating bar in DevExpress), and Standalone without a
                    // standalone control, both land in the top dock here, so no bar floats.
                    var dock = bar.DockStyle == BarDockStyle.Bottom ? DockStyle.Bottom : bar.DockStyle == BarDockStyle.Left ? DockStyle.Left : bar.DockStyle == BarDockStyle.Right ? DockStyle.Right : DockStyle.Top;
                    host = DockControls.FirstOrDefault(d => d.Dock == dock && !(d is StandaloneBarDockControl));
                }
                if (host == null) continue;
                host.Visible = true;
                if (bar.Strip == null)
                {
                    bar.Strip = new ToolStrip { GripStyle = ToolStripGripStyle.Hidden, Text = bar.Text, Tag = bar };
                    if (bar.DockStyle == BarDockStyle.Left || bar.DockStyle == BarDockStyle.Right) { bar.Strip.Dock = DockStyle.Fill; bar.Strip.LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow; }
                }
                if (bar.Strip.Parent != host) host.Controls.Add(bar.Strip);
                bar.Strip.Items.Clear();
                PopupMenu.FillFrom(bar.ItemLinks, bar.Strip.Items, false);
                bar.Strip.Visible = bar.Visible;
                host.Fit();
            }
        }
    }

    /// <summary>The area of a form that holds bars.</summary>
    public class BarDockControl : Panel
    {
        BarManager manager;
        public BarManager Manager { get => manager; set { manager = value; if (value != null && !value.DockControls.Contains(this)) { value.DockControls.Add(this); value.Build(); } } }
        public bool IsVertical => Dock == DockStyle.Left || Dock == DockStyle.Right;
        internal void Fit()
        {
            var strips = Controls.OfType<ToolStrip>().Where(s => (s.Tag as Bar)?.Visible ?? true).ToList();
            if (IsVertical) { Width = strips.Count == 0 ? 0 : strips.Max(s => s.PreferredSize.Width); return; }
            // The bars of one dock row sit side by side, the rows one under another.
            int y = 0;
            foreach (var row in strips.GroupBy(s => (s.Tag as Bar)?.DockRow ?? 0).OrderBy(r => r.Key).Select(r => r.ToList()))
            {
                int x = 0;
                foreach (var s in row) { s.Dock = DockStyle.None; s.Bounds = new Rectangle(new Point(x, y), s.PreferredSize); x += s.Width; }
                y += row.Max(s => s.Height);
            }
            Height = y;
        }
    }
    public class StandaloneBarDockControl : BarDockControl
    {
    }

    /// <summary>A context menu of item links; BeforePopup may cancel it before it opens.</summary>
    public class PopupMenu : Component, ISupportInitialize
    {
        ContextMenuStrip strip;
        public PopupMenu() { ItemLinks = new BarItemLinkCollection(() => Ribbon); }
        public PopupMenu(IContainer container) : this() { container?.Add(this); }
        public PopupMenu(BarManager manager) : this() { Manager = manager; }
        public BarManager Manager { get; set; }
        public RibbonControl Ribbon { get; set; }
        public BarItemLinkCollection ItemLinks { get; }
        public LinksInfo LinksPersistInfo => new LinksInfo(ItemLinks);
        public int MinWidth { get; set; }
        public string Name { get; set; }
        /// <summary>
        /// MenuCaption and ShowCaption are stored only. No caption header is drawn above the items,
        /// unlike DevExpress when ShowCaption is set.
        /// </summary>
        public string MenuCaption { get; set; }
        public bool ShowCaption { get; set; }
        public bool Visible => strip != null && strip.Visible;
        public event CancelEventHandler BeforePopup;
        public event EventHandler Popup;
        public event EventHandler CloseUp;
        public void AddItem(BarItem item) => ItemLinks.Add(item);
        public void AddItems(BarItem[] items) => ItemLinks.AddRange(items);
        public void BeginInit() { }
        public void EndInit() { }
        internal void Fill(ToolStripItemCollection items) => FillFrom(ItemLinks, items);
        internal static void FillFrom(BarItemLinkCollection links, ToolStripItemCollection items, bool inMenu = true)
        {
            foreach (var l in links)
            {
                if (!l.Visible || !l.Item.IsVisible) continue;
                if (l.BeginGroup && items.Count > 0) items.Add(new ToolStripSeparator());
                items.Add(l.Item.CreateToolStripItem(l, inMenu));
            }
        }
        public void ShowPopup(Point screenPoint)
        {
            var e = new CancelEventArgs();
            BeforePopup?.Invoke(this, e);
            if (e.Cancel) return;
            if (strip != null) { foreach (var h in strip.Items.OfType<ToolStripControlHost>().ToList()) strip.Items.Remove(h); strip.Dispose(); }
            strip = new ContextMenuStrip { MinimumSize = new Size(MinWidth, 0) };
            Fill(strip.Items);
            AddPanes(strip.Items);
            strip.Closed += (s, a) => CloseUp?.Invoke(this, EventArgs.Empty);
            Popup?.Invoke(this, EventArgs.Empty);
            strip.Show(screenPoint);
        }
        public void ShowPopup(BarManager manager, Point screenPoint) { Manager = manager; ShowPopup(screenPoint); }
        /// <summary>Adds panes of controls after the item links (the application menu's right and bottom panes).</summary>
        internal virtual void AddPanes(ToolStripItemCollection items) { }
        public void HidePopup() => strip?.Close();
        protected override void Dispose(bool disposing) { if (disposing) strip?.Dispose(); base.Dispose(disposing); }
    }
    public class PopupControlContainer : Panel
    {
        public BarManager Manager { get; set; }
        public RibbonControl Ribbon { get; set; }
        public bool ShowCloseButton { get; set; }
        /// <summary>
        /// The point is ignored. The panel is only made visible where it already lies in its
        /// parent, not opened as a floating popup at that screen point as DevExpress does.
        /// </summary>
        public void ShowPopup(Point p) { Visible = true; BringToFront(); }
        public void HidePopup() { Visible = false; }
    }
}

namespace DevExpress.XtraBars.Commands
{
    public class CommandBarGalleryDropDown : PopupMenu
    {
        public CommandBarGalleryDropDown() { }
        public CommandBarGalleryDropDown(IContainer c) : base(c) { }
        /// <summary>
        /// The gallery's groups are never shown. Only the menu's item links appear when it opens.
        /// </summary>
        public DevExpress.XtraBars.Ribbon.RibbonGalleryBarItemGallery Gallery { get; } = new DevExpress.XtraBars.Ribbon.RibbonGalleryBarItemGallery();
    }
}

namespace DevExpress.XtraBars.Ribbon
{
    public enum RibbonPageGroupItemsLayout { Default, OneRow, TwoRows, ThreeRows }
    public enum RibbonPageGroupState { Auto, Expanded, Collapsed }
    public enum ReduceOperationBehavior { Single, UntilAvailable }
    public enum ReduceOperationType { LargeButtons, SmallButtonsWithText, ButtonGroups, Gallery, CollapseGroup }
    public enum RibbonControlStyle { Default, Office2007, Office2010, Office2013, MacOffice, Office2019 }
    public enum ShowPageHeadersMode { Default, Show, Hide, ShowOnMultiplePages }

    public class ReduceOperation
    {
        public ReduceOperation() { }
        public ReduceOperation(RibbonPage page, RibbonPageGroup group, ReduceOperationType type, int itemLinkIndex, int itemLinksCount, ReduceOperationBehavior behavior)
        { Page = page; Group = group; Operation = type; ItemLinkIndex = itemLinkIndex; ItemLinksCount = itemLinksCount; Behavior = behavior; }
        public RibbonPage Page { get; set; }
        public RibbonPageGroup Group { get; set; }
        public ReduceOperationType Operation { get; set; }
        public int ItemLinkIndex { get; set; }
        public int ItemLinksCount { get; set; }
        public ReduceOperationBehavior Behavior { get; set; }
    }
    public class ReduceOperationCollection : IEnumerable<ReduceOperation>
    {
        readonly List<ReduceOperation> list = new List<ReduceOperation>();
        public int Count => list.Count;
        public ReduceOperation this[int i] => list[i];
        public int Add(ReduceOperation op) { list.Add(op); return list.Count - 1; }
        public void AddRange(ReduceOperation[] ops) { foreach (var o in ops) Add(o); }
        public void Remove(ReduceOperation op) => list.Remove(op);
        public void Clear() => list.Clear();
        public IEnumerator<ReduceOperation> GetEnumerator() => list.GetEnumerator();
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => GetEnumerator();
    }
    public class GalleryItem { public string Caption { get; set; } public object Value { get; set; } public Image Image { get; set; } }
    public class GalleryItemGroup { public string Caption { get; set; } public List<GalleryItem> Items { get; } = new List<GalleryItem>(); }
    public class RibbonGalleryBarItemGallery
    {
        public List<GalleryItemGroup> Groups { get; } = new List<GalleryItemGroup>();
        public int ColumnCount { get; set; }
        public int RowCount { get; set; }
        public bool AllowFilter { get; set; }
    }

    public class RibbonPageGroup : Component
    {
        string text = "";
        public RibbonPageGroup() { ItemLinks = new BarItemLinkCollection(() => Page?.Ribbon); ItemLinks.Changed += (s, e) => Page?.Ribbon?.Rebuild(); }
        public RibbonPageGroup(string text) : this() { Text = text; }
        public string Text { get => text; set { text = value ?? ""; Page?.Ribbon?.Rebuild(); } }
        public string Name { get; set; }
        public BarItemLinkCollection ItemLinks { get; }
        /// <summary>
        /// ItemsLayout and State are stored only. Every group is drawn with three items a column
        /// and is never collapsed.
        /// </summary>
        public RibbonPageGroupItemsLayout ItemsLayout { get; set; }
        public RibbonPageGroupState State { get; set; }
        public bool Visible { get; set; } = true;
        public Image Glyph { get; set; }
        public BarItemImageOptions ImageOptions { get; } = new BarItemImageOptions();
        public object Tag { get; set; }
        public RibbonPage Page { get; internal set; }
        public void AddItem(BarItem item) => ItemLinks.Add(item);
    }
    public class RibbonPageGroupCollection : System.Collections.ObjectModel.Collection<RibbonPageGroup>
    {
        readonly RibbonPage page;
        internal RibbonPageGroupCollection(RibbonPage p) { page = p; }
        public void AddRange(RibbonPageGroup[] groups) { foreach (var g in groups) Add(g); }
        protected override void InsertItem(int index, RibbonPageGroup item) { item.Page = page; base.InsertItem(index, item); page.Ribbon?.Rebuild(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); page.Ribbon?.Rebuild(); }
    }
    public class RibbonPage : Component
    {
        string text = "";
        bool visible = true;
        public RibbonPage() { Groups = new RibbonPageGroupCollection(this); }
        public RibbonPage(string text) : this() { Text = text; }
        public string Text { get => text; set { text = value ?? ""; Ribbon?.Rebuild(); } }
        public string Name { get; set; }
        public RibbonPageGroupCollection Groups { get; }
        /// <summary>
        /// Reduce operations are stored but never applied in this stub. In DevExpress they shrink
        /// or collapse groups as the ribbon narrows.
        /// </summary>
        public ReduceOperationCollection ReduceOperations { get; } = new ReduceOperationCollection();
        public bool Visible { get => visible; set { visible = value; Ribbon?.Rebuild(); } }
        public object Tag { get; set; }
        public BarItemImageOptions ImageOptions { get; } = new BarItemImageOptions();
        public RibbonPageCategory Category { get; internal set; }
        internal RibbonControl ribbon;
        public RibbonControl Ribbon => ribbon ?? Category?.Ribbon;
        public override string ToString() => text;
    }
    public class RibbonPageCollection : System.Collections.ObjectModel.Collection<RibbonPage>
    {
        readonly Action<RibbonPage> attach;
        internal RibbonPageCollection(Action<RibbonPage> attach) { this.attach = attach; }
        public void AddRange(RibbonPage[] pages) { foreach (var p in pages) Add(p); }
        public RibbonPage this[string text] => this.FirstOrDefault(p => p.Text == text);
        protected override void InsertItem(int index, RibbonPage item) { attach(item); base.InsertItem(index, item); item.Ribbon?.Rebuild(); }
        protected override void RemoveItem(int index) { var r = this[index].Ribbon; base.RemoveItem(index); r?.Rebuild(); }
    }
    public class RibbonPageCategory : Component
    {
        bool visible = true;
        public RibbonPageCategory() { Pages = new RibbonPageCollection(p => p.Category = this); }
        public RibbonPageCategory(string text, Color color) : this() { Text = text; Color = color; }
        public RibbonPageCategory(string text, Color color, bool visible) : this(text, color) { this.visible = visible; }
        public string Text { get; set; }
        public string Name { get; set; }
        /// <summary>
        /// Color is stored only. No coloured category header is drawn above the category's pages.
        /// </summary>
        public Color Color { get; set; }
        public bool Visible { get => visible; set { visible = value; Ribbon?.Rebuild(); } }
        public object Tag { get; set; }
        public RibbonPageCollection Pages { get; }
        public RibbonControl Ribbon { get; internal set; }
    }
    public class RibbonPageCategoryCollection : System.Collections.ObjectModel.Collection<RibbonPageCategory>
    {
        readonly RibbonControl ribbon;
        internal RibbonPageCategoryCollection(RibbonControl r) { ribbon = r; }
        public void AddRange(RibbonPageCategory[] cats) { foreach (var c in cats) Add(c); }
        protected override void InsertItem(int index, RibbonPageCategory item) { item.Ribbon = ribbon; base.InsertItem(index, item); ribbon.Rebuild(); }
    }
    public class RibbonQuickAccessToolbar
    {
        public RibbonQuickAccessToolbar() { ItemLinks = new BarItemLinkCollection(null); }
        public BarItemLinkCollection ItemLinks { get; }
    }

    /// <summary>The ribbon: one tab per visible page, its groups holding buttons for their item links.</summary>
    public class RibbonControl : Panel, ISupportInitialize
    {
        readonly TabControl tabs = new TabControl { Dock = DockStyle.Fill };
        int initializing;
        bool building;
        public RibbonControl()
        {
            Pages = new RibbonPageCollection(p => p.ribbon = this);
            PageCategories = new RibbonPageCategoryCollection(this);
            Height = 155; Dock = DockStyle.Top;
            Controls.Add(tabs);
            Controls.Add(appButton);
            appButton.Click += (s, e) => (appMenu as PopupMenu)?.ShowPopup(appButton.PointToScreen(new Point(0, appButton.Height)));
            Disposed += (s, e) => (appMenu as IDisposable)?.Dispose();
            tabs.SelectedIndexChanged += (s, e) => { if (!building) SelectedPageChanged?.Invoke(this, EventArgs.Empty); };
        }
        public RibbonPageCollection Pages { get; }
        public RibbonPageCategoryCollection PageCategories { get; }
        public BarItems Items { get; } = new BarItems();
        /// <summary>
        /// The quick access toolbar's links are never shown in this stub, unlike DevExpress, which
        /// draws them beside or below the ribbon.
        /// </summary>
        public RibbonQuickAccessToolbar Toolbar { get; } = new RibbonQuickAccessToolbar();
        IComponent appMenu;
        readonly Button appButton = new Button { Text = "File", Dock = DockStyle.Left, Width = 48, Visible = false };
        /// <summary>The menu that the application button (left of the pages) opens.</summary>
        public IComponent ApplicationButtonDropDownControl { get => appMenu; set { appMenu = value; appButton.Visible = value is PopupMenu; } }
        public BarItem ExpandCollapseItem { get; set; } = new BarButtonItem();
        public int MaxItemId { get; set; }
        public RibbonStatusBar StatusBar { get; set; }
        /// <summary>
        /// ShowPageHeadersMode and RibbonStyle are stored only. The tab headers always show and the
        /// look never changes.
        /// </summary>
        public ShowPageHeadersMode ShowPageHeadersMode { get; set; }
        public RibbonControlStyle RibbonStyle { get; set; }
        public object Images { get; set; }
        public object LargeImages { get; set; }
        public DevExpress.XtraBars.BarAndDockingController Controller { get; set; }
        public ToolTipController ToolTipController { get; set; }
        public event ItemClickEventHandler ItemClick;
        public event EventHandler SelectedPageChanged;
        public event HyperlinkClickEventHandler HyperlinkClick;
        /// <summary>Raised for a link in a super tip of the ribbon's items.</summary>
        public void OnHyperlinkClick(HyperlinkClickEventArgs e) => HyperlinkClick?.Invoke(this, e);
        internal void RaiseItemClick(ItemClickEventArgs e) => ItemClick?.Invoke(this, e);
        /// <summary>
        /// Pages of visible categories appear as ordinary tabs after the ribbon's own pages,
        /// without the contextual header DevExpress draws above them.
        /// </summary>
        IEnumerable<RibbonPage> AllPages => Pages.Concat(PageCategories.Where(c => c.Visible).SelectMany(c => c.Pages)).Where(p => p.Visible);
        public RibbonPage SelectedPage
        {
            get => tabs.SelectedTab?.Tag as RibbonPage;
            set { var t = tabs.TabPages.Cast<TabPage>().FirstOrDefault(p => p.Tag == value); if (t != null) tabs.SelectedTab = t; }
        }
        public void BeginInit() { initializing++; }
        public void EndInit() { if (--initializing <= 0) { initializing = 0; Rebuild(); } }
        internal void Rebuild()
        {
            if (initializing > 0) return;
            building = true;
            try
            {
                var selected = SelectedPage;
                tabs.TabPages.Clear();
                foreach (var page in AllPages)
                {
                    var tp = new TabPage(page.Text) { Tag = page };
                    var flow = new FlowLayoutPanel { Dock = DockStyle.Fill, WrapContents = false, AutoScroll = true };
                    foreach (var g in page.Groups.Where(g => g.Visible)) flow.Controls.Add(BuildGroup(g));
                    tp.Controls.Add(flow);
                    tabs.TabPages.Add(tp);
                }
                if (selected != null) SelectedPage = selected;
            }
            finally { building = false; }
        }
        Control BuildGroup(RibbonPageGroup g)
        {
            var box = new GroupBox { Text = g.Text, Padding = new Padding(2, 2, 2, 2) };
            // Three items a column, the columns side by side.
            var columns = new FlowLayoutPanel { Location = new Point(3, 16), AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink, WrapContents = false, Margin = Padding.Empty };
            var all = new ToolStrip();
            PopupMenu.FillFrom(g.ItemLinks, all.Items, false);
            var items = all.Items.Cast<ToolStripItem>().ToList();
            // Large and small items are drawn alike, three to a column. RibbonStyle on items and
            // links is not consulted here, whereas DevExpress draws Large items across the group's
            // full height.
            for (int i = 0; i < items.Count; i += 3)
            {
                var strip = new ToolStrip { GripStyle = ToolStripGripStyle.Hidden, Dock = DockStyle.None, LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow, AutoSize = true, CanOverflow = false };
                strip.Items.AddRange(items.Skip(i).Take(3).ToArray());
                columns.Controls.Add(strip);
            }
            box.Controls.Add(columns);
            box.Size = new Size(Math.Max(columns.PreferredSize.Width, TextRenderer.MeasureText(g.Text, box.Font).Width) + 8, columns.PreferredSize.Height + 20);
            return box;
        }
        /// <summary>Clicks an item as if its button were pressed.</summary>
        public void PerformClick(BarItem item) => item.PerformClick(item.Links.FirstOrDefault());
    }

    public class RibbonStatusBar : StatusStrip
    {
        RibbonControl ribbon;
        public RibbonStatusBar() { ItemLinks = new BarItemLinkCollection(() => ribbon); ItemLinks.Changed += (s, e) => Rebuild(); }
        public RibbonControl Ribbon { get => ribbon; set { ribbon = value; if (value != null) value.StatusBar = this; } }
        public BarItemLinkCollection ItemLinks { get; }
        void Rebuild() { Items.Clear(); PopupMenu.FillFrom(ItemLinks, Items, false); }
    }

    public class ApplicationMenu : PopupMenu
    {
        public ApplicationMenu() { }
        public ApplicationMenu(IContainer c) : base(c) { }
        public PopupControlContainer RightPaneControlContainer { get; set; }
        public PopupControlContainer BottomPaneControlContainer { get; set; }
        public bool ShowRightPane { get; set; }
        public int RightPaneWidth { get; set; } = 250;
        internal override void AddPanes(ToolStripItemCollection items)
        {
            // Both panes are stacked under the item links in one vertical menu, so the right pane
            // appears below the links rather than to their right as in DevExpress.
            foreach (var pane in new[] { ShowRightPane ? RightPaneControlContainer : null, BottomPaneControlContainer })
            {
                if (pane == null) continue;
                if (pane == RightPaneControlContainer) pane.Width = RightPaneWidth;
                pane.Visible = true;
                if (items.Count > 0) items.Add(new ToolStripSeparator());
                if (!hosts.TryGetValue(pane, out var host)) hosts[pane] = host = new PaneHost(pane);
                host.Size = pane.Size;
                items.Add(host);
            }
        }
        readonly Dictionary<Control, PaneHost> hosts = new Dictionary<Control, PaneHost>();
        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
            if (disposing) { foreach (var h in hosts.Values) h.Dispose(); hosts.Clear(); }
        }
        /// <summary>Hosts a pane in the menu at the pane's own size.</summary>
        class PaneHost : ToolStripControlHost
        {
            public PaneHost(Control pane) : base(pane) { AutoSize = false; Size = pane.Size; }
            public override Size GetPreferredSize(Size constrainingSize) => Size;
        }
    }
    public class AppMenuFileLabel : Label
    {
        bool isChecked;
        public AppMenuFileLabel() { Cursor = Cursors.Hand; AutoSize = false; Height = 20; }
        string caption = "", text = "";
        /// <summary>The short caption (the number) shown before the text.</summary>
        public string Caption { get => caption; set { caption = value ?? ""; base.Text = Shown; } }
        public override string Text { get => text; set { text = value ?? ""; base.Text = Shown; } }
        string Shown => caption.Length == 0 ? text : caption + "  " + text;
        public string Description { get; set; }
        public bool Checked { get => isChecked; set { isChecked = value; Font = new Font(Font, value ? FontStyle.Bold : FontStyle.Regular); } }
        public Image Glyph { get => Image; set => Image = value; }
        public Image SelectedImage { get; set; }
        public bool AutoHeight { get; set; }
        public string ToolTip { get; set; }
        public event EventHandler LabelClick;
        protected override void OnClick(EventArgs e) { base.OnClick(e); LabelClick?.Invoke(this, e); }
        public AppMenuFileLabel Clone()
        {
            var c = new AppMenuFileLabel { Caption = Caption, Text = Text, Description = Description, Glyph = Glyph, SelectedImage = SelectedImage, Tag = Tag, AutoHeight = AutoHeight, ToolTip = ToolTip, Dock = Dock, Height = Height };
            c.Checked = Checked;
            return c;
        }
    }

    /// <summary>
    /// Ribbon and StatusBar are stored only. The form does not merge the ribbon into its title bar
    /// as a DevExpress ribbon form does.
    /// </summary>
    public class RibbonForm : DevExpress.XtraEditors.XtraForm
    {
        public RibbonControl Ribbon { get; set; }
        public RibbonStatusBar StatusBar { get; set; }
    }
}
