// Stand-in for DevExpress's Utils, Data, Skins and LookAndFeel parts (tool tips, menus, appearances, skins).
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.Utils
{
    public enum DefaultBoolean { True = 0, False = 1, Default = 2 }
    public enum HorzAlignment { Default, Near, Center, Far }
    public enum WordWrap { Default, Wrap, NoWrap }

    public class AppearanceOptions
    {
        public bool UseFont { get; set; }
        public bool UseForeColor { get; set; }
        public bool UseBackColor { get; set; }
        public bool UseTextOptions { get; set; }
    }

    public class TextOptions
    {
        public HorzAlignment HAlignment { get; set; }
        public WordWrap WordWrap { get; set; }
    }

    /// <summary>Look of a control part; a control that owns one applies it when it changes.</summary>
    public class AppearanceObject
    {
        Font font; Color fore, back;
        int updating;
        public event EventHandler Changed;
        public AppearanceOptions Options { get; } = new AppearanceOptions();
        public TextOptions TextOptions { get; } = new TextOptions();
        public Font Font { get => font; set { font = value; Options.UseFont = value != null; OnChanged(); } }
        public Color ForeColor { get => fore; set { fore = value; Options.UseForeColor = !value.IsEmpty; OnChanged(); } }
        public Color BackColor { get => back; set { back = value; Options.UseBackColor = !value.IsEmpty; OnChanged(); } }
        public Image Image { get; set; }
        public System.Drawing.Drawing2D.LinearGradientMode GradientMode { get; set; }
        /// <summary>
        /// FontSizeDelta and FontStyleDelta are only stored in this stub: the Font getter and
        /// ApplyTo ignore them, whereas DevExpress applies them to the font it uses.
        /// </summary>
        public int FontSizeDelta { get; set; }
        public FontStyle FontStyleDelta { get; set; }
        public void BeginUpdate() { updating++; }
        public void EndUpdate() { if (--updating <= 0) { updating = 0; OnChanged(); } }
        void OnChanged() { if (updating == 0) Changed?.Invoke(this, EventArgs.Empty); }
        public void ApplyTo(Control c)
        {
            if (c == null) return;
            if (font != null) c.Font = font;
            if (!fore.IsEmpty) c.ForeColor = fore;
            if (!back.IsEmpty) c.BackColor = back;
        }
    }
    public class SerializableAppearanceObject : AppearanceObject { }

    public class KeyShortcut
    {
        public KeyShortcut() { }
        public KeyShortcut(Keys key) { Key = key; }
        public Keys Key { get; set; }
        public static readonly KeyShortcut Empty = new KeyShortcut();
    }

    public class ToolTipItem { public string Text { get; set; } public Image Image { get; set; } }
    public class ToolTipTitleItem : ToolTipItem { }
    public class SuperToolTipSetupArgs
    {
        public ToolTipTitleItem Title { get; } = new ToolTipTitleItem();
        public ToolTipItem Contents { get; } = new ToolTipItem();
        public ToolTipTitleItem Footer { get; } = new ToolTipTitleItem();
        public bool AllowHtmlText { get; set; }
    }
    public class SuperToolTip
    {
        public List<ToolTipItem> Items { get; } = new List<ToolTipItem>();
        public bool AllowHtmlText { get; set; }
        public void Setup(SuperToolTipSetupArgs args)
        {
            Items.Clear();
            if (!string.IsNullOrEmpty(args.Title.Text)) Items.Add(args.Title);
            if (!string.IsNullOrEmpty(args.Contents.Text)) Items.Add(args.Contents);
            if (!string.IsNullOrEmpty(args.Footer.Text)) Items.Add(args.Footer);
        }
        public override string ToString() => string.Join(Environment.NewLine, Items.ConvertAll(i => i.Text));
    }

    public class ToolTipControlInfo
    {
        public ToolTipControlInfo() { }
        public ToolTipControlInfo(object obj, string text) { Object = obj; Text = text; }
        public ToolTipControlInfo(object obj, string text, string title) : this(obj, text) { Title = title; }
        public object Object { get; set; }
        public string Text { get; set; }
        public string Title { get; set; }
        public SuperToolTip SuperTip { get; set; }
    }
    public class ToolTipControllerGetActiveObjectInfoEventArgs : EventArgs
    {
        public ToolTipControllerGetActiveObjectInfoEventArgs(Control control, Point position) { SelectedControl = control; ControlMousePosition = position; }
        public Control SelectedControl { get; }
        public Point ControlMousePosition { get; }
        public ToolTipControlInfo Info { get; set; }
    }
    public delegate void ToolTipControllerGetActiveObjectInfoEventHandler(object sender, ToolTipControllerGetActiveObjectInfoEventArgs e);
    public class HyperlinkClickEventArgs : EventArgs
    {
        public string Link { get; set; }
        public string Text { get; set; }
    }
    public delegate void HyperlinkClickEventHandler(object sender, HyperlinkClickEventArgs e);

    /// <summary>Shows tool tips over the controls it is set on, asking GetActiveObjectInfo for their text.</summary>
    public class ToolTipController : Component
    {
        static ToolTipController defaultController;
        readonly ToolTip tip = new ToolTip();
        readonly HashSet<Control> controls = new HashSet<Control>();
        public ToolTipController() { }
        public ToolTipController(IContainer container) { container?.Add(this); }
        public static ToolTipController DefaultController => defaultController ?? (defaultController = new ToolTipController());
        public event ToolTipControllerGetActiveObjectInfoEventHandler GetActiveObjectInfo;
        public event HyperlinkClickEventHandler HyperlinkClick;
        /// <summary>
        /// KeepWhileHovered, ShowBeak and AllowHtmlText are stored but ignored here, because the
        /// tip is a plain Windows Forms ToolTip; with AllowHtmlText on, DevExpress renders the
        /// markup, but this stub would show it as raw text.
        /// </summary>
        public bool KeepWhileHovered { get; set; }
        public bool ShowBeak { get; set; }
        public bool AllowHtmlText { get; set; }
        public int InitialDelay { get => tip.InitialDelay; set => tip.InitialDelay = value; }
        public int AutoPopDelay { get => tip.AutoPopDelay; set => tip.AutoPopDelay = value; }
        public void SetToolTip(Control c, string text) { tip.SetToolTip(c, text); }
        public void Attach(Control c)
        {
            if (c == null || !controls.Add(c)) return;
            c.MouseMove += (s, e) =>
            {
                if (GetActiveObjectInfo == null) return;
                var args = new ToolTipControllerGetActiveObjectInfoEventArgs(c, e.Location);
                GetActiveObjectInfo(this, args);
                var text = args.Info == null ? null : (args.Info.SuperTip != null ? args.Info.SuperTip.ToString() : args.Info.Text);
                if (tip.GetToolTip(c) != (text ?? "")) tip.SetToolTip(c, text);
            };
        }
        public void OnHyperlinkClick(HyperlinkClickEventArgs e) => HyperlinkClick?.Invoke(this, e);
        protected override void Dispose(bool disposing) { if (disposing) tip.Dispose(); base.Dispose(disposing); }
    }

    public class FlyoutPanelOptions
    {
        /// <summary>
        /// Offset is never read in this stub: ShowPopup always places the panel at the owner's
        /// top-right corner.
        /// </summary>
        public Point Offset { get; set; }
    }
    /// <summary>A panel shown beside its owner control on demand.</summary>
    public class FlyoutPanel : Panel
    {
        public Control OwnerControl { get; set; }
        public FlyoutPanelOptions Options { get; } = new FlyoutPanelOptions();
        public FlyoutPanel() { Visible = false; BorderStyle = BorderStyle.FixedSingle; }
        /// <summary>
        /// ShowBeakForm shows the same plain panel as ShowPopup, with no beak, unlike DevExpress,
        /// which opens a separate beak form.
        /// </summary>
        public void ShowBeakForm() { ShowPopup(); }
        public void ShowPopup()
        {
            var owner = OwnerControl;
            if (owner != null && Parent == null && owner.FindForm() != null) owner.FindForm().Controls.Add(this);
            if (owner != null && Parent != null)
                Location = Parent.PointToClient(owner.PointToScreen(new Point(owner.Width, 0)));
            Visible = true; BringToFront();
        }
        public void HidePopup() { Visible = false; }
    }
    public class FlyoutPanelControl : Panel { public FlyoutPanel FlyoutPanel { get; set; } }
}

