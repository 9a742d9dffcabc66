using System.IO;
using Renritor.Forms.Ui.Interfaces;
using Page = Renritor.Forms.Web.Page;

namespace Renritor.Forms.UserControls.CollapsibleGroupBox
{
    /// <summary>A frame with a caption whose controls the user hides and shows again with the icon in its caption.</summary>
    public class CollapsibleGroupBoxWeb : GroupBox, IWebEventTarget
    {
        public bool IsCollapsed { get; set; }

        /// <summary>The icon of a collapsed box (which expands it).</summary>
        public string ExpandIcon { get; set; }

        /// <summary>The icon of an expanded box (which collapses it).</summary>
        public string CollapseIcon { get; set; }

        /// <summary>The browser clicked the caption's icon.</summary>
        public void OnWebEvent(string value)
        {
            IsCollapsed = !IsCollapsed;
        }

        protected override Ui.Web.Control CreateGui()
        {
            return new CollapsibleGroupBoxGui(this);
        }

        private class CollapsibleGroupBoxGui : Ui.Web.Control
        {
            private readonly CollapsibleGroupBoxWeb box;

            public CollapsibleGroupBoxGui(CollapsibleGroupBoxWeb box)
                : base(box)
            {
                this.box = box;
            }

            public override void Render(Page page)
            {
                page.Register(box);
                string icon = box.IsCollapsed ? box.ExpandIcon : box.CollapseIcon;
                page.Write("<fieldset style='position:absolute;left:0;top:0;right:0;" + (box.IsCollapsed ? "" : "bottom:0;") + "margin:0'><legend>");
                page.Write("<a href='#' onclick='" + Attribute(EventScript(box, string.Empty)) + "'>"
                    + (string.IsNullOrEmpty(icon) ? (box.IsCollapsed ? "+" : "-") : "<img src='Pics/" + Attribute(icon) + "' alt=''>") + "</a> ");
                page.WriteLine(Html(box.Text) + "</legend></fieldset>");
                if (!box.IsCollapsed)
                    base.Render(page);
            }
        }
    }
}
