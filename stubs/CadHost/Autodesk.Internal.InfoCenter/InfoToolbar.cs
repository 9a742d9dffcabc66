// Stand-in for the CAD program's InfoCenter toolbar and its click event (Autodesk.Internal.InfoCenter).
using System;

namespace Autodesk.Internal.InfoCenter
{
    public enum InfoToolbarControls
    {
        SearchControl,
    }

    public class InfoToolbarItemEventArgs : EventArgs
    {
        public InfoToolbarItemEventArgs(InfoToolbarControls toolbarItem, string queryText)
        {
            ToolbarItem = toolbarItem;
            QueryText = queryText;
        }

        public InfoToolbarControls ToolbarItem { get; private set; }

        public string QueryText { get; private set; }
    }

    public class InfoToolbar
    {
        public event EventHandler<InfoToolbarItemEventArgs> InfoToolbarControlClicked;

        internal void OnInfoToolbarControlClicked(InfoToolbarItemEventArgs e)
        {
            EventHandler<InfoToolbarItemEventArgs> handler = InfoToolbarControlClicked;
            if (handler != null)
                handler(this, e);
        }
    }
}
