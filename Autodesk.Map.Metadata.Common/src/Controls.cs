// Autodesk.Map.Metadata.Common: the map add-on's shared metadata library (a node's tool buttons, the tab strip, the
// popup window), for their callers in 058-063 and 123.
using System;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Windows.Forms;

namespace Autodesk.Map.Metadata.Common.UI
{
    public class MenuStripItemClickedEventArgs : EventArgs
    {
        public MenuStripItemClickedEventArgs(PropertyTreeNode node) { Node = node; }
        public PropertyTreeNode Node { get; private set; }
        public object Data { get { return Node; } }
    }

    public delegate void MenuStripItemClickedEventHandler(object sender, MenuStripItemClickedEventArgs e);

    /// <summary>A small button drawn in a node's row of a property tree; the tree sets its bounds when it paints it.</summary>
    public interface IMenuStripItem
    {
        string ToolTipText { get; set; }
        Rectangle Bounds { get; set; }
        Control Owner { get; set; }
        bool IsMouseOver { get; set; }
        event MenuStripItemClickedEventHandler ItemClicked;
        void Click(MenuStripItemClickedEventArgs e);
        void DrawGlyph(Graphics g);
    }

    public class MenuStripItem : IMenuStripItem
    {
        public MenuStripItem(Control owner) { Owner = owner; }
        public string ToolTipText { get; set; }
        public Rectangle Bounds { get; set; }
        public Control Owner { get; set; }
        public bool IsMouseOver { get; set; }
        public event MenuStripItemClickedEventHandler ItemClicked;

        public void Click(MenuStripItemClickedEventArgs e)
        {
            if (ItemClicked != null) ItemClicked(this, e);
        }

        public virtual void DrawGlyph(Graphics g)
        {
            if (IsMouseOver) g.DrawRectangle(SystemPens.Highlight, Bounds);
        }
    }

    public class ImageMenuStripItem : MenuStripItem
    {
        public ImageMenuStripItem(Control owner) : base(owner) { }
        public Image MenuImage { get; set; }

        public override void DrawGlyph(Graphics g)
        {
            if (MenuImage != null) g.DrawImage(MenuImage, Bounds);
            base.DrawGlyph(g);
        }
    }

    public class DownArrowMenuStripItem : MenuStripItem
    {
        public DownArrowMenuStripItem(Control owner) : base(owner) { }

        public override void DrawGlyph(Graphics g)
        {
            Rectangle r = Bounds;
            g.FillPolygon(Brushes.Black, new Point[] { new Point(r.Left + 4, r.Top + 6), new Point(r.Right - 4, r.Top + 6), new Point(r.Left + r.Width / 2, r.Bottom - 5) });
            base.DrawGlyph(g);
        }
    }

    public class TabStripPage : Panel
    {
        public TabStripPageState State { get; set; }

        // A page named after it was added (as the designer code does) names its tab.
        protected override void OnTextChanged(EventArgs e) { base.OnTextChanged(e); if (Parent is TabPage) Parent.Text = Text; }
    }

    public class TabStripPageCollection : Collection<TabStripPage>
    {
        readonly TabStrip _owner;
        internal TabStripPageCollection(TabStrip owner) { _owner = owner; }
        public TabStripPage Add(string text)
        {
            TabStripPage page = new TabStripPage { Text = text, Dock = DockStyle.Fill };
            Add(page);
            return page;
        }
        protected override void InsertItem(int index, TabStripPage item) { base.InsertItem(index, item); _owner.PagesChanged(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); _owner.PagesChanged(); }
        protected override void ClearItems() { base.ClearItems(); _owner.PagesChanged(); }
    }

    /// <summary>A row of tabs over the selected page.</summary>
    public class TabStrip : Control
    {
        readonly TabControl _tabs = new TabControl();
        readonly TabStripPageCollection _pages;

        public event EventHandler SelectedIndexChanged;

        public TabStrip()
        {
            _pages = new TabStripPageCollection(this);
            _tabs.Dock = DockStyle.Fill;
            _tabs.SelectedIndexChanged += (s, e) => { if (SelectedIndexChanged != null) SelectedIndexChanged(this, e); };
            Controls.Add(_tabs);
        }

        public TabStripPageCollection TabPages { get { return _pages; } }
        public TabAlignment Alignment { get { return _tabs.Alignment; } set { _tabs.Alignment = value; } }
        public int TabHeight { get; set; } = 20;
        public Rectangle TabBarBounds { get { return new Rectangle(0, 0, Width, TabHeight); } }
        // Mono's TabControl without a window (a dialog's window goes when the dialog ends) only notes the index and shows the
        // new page when its window is made, leaving the page shown before over it: only the selected page shows.
        public int SelectedIndex { get { return _tabs.SelectedIndex; } set { _tabs.SelectedIndex = value; foreach (Control tab in _tabs.TabPages) tab.Visible = tab == _tabs.SelectedTab; } }

        internal void PagesChanged()
        {
            _tabs.TabPages.Clear();
            foreach (TabStripPage page in _pages)
            {
                TabPage tab = new TabPage(page.Text);
                tab.Controls.Add(page);
                _tabs.TabPages.Add(tab);
            }
        }
    }

    /// <summary>A control shown in a popup window; Closing ends the popup with its Result.</summary>
    public interface IPopupControl
    {
        Control InnerControl { get; }
        event EventHandler Closing;
        PopupResult Result { get; }
    }

    /// <summary>A borderless window showing one popup control.</summary>
    public class PopupWindow : Form
    {
        IPopupControl _popupControl;

        public PopupWindow()
        {
            FormBorderStyle = FormBorderStyle.None;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.Manual;
        }

        public IPopupControl PopupControl
        {
            get { return _popupControl; }
            set
            {
                _popupControl = value;
                Controls.Clear();
                if (value != null)
                {
                    value.InnerControl.Dock = DockStyle.Fill;
                    Controls.Add(value.InnerControl);
                    value.Closing += (s, e) => Hide();
                }
            }
        }

        public void Show(bool activate) { Show(); if (activate) Activate(); }
    }
}
