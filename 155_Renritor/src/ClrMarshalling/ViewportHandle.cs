/*
 * Wraps a Viewport and disposes it when the handle is disposed, unless the caller first takes
 * ownership back through release. The two accessors return the viewport, and the handle still owns
 * it afterwards.
 */
using System;
using Autodesk.AutoCAD.DatabaseServices;

namespace ClrMarshalling
{
    internal class ViewportHandle : IDisposable
    {
        private Viewport viewport;

        public ViewportHandle(Viewport _ptr)
        {
            viewport = _ptr;
        }

        public Viewport GetViewport()
        {
            return viewport;
        }

        public Viewport op_MemberSelection()
        {
            return viewport;
        }

        /// <summary>
        /// Clearing the field before returning means a later Dispose finds HasTarget false and does
        /// nothing. The returned viewport is then the caller's to dispose.
        /// </summary>
        public Viewport release()
        {
            Viewport released = viewport;
            viewport = null;
            return released;
        }

        private void ReleaseTarget()
        {
            if (HasTarget())
            {
                IDisposable disposable = viewport;
                if (disposable != null)
                {
                    disposable.Dispose();
                }
            }
        }

        private bool HasTarget()
        {
            return viewport != null;
        }

        protected virtual void Dispose(bool disposing)
        {
            // The false path does nothing, so only an explicit Dispose call touches the viewport.
            if (disposing)
            {
                ReleaseTarget();
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
