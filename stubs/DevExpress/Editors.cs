// Stand-in for DevExpress's XtraEditors part (editors, repository items, forms, message box), built on WinForms controls.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors.Controls
{
    public enum ButtonPredefines { Glyph, Close, Right, Left, Up, Down, Ellipsis, Undo, Redo, Delete, Minus, Plus, OK, Combo, DropDown, SpinUp, SpinDown, SpinRight, SpinLeft, Search, Clear, Separator }
    public enum BorderStyles { NoBorder, Simple, Flat, HotFlat, UltraFlat, Style3D, Office2003, Default }
    public enum TextEditStyles { Standard, DisableTextEditor, HideTextEditor }
    public enum ProgressViewStyle { Broken, Solid }

    public class EditorButtonImageOptions { public Image Image { get; set; } public DevExpress.XtraEditors.ImageLocation Location { get; set; } }

    public class EditorButton
    {
        public EditorButton() { }
        public EditorButton(ButtonPredefines kind) { Kind = kind; }
        public EditorButton(ButtonPredefines kind, string caption, int width, bool enabled, bool visible, bool isLeft,
            EditorButtonImageOptions imageOptions, KeyShortcut shortcut, string toolTip)
            : this(kind) { Caption = caption; Width = width; Enabled = enabled; Visible = visible; IsLeft = isLeft; ImageOptions = imageOptions ?? new EditorButtonImageOptions(); Shortcut = shortcut; ToolTip = toolTip; }
        public EditorButton(ButtonPredefines kind, string caption, int width, bool enabled, bool visible, bool isLeft,
            EditorButtonImageOptions imageOptions, KeyShortcut shortcut, SerializableAppearanceObject appearance, SerializableAppearanceObject appearanceHovered,
            SerializableAppearanceObject appearancePressed, SerializableAppearanceObject appearanceDisabled, string toolTip, object tag, DevExpress.Utils.SuperToolTip superTip, ToolTipAnchor anchor)
            : this(kind, caption, width, enabled, visible, isLeft, imageOptions, shortcut, toolTip) { Tag = tag; }
        public EditorButton(ButtonPredefines kind, string caption, int width, bool enabled, bool visible, bool isLeft, ImageLocation imageLocation, Image image,
            KeyShortcut shortcut, SerializableAppearanceObject appearance, string toolTip, object tag, DevExpress.Utils.SuperToolTip superTip, bool enableImageTransparency)
            : this(kind, caption, width, enabled, visible, isLeft, new EditorButtonImageOptions { Image = image, Location = imageLocation }, shortcut, toolTip) { Tag = tag; }
        public ButtonPredefines Kind { get; set; }
        public string Caption { get; set; } = "";
        public int Width { get; set; } = -1;
        public bool Enabled { get; set; } = true;
        public bool Visible { get; set; } = true;
        public bool IsLeft { get; set; }
        public EditorButtonImageOptions ImageOptions { get; set; } = new EditorButtonImageOptions();
        public KeyShortcut Shortcut { get; set; }
        public string ToolTip { get; set; }
        public object Tag { get; set; }
        public int Index => Collection == null ? -1 : Collection.IndexOf(this);
        internal EditorButtonCollection Collection;
        internal string Text => !string.IsNullOrEmpty(Caption) ? Caption : Kind == ButtonPredefines.Ellipsis ? "..." : Kind == ButtonPredefines.Delete || Kind == ButtonPredefines.Close ? "x" : Kind == ButtonPredefines.Plus ? "+" : Kind == ButtonPredefines.Minus ? "-" : Kind == ButtonPredefines.OK ? "OK" : "v";
    }
    public enum ToolTipAnchor { Default, Object, Cursor }

    public class EditorButtonCollection : System.Collections.ObjectModel.Collection<EditorButton>
    {
        internal event EventHandler Changed;
        public void AddRange(EditorButton[] buttons) { foreach (var b in buttons) Add(b); }
        protected override void InsertItem(int index, EditorButton item) { item.Collection = this; base.InsertItem(index, item); Changed?.Invoke(this, EventArgs.Empty); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); Changed?.Invoke(this, EventArgs.Empty); }
        protected override void ClearItems() { base.ClearItems(); Changed?.Invoke(this, EventArgs.Empty); }
    }

    public class ButtonPressedEventArgs : EventArgs
    {
        public ButtonPressedEventArgs(EditorButton button) { Button = button; }
        public EditorButton Button { get; }
    }
    public delegate void ButtonPressedEventHandler(object sender, ButtonPressedEventArgs e);

    public class ChangingEventArgs : CancelEventArgs
    {
        public ChangingEventArgs(object oldValue, object newValue) { OldValue = oldValue; NewValue = newValue; }
        public object OldValue { get; }
        public object NewValue { get; set; }
    }
    public delegate void ChangingEventHandler(object sender, ChangingEventArgs e);

    public class ConvertEditValueEventArgs : EventArgs
    {
        public ConvertEditValueEventArgs(object value) { Value = value; }
        public object Value { get; set; }
        public bool Handled { get; set; }
    }
    public class CustomDisplayTextEventArgs : ConvertEditValueEventArgs
    {
        public CustomDisplayTextEventArgs(object value, string displayText) : base(value) { DisplayText = displayText; }
        public string DisplayText { get; set; }
    }
    public delegate void CustomDisplayTextEventHandler(object sender, CustomDisplayTextEventArgs e);

    public class LookUpColumnInfo
    {
        public LookUpColumnInfo() { }
        public LookUpColumnInfo(string fieldName) { FieldName = fieldName; }
        public LookUpColumnInfo(string fieldName, string caption) : this(fieldName) { Caption = caption; }
        public LookUpColumnInfo(string fieldName, string caption, int width) : this(fieldName, caption) { Width = width; }
        public string FieldName { get; set; }
        public string Caption { get; set; }
        public int Width { get; set; }
        public bool Visible { get; set; } = true;
    }
    public class LookUpColumnInfoCollection : System.Collections.ObjectModel.Collection<LookUpColumnInfo>
    {
        public void AddRange(LookUpColumnInfo[] items) { foreach (var i in items) Add(i); }
    }

    public class ComboBoxItemCollection : System.Collections.ObjectModel.Collection<object>
    {
        internal event EventHandler Changed;
        public void AddRange(IEnumerable items) { foreach (var i in items) Add(i); }
        public void AddRange(object[] items) { AddRange((IEnumerable)items); }
        public void BeginUpdate() { }
        public void EndUpdate() { }
        protected override void InsertItem(int index, object item) { base.InsertItem(index, item); Changed?.Invoke(this, EventArgs.Empty); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); Changed?.Invoke(this, EventArgs.Empty); }
        protected override void SetItem(int index, object item) { base.SetItem(index, item); Changed?.Invoke(this, EventArgs.Empty); }
        protected override void ClearItems() { base.ClearItems(); Changed?.Invoke(this, EventArgs.Empty); }
    }
}

