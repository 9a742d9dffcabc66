using System;
using Renritor.Forms.Logic;

namespace Renritor.Forms.Web
{
    /// <summary>The logic behind one web page, created in the session's application.</summary>
    public abstract class PageLogic : ApplicationLogic
    {
        protected PageLogic(Application application)
            : base(application)
        {
        }
    }

    /// <summary>A page interaction run by class name (Client.RunClass): made with the page, run once, disposed.</summary>
    public abstract class InteractionPage : IDisposable
    {
        protected InteractionPage(System.Web.UI.Page page)
        {
            Page = page;
        }

        protected System.Web.UI.Page Page { get; private set; }

        /// <summary>Runs the interaction; the result goes back to the caller.</summary>
        public abstract string Run();

        public virtual void Dispose()
        {
        }
    }
}
