// Stand-in for DevExpress's XtraTab, XtraWizard, XtraRichEdit and XtraTreeList parts, on WinForms controls.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using DevExpress.Utils;

namespace DevExpress.XtraTab
{
    public class PageAppearance
    {
        public AppearanceObject Header { get; } = new AppearanceObject();
        public AppearanceObject HeaderActive { get; } = new AppearanceObject();
    }
    public class XtraTabPage : TabPage
    {
        public XtraTabPage() { }
        public XtraTabPage(string text) : base(text) { }
        /// <summary>
        /// Appearance and Image are kept but never drawn in this stub, unlike DevExpress's
        /// XtraTabPage, which uses them to paint the header.
        /// </summary>
        public PageAppearance Appearance { get; } = new PageAppearance();
        public Image Image { get; set; }
    }
    public class TabPageChangedEventArgs : EventArgs
    {
        public TabPageChangedEventArgs(XtraTabPage prev, XtraTabPage page) { PrevPage = prev; Page = page; }
        public XtraTabPage PrevPage { get; }
        public XtraTabPage Page { get; }
    }
    public delegate void TabPageChangedEventHandler(object sender, TabPageChangedEventArgs e);
    public class XtraTabControl : TabControl, ISupportInitialize
    {
        XtraTabPage prev;
        public XtraTabPage SelectedTabPage { get => SelectedTab as XtraTabPage; set => SelectedTab = value; }
        public int SelectedTabPageIndex { get => SelectedIndex; set => SelectedIndex = value; }
        public event TabPageChangedEventHandler SelectedPageChanged;
        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
            SelectedPageChanged?.Invoke(this, new TabPageChangedEventArgs(prev, SelectedTabPage));
            prev = SelectedTabPage;
        }
        public void BeginInit() { }
        public void EndInit() { }
    }
}

namespace DevExpress.XtraWizard
{
    public enum WizardStyle { Wizard97, WizardAero }
    public class WizardCommandButtonClickEventArgs : EventArgs
    {
        public WizardCommandButtonClickEventArgs(BaseWizardPage page) { Page = page; }
        public BaseWizardPage Page { get; }
        public bool Handled { get; set; }
    }
    public delegate void WizardCommandButtonClickEventHandler(object sender, WizardCommandButtonClickEventArgs e);
    public class WizardPageChangedEventArgs : EventArgs
    {
        public WizardPageChangedEventArgs(BaseWizardPage prev, BaseWizardPage page) { PrevPage = prev; Page = page; }
        public BaseWizardPage PrevPage { get; }
        public BaseWizardPage Page { get; }
    }
    public delegate void WizardPageChangedEventHandler(object sender, WizardPageChangedEventArgs e);

    public class BaseWizardPage : Panel
    {
        bool allowNext = true, allowBack = true, allowFinish = true;
        public BaseWizardPage() { Dock = DockStyle.Fill; Visible = false; }
        public bool AllowNext { get => allowNext; set { allowNext = value; Owner?.UpdateButtons(); } }
        public bool AllowBack { get => allowBack; set { allowBack = value; Owner?.UpdateButtons(); } }
        public bool AllowFinish { get => allowFinish; set { allowFinish = value; Owner?.UpdateButtons(); } }
        public bool AllowCancel { get; set; } = true;
        public event EventHandler PageInit;
        public event CancelEventHandler PageValidating;
        public event EventHandler PageCommit;
        internal WizardControl Owner;
        internal void RaiseInit() => PageInit?.Invoke(this, EventArgs.Empty);
        internal bool Validate() { var e = new CancelEventArgs(); PageValidating?.Invoke(this, e); return !e.Cancel; }
        internal void Commit() => PageCommit?.Invoke(this, EventArgs.Empty);
    }
    public class WizardPage : BaseWizardPage { }
    public class WelcomeWizardPage : BaseWizardPage { }
    public class CompletionWizardPage : BaseWizardPage { public string FinishText { get; set; } public string ProceedText { get; set; } }
    public class WizardPageCollection : System.Collections.ObjectModel.Collection<BaseWizardPage>
    {
        readonly WizardControl owner;
        internal WizardPageCollection(WizardControl o) { owner = o; }
        public void AddRange(BaseWizardPage[] pages) { foreach (var p in pages) Add(p); }
        protected override void InsertItem(int index, BaseWizardPage item) { item.Owner = owner; base.InsertItem(index, item); owner.PageAdded(item); }
    }

