using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Text;
using System.Web;
using System.Windows.Forms;
using Renritor.Forms.Ui.Interfaces;
using Page = Renritor.Forms.Web.Page;

namespace Renritor.Forms
{
    /// <summary>
    /// A control of the product's forms and fly-ins as the web client shows them: a box at its
    /// location in its parent (or filling it), with child controls; its <see cref="Gui"/> writes it
    /// into the page. Events the browser sends back reach the controls by their <see cref="Guid"/>.
    /// </summary>
    public class Control : IDisposable
    {
        private readonly ControlCollection controls;
        private Ui.Web.Control gui;
        private ControlWeb web;

        public Control()
        {
            controls = new ControlCollection(this);
            Guid = System.Guid.NewGuid().ToString();
            Enabled = true;
            Text = string.Empty;
        }

        public ControlCollection Controls
        {
            get { return controls; }
        }

        /// <summary>The control holding this one; null for a form or fly-in.</summary>
        public Control Parent { get; internal set; }

        /// <summary>The control's id in the page.</summary>
        public string Guid { get; private set; }

        public Point Location { get; set; }

        /// <summary>The location (the designer's name for it on some controls).</summary>
        public Point Position
        {
            get { return Location; }
            set { Location = value; }
        }

        public Size Size { get; set; }

        public int Width
        {
            get { return Size.Width; }
            set { Size = new Size(value, Size.Height); }
        }

        public int Height
        {
            get { return Size.Height; }
            set { Size = new Size(Size.Width, value); }
        }

        public string Text { get; set; }

        public bool Enabled { get; set; }

        public DockStyle Dock { get; set; }

        public object Tag { get; set; }

        /// <summary>The name of the control's box in the page (scripts find it by it).</summary>
        public string ContainerName { get; set; }

        /// <summary>How the control looks in the browser.</summary>
        public ControlWeb Web
        {
            get { return web ?? (web = CreateWeb()); }
        }

        /// <summary>What writes the control into a page; each kind of control has its own.</summary>
        public Ui.Web.Control Gui
        {
            get { return gui ?? (gui = CreateGui()); }
            set { gui = value; }
        }

        /// <summary>The session's application: its form's or fly-in's.</summary>
        public virtual Application Application
        {
            get { return Parent == null ? null : Parent.Application; }
        }

        /// <summary>Whether the control and those holding it are enabled.</summary>
        public bool IsEnabled
        {
            get { return Enabled && (Parent == null || Parent.IsEnabled); }
        }

        protected virtual ControlWeb CreateWeb()
        {
            return new ControlWeb();
        }

        protected virtual Ui.Web.Control CreateGui()
        {
            return new Ui.Web.Control(this);
        }

        /// <summary>
        /// Has the control shown anew. The web client writes the page anew for each event the browser
        /// sends, so the control's changes show with the answer to the event that made them.
        /// </summary>
        public void Refresh()
        {
        }

        /// <summary>The size the control takes: its own, else (where it has none) what its child controls' boxes take.</summary>
        public Size ContentSize
        {
            get
            {
                if (Width > 0 && Height > 0)
                    return Size;
                int width = 0, height = 0;
                foreach (Control child in Controls)
                {
                    Size size = child.ContentSize;
                    Point location = child.Dock == DockStyle.Fill ? Point.Empty : child.Location;
                    width = Math.Max(width, location.X + size.Width);
                    height = Math.Max(height, location.Y + size.Height);
                }
                return new Size(Width > 0 ? Width : width, Height > 0 ? Height : height);
            }
        }

        /// <summary>Writes the control's box at its place, with the control inside.</summary>
        public void RenderControl(Page page)
        {
            StringBuilder style = new StringBuilder();
            if (Dock == DockStyle.Fill)
                style.Append("position:relative;width:100%;");
            else
            {
                Size size = ContentSize;
                style.AppendFormat(CultureInfo.InvariantCulture, "position:absolute;left:{0}px;top:{1}px;", Location.X, Location.Y);
                if (size.Width > 0)
                    style.AppendFormat(CultureInfo.InvariantCulture, "width:{0}px;", size.Width);
                if (size.Height > 0)
                    style.AppendFormat(CultureInfo.InvariantCulture, "height:{0}px;", size.Height);
            }
            if (!string.IsNullOrEmpty(Web.Background))
                style.Append("background:").Append(Web.Background).Append(';');
            page.Write("<div id='" + Guid + "' class='" + GetType().Name + "'");
            if (!string.IsNullOrEmpty(ContainerName))
                page.Write(" name='" + HttpUtility.HtmlAttributeEncode(ContainerName) + "'");
            page.WriteLine(" style='" + style + "'>");
            Gui.Render(page);
            page.WriteLine("</div>");
        }

