using System;

namespace Renritor.Forms.WebClient
{
    /// <summary>A map the web client's browser calls (the map server's map interface).</summary>
    public interface IMap
    {
    }
}

namespace Renritor.Forms.Events
{
    /// <summary>An event a listener may cancel.</summary>
    public class CancelEventArgs : System.ComponentModel.CancelEventArgs
    {
    }

    /// <summary>A web page of the session is loading.</summary>
    public partial class WebPageLoadEventArgs : EventArgs
    {
    }
}

namespace Renritor.Forms
{
    /// <summary>A plug-in of the application: told before the application loads.</summary>
    public abstract partial class ApplicationPlugIn
    {
        public Application Application { get; set; }

        public virtual void OnPreLoad(object sender, EventArgs e)
        {
        }
    }

    /// <summary>
    /// A plug-in of the record dialog: told before records are updated all at once (which it may cancel),
    /// after they are, and when the update was cancelled.
    /// </summary>
    public abstract class DialogPlugIn
    {
        public Application Application { get; set; }

        public event EventHandler<Events.CancelEventArgs> RecordGlobalUpdating;
        public event EventHandler RecordGlobalUpdated;
        public event EventHandler RecordGlobalUpdatingCanceled;

        /// <summary>Tells the listeners a global update starts; false when one cancelled it (then they are told so).</summary>
        public bool OnRecordGlobalUpdating()
        {
            Events.CancelEventArgs e = new Events.CancelEventArgs();
            EventHandler<Events.CancelEventArgs> handler = RecordGlobalUpdating;
            if (handler != null)
                handler(this, e);
            if (e.Cancel)
                OnRecordGlobalUpdatingCanceled();
            return !e.Cancel;
        }

        public void OnRecordGlobalUpdated()
        {
            EventHandler handler = RecordGlobalUpdated;
            if (handler != null)
                handler(this, EventArgs.Empty);
        }

        public void OnRecordGlobalUpdatingCanceled()
        {
            EventHandler handler = RecordGlobalUpdatingCanceled;
            if (handler != null)
                handler(this, EventArgs.Empty);
        }
    }
}