    /// <summary>Shows one page at a time with Back / Next / Finish / Cancel buttons.</summary>
    public class WizardControl : Control, ISupportInitialize
    {
        readonly Panel buttons = new Panel { Dock = DockStyle.Bottom, Height = 40 };
        readonly Button back = new Button { Text = "< Back" }, next = new Button { Text = "Next >" }, cancel = new Button { Text = "Cancel" };
        BaseWizardPage selected;
        public WizardControl()
        {
            Dock = DockStyle.Fill;
            Pages = new WizardPageCollection(this);
            foreach (var b in new[] { back, next, cancel }) { b.Dock = DockStyle.Right; b.Width = 80; buttons.Controls.Add(b); }
            Controls.Add(buttons);
            back.Click += (s, e) => { var a = new WizardCommandButtonClickEventArgs(selected); PrevClick?.Invoke(this, a); if (!a.Handled) SelectedPageIndex--; };
            next.Click += (s, e) => PressNext();
            cancel.Click += (s, e) => { var a = new CancelEventArgs(); CancelClick?.Invoke(this, a); if (!a.Cancel) { var f = FindForm(); if (f != null) { f.DialogResult = DialogResult.Cancel; f.Close(); } } };
        }
        public WizardPageCollection Pages { get; }
        public WizardStyle WizardStyle { get; set; }
        public string NextText { get => next.Text; set => next.Text = value; }
        public string CancelText { get => cancel.Text; set => cancel.Text = value; }
        public string FinishText { get; set; } = "Finish";
        public Image Image { get; set; }
        public event WizardCommandButtonClickEventHandler NextClick;
        public event WizardCommandButtonClickEventHandler PrevClick;
        public event CancelEventHandler FinishClick;
        public event CancelEventHandler CancelClick;
        public event WizardPageChangedEventHandler SelectedPageChanged;
        public BaseWizardPage SelectedPage
        {
            get => selected;
            set
            {
                if (value == null || value == selected) return;
                var prev = selected;
                foreach (var p in Pages) p.Visible = p == value;
                if (value.Parent != this) Controls.Add(value);
                value.BringToFront();
                selected = value;
                UpdateButtons();
                value.RaiseInit();
                SelectedPageChanged?.Invoke(this, new WizardPageChangedEventArgs(prev, value));
            }
        }
        public int SelectedPageIndex { get => Pages.IndexOf(selected); set { if (value >= 0 && value < Pages.Count) SelectedPage = Pages[value]; } }
        internal void PageAdded(BaseWizardPage p)
        {
            if (p.Parent != this) Controls.Add(p);
            if (selected == null) SelectedPage = p; else p.Visible = false;
        }
        bool IsLast => Pages.IndexOf(selected) == Pages.Count - 1;
        internal void UpdateButtons()
        {
            if (selected == null) return;
            back.Enabled = Pages.IndexOf(selected) > 0 && selected.AllowBack;
            next.Text = IsLast ? FinishText : (next.Text == FinishText ? "Next >" : next.Text);
            next.Enabled = IsLast ? selected.AllowFinish : selected.AllowNext;
        }
        /// <summary>Moves to the next page, or finishes on the last one.</summary>
        public void PressNext()
        {
            if (selected == null || !selected.Validate()) return;
            if (IsLast)
            {
                var e = new CancelEventArgs();
                FinishClick?.Invoke(this, e);
                if (!e.Cancel) { var f = FindForm(); if (f != null) { f.DialogResult = DialogResult.OK; f.Close(); } }
                return;
            }
            var a = new WizardCommandButtonClickEventArgs(selected);
            NextClick?.Invoke(this, a);
            if (a.Handled) return;
            selected.Commit();
            SelectedPageIndex++;
        }
        public void BeginInit() { }
        public void EndInit() { UpdateButtons(); }
    }
}

