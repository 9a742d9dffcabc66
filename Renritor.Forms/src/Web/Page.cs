using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using Renritor.Forms.Ui.Interfaces;

namespace Renritor.Forms.Web
{
    /// <summary>
    /// One request of the session's browser as the web client hands it to the controls: the page's
    /// query and form values in; the answer out (text, or bytes with their content type); and the
    /// controls that can answer the browser's next event, registered by their id as they are written.
    /// </summary>
    public class Page
    {
        private readonly IDictionary<string, string> query;
        private readonly IDictionary<string, string> form;
        private readonly StringBuilder text = new StringBuilder();
        private readonly Dictionary<string, IWebEventTarget> targets = new Dictionary<string, IWebEventTarget>();
        private MemoryStream binary;

        public Page(IDictionary<string, string> query, IDictionary<string, string> form, bool isPostBack)
        {
            this.query = query;
            this.form = form;
            IsPostBack = isPostBack;
        }

        /// <summary>Whether the request is an event the page's own controls sent back.</summary>
        public bool IsPostBack { get; private set; }

        /// <summary>The query value of the name; null when the request has none.</summary>
        public string QueryString(string name)
        {
            string value;
            return query.TryGetValue(name, out value) ? value : null;
        }

        /// <summary>The posted form value of the name; null when the request has none.</summary>
        public string Form(string name)
        {
            string value;
            return form.TryGetValue(name, out value) ? value : null;
        }

        /// <summary>The content type of the answer; null for the page's own (HTML).</summary>
        public string ResponseContentType { get; set; }

        public void Write(string html)
        {
            text.Append(html);
        }

        public void WriteLine(string html)
        {
            text.Append(html).Append('\n');
        }

        /// <summary>Adds bytes to the answer, which then is these bytes alone.</summary>
        public void BinaryWrite(byte[] data)
        {
            if (binary == null)
                binary = new MemoryStream();
            binary.Write(data, 0, data.Length);
        }

        /// <summary>The text written so far.</summary>
        public string Text
        {
            get { return text.ToString(); }
        }

        /// <summary>The bytes written; null when none were.</summary>
        public byte[] BinaryResponse
        {
            get { return binary == null ? null : binary.ToArray(); }
        }

        /// <summary>Lets the target answer the browser's events that name its id.</summary>
        public void Register(IWebEventTarget target)
        {
            targets[target.Guid] = target;
        }

        /// <summary>The targets written into the page, by id.</summary>
        public IDictionary<string, IWebEventTarget> Targets
        {
            get { return targets; }
        }
    }
}