namespace DevExpress.Utils.Menu
{
    public class DXMenuItem
    {
        public DXMenuItem() { }
        public DXMenuItem(string caption) { Caption = caption; }
        public DXMenuItem(string caption, EventHandler click) : this(caption) { if (click != null) Click += click; }
        public DXMenuItem(string caption, EventHandler click, Image image) : this(caption, click) { Image = image; }
        public string Caption { get; set; }
        public bool Enabled { get; set; } = true;
        public bool Visible { get; set; } = true;
        public bool BeginGroup { get; set; }
        public object Tag { get; set; }
        public Image Image { get; set; }
        public Image Glyph { get => Image; set => Image = value; }
        public event EventHandler Click;
        public void OnClick() => Click?.Invoke(this, EventArgs.Empty);
        public void PerformClick() => OnClick();
        internal virtual ToolStripItem ToToolStripItem()
        {
            var mi = new ToolStripMenuItem(Caption, Image, (s, e) => OnClick()) { Enabled = Enabled, Visible = Visible, Tag = this };
            return mi;
        }
    }
    public class DXMenuCheckItem : DXMenuItem
    {
        public DXMenuCheckItem() { }
        public DXMenuCheckItem(string caption, bool check) : base(caption) { Checked = check; }
        public bool Checked { get; set; }
        internal override ToolStripItem ToToolStripItem() { var mi = (ToolStripMenuItem)base.ToToolStripItem(); mi.Checked = Checked; mi.Click += (s, e) => Checked = !Checked; return mi; }
    }
    public class DXMenuItemCollection : System.Collections.ObjectModel.Collection<DXMenuItem>
    {
        public void AddRange(IEnumerable<DXMenuItem> items) { foreach (var i in items) Add(i); }
    }
    public class DXSubMenuItem : DXMenuItem
    {
        public DXSubMenuItem() { }
        public DXSubMenuItem(string caption) : base(caption) { }
        public DXMenuItemCollection Items { get; } = new DXMenuItemCollection();
        internal override ToolStripItem ToToolStripItem()
        {
            var mi = (ToolStripMenuItem)base.ToToolStripItem();
            foreach (var i in Items) { if (i.BeginGroup) mi.DropDownItems.Add(new ToolStripSeparator()); mi.DropDownItems.Add(i.ToToolStripItem()); }
            return mi;
        }
    }
    /// <summary>A popup menu of DXMenuItems, shown as a ContextMenuStrip.</summary>
    public class DXPopupMenu : DXSubMenuItem
    {
        public DXPopupMenu() { }
        public void Show(Control control, Point location)
        {
            var strip = new ContextMenuStrip();
            foreach (var i in Items)
            {
                if (!i.Visible) continue;
                if (i.BeginGroup && strip.Items.Count > 0) strip.Items.Add(new ToolStripSeparator());
                strip.Items.Add(i.ToToolStripItem());
            }
            strip.Show(control, location);
        }
    }
}

