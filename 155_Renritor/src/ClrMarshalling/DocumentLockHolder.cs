using System;
using Renritor.Plot.Api;

namespace ClrMarshalling
{
    /// <summary>
    /// Owns a document locker and disposes it when released or replaced
    /// </summary>
    internal class DocumentLockHolder : IDisposable
    {
        /// <summary>
        /// The held document locker
        /// </summary>
        private PltDocumentLocker m_Locker;

        /// <summary>
        /// Creates an empty holder
        /// </summary>
        public DocumentLockHolder()
        {
            m_Locker = null;
        }

        /// <summary>
        /// Creates a holder owning the given locker
        /// </summary>
        /// <param name="locker">The locker to own</param>
        public DocumentLockHolder(PltDocumentLocker locker)
        {
            m_Locker = locker;
        }

        /// <summary>
        /// Replaces the held locker - the previous one is disposed
        /// </summary>
        /// <param name="newLocker">The new locker to own</param>
        public void reset(PltDocumentLocker newLocker)
        {
            // Replacing the locker with the same instance does nothing, which avoids disposing a
            // locker that is still held.
            if ((object)m_Locker != (object)newLocker)
            {
                // The old locker is disposed before the new one is stored, so one holder never
                // owns two lockers.
                DisposeHeld();
                m_Locker = newLocker;
            }
        }

        /// <summary>
        /// Returns the held locker
        /// </summary>
        public PltDocumentLocker get()
        {
            return m_Locker;
        }

        /// <summary>
        /// Hands the held locker over to the caller without disposing it
        /// </summary>
        public PltDocumentLocker release()
        {
            // After release, the holder no longer owns the locker, so disposing the holder leaves
            // it alone and the caller must dispose it.
            PltDocumentLocker released = m_Locker;
            m_Locker = null;
            return released;
        }

        private void DisposeHeld()
        {
            if (IsValid())
            {
                IDisposable held = m_Locker;
                if (held != null)
                {
                    held.Dispose();
                }
            }
        }

        private bool IsValid()
        {
            return m_Locker != null;
        }

        /// <summary>
        /// There is no finalizer, so when isDisposing is false, nothing is released.
        /// </summary>
        protected virtual void Dispose(bool isDisposing)
        {
            if (isDisposing)
            {
                // The reference is not cleared after disposing, so a second Dispose would dispose
                // the same locker again.
                DisposeHeld();
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
