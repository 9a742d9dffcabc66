/*
 * Holds an ICoordinateSystems and disposes it with the holder when it is non-null. There is no
 * release(), so ownership cannot be handed back.
 */
using System;
using Renritor.CoordinateSystem.API;

namespace ClrMarshalling
{
    /// <summary>
    /// Owns a coordinate system collection and disposes it with itself.
    /// </summary>
    internal class LockStateCallback : IDisposable
    {
        private ICoordinateSystems coordinateSystems;

        /// <summary>
        /// The holder takes ownership of the passed collection, and null is accepted.
        /// </summary>
        public LockStateCallback(ICoordinateSystems _ptr)
        {
            coordinateSystems = _ptr;
        }

        /// <summary>
        /// Lends the collection without giving up ownership, so callers must not keep it past
        /// Dispose.
        /// </summary>
        public ICoordinateSystems op_MemberSelection()
        {
            ICoordinateSystems result = coordinateSystems;
            return result;
        }

        private void DisposeHandle()
        {
            if (IsValid())
            {
                IDisposable disposable = coordinateSystems;
                if (disposable != null)
                {
                    disposable.Dispose();
                }
            }
        }

        private bool IsValid()
        {
            // The cast to object keeps this a plain reference test against null.
            bool result = (object)coordinateSystems != null;
            return result;
        }

        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                DisposeHandle();
            }
        }

        #region implementation of IDisposable
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
        #endregion
    }
}
