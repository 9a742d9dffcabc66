using System;
using System.Collections.Generic;

namespace Renritor.Forms
{
    /// <summary>What the fly-ins and forms of a session ask of its application.</summary>
    public partial class Application
    {
        /// <summary>The open workspace is about to close.</summary>
        public event EventHandler<Events.CancelEventArgs> WorkspaceClosing;

        private void OnWorkspaceClosing()
        {
            EventHandler<Events.CancelEventArgs> handler = WorkspaceClosing;
            if (handler != null)
                handler(this, new Events.CancelEventArgs());
            foreach (DocumentForm form in new List<DocumentForm>(web.Forms))
            {
                web.CloseForm(form);
                form.Dispose();
            }
        }

        /// <summary>Opens the help topic in a window of the session's browser.</summary>
        public void ShowHelp(string topic)
        {
            web.AddJavaScriptCode("window.open('help/" + Tools.ToJava(topic) + ".htm');");
        }
    }
}
