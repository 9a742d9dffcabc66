using System.Collections.Generic;
using Renritor.Forms.Events;
using Renritor.Forms.FlyIns;
using Renritor.Forms.Ui.Interfaces;
using Page = Renritor.Forms.Web.Page;

namespace Renritor.Forms.WebClient
{
    /// <summary>
    /// How the web client shows a page's fly-in and the forms over it, and hands the browser's events
    /// back: the controls last written into the fly-in's page answer the events that name their id
    /// (EventGuid, with EventValue), after the values posted with the event (text typed, choices made)
    /// are taken. Each fly-in page (the site's frames show several) keeps its own.
    /// </summary>
    public partial class WebApp
    {
        /// <summary>The page's script that sends an event back (a post of the fly-in's own form) and shows a context menu.</summary>
        private const string EventScript =
            "<script type='text/javascript'>\n" +
            "function WebFormsEvent(guid, value, e) { var form = document.getElementById('WebFormsForm'); form.EventGuid.value = guid; form.EventValue.value = value; form.submit(); if (e && e.stopPropagation) e.stopPropagation(); return false; }\n" +
            "function WebFormsMenu(id, e) { var menu = document.getElementById(id); menu.style.display = menu.style.display == 'none' ? 'block' : 'none'; if (e && e.stopPropagation) e.stopPropagation(); return false; }\n" +
            "</script>\n";
        private readonly Dictionary<string, IDictionary<string, IWebEventTarget>> eventTargets = new Dictionary<string, IDictionary<string, IWebEventTarget>>();
        private string responseContentType;
        private byte[] binaryResponse;

        /// <summary>The page's posted value of the name, else its query's; null when it has neither.</summary>
        private string PageValue(string name)
        {
            string value;
            if (pageForm.TryGetValue(name, out value) || pageQuery.TryGetValue(name, out value))
                return value;
            return null;
        }

        /// <summary>Answers the script event the request names (a custom content event writes the whole answer); false when it names none.</summary>
        private bool ExecuteWebEvent()
        {
            string guid = PageValue("EventGuid");
            WebCustomContentEvent content = WebCustomContentEvent.Find(guid);
            if (content != null)
            {
                Page page = new Page(pageQuery, pageForm, true);
                content.OnExecute(page);
                responseContentType = page.ResponseContentType;
                binaryResponse = page.BinaryResponse;
                response.Append(page.Text);
                return true;
            }
            WebEvent webEvent = WebEvent.Find(guid);
            if (webEvent == null)
                return false;
            webEvent.OnExecute(PageValue("EventValue"));
            return true;
        }

        /// <summary>
        /// Shows the document's fly-in of the type name alone (nothing where it is not available): tells
        /// it the page loads, hands it the event the page sent back, then writes it with the forms shown
        /// over it and the script code the session's logic left.
        /// </summary>
        private void ShowExclusiveFlyIn(string fullName)
        {
            DocumentFlyIn flyIn = application.Document.FlyIn(DocumentFlyIn.FindType(fullName));
            if (!flyIn.IsAvailable)
                return;
            string guid = PageValue("EventGuid");
            Page page = new Page(pageQuery, pageForm, guid != null);
            if (page.IsPostBack)
            {
                flyIn.LoadPostData(page);
                foreach (DocumentForm form in application.Web.Forms)
                    form.LoadPostData(page);
            }
            flyIn.Web.OnPageLoading(page);
            IDictionary<string, IWebEventTarget> targets;
            IWebEventTarget target;
            if (page.IsPostBack && eventTargets.TryGetValue(fullName, out targets) && targets.TryGetValue(guid, out target))
                target.OnWebEvent(PageValue("EventValue") ?? string.Empty);

            page.Write(EventScript);
            page.WriteLine("<form id='WebFormsForm' method='post'><input type='hidden' name='EventGuid' value=''><input type='hidden' name='EventValue' value=''>");
            flyIn.ToHtml(page);
            foreach (DocumentForm form in application.Web.Forms)
            {
                page.WriteLine("<div class='DocumentFormBox' style='position:absolute;left:0;top:0;z-index:5'>");
                form.RenderControl(page);
                page.WriteLine("</div>");
            }
            page.WriteLine("</form>");
            eventTargets[fullName] = page.Targets;
            response.Append(page.Text);
            WebExternalWriteCode();
        }
    }
}
