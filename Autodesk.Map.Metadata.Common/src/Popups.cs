// Autodesk.Map.Metadata.Common: the map add-on's shared metadata library (record navigators over a list shown in a
// small popup, the expandable page container, the list popup of complex values),
// for their callers in 063 and 123.
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

namespace Autodesk.Map.Metadata.Common.UI
{
    /// <summary>A tool button of a property tree row that draws itself at its bounds.</summary>
    public class BaseMenuStripItem : MenuStripItem
    {
        public BaseMenuStripItem(Control owner) : base(owner) { }
        protected Rectangle _bounds { get { return Bounds; } }
    }

    /// <summary>
    /// A small window with a record navigator over a list (BindingDataSource); controls bound with AddBindMapping
    /// show and edit the current record. Delete raises DeletingItem: the caller removes (RemovesCurrent) or blanks it.
    /// </summary>
    public class SimplePopupWindow : Form
    {
        readonly BindingSource _source = new BindingSource();
        readonly BindingNavigator _navigator = new BindingNavigator(true);
        readonly ToolStripButton _delete;

        public event EventHandler DeletingItem;
        public event EventHandler PositionChange;

        public SimplePopupWindow()
        {
            FormBorderStyle = FormBorderStyle.None;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.Manual;
            _navigator.MoveFirstItem.Name = "bindingNavigatorMoveFirstItem";
            _navigator.MovePreviousItem.Name = "bindingNavigatorMovePreviousItem";
            _navigator.MoveNextItem.Name = "bindingNavigatorMoveNextItem";
            _navigator.MoveLastItem.Name = "bindingNavigatorMoveLastItem";
            _navigator.AddNewItem.Name = "bindingNavigatorAddNewItem";
            _delete = (ToolStripButton)_navigator.DeleteItem;
            _delete.Name = "bindingNavigatorDeleteItem";
            _navigator.DeleteItem = null; // the owner decides what a delete does
            _delete.Click += (s, e) => { if (DeletingItem != null) DeletingItem(this, EventArgs.Empty); };
            _navigator.BindingSource = _source;
            // The record added is the current one (Mono's AddNew over a List<T> leaves Position where it was).
            _navigator.AddNewItem.Click += (s, e) => { if (_source.Count > 0) _source.Position = _source.Count - 1; };
            _navigator.Dock = DockStyle.Fill;
            // Mono raises PositionChanged with Position -1 while the data source is set: no record is current then.
            _source.PositionChanged += (s, e) => { if (PositionChange != null && _source.Position >= 0) PositionChange(this, EventArgs.Empty); };
            Controls.Add(_navigator);
            ClientSize = new Size(_navigator.PreferredSize.Width, _navigator.PreferredSize.Height);
        }

        public BindingNavigator Navigator { get { return _navigator; } }