namespace DevExpress.Data
{
    public enum ColumnSortOrder { None, Ascending, Descending }
    public enum UnboundColumnType { Bound, Integer, Decimal, DateTime, String, Boolean, Object }
    public class SelectionChangedEventArgs : EventArgs
    {
        public SelectionChangedEventArgs() { }
        public SelectionChangedEventArgs(CollectionChangeAction action, int controllerRow) { Action = action; ControllerRow = controllerRow; }
        public CollectionChangeAction Action { get; }
        public int ControllerRow { get; }
    }
    public delegate void SelectionChangedEventHandler(object sender, SelectionChangedEventArgs e);
    /// <summary>A view's data: its rows as the data source lists them, whatever the view's sort or filter.</summary>
    public class BaseGridController
    {
        readonly Func<System.Collections.IList> list;
        public BaseGridController(Func<System.Collections.IList> list) { this.list = list; }
        public object GetListSourceRow(int listSourceRow) { var l = list(); return l == null || listSourceRow < 0 || listSourceRow >= l.Count ? null : l[listSourceRow]; }
    }
}

namespace DevExpress.Skins
{
    public static class SkinManager
    {
        public static bool FormSkinsEnabled { get; private set; }
        /// <summary>
        /// This stub only sets a flag, while DevExpress also makes forms opened afterwards draw
        /// skinned title bars.
        /// </summary>
        public static void EnableFormSkins() { FormSkinsEnabled = true; }
        public static IList<string> Skins { get; } = new List<string> { "DevExpress Style", "Office 2013", "Office 2016 Colorful" };
    }
}
namespace DevExpress.UserSkins
{
    public static class BonusSkins
    {
        /// <summary>
        /// This stub only adds skin names to SkinManager.Skins, while DevExpress registers the
        /// skins themselves so that SkinName can select them.
        /// </summary>
        public static void Register()
        {
            foreach (var s in new[] { "Caramel", "Coffee", "Lilian", "Money Twins" })
                if (!DevExpress.Skins.SkinManager.Skins.Contains(s)) DevExpress.Skins.SkinManager.Skins.Add(s);
        }
    }
}
namespace DevExpress.LookAndFeel
{
    public enum LookAndFeelStyle { Flat, UltraFlat, Style3D, Office2003, WindowsXP, Skin }
    public class UserLookAndFeel
    {
        public static UserLookAndFeel Default { get; } = new UserLookAndFeel();
        public string SkinName { get; set; } = "DevExpress Style";
        public LookAndFeelStyle Style { get; set; } = LookAndFeelStyle.Skin;
        /// <summary>
        /// StyleChanged is never raised in this stub, and setting SkinName or Style changes nothing
        /// on screen, unlike DevExpress, which repaints its controls and raises the event.
        /// </summary>
        public event EventHandler StyleChanged;
    }
    public class DefaultLookAndFeel : Component
    {
        public DefaultLookAndFeel() { }
        public DefaultLookAndFeel(IContainer container) { container?.Add(this); }
        public UserLookAndFeel LookAndFeel => UserLookAndFeel.Default;
    }
}
