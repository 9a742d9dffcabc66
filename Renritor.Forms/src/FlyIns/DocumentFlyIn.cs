using System;
using System.IO;
using System.Reflection;
using System.Text;
using System.Web;

namespace Renritor.Forms.FlyIns
{
    /// <summary>
    /// A panel of the open document that a web page shows on its own (the page names its type in the
    /// session value ExclusiveDocumentFlyInFullName); it writes its HTML into the page's response.
    /// </summary>
    public abstract partial class DocumentFlyIn
    {
        public Document Document { get; set; }

        /// <summary>The fly-in's caption.</summary>
        public string Text { get; set; }

        /// <summary>The fly-in's content below its caption.</summary>
        protected abstract void WriteContent(StringBuilder html);

        /// <summary>The fly-in as an HTML block: its caption, then its content.</summary>
        public string ToHtml()
        {
            StringBuilder html = new StringBuilder();
            html.Append("<div class='FlyIn' id='").Append(HttpUtility.HtmlAttributeEncode(GetType().Name)).Append("'>\n");
            html.Append("<div class='FlyInCaption'>").Append(HttpUtility.HtmlEncode(Text)).Append("</div>\n");
            WriteContent(html);
            html.Append("</div>\n");
            return html.ToString();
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