namespace DevExpress.XtraRichEdit
{
    public enum RichEditRulerVisibility { Auto, Visible, Hidden }
    public enum RichEditScrollbarVisibility { Auto, Visible, Hidden }
    public enum RichEditViewType { PrintLayout, Draft, Simple }
    public class RulerOptions { public RichEditRulerVisibility Visibility { get; set; } }
    public class ScrollbarOptions { public RichEditScrollbarVisibility Visibility { get; set; } }
    public class RichEditControlOptions
    {
        public RulerOptions HorizontalRuler { get; } = new RulerOptions();
        public RulerOptions VerticalRuler { get; } = new RulerOptions();
        public ScrollbarOptions HorizontalScrollbar { get; } = new ScrollbarOptions();
        public ScrollbarOptions VerticalScrollbar { get; } = new ScrollbarOptions();
    }
    public class SimpleView { internal RichTextBox box; public Color BackColor { get => box.BackColor; set => box.BackColor = value; } }
    public class RichEditViews { public SimpleView SimpleView { get; } = new SimpleView(); }
    public class RichEditAppearance { public AppearanceObject Text { get; } = new AppearanceObject(); }

    /// <summary>A rich text box; HtmlText is shown as its text with the markup taken out.</summary>
    public class RichEditControl : RichTextBox
    {
        string html = "";
        public RichEditControl()
        {
            Views.SimpleView.box = this;
            Appearance.Text.Changed += (s, e) => Appearance.Text.ApplyTo(this);
        }
        public RichEditControlOptions Options { get; } = new RichEditControlOptions();
        public RichEditViews Views { get; } = new RichEditViews();
        public RichEditAppearance Appearance { get; } = new RichEditAppearance();
        public RichEditViewType ActiveViewType { get; set; }
        public object MenuManager { get; set; }
        /// <summary>
        /// Setting HtmlText here only strips the tags and shows plain text, while DevExpress's
        /// RichEditControl loads the HTML as formatted content. The getter returns the last string
        /// assigned, not an export of the current document, so typing in the box does not change
        /// it.
        /// </summary>
        public string HtmlText
        {
            get => html;
            set
            {
                html = value ?? "";
                var t = Regex.Replace(html, @"<\s*(br|/p|/div|/li|/h\d)\s*/?>", "\n", RegexOptions.IgnoreCase);
                t = Regex.Replace(t, "<[^>]*>", "");
                Text = System.Net.WebUtility.HtmlDecode(t).Trim();
            }
        }
    }
}

namespace DevExpress.XtraTreeList.Nodes
{
    public class TreeListNode
    {
        internal TreeListNode(object row, TreeNode node) { Row = row; Node = node; }
        internal readonly TreeNode Node;
        public object Row { get; }
        /// <summary>
        /// Each read builds a new list from the current child nodes, so adding to or removing from
        /// it changes nothing in the tree. DevExpress's TreeListNode.Nodes is a live node
        /// collection.
        /// </summary>
        public List<TreeListNode> Nodes => Node.Nodes.Cast<TreeNode>().Select(n => (TreeListNode)n.Tag).ToList();
        public bool Expanded { get => Node.IsExpanded; set { if (value) Node.Expand(); else Node.Collapse(); } }
        public bool Checked { get => Node.Checked; set => Node.Checked = value; }
        public object Tag { get; set; }
        public int Level => Node.Level;
    }
}
namespace DevExpress.XtraTreeList.Columns
{
    public class TreeListColumn { public string FieldName { get; set; } public string Caption { get; set; } public bool Visible { get; set; } = true; public int VisibleIndex { get; set; } }
}
namespace DevExpress.XtraTreeList
{
    using DevExpress.XtraTreeList.Nodes;
    public class TreeListOptionsBehavior { public bool Editable { get; set; } = true; }
    public class FocusedNodeChangedEventArgs : EventArgs
    {
        public FocusedNodeChangedEventArgs(TreeListNode old, TreeListNode node) { OldNode = old; Node = node; }
        public TreeListNode OldNode { get; }
        public TreeListNode Node { get; }
    }
    public delegate void FocusedNodeChangedEventHandler(object sender, FocusedNodeChangedEventArgs e);

