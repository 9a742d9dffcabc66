using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Renritor.Forms.Events
{
    /// <summary>A form was closed with the result.</summary>
    public class ConfirmedEventArgs : EventArgs
    {
        public ConfirmedEventArgs(DialogResult result)
        {
            Result = result;
        }

        public DialogResult Result { get; private set; }
    }

    /// <summary>A menu item was clicked.</summary>
    public class MenuItemClickEventArgs : EventArgs
    {
    }

    public delegate void MenuItemClickEventHandler(object sender, MenuItemClickEventArgs e);

    /// <summary>The choice of a list changed.</summary>
    public class ListEventArgs : EventArgs
    {
    }

    public delegate void ListEventHandler(object sender, ListEventArgs e);

    /// <summary>A web page of the session is loading: the request the page is for.</summary>
    public partial class WebPageLoadEventArgs
    {
        public WebPageLoadEventArgs(Renritor.Forms.Web.Page page)
        {
            Page = page;
        }

        public Renritor.Forms.Web.Page Page { get; private set; }
    }

    /// <summary>The document's tool bars, for a fly-in to add its buttons to.</summary>
    public class ToolBarsEventArgs : EventArgs
    {
        public ToolBarsEventArgs(ToolBars toolBars)
        {
            ToolBars = toolBars;
        }

        public ToolBars ToolBars { get; private set; }
    }

    /// <summary>
    /// An event a page's script sends back by its <see cref="Guid"/> with a value (the web client's
    /// address names it as EventGuid, the value as EventValue); it raises <see cref="Execute"/>.
    /// </summary>
    public class WebEvent
    {
        private static readonly Dictionary<string, WebEvent> events = new Dictionary<string, WebEvent>();

        public WebEvent()
        {
            Guid = System.Guid.NewGuid().ToString();
            lock (events)
                events[Guid] = this;
        }

        public string Guid { get; private set; }

        public event EventHandler<WebEventArgs> Execute;

        /// <summary>The event of the id; null when there is none.</summary>
        public static WebEvent Find(string guid)
        {
            WebEvent found;
            lock (events)
                return guid != null && events.TryGetValue(guid, out found) ? found : null;
        }

        public void OnExecute(string value)
        {
            EventHandler<WebEventArgs> handler = Execute;
            if (handler != null)
                handler(this, new WebEventArgs(value));
        }
    }

    public class WebEventArgs : EventArgs
    {
        public WebEventArgs(string value)
        {
            Value = value ?? string.Empty;
        }

        public string Value { get; private set; }
    }

    /// <summary>
    /// A request whose answer a handler writes itself (a picture, a file): the page's address names
    /// the event as EventGuid; <see cref="Execute"/> gets the page to write to.
    /// </summary>
    public class WebCustomContentEvent
    {
        private static readonly Dictionary<string, WebCustomContentEvent> events = new Dictionary<string, WebCustomContentEvent>();

        public WebCustomContentEvent()
        {
            Guid = System.Guid.NewGuid().ToString();
            lock (events)
                events[Guid] = this;
        }

        public string Guid { get; private set; }

        public event EventHandler<WebCustomContentEventArgs> Execute;

        /// <summary>The event of the id; null when there is none.</summary>
        public static WebCustomContentEvent Find(string guid)
        {
            WebCustomContentEvent found;
            lock (events)
                return guid != null && events.TryGetValue(guid, out found) ? found : null;
        }

        public void OnExecute(Renritor.Forms.Web.Page page)
        {
            EventHandler<WebCustomContentEventArgs> handler = Execute;
            if (handler != null)
                handler(this, new WebCustomContentEventArgs(page));
        }
    }

    public class WebCustomContentEventArgs : EventArgs
    {
        /// <summary>The page the answer is written to.</summary>
        public readonly Renritor.Forms.Web.Page page;

        public WebCustomContentEventArgs(Renritor.Forms.Web.Page page)
        {
            this.page = page;
        }
    }
}
