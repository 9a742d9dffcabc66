using System;

namespace Renritor.Forms.Logic
{
    /// <summary>
    /// Business logic of one form or page, living in a session's application (in the web site,
    /// in the session's own application domain, reached from the pages across it).
    /// </summary>
    public abstract class ApplicationLogic : MarshalByRefObject, IDisposable
    {
        protected ApplicationLogic(Application application)
        {
            Application = application;
        }

        protected Application Application { get; private set; }

        /// <summary>The logic lives as long as its session.</summary>
        public override object InitializeLifetimeService()
        {
            return null;
        }

        public virtual void Dispose()
        {
        }
    }
}