namespace DevExpress.XtraEditors.Repository
{
    /// <summary>Editor settings; shared by an editor and by grid columns that edit with it.</summary>
    public class RepositoryItem : Component, ISupportInitialize
    {
        internal event EventHandler PropertiesChanged;
        /// <summary>
        /// Bound editors only pick up settings from setters that call Changed, or from EndInit.
        /// Other settings, such as Sorted or the spin limits, wait for the next such call, while
        /// DevExpress applies property changes at once.
        /// </summary>
        protected void Changed() => PropertiesChanged?.Invoke(this, EventArgs.Empty);
        public string Name { get; set; }
        public bool AutoHeight { get; set; } = true;
        bool readOnly;
        public bool ReadOnly { get => readOnly; set { readOnly = value; Changed(); } }
        public string AccessibleName { get; set; }
        public string AccessibleDescription { get; set; }
        public string NullText { get; set; } = "";
        public object Tag { get; set; }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public AppearanceObject AppearanceDisabled { get; } = new AppearanceObject();
        public AppearanceObject AppearanceFocused { get; } = new AppearanceObject();
        public AppearanceObject AppearanceReadOnly { get; } = new AppearanceObject();
        public BorderStyles BorderStyle { get; set; }
        public event EventHandler EditValueChanged;
        public event ChangingEventHandler EditValueChanging;
        public event CustomDisplayTextEventHandler CustomDisplayText;
        internal void RaiseEditValueChanged(object sender) => EditValueChanged?.Invoke(sender, EventArgs.Empty);
        internal bool RaiseEditValueChanging(object sender, object oldValue, object newValue)
        {
            var e = new ChangingEventArgs(oldValue, newValue);
            EditValueChanging?.Invoke(sender, e);
            return !e.Cancel;
        }
        internal string RaiseCustomDisplayText(object sender, object value, string text)
        {
            if (CustomDisplayText == null) return text;
            var e = new CustomDisplayTextEventArgs(value, text);
            CustomDisplayText(sender, e);
            return e.DisplayText;
        }
        public virtual void BeginInit() { }
        public virtual void EndInit() { Changed(); }
        public virtual string GetDisplayText(object value) => Convert.ToString(value);
    }
    public class MaskProperties
    {
        public string EditMask { get; set; } = "";
        public Mask.MaskType MaskType { get; set; }
    }
    public class RepositoryItemTextEdit : RepositoryItem
    {
        /// <summary>
        /// No editor in this stub reads the mask, so input is not restricted or formatted, unlike
        /// DevExpress, where MaskType and EditMask limit what can be typed.
        /// </summary>
        public MaskProperties Mask { get; } = new MaskProperties();
        public string NullValuePrompt { get; set; }
        public bool NullValuePromptShowForEmptyValue { get; set; }
        /// <summary>
        /// TextEdit never copies this value to the TextBox's own CharacterCasing, so typed text
        /// keeps its case. DevExpress converts the case as set.
        /// </summary>
        public CharacterCasing CharacterCasing { get; set; }
        public bool ValidateOnEnterKey { get; set; }
        public bool BeepOnError { get; set; }
    }
    public class RepositoryItemMemoEdit : RepositoryItemTextEdit { public ScrollBars ScrollBars { get; set; } = ScrollBars.Vertical; public bool WordWrap { get; set; } = true; }
    public class RepositoryItemButtonEdit : RepositoryItemTextEdit
    {
        public RepositoryItemButtonEdit() { Buttons.Changed += (s, e) => Changed(); }
        public EditorButtonCollection Buttons { get; } = new EditorButtonCollection();
        TextEditStyles style;
        public TextEditStyles TextEditStyle { get => style; set { style = value; Changed(); } }
        public event ButtonPressedEventHandler ButtonClick;
        internal void RaiseButtonClick(object sender, EditorButton b) => ButtonClick?.Invoke(sender, new ButtonPressedEventArgs(b));
    }
    public class RepositoryItemComboBox : RepositoryItemButtonEdit
    {
        public RepositoryItemComboBox() { Items.Changed += (s, e) => Changed(); }
        public ComboBoxItemCollection Items { get; } = new ComboBoxItemCollection();
        public bool Sorted { get; set; }
        public bool AutoComplete { get; set; } = true;
    }
    public class RepositoryItemFontEdit : RepositoryItemComboBox
    {
        public RepositoryItemFontEdit() { foreach (var f in FontFamily.Families) Items.Add(f.Name); }
    }
    public class RepositoryItemSpinEdit : RepositoryItemButtonEdit
    {
        /// <summary>
        /// Setting MinValue, MaxValue, IsFloatValue or Increment raises no change notice, so
        /// SpinEdit applies them only when ReadOnly is set or EndInit runs. In DevExpress a new
        /// limit holds at once.
        /// </summary>
        public decimal MinValue { get; set; }
        public decimal MaxValue { get; set; }
        public bool IsFloatValue { get; set; } = true;
        public decimal Increment { get; set; } = 1;
    }
    public class RepositoryItemLookUpEditBase : RepositoryItemButtonEdit
    {
        object dataSource; string display, value;
        public object DataSource { get => dataSource; set { dataSource = value; Changed(); } }
        public string DisplayMember { get => display; set { display = value; Changed(); } }
        public string ValueMember { get => this.value; set { this.value = value; Changed(); } }
        public void ForceInitialize() => Changed();
        internal IList Rows()
        {
            var src = dataSource is IListSource ls ? ls.GetList() : dataSource as IList;
            if (src == null && dataSource is IEnumerable en) src = en.Cast<object>().ToList();
            return src ?? new object[0];
        }
        internal static object Member(object row, string member)
        {
            if (row == null || string.IsNullOrEmpty(member)) return row;
            var p = TypeDescriptor.GetProperties(row)[member];
            return p == null ? null : p.GetValue(row);
        }
        public object GetDataSourceRowByKeyValue(object keyValue)
        {
            foreach (var r in Rows()) if (Equals(Member(r, ValueMember), keyValue)) return r;
            return null;
        }
        public object GetDisplayValueByKeyValue(object keyValue) => Member(GetDataSourceRowByKeyValue(keyValue), DisplayMember);
        public override string GetDisplayText(object value) => Convert.ToString(GetDisplayValueByKeyValue(value) ?? "");
    }
    public class RepositoryItemLookUpEdit : RepositoryItemLookUpEditBase
    {
        /// <summary>
        /// The popup here is a plain drop-down showing only DisplayMember. Columns, ShowHeader and
        /// ShowFooter are ignored, unlike DevExpress's LookUpEdit, which shows these columns with a
        /// header and footer.
        /// </summary>
        public LookUpColumnInfoCollection Columns { get; } = new LookUpColumnInfoCollection();
        public bool ShowFooter { get; set; } = true;
        public bool ShowHeader { get; set; } = true;
    }
    public class RepositoryItemGridLookUpEdit : RepositoryItemLookUpEditBase
    {
        DevExpress.XtraGrid.Views.Grid.GridView view;
        /// <summary>
        /// The view is created on demand but never shown. GridLookUpEdit drops down a plain list of
        /// DisplayMember texts instead of DevExpress's grid popup.
        /// </summary>
        public DevExpress.XtraGrid.Views.Grid.GridView View { get => view ?? (view = new DevExpress.XtraGrid.Views.Grid.GridView()); set => view = value; }
        public DevExpress.XtraGrid.Views.Grid.GridView PopupView { get => View; set => View = value; }
    }
    public class RepositoryItemCheckEdit : RepositoryItem
    {
        string caption = "";
        public string Caption { get => caption; set { caption = value; Changed(); } }
        public object ValueChecked { get; set; } = true;
        public object ValueUnchecked { get; set; } = false;
    }
    public class RepositoryItemProgressBar : RepositoryItem
    {
        int max = 100, min;
        public int Maximum { get => max; set { max = value; Changed(); } }
        public int Minimum { get => min; set { min = value; Changed(); } }
        public int Step { get; set; } = 10;
        public bool ShowTitle { get; set; }
        public ProgressViewStyle ProgressViewStyle { get; set; }
    }
    public class RepositoryItemPopupGalleryEdit : RepositoryItemComboBox { }
    public class RepositoryItemCollection : System.Collections.ObjectModel.Collection<RepositoryItem>
    {
        public void AddRange(RepositoryItem[] items) { foreach (var i in items) Add(i); }
    }
}

