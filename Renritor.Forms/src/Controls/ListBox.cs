using System;
using System.Collections;
using System.Collections.Generic;
using Renritor.Forms.Events;
using Renritor.Forms.Ui.Interfaces;
using Page = Renritor.Forms.Web.Page;

namespace Renritor.Forms
{
    /// <summary>
    /// A list to choose one item from; the choice comes back with the browser's next event, or at once
    /// (raising <see cref="SelectionChanged"/>) where <see cref="AllowSelectionChangedEvent"/> is set.
    /// </summary>
    public class ListBox : Control, IWebEventTarget
    {
        private readonly ListItems items = new ListItems();

        public ListItems Items
        {
            get { return items; }
        }

        /// <summary>Whether choosing an item in the browser sends the event back at once.</summary>
        public bool AllowSelectionChangedEvent { get; set; }

        public event ListEventHandler SelectionChanged;

        protected override void LoadOwnPostData(Page page)
        {
            string key = page.Form(Guid);
            if (key != null && IsEnabled)
                items.SelectedKey = key;
        }

        /// <summary>The browser chose the item of the key.</summary>
        public void OnWebEvent(string value)
        {
            if (!IsEnabled)
                return;
            items.SelectedKey = value;
            ListEventHandler handler = SelectionChanged;
            if (handler != null)
                handler(this, new ListEventArgs());
        }

        protected override Ui.Web.Control CreateGui()
        {
            return new ListBoxGui(this);
        }

        private class ListBoxGui : Ui.Web.Control
        {
            private readonly ListBox list;

            public ListBoxGui(ListBox list)
                : base(list)
            {
                this.list = list;
            }

            public override void Render(Page page)
            {
                page.Register(list);
                page.Write("<select name='" + list.Guid + "' size='" + Math.Max(2, list.items.Count) + "' style='width:100%;height:100%'" + (list.IsEnabled ? "" : " disabled"));
                if (list.AllowSelectionChangedEvent)
                    page.Write(" onchange='return WebFormsEvent(\"" + list.Guid + "\",this.value,event);'");
                page.WriteLine(">");
                foreach (ListBoxItem item in list.items)
                    page.WriteLine("<option value='" + Attribute(item.Key) + "'" + (item == list.items.Selected ? " selected" : "") + ">" + Html(item.Text) + "</option>");
                page.WriteLine("</select>");
            }
        }
    }

    /// <summary>An item of a list: its key, text and the object it stands for.</summary>
    public class ListBoxItem
    {
        public ListBoxItem(string key, string text, object tag)
        {
            Key = key;
            Text = text;
            Tag = tag;
        }

        public string Key { get; private set; }

        public string Text { get; private set; }

        public object Tag { get; private set; }
    }

    /// <summary>The items of a list and the one chosen.</summary>
    public class ListItems : IEnumerable<ListBoxItem>
    {
        private readonly List<ListBoxItem> items = new List<ListBoxItem>();

        public int Count
        {
            get { return items.Count; }
        }

        public ListBoxItem Add(string key, string text, object tag)
        {
            ListBoxItem item = new ListBoxItem(key, text, tag);
            items.Add(item);
            return item;
        }

        public void Clear()
        {
            items.Clear();
            Selected = null;
        }

        /// <summary>The chosen item; null when none is.</summary>
        public ListBoxItem Selected { get; private set; }

        /// <summary>The key of the chosen item (null for none); an unknown key chooses none.</summary>
        public string SelectedKey
        {
            get { return Selected == null ? null : Selected.Key; }
            set { Selected = items.Find(item => item.Key == value); }
        }

        /// <summary>The object the chosen item stands for; null when none is chosen.</summary>
        public object SelectedTag
        {
            get { return Selected == null ? null : Selected.Tag; }
        }

        public IEnumerator<ListBoxItem> GetEnumerator()
        {
            return items.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }
}
