using System;
using System.IO;
using System.Reflection;
using System.Text;
using System.Web;
using Renritor.Forms.Events;
using Page = Renritor.Forms.Web.Page;

namespace Renritor.Forms.FlyIns
{
    /// <summary>
    /// A panel of the open document that a web page shows on its own (the page names its type in the
    /// session value ExclusiveDocumentFlyInFullName): made once for the document, told the document's
    /// tool bars and then that it is complete; each time its page loads, it writes its caption, its
    /// content and its child controls into the page. When the document closes it is unloaded and disposed of.
    /// </summary>
    public abstract partial class DocumentFlyIn : Base.DocumentControl
    {
        /// <summary>Whether the fly-in is shown only alone on its page.</summary>
        public bool Exclusive { get; set; }

        /// <summary>Whether the fly-in has what it needs in the document; the web client shows only an available one.</summary>
        public virtual bool IsAvailable
        {
            get { return true; }
        }

        /// <summary>The document's tool bars, for the fly-in to add its buttons to.</summary>
        public event EventHandler<ToolBarsEventArgs> InitToolBars;

        /// <summary>The fly-in has its document and tool bars.</summary>
        public event EventHandler InitComplete;

        /// <summary>Makes the fly-in the document's: its tool bars, then complete.</summary>
        public void Initialize(Document document)
        {
            Document = document;
            EventHandler<ToolBarsEventArgs> toolBars = InitToolBars;
            if (toolBars != null)
                toolBars(this, new ToolBarsEventArgs(document.ToolBars));
            EventHandler complete = InitComplete;
            if (complete != null)
                complete(this, EventArgs.Empty);
        }

        /// <summary>The document is closing.</summary>
        public virtual void OnUnload(object sender, EventArgs e)
        {
        }

        /// <summary>The fly-in's content below its caption, before its child controls.</summary>
        protected virtual void WriteContent(StringBuilder html)
        {
        }

        /// <summary>Writes the fly-in as an HTML block: its caption, its content, then its child controls.</summary>
        public void ToHtml(Page page)
        {
            StringBuilder html = new StringBuilder();
            html.Append("<div class='FlyIn' id='").Append(HttpUtility.HtmlAttributeEncode(GetType().Name)).Append("'>\n");
            html.Append("<div class='FlyInCaption'>").Append(HttpUtility.HtmlEncode(Text)).Append("</div>\n");
            WriteContent(html);
            page.Write(html.ToString());
            if (Controls.Count > 0)
            {
                System.Drawing.Size size = ContentSize;
                page.WriteLine("<div class='FlyInControls' style='position:relative;" + (size.Width > 0 ? "width:" + size.Width + "px;" : "") + "height:" + size.Height + "px'>");
                Gui.Render(page);
                page.WriteLine("</div>");
            }
            Web.RenderOnLoadJavaScript(page);
            page.Write("</div>\n");
        }

        /// <summary>The fly-in type of the full name, from the loaded assemblies or the assemblies beside them (bin).</summary>
        public static Type FindType(string fullName)
        {
            foreach (Assembly assembly in AppDomain.CurrentDomain.GetAssemblies())
            {
                Type type = assembly.GetType(fullName, false);
                if (type != null)
                    return type;
            }
            foreach (string file in Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.dll"))
            {
                Assembly assembly;
                try
                {
                    assembly = Assembly.LoadFrom(file);
                }
                catch (BadImageFormatException)
                {
                    continue;
                }
                Type type = assembly.GetType(fullName, false);
                if (type != null)
                    return type;
            }
            throw new TypeLoadException("No fly-in " + fullName + ".");
        }
    }
}
