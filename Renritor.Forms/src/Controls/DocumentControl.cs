using System;
using System.Collections.Generic;
using Renritor.Forms.Events;
using Page = Renritor.Forms.Web.Page;

namespace Renritor.Forms.Base
{
    /// <summary>A control a document shows as a whole (a form or a fly-in): the session's application is its document's.</summary>
    public class DocumentControl : Control
    {
        public Document Document { get; set; }

        public override Application Application
        {
            get { return Document == null ? null : Document.Application; }
        }

        public new DocumentControlWeb Web
        {
            get { return (DocumentControlWeb)base.Web; }
        }

        protected override ControlWeb CreateWeb()
        {
            return new DocumentControlWeb();
        }
    }

    /// <summary>The page a form or fly-in is shown in: told when it loads, and the scripts it runs once loaded.</summary>
    public class DocumentControlWeb : ControlWeb
    {
        private readonly List<string> onLoadJavaScript = new List<string>();

        /// <summary>The page showing the control is loading (first, or again for an event of its own, see <see cref="Renritor.Forms.Web.Page.IsPostBack"/>).</summary>
        public event EventHandler<WebPageLoadEventArgs> PageLoading;

        /// <summary>Has the browser run the script each time the page showing the control has loaded.</summary>
        public void RegisterOnLoadJavaScript(string code)
        {
            onLoadJavaScript.Add(code);
        }

        public void OnPageLoading(Page page)
        {
            EventHandler<WebPageLoadEventArgs> handler = PageLoading;
            if (handler != null)
                handler(this, new WebPageLoadEventArgs(page));
        }

        /// <summary>Writes the scripts to run once the page has loaded.</summary>
        public void RenderOnLoadJavaScript(Page page)
        {
            foreach (string code in onLoadJavaScript)
                page.WriteLine("<script type='text/javascript'>window.addEventListener('load', function() { " + code + "; });</script>");
        }
    }
}

namespace Renritor.Forms
{
    /// <summary>
    /// A form of a document. <see cref="Show"/> has the web client show it over the page as a dialog
    /// box; <see cref="Close"/> (or its close box) takes it away and raises <see cref="Confirmed"/> with
    /// the result.
    /// </summary>
    public class DocumentForm : Base.DocumentControl, Ui.Interfaces.IWebEventTarget
    {
        public DocumentForm(Document document)
        {
            Document = document;
        }

        public event EventHandler<ConfirmedEventArgs> Confirmed;

        public void Show()
        {
            Application.Web.ShowForm(this);
        }

        /// <summary>Takes the form away, tells the listeners the result, then disposes of it.</summary>
        public void Close(System.Windows.Forms.DialogResult result)
        {
            Application.Web.CloseForm(this);
            EventHandler<ConfirmedEventArgs> handler = Confirmed;
            if (handler != null)
                handler(this, new ConfirmedEventArgs(result));
            Dispose();
        }

        /// <summary>The browser clicked the form's close box.</summary>
        public void OnWebEvent(string value)
        {
            Close(System.Windows.Forms.DialogResult.Cancel);
        }

        protected override Ui.Web.Control CreateGui()
        {
            return new DocumentFormGui(this);
        }

        private class DocumentFormGui : Ui.Web.Control
        {
            private readonly DocumentForm form;

            public DocumentFormGui(DocumentForm form)
                : base(form)
            {
                this.form = form;
            }

            public override void Render(Page page)
            {
                page.Register(form);
                page.WriteLine("<div style='background:#FFFFFF;border:1px solid #808080'>");
                page.WriteLine("<div class='DocumentFormCaption'>" + Html(form.Text) + " <a href='#' class='Close' onclick='" + Attribute(EventScript(form, string.Empty)) + "'>x</a></div>");
                page.WriteLine("<div style='position:relative;height:" + form.ContentSize.Height + "px'>");
                base.Render(page);
                page.WriteLine("</div></div>");
                form.Web.RenderOnLoadJavaScript(page);
            }
        }
    }

    public partial class WebState
    {
        private readonly List<DocumentForm> forms = new List<DocumentForm>();

        /// <summary>The forms shown over the session's pages, in the order shown.</summary>
        public IList<DocumentForm> Forms
        {
            get { return forms.AsReadOnly(); }
        }

        public void ShowForm(DocumentForm form)
        {
            if (!forms.Contains(form))
                forms.Add(form);
        }

        public void CloseForm(DocumentForm form)
        {
            forms.Remove(form);
        }
    }
}