        /// <summary>Takes the values the browser posted for the control and its children (text typed, a choice made).</summary>
        public void LoadPostData(Page page)
        {
            LoadOwnPostData(page);
            foreach (Control child in Controls)
                child.LoadPostData(page);
        }

        protected virtual void LoadOwnPostData(Page page)
        {
        }

        /// <summary>The script that sends the browser's event for the target with the value back to the page.</summary>
        public static string EventScript(IWebEventTarget target, string value)
        {
            return "return WebFormsEvent(\"" + target.Guid + "\",\"" + Tools.ToJava(value) + "\",event);";
        }

        /// <summary>The text as HTML.</summary>
        protected static string Html(string text)
        {
            return HttpUtility.HtmlEncode(text ?? string.Empty);
        }

        /// <summary>The text as an HTML attribute value (in single quotes).</summary>
        protected static string Attribute(string text)
        {
            return Tools.ToHtmlAttribute(text);
        }

        public event EventHandler Disposed;

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                foreach (Control child in Controls)
                    child.Dispose();
                EventHandler handler = Disposed;
                if (handler != null)
                    handler(this, EventArgs.Empty);
            }
        }
    }

    public static partial class Tools
    {
        /// <summary>The text as an HTML attribute value (in single or double quotes).</summary>
        public static string ToHtmlAttribute(string text)
        {
            return HttpUtility.HtmlAttributeEncode(text ?? string.Empty).Replace("'", "&#39;");
        }
    }

    /// <summary>How a control looks in the browser.</summary>
    public class ControlWeb
    {
        /// <summary>The box's background (a CSS colour); empty for none.</summary>
        public string Background { get; set; }
    }

    /// <summary>The child controls of a control, in the order added.</summary>
    public class ControlCollection : IEnumerable<Control>
    {
        private readonly Control owner;
        private readonly List<Control> controls = new List<Control>();

        public ControlCollection(Control owner)
        {
            this.owner = owner;
        }

        public int Count
        {
            get { return controls.Count; }
        }

        public Control this[int index]
        {
            get { return controls[index]; }
        }

        /// <summary>Adds the control (moving it from its former parent); adding it again changes nothing.</summary>
        public void Add(Control control)
        {
            if (control.Parent == owner)
                return;
            if (control.Parent != null)
                control.Parent.Controls.Remove(control);
            controls.Add(control);
            control.Parent = owner;
        }

        public void Remove(Control control)
        {
            if (controls.Remove(control))
                control.Parent = null;
        }

        public void Clear()
        {
            foreach (Control control in controls)
                control.Parent = null;
            controls.Clear();
        }

        public IEnumerator<Control> GetEnumerator()
        {
            return ((IEnumerable<Control>)controls.ToArray()).GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    /// <summary>A control made of other controls.</summary>
    public class UserControl : Control
    {
    }

    /// <summary>A box of controls, with or without a border.</summary>
    public class Panel : Control
    {
        public BorderStyle BorderStyle { get; set; }

        protected override Ui.Web.Control CreateGui()
        {
            return new PanelGui(this);
        }

        private class PanelGui : Ui.Web.Control
        {
            private readonly Panel panel;

            public PanelGui(Panel panel)
                : base(panel)
            {
                this.panel = panel;
            }

            public override void Render(Page page)
            {
                if (panel.BorderStyle == BorderStyle.None)
                {
                    base.Render(page);
                    return;
                }
                page.WriteLine("<div style='position:absolute;left:0;top:0;right:0;bottom:0;border:1px " + (panel.BorderStyle == BorderStyle.Fixed3D ? "inset" : "solid #808080") + "'></div>");
                base.Render(page);
            }
        }
    }

    /// <summary>A text.</summary>
    public class Label : Control
    {
        protected override Ui.Web.Control CreateGui()
        {
            return new LabelGui(this);
        }

        private class LabelGui : Ui.Web.Control
        {
            public LabelGui(Label label)
                : base(label)
            {
            }

            public override void Render(Page page)
            {
                page.WriteLine("<span>" + Html(Owner.Text) + "</span>");
            }
        }
    }

    /// <summary>A field the user types into; the text typed comes back with the browser's next event.</summary>
    public class TextBox : Control
    {
        public bool ReadOnly { get; set; }

        protected override void LoadOwnPostData(Page page)
        {
            string value = page.Form(Guid);
            if (value != null && !ReadOnly && IsEnabled)
                Text = value;
        }

        protected override Ui.Web.Control CreateGui()
        {
            return new TextBoxGui(this);
        }

        private class TextBoxGui : Ui.Web.Control
        {
            private readonly TextBox textBox;

            public TextBoxGui(TextBox textBox)
                : base(textBox)
            {
                this.textBox = textBox;
            }

            public override void Render(Page page)
            {
                page.WriteLine("<input type='text' name='" + textBox.Guid + "' value='" + Attribute(textBox.Text) + "' style='width:100%;box-sizing:border-box'"
                    + (textBox.ReadOnly ? " readonly" : "") + (textBox.IsEnabled ? "" : " disabled") + ">");
            }
        }
    }

    /// <summary>A button; a click in the browser raises <see cref="Click"/> while it is enabled.</summary>
    public class Button : Control, IWebEventTarget
    {
        public event EventHandler Click;

        public void OnWebEvent(string value)
        {
            EventHandler handler = Click;
            if (IsEnabled && handler != null)
                handler(this, EventArgs.Empty);
        }

        protected override Ui.Web.Control CreateGui()
        {
            return new ButtonGui(this);
        }

        private class ButtonGui : Ui.Web.Control
        {
            private readonly Button button;

            public ButtonGui(Button button)
                : base(button)
            {
                this.button = button;
            }

            public override void Render(Page page)
            {
                page.Register(button);
                page.WriteLine("<input type='button' value='" + Attribute(button.Text) + "' style='width:100%;height:100%' onclick='" + Attribute(EventScript(button, string.Empty)) + "'"
                    + (button.IsEnabled ? "" : " disabled") + ">");
            }
        }
    }

    /// <summary>One choice of the radio buttons of its parent; the choice made comes back with the browser's next event.</summary>
    public class RadioButton : Control
    {
        private bool isChecked;

        /// <summary>Whether this is the parent's choice; checking it clears the other radio buttons of the parent.</summary>
        public bool Checked
        {
            get { return isChecked; }
            set
            {
                isChecked = value;
                if (value && Parent != null)
                    foreach (Control sibling in Parent.Controls)
                        if (sibling != this && sibling is RadioButton)
                            ((RadioButton)sibling).isChecked = false;
            }
        }

        /// <summary>Whether the tab key stops at the button.</summary>
        public bool TabStop { get; set; }

        private string GroupName
        {
            get { return Parent == null ? Guid : Parent.Guid; }
        }

        protected override void LoadOwnPostData(Page page)
        {
            string value = page.Form(GroupName);
            if (value != null && IsEnabled)
                isChecked = value == Guid;
        }

        protected override Ui.Web.Control CreateGui()
        {
            return new RadioButtonGui(this);
        }

        private class RadioButtonGui : Ui.Web.Control
        {
            private readonly RadioButton button;

            public RadioButtonGui(RadioButton button)
                : base(button)
            {
                this.button = button;
            }

            public override void Render(Page page)
            {
                page.WriteLine("<label><input type='radio' name='" + button.GroupName + "' value='" + button.Guid + "'" + (button.Checked ? " checked" : "")
                    + (button.TabStop ? "" : " tabindex='-1'") + (button.IsEnabled ? "" : " disabled") + ">" + Html(button.Text) + "</label>");
            }
        }
    }

    /// <summary>A frame with a caption around controls.</summary>
    public class GroupBox : Control
    {
        protected override Ui.Web.Control CreateGui()
        {
            return new GroupBoxGui(this);
        }

        private class GroupBoxGui : Ui.Web.Control
        {
            public GroupBoxGui(GroupBox box)
                : base(box)
            {
            }

            public override void Render(Page page)
            {
                page.WriteLine("<fieldset style='position:absolute;left:0;top:0;right:0;bottom:0;margin:0'><legend>" + Html(Owner.Text) + "</legend></fieldset>");
                base.Render(page);
            }
        }
    }
}
