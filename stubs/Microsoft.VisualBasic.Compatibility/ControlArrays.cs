// Stand-in for the control arrays of the VB6 compatibility library (Microsoft.VisualBasic.Compatibility.VB6):
// a component that numbers controls (SetIndex/GetIndex), hands them out by index and raises their events
// with the control itself as sender.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace Microsoft.VisualBasic.Compatibility.VB6
{
    public abstract class BaseControlArray : Component, ISupportInitialize
    {
        protected readonly SortedDictionary<short, object> items = new SortedDictionary<short, object>();

        protected BaseControlArray(IContainer container) { if (container != null) container.Add(this); }

        public void BeginInit() { }
        public void EndInit() { }

        public short GetIndex(object o)
        {
            foreach (var pair in items) if (ReferenceEquals(pair.Value, o)) return pair.Key;
            return -1;
        }

        protected void Put(object o, short index)
        {
            items[index] = o;
            HookUpEvents(o);
        }

        protected abstract void HookUpEvents(object o);
    }

    public class ControlArray<T> : BaseControlArray where T : Control
    {
        public ControlArray(IContainer container) : base(container) { }

        public event EventHandler Enter;

        public T this[short index] { get { return (T)items[index]; } }

        public void SetIndex(T o, short index) { Put(o, index); }

        /// <summary>
        /// Only Enter is forwarded to this array's subscribers in this stub, whereas the library's
        /// control arrays also raise the controls' other events, such as Click.
        /// </summary>
        protected override void HookUpEvents(object o)
        {
            ((Control)o).Enter += (s, e) => Enter?.Invoke(s, e);
        }
    }

    public class TextBoxArray : ControlArray<TextBox>
    {
        public TextBoxArray(IContainer container) : base(container) { }
    }

    public class LabelArray : ControlArray<Label>
    {
        public LabelArray(IContainer container) : base(container) { }
    }

    public class ComboBoxArray : ControlArray<ComboBox>
    {
        public ComboBoxArray(IContainer container) : base(container) { }
    }

    public class ButtonArray : ControlArray<Button>
    {
        public ButtonArray(IContainer container) : base(container) { }
    }

    public class PanelArray : ControlArray<Panel>
    {
        public PanelArray(IContainer container) : base(container) { }
    }

    public class PictureBoxArray : ControlArray<PictureBox>
    {
        public PictureBoxArray(IContainer container) : base(container) { }
    }

    public class ToolStripMenuItemArray : BaseControlArray
    {
        public ToolStripMenuItemArray(IContainer container) : base(container) { }

        /// <summary>
        /// No event of the menu items is forwarded in this stub, unlike the library's
        /// ToolStripMenuItemArray, which raises the items' Click.
        /// </summary>
        protected override void HookUpEvents(object o) { }
    }
}