namespace DevExpress.XtraEditors.Mask { public enum MaskType { None, DateTime, DateTimeAdvancingCaret, Numeric, RegEx, Regular, Simple, Custom } }

namespace DevExpress.XtraEditors
{
    public enum LineLocation { Default, None, Left, Top, Right, Bottom, Center }
    public enum ImageLocation { Default, TopLeft, TopCenter, TopRight, MiddleLeft, MiddleCenter, MiddleRight, BottomLeft, BottomCenter, BottomRight }
    public enum LabelAutoSizeMode { Default, None, Horizontal, Vertical }

    public class XtraForm : Form
    {
        /// <summary>
        /// Every form returns the one shared UserLookAndFeel.Default here, so a change made through
        /// one form affects all of them. In DevExpress each XtraForm has its own LookAndFeel
        /// object.
        /// </summary>
        public DevExpress.LookAndFeel.UserLookAndFeel LookAndFeel => DevExpress.LookAndFeel.UserLookAndFeel.Default;
        public AppearanceObject Appearance { get; } = new AppearanceObject();
    }

    public static class XtraMessageBox
    {
        public static DialogResult Show(string text) => MessageBox.Show(text);
        public static DialogResult Show(string text, string caption) => MessageBox.Show(text, caption);
        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons) => MessageBox.Show(text, caption, buttons);
        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon) => MessageBox.Show(text, caption, buttons, icon);
        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon, MessageBoxDefaultButton def) => MessageBox.Show(text, caption, buttons, icon, def);
        public static DialogResult Show(IWin32Window owner, string text) => MessageBox.Show(owner, text);
        public static DialogResult Show(IWin32Window owner, string text, string caption) => MessageBox.Show(owner, text, caption);
        public static DialogResult Show(IWin32Window owner, string text, string caption, MessageBoxButtons buttons) => MessageBox.Show(owner, text, caption, buttons);
        public static DialogResult Show(IWin32Window owner, string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon) => MessageBox.Show(owner, text, caption, buttons, icon);
        public static DialogResult Show(IWin32Window owner, string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon, MessageBoxDefaultButton def) => MessageBox.Show(owner, text, caption, buttons, icon, def);
    }

    public class LabelControl : Label
    {
        public LabelControl() { AutoSize = true; Appearance.Changed += (s, e) => Appearance.ApplyTo(this); }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public LineLocation LineLocation { get; set; }
        LabelAutoSizeMode mode;
        public LabelAutoSizeMode AutoSizeMode { get => mode; set { mode = value; AutoSize = value != LabelAutoSizeMode.None && value != LabelAutoSizeMode.Vertical; } }
        public ImageAlignToText ImageAlignToText { get; set; }
    }
    public enum ImageAlignToText { None, LeftTop, LeftCenter, LeftBottom, RightTop, RightCenter, RightBottom, TopLeft, TopCenter, TopRight, BottomLeft, BottomCenter, BottomRight }

    public class SimpleButtonImageOptions { public Image Image { get; set; } public ImageLocation Location { get; set; } }
    public class SimpleButton : Button
    {
        public SimpleButton() { Appearance.Changed += (s, e) => Appearance.ApplyTo(this); }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public BorderStyles ButtonStyle { get; set; }
        public SimpleButtonImageOptions ImageOptions { get; } = new SimpleButtonImageOptions();
        public bool AllowFocus { get => GetStyle(ControlStyles.Selectable); set => SetStyle(ControlStyles.Selectable, value); }
    }
    /// <summary>A button that opens its drop-down control (a popup menu) below itself.</summary>
    public class DropDownButton : SimpleButton
    {
        public IComponent DropDownControl { get; set; }
        /// <summary>
        /// Every click opens the drop-down in this stub. DevExpress's DropDownButton by default
        /// opens it only from its arrow part and raises a plain Click for the main part.
        /// </summary>
        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            if (DropDownControl is DevExpress.XtraBars.PopupMenu pm) pm.ShowPopup(PointToScreen(new Point(0, Height)));
            else if (DropDownControl is ContextMenuStrip cms) cms.Show(this, new Point(0, Height));
        }
    }

    public class GroupControl : GroupBox, ISupportInitialize
    {
        public GroupControl() { AppearanceCaption.Changed += (s, e) => AppearanceCaption.ApplyTo(this); }
        public AppearanceObject AppearanceCaption { get; } = new AppearanceObject();
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        /// <summary>
        /// ShowCaption is stored but ignored, so the caption stays visible even when it is false.
        /// DevExpress's GroupControl hides it.
        /// </summary>
        public bool ShowCaption { get; set; } = true;
        public void BeginInit() { }
        public void EndInit() { }
    }
    public class PanelControl : Panel, ISupportInitialize
    {
        public AppearanceObject Appearance { get; } = new AppearanceObject();
        public new BorderStyles BorderStyle { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
    }
    /// <summary>Two panels with a movable splitter.</summary>
    public class SplitContainerControl : SplitContainer, ISupportInitialize
    {
        public bool Horizontal { get => Orientation == Orientation.Vertical; set => Orientation = value ? Orientation.Vertical : Orientation.Horizontal; }
        public void BeginInit() { }
        public void EndInit() { }
    }
    public class SplitterControl : Splitter { }

    /// <summary>A text box editing its EditValue as text.</summary>
    public class TextEdit : TextBox
    {
        RepositoryItemTextEdit properties;
        protected TextEdit(RepositoryItemTextEdit properties) { this.properties = properties; properties.PropertiesChanged += (s, e) => OnPropertiesChanged(); properties.Appearance.Changed += (s, e) => properties.Appearance.ApplyTo(this); }
        public TextEdit() : this(new RepositoryItemTextEdit()) { }
        public RepositoryItemTextEdit Properties => properties;
        public event EventHandler EditValueChanged;
        public event ChangingEventHandler EditValueChanging;
        public object MenuManager { get; set; }
        string lastText = "";
        /// <summary>
        /// EditValue here is always the Text string. A number assigned reads back as its text, and
        /// null reads back as an empty string, whereas DevExpress's TextEdit returns the value
        /// object that was assigned.
        /// </summary>
        public virtual object EditValue { get => Text; set => Text = Convert.ToString(value); }
        protected virtual void OnPropertiesChanged() { ReadOnly = properties.ReadOnly; }
        protected override void OnTextChanged(EventArgs e)
        {
            var ev = new ChangingEventArgs(lastText, Text);
            EditValueChanging?.Invoke(this, ev);
            if (ev.Cancel || !properties.RaiseEditValueChanging(this, lastText, Text)) { Text = lastText; return; }
            lastText = Text;
            base.OnTextChanged(e);
            EditValueChanged?.Invoke(this, EventArgs.Empty);
            properties.RaiseEditValueChanged(this);
        }
    }
    public class MemoEdit : TextEdit
    {
        public MemoEdit() : base(new RepositoryItemMemoEdit()) { Multiline = true; ScrollBars = ScrollBars.Vertical; }
        public new RepositoryItemMemoEdit Properties => (RepositoryItemMemoEdit)base.Properties;
    }
    /// <summary>A text box with the editor buttons of its Properties shown at its right edge.</summary>
    public class ButtonEdit : TextEdit
    {
        protected ButtonEdit(RepositoryItemButtonEdit p) : base(p) { }
        public ButtonEdit() : this(new RepositoryItemButtonEdit()) { }
        public new RepositoryItemButtonEdit Properties => (RepositoryItemButtonEdit)base.Properties;
        public event ButtonPressedEventHandler ButtonClick;
        protected override void OnPropertiesChanged()
        {
            base.OnPropertiesChanged();
            Controls.Clear();
            ReadOnly = Properties.ReadOnly || Properties.TextEditStyle != TextEditStyles.Standard;
            foreach (var b in Properties.Buttons.Reverse())
            {
                if (!b.Visible) continue;
                var btn = new Button { Text = b.Text, Image = b.ImageOptions?.Image, Enabled = b.Enabled, Width = b.Width > 0 ? b.Width : 18, Dock = b.IsLeft ? DockStyle.Left : DockStyle.Right, Cursor = Cursors.Default, TabStop = false };
                var eb = b;
                btn.Click += (s, e) => PerformClick(eb);
                Controls.Add(btn);
            }
        }
        public void PerformClick(EditorButton button)
        {
            ButtonClick?.Invoke(this, new ButtonPressedEventArgs(button));
            Properties.RaiseButtonClick(this, button);
        }
    }

    /// <summary>A combo box listing Properties.Items; EditValue is the selected item or the typed text.</summary>
    public class ComboBoxEdit : ComboBox
    {
        readonly RepositoryItemComboBox properties;
        object lastValue;
        bool syncing;
        protected ComboBoxEdit(RepositoryItemComboBox p)
        {
            properties = p;
            p.PropertiesChanged += (s, e) => SyncItems();
            p.Appearance.Changed += (s, e) => p.Appearance.ApplyTo(this);
        }
        public ComboBoxEdit() : this(new RepositoryItemComboBox()) { }
        public RepositoryItemComboBox Properties => properties;
        public object MenuManager { get; set; }
        public event EventHandler EditValueChanged;
        public event ChangingEventHandler EditValueChanging;
        public event ButtonPressedEventHandler ButtonClick;
        public virtual object EditValue
        {
            get => SelectedIndex >= 0 ? SelectedItem : (string.IsNullOrEmpty(Text) ? null : Text);
            set { int i = value == null ? -1 : Items.IndexOf(value); if (i >= 0) SelectedIndex = i; else { SelectedIndex = -1; Text = Convert.ToString(value); } }
        }
        void SyncItems()
        {
            if (syncing) return;
            syncing = true;
            try
            {
                var v = EditValue;
                BeginUpdate(); Items.Clear(); foreach (var i in properties.Items) Items.Add(i); EndUpdate();
                Sorted = properties.Sorted;
                DropDownStyle = properties.TextEditStyle == TextEditStyles.Standard ? ComboBoxStyle.DropDown : ComboBoxStyle.DropDownList;
                if (v != null && Items.Contains(v)) SelectedItem = v;
            }
            finally { syncing = false; }
        }
        protected override void OnDropDown(EventArgs e)
        {
            base.OnDropDown(e);
            var combo = properties.Buttons.FirstOrDefault(b => b.Kind == ButtonPredefines.Combo) ?? new EditorButton(ButtonPredefines.Combo);
            ButtonClick?.Invoke(this, new ButtonPressedEventArgs(combo));
            properties.RaiseButtonClick(this, combo);
        }
        void ValueChanged()
        {
            if (syncing) return;
            var nv = EditValue;
            if (Equals(nv, lastValue)) return;
            var ev = new ChangingEventArgs(lastValue, nv);
            EditValueChanging?.Invoke(this, ev);
            if (ev.Cancel || !properties.RaiseEditValueChanging(this, lastValue, nv)) { syncing = true; EditValue = lastValue; syncing = false; return; }
            lastValue = nv;
            EditValueChanged?.Invoke(this, EventArgs.Empty);
            properties.RaiseEditValueChanged(this);
        }
        protected override void OnSelectedIndexChanged(EventArgs e) { base.OnSelectedIndexChanged(e); ValueChanged(); }
        protected override void OnTextChanged(EventArgs e) { base.OnTextChanged(e); ValueChanged(); }
    }
    public class FontEdit : ComboBoxEdit
    {
        public FontEdit() : base(new RepositoryItemFontEdit()) { }
    }

    /// <summary>A drop-down list of Properties.DataSource rows showing DisplayMember; EditValue is the row's ValueMember.</summary>
    public class LookUpEditBase : ComboBox
    {
        readonly RepositoryItemLookUpEditBase properties;
        bool binding;
        protected LookUpEditBase(RepositoryItemLookUpEditBase p)
        {
            properties = p; DropDownStyle = ComboBoxStyle.DropDownList;
            p.PropertiesChanged += (s, e) => Bind();
        }
        protected RepositoryItemLookUpEditBase BaseProperties => properties;
        public object MenuManager { get; set; }
        public event EventHandler EditValueChanged;
        public event ChangingEventHandler EditValueChanging;
        public event ButtonPressedEventHandler ButtonClick;
        object lastValue;
        void Bind()
        {
            binding = true;
            try
            {
                var v = lastValue;
                var rows = properties.Rows();
                DataSource = null;
                Items.Clear();
                foreach (var r in rows) Items.Add(new Entry(r, properties));
                SetValue(v);
            }
            finally { binding = false; }
        }
        sealed class Entry
        {
            public readonly object Row; readonly RepositoryItemLookUpEditBase p;
            public Entry(object row, RepositoryItemLookUpEditBase p) { Row = row; this.p = p; }
            public object Value => RepositoryItemLookUpEditBase.Member(Row, p.ValueMember);
            public override string ToString() => Convert.ToString(RepositoryItemLookUpEditBase.Member(Row, p.DisplayMember));
        }
        void SetValue(object v)
        {
            for (int i = 0; i < Items.Count; i++) if (Equals(((Entry)Items[i]).Value, v)) { SelectedIndex = i; return; }
            SelectedIndex = -1;
        }
        public object EditValue
        {
            get => SelectedItem is Entry en ? en.Value : lastValue;
            set { lastValue = value; SetValue(value); }
        }
        public int ItemIndex { get => SelectedIndex; set => SelectedIndex = value; }
        public object GetSelectedDataRow() => (SelectedItem as Entry)?.Row;
        protected override void OnDropDown(EventArgs e)
        {
            base.OnDropDown(e);
            var b = new EditorButton(ButtonPredefines.Combo);
            ButtonClick?.Invoke(this, new ButtonPressedEventArgs(b));
        }
        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
            if (binding) return;
            var nv = EditValue;
            if (Equals(nv, lastValue)) return;
            var ev = new ChangingEventArgs(lastValue, nv);
            EditValueChanging?.Invoke(this, ev);
            if (ev.Cancel || !properties.RaiseEditValueChanging(this, lastValue, nv)) { binding = true; SetValue(lastValue); binding = false; return; }
            lastValue = nv;
            EditValueChanged?.Invoke(this, EventArgs.Empty);
            properties.RaiseEditValueChanged(this);
        }
    }
    public class LookUpEdit : LookUpEditBase
    {
        public LookUpEdit() : base(new RepositoryItemLookUpEdit()) { }
        public RepositoryItemLookUpEdit Properties => (RepositoryItemLookUpEdit)BaseProperties;
    }
    public class GridLookUpEdit : LookUpEditBase
    {
        public GridLookUpEdit() : base(new RepositoryItemGridLookUpEdit()) { }
        public RepositoryItemGridLookUpEdit Properties => (RepositoryItemGridLookUpEdit)BaseProperties;
    }

    public class CheckEdit : CheckBox
    {
        readonly RepositoryItemCheckEdit properties = new RepositoryItemCheckEdit();
        public CheckEdit() { properties.PropertiesChanged += (s, e) => { Text = properties.Caption; AutoCheck = !properties.ReadOnly; }; AutoSize = true; }
        public RepositoryItemCheckEdit Properties => properties;
        public object MenuManager { get; set; }
        public event EventHandler EditValueChanged;
        public object EditValue { get => Checked ? properties.ValueChecked : properties.ValueUnchecked; set => Checked = Equals(value, properties.ValueChecked) || (value is bool b && b); }
        protected override void OnCheckedChanged(EventArgs e) { base.OnCheckedChanged(e); EditValueChanged?.Invoke(this, e); properties.RaiseEditValueChanged(this); }
    }

    /// <summary>A numeric up-down box; CustomDisplayText may change the text it shows.</summary>
    public class SpinEdit : NumericUpDown
    {
        readonly RepositoryItemSpinEdit properties = new RepositoryItemSpinEdit();
        public SpinEdit()
        {
            Minimum = decimal.MinValue; Maximum = decimal.MaxValue;
            properties.PropertiesChanged += (s, e) =>
            {
                if (properties.MinValue != 0 || properties.MaxValue != 0) { Minimum = properties.MinValue; Maximum = Math.Max(properties.MinValue, properties.MaxValue); }
                DecimalPlaces = properties.IsFloatValue ? 2 : 0; Increment = properties.Increment; ReadOnly = properties.ReadOnly;
            };
        }
        public RepositoryItemSpinEdit Properties => properties;
        public object MenuManager { get; set; }
        public event CustomDisplayTextEventHandler CustomDisplayText;
        public event ButtonPressedEventHandler ButtonClick;
        public event EventHandler EditValueChanged;
        public object EditValue { get => Value; set => Value = Convert.ToDecimal(value ?? 0m); }
        protected override void UpdateEditText()
        {
            base.UpdateEditText();
            if (CustomDisplayText == null) return;
            var e = new CustomDisplayTextEventArgs(Value, Text);
            CustomDisplayText(this, e);
            if (e.DisplayText != Text) { ChangingText = true; Text = e.DisplayText; }
        }
        protected override void OnValueChanged(EventArgs e) { base.OnValueChanged(e); EditValueChanged?.Invoke(this, e); properties.RaiseEditValueChanged(this); }
    }

    public class ProgressBarControl : ProgressBar
    {
        readonly RepositoryItemProgressBar properties = new RepositoryItemProgressBar();
        public ProgressBarControl() { properties.PropertiesChanged += (s, e) => { Minimum = properties.Minimum; Maximum = properties.Maximum; Step = properties.Step; }; }
        public RepositoryItemProgressBar Properties => properties;
        public int Position { get => Value; set => Value = Math.Max(Minimum, Math.Min(Maximum, value)); }
        public object EditValue { get => Value; set => Position = Convert.ToInt32(value ?? 0); }
        public void Increment(int value) => Position = Value + value;
    }

    public class ListBoxControl : ListBox, ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }
        public AppearanceObject Appearance { get; } = new AppearanceObject();
    }
    /// <summary>A checked list box bound to DataSource; CheckMember names the row's boolean property.</summary>
    public class CheckedListBoxControl : CheckedListBox, ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() => ApplyCheckMember();
        string checkMember;
        public SortOrder SortOrder { get; set; }
        public new object DataSource { get => base.DataSource; set { base.DataSource = value; ApplyCheckMember(); } }
        public new string DisplayMember { get => base.DisplayMember; set => base.DisplayMember = value; }
        public new string ValueMember { get => base.ValueMember; set => base.ValueMember = value; }
        public string CheckMember { get => checkMember; set { checkMember = value; ApplyCheckMember(); } }
        public void ForceInitialize() => ApplyCheckMember();
        void ApplyCheckMember()
        {
            if (string.IsNullOrEmpty(checkMember)) return;
            for (int i = 0; i < Items.Count; i++)
                if (TypeDescriptor.GetProperties(Items[i])[checkMember]?.GetValue(Items[i]) is bool b) SetItemChecked(i, b);
        }
        protected override void OnItemCheck(ItemCheckEventArgs e)
        {
            base.OnItemCheck(e);
            if (string.IsNullOrEmpty(checkMember) || e.Index < 0 || e.Index >= Items.Count) return;
            var p = TypeDescriptor.GetProperties(Items[e.Index])[checkMember];
            if (p != null && !p.IsReadOnly) p.SetValue(Items[e.Index], e.NewValue == CheckState.Checked);
        }
        protected override void OnDataSourceChanged(EventArgs e) { base.OnDataSourceChanged(e); ApplyCheckMember(); }
    }
}

namespace DevExpress.XtraEditors.DXErrorProvider
{
    public class DXErrorProvider : ErrorProvider
    {
        public DXErrorProvider() { }
        public DXErrorProvider(IContainer container) : base(container) { }
    }
}
namespace DevExpress.XtraEditors.Popup
{
    public class PopupBaseForm : Form { }
}