        /// <summary>Shown for a window (Show(owner)), the navigator goes when that window closes.</summary>
        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);
            if (Owner != null) Owner.FormClosed += (s, a) => Hide();
        }

        public object BindingDataSource
        {
            get { return _source.DataSource; }
            set { _source.DataSource = value; }
        }

        public int Position
        {
            get { return _source.Position; }
            set { if (value >= 0 && value < _source.Count) _source.Position = value; }
        }

        public bool DeleteEnabled { get { return _delete.Enabled; } set { _delete.Enabled = value; } }

        public void AddBindMapping(Control control, string propertyName, string dataMember)
        {
            control.DataBindings.Add(propertyName, _source, dataMember, true, DataSourceUpdateMode.OnPropertyChanged);
        }

        public void RemovesCurrent() { if (_source.Count > 0) _source.RemoveCurrent(); }

        public void RefreshValue() { _source.ResetBindings(false); }
    }

    /// <summary>A small button that shows a record navigator (SimplePopupWindow) beside it.</summary>
    public class PopupNavigator : Control
    {
        readonly SimplePopupWindow _popup = new SimplePopupWindow();

        public PopupNavigator()
        {
            Size = new Size(16, 16);
            _popup.Deactivate += (s, e) => _popup.Hide();
        }

        public event EventHandler DeletingItem { add { _popup.DeletingItem += value; } remove { _popup.DeletingItem -= value; } }
        public event EventHandler PositionChange { add { _popup.PositionChange += value; } remove { _popup.PositionChange -= value; } }

        public Form PopupForm { get { return _popup; } }
        public BindingNavigator Navigator { get { return _popup.Navigator; } }
        public object BindingDataSource { get { return _popup.BindingDataSource; } set { _popup.BindingDataSource = value; } }
        public int Position { get { return _popup.Position; } set { _popup.Position = value; } }
        public bool DeleteEnabled { get { return _popup.DeleteEnabled; } set { _popup.DeleteEnabled = value; } }
        public void AddBindMapping(Control control, string propertyName, string dataMember) { _popup.AddBindMapping(control, propertyName, dataMember); }
        public void RemovesCurrent() { _popup.RemovesCurrent(); }
        public void RefreshValue() { _popup.RefreshValue(); }

        protected override void Dispose(bool disposing) { if (disposing) _popup.Dispose(); base.Dispose(disposing); }

        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            _popup.Location = PointToScreen(new Point(0, Height));
            _popup.Show(FindForm());
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            ControlPaint.DrawScrollButton(e.Graphics, ClientRectangle, ScrollButton.Down, ButtonState.Flat);
        }
    }

    /// <summary>A titled page of an ExpandableTabControl; its header folds the page's content away and back.</summary>
    public class ExpandablePage : Panel
    {
        readonly Button _header = new Button();
        int _expandedHeight;

        public ExpandablePage()
        {
            _header.Dock = DockStyle.Top;
            _header.Height = 24;
            _header.BackColor = SystemColors.Control; // its own, not the page container's
            _header.TextAlign = ContentAlignment.MiddleLeft;
            _header.FlatStyle = FlatStyle.Flat;
            _header.Click += (s, e) => Expanded = !Expanded;
            Controls.Add(_header);
            Expanded = true;
        }

        public override string Text { get { return _header.Text; } set { _header.Text = value; } }

        public bool Expanded
        {
            get { return _expandedHeight == 0; }
            set
            {
                if (value == Expanded) return;
                if (value) { Height = _expandedHeight; _expandedHeight = 0; }
                else { _expandedHeight = Height; Height = _header.Height; }
            }
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            _header.SendToBack(); // docked last, so the header stays on top of a Fill control
        }

        /// <summary>Raised while the mouse moves over a tool button of the header.</summary>
        public event MouseEventHandler ToolButtonMouseMove;

        /// <summary>Draws a tool button at the right end of the header.</summary>
        public void AddToolButton(IMenuStripItem item)
        {
            _header.Paint += (s, e) =>
            {
                item.Bounds = new Rectangle(_header.Width - 20, 0, 16, _header.Height - 3);
                item.DrawGlyph(e.Graphics);
            };
            _header.MouseMove += (s, e) =>
            {
                if (item.Bounds.Contains(e.Location) && ToolButtonMouseMove != null) ToolButtonMouseMove(this, e);
            };
        }
    }

    /// <summary>Pages stacked from the top, each foldable, in a scrolling panel. Pages added later go above the earlier ones.</summary>
    public class ExpandableTabControl : Panel
    {
        public ExpandableTabControl() { AutoScroll = true; }

        public void AddPage(ExpandablePage page)
        {
            page.Dock = DockStyle.Top;
            Controls.Add(page);
        }
    }

    /// <summary>A popup list of values with New, Edit and Delete buttons; OK ends the popup.</summary>
    public class PopupListLabelEditControl : UserControl, IPopupControl
    {
        readonly ListBox _values = new ListBox();
        PopupResult _result = PopupResult.None;

        public event EventHandler ItemNew;
        public event EventHandler ItemDelete;
        public event EventHandler ItemEdit;
        public event EventHandler ItemSelectChange;
        public event EventHandler EditEnd;
        public event EventHandler ItemDoubleClick;
        public event EventHandler Closing;

        public PopupListLabelEditControl()
        {
            // The buttons' panel grows to hold them where a narrow popup wraps them onto a second row.
            FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, AutoSize = true, FlowDirection = FlowDirection.RightToLeft };
            buttons.Controls.Add(MakeButton("OK", () => End(PopupResult.Ok)));
            buttons.Controls.Add(MakeButton("Delete", () => Raise(ItemDelete)));
            buttons.Controls.Add(MakeButton("Edit", () => Raise(ItemEdit)));
            buttons.Controls.Add(MakeButton("New", () => Raise(ItemNew)));
            _values.Dock = DockStyle.Fill;
            _values.SelectedIndexChanged += (s, e) => Raise(ItemSelectChange);
            _values.DoubleClick += (s, e) => Raise(ItemDoubleClick);
            Controls.Add(_values);
            Controls.Add(buttons);
            Size = new Size(300, 160);
        }

        Button MakeButton(string text, Action click)
        {
            Button b = new Button { Text = text, Width = 60 };
            b.Click += (s, e) => click();
            return b;
        }

        void Raise(EventHandler handler) { if (handler != null) handler(this, EventArgs.Empty); }

        void End(PopupResult result)
        {
            _result = result;
            Raise(EditEnd);
            Raise(Closing);
        }

        public ListBox Values { get { return _values; } }
        public Control InnerControl { get { return this; } }
        public PopupResult Result { get { return _result; } }
    }
}
