using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Web;
using Renritor.Forms.Ui.Interfaces;
using Page = Renritor.Forms.Web.Page;

namespace Renritor.Forms.UserControls.ToolStripWeb
{
    /// <summary>How a tool strip button shows: its picture, its text, or both.</summary>
    public enum ToolStripItemDisplayStyle
    {
        None,
        Text,
        Image,
        ImageAndText,
        Icon
    }

    /// <summary>A row of buttons; a click on an enabled button raises its <see cref="ToolStripButton.Clicked"/>, or runs its own script.</summary>
    public class ToolStrip : Control
    {
        private readonly ToolStripItemCollection items = new ToolStripItemCollection();

        public ToolStripItemCollection Items
        {
            get { return items; }
        }

        protected override Ui.Web.Control CreateGui()
        {
            return new ToolStripGui(this);
        }

        private class ToolStripGui : Ui.Web.Control
        {
            private readonly ToolStrip strip;

            public ToolStripGui(ToolStrip strip)
                : base(strip)
            {
                this.strip = strip;
            }

            public override void Render(Page page)
            {
                page.Write("<span class='ToolStrip' style='white-space:nowrap'>");
                foreach (ToolStripItem item in strip.items)
                    item.Render(page, strip.IsEnabled);
                page.WriteLine("</span>");
            }
        }
    }

    /// <summary>The items of a tool strip or drop-down.</summary>
    public class ToolStripItemCollection : IEnumerable<ToolStripItem>
    {
        private readonly List<ToolStripItem> items = new List<ToolStripItem>();

        public int Count
        {
            get { return items.Count; }
        }

        public ToolStripItem this[int index]
        {
            get { return items[index]; }
        }

        public void Add(ToolStripItem item)
        {
            items.Add(item);
        }

        public IEnumerator<ToolStripItem> GetEnumerator()
        {
            return items.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    /// <summary>An item of a tool strip.</summary>
    public abstract class ToolStripItem
    {
        protected ToolStripItem()
        {
            Guid = System.Guid.NewGuid().ToString();
        }

        public string Guid { get; private set; }

        internal abstract void Render(Page page, bool stripEnabled);
    }

    /// <summary>A line between items.</summary>
    public class ToolStripSeparator : ToolStripItem
    {
        internal override void Render(Page page, bool stripEnabled)
        {
            page.Write("<span class='ToolStripSeparator'>|</span>");
        }
    }

    /// <summary>
    /// A button of a tool strip: its picture (a name of the site's pictures) and text as the display
    /// style says; a click runs <see cref="WebClickCode"/> in the browser where it is set, else raises
    /// <see cref="Clicked"/>; a split button opens its <see cref="ChildDropDown"/> from its arrow.
    /// </summary>
    public class ToolStripButton : ToolStripItem, IWebEventTarget
    {
        public ToolStripButton()
        {
            Enabled = true;
            DisplayStyle = ToolStripItemDisplayStyle.ImageAndText;
        }

        public string Text { get; set; }

        public string Icon { get; set; }

        public object Tag { get; set; }

        public int Width { get; set; }

        public bool Enabled { get; set; }

        public ToolStripItemDisplayStyle DisplayStyle { get; set; }

        public bool ShowBorder { get; set; }

        /// <summary>Whether the button has an arrow beside it for its drop-down.</summary>
        public bool Splitted { get; set; }

        public ToolStripDropDown ChildDropDown { get; set; }

        /// <summary>The script a click runs in the browser instead of sending the click back.</summary>
        public string WebClickCode { get; set; }

        public event EventHandler Clicked;

        public void OnWebEvent(string value)
        {
            EventHandler handler = Clicked;
            if (Enabled && handler != null)
                handler(this, EventArgs.Empty);
        }

        internal override void Render(Page page, bool stripEnabled)
        {
            bool enabled = Enabled && stripEnabled;
            string style = (Width > 0 ? "display:inline-block;width:" + Width + "px;" : "") + (ShowBorder ? "border:1px solid #808080;" : "");
            page.Write("<span class='ToolStripButton" + (enabled ? "" : " Disabled") + "' style='" + style + "'>");
            string content = string.Empty;
            if (!string.IsNullOrEmpty(Icon) && DisplayStyle != ToolStripItemDisplayStyle.Text && DisplayStyle != ToolStripItemDisplayStyle.None)
                content = "<img src='Pics/" + Tools.ToHtmlAttribute(Icon) + "' alt='' title='" + Tools.ToHtmlAttribute(Text ?? "") + "'>";
            if (DisplayStyle == ToolStripItemDisplayStyle.Text || DisplayStyle == ToolStripItemDisplayStyle.ImageAndText || content.Length == 0)
                content += HttpUtility.HtmlEncode(Text ?? "");
            if (!enabled)
                page.Write(content);
            else
            {
                string script = string.IsNullOrEmpty(WebClickCode) ? Control.EventScript(this, string.Empty) : WebClickCode + ";return false;";
                if (string.IsNullOrEmpty(WebClickCode))
                    page.Register(this);
                page.Write("<a href='#' onclick='" + Tools.ToHtmlAttribute(script) + "'>" + content + "</a>");
            }
            if (ChildDropDown != null && enabled)
            {
                if (Splitted)
                    page.Write("<a href='#' class='DropDownArrow' onclick='return WebFormsMenu(\"" + ChildDropDown.Guid + "\",event);'>&#9662;</a>");
                ChildDropDown.Render(page);
            }
            page.Write("</span>");
        }
    }

    /// <summary>The items a split button drops down.</summary>
    public class ToolStripDropDown
    {
        private readonly ToolStripItemCollection items = new ToolStripItemCollection();

        public ToolStripDropDown(ToolStripButton owner)
        {
            Owner = owner;
            Guid = System.Guid.NewGuid().ToString();
        }

        public ToolStripButton Owner { get; private set; }

        public string Guid { get; private set; }

        public ToolStripItemCollection Items
        {
            get { return items; }
        }

        internal void Render(Page page)
        {
            page.Write("<div id='" + Guid + "' class='ToolStripDropDown' style='display:none;position:absolute;z-index:10'>");
            foreach (ToolStripItem item in items)
            {
                item.Render(page, true);
                page.Write("<br>");
            }
            page.Write("</div>");
        }
    }
}