    /// <summary>A tree of the DataSource rows: KeyFieldName and ParentFieldName link a row to its parent.</summary>
    public class TreeList : TreeView, ISupportInitialize
    {
        object dataSource;
        string keyField = "ID", parentField = "ParentID";
        /// <summary>
        /// FocusedNodeChanged always passes null as OldNode in this stub, whereas DevExpress's
        /// TreeList passes the node that held focus before.
        /// </summary>
        public TreeList() { HideSelection = false; AfterSelect += (s, e) => FocusedNodeChanged?.Invoke(this, new FocusedNodeChangedEventArgs(null, FocusedNode)); }
        public object DataSource { get => dataSource; set { dataSource = value; Fill(); } }
        public string KeyFieldName { get => keyField; set { keyField = value; Fill(); } }
        public string ParentFieldName { get => parentField; set { parentField = value; Fill(); } }
        public string DisplayFieldName { get; set; }
        public List<DevExpress.XtraTreeList.Columns.TreeListColumn> Columns { get; } = new List<DevExpress.XtraTreeList.Columns.TreeListColumn>();
        public TreeListOptionsBehavior OptionsBehavior { get; } = new TreeListOptionsBehavior();
        public event FocusedNodeChangedEventHandler FocusedNodeChanged;
        public TreeListNode FocusedNode { get => SelectedNode?.Tag as TreeListNode; set => SelectedNode = value?.Node; }
        public void BeginInit() { }
        public void EndInit() { Fill(); }
        /// <summary>With no columns a node shows each public property of its row, as the columns made for them would.</summary>
        static string RowText(object row) => string.Join(" | ", TypeDescriptor.GetProperties(row).Cast<PropertyDescriptor>().Select(p => Convert.ToString(p.GetValue(row))));
        static object Get(object row, string field) => string.IsNullOrEmpty(field) ? null : TypeDescriptor.GetProperties(row)[field]?.GetValue(row);
        void Fill()
        {
            BeginUpdate();
            try
            {
                Nodes.Clear();
                var list = dataSource is IListSource ls ? ls.GetList() : dataSource as IEnumerable;
                if (list == null) return;
                var rows = list.Cast<object>().ToList();
                var byKey = new Dictionary<object, TreeNode>();
                foreach (var r in rows)
                {
                    var text = DisplayFieldName != null ? Get(r, DisplayFieldName) : Columns.Count > 0 ? Get(r, Columns[0].FieldName) : RowText(r);
                    var tn = new TreeNode(Convert.ToString(text));
                    tn.Tag = new TreeListNode(r, tn);
                    var k = Get(r, keyField);
                    if (k != null && !byKey.ContainsKey(k)) byKey[k] = tn;
                }
                foreach (var r in rows)
                {
                    var k = Get(r, keyField);
                    var tn = k != null && byKey.TryGetValue(k, out var n) ? n : null;
                    if (tn == null) continue;
                    var p = Get(r, parentField);
                    if (p != null && !Equals(p, k) && byKey.TryGetValue(p, out var parent)) parent.Nodes.Add(tn); else Nodes.Add(tn);
                }
            }
            finally { EndUpdate(); }
        }
    }
}
