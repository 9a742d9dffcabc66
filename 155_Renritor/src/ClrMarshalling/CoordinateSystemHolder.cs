using System;
using Renritor.CoordinateSystem.API;

namespace ClrMarshalling
{
    /// <summary>
    /// Owns a coordinate system and disposes it together with the holder
    /// </summary>
    internal class CoordinateSystemHolder : IDisposable
    {
        /// <summary>
        /// The held coordinate system
        /// </summary>
        private ICoordinateSystem m_CoordinateSystem;

        /// <summary>
        /// Creates a holder owning the given coordinate system
        /// </summary>
        /// <param name="coordinateSystem">The coordinate system to own</param>
        public CoordinateSystemHolder(ICoordinateSystem coordinateSystem)
        {
            // The holder takes ownership, so the coordinate system is disposed when the holder is
            // disposed.
            m_CoordinateSystem = coordinateSystem;
        }

        /// <summary>
        /// Access to the held coordinate system
        /// </summary>
        [System.Runtime.CompilerServices.SpecialName]
        public ICoordinateSystem op_MemberSelection()
        {
            return m_CoordinateSystem;
        }

        private void DisposeHeld()
        {
            if (IsValid())
            {
                // The coordinate system is disposed only when the actual object implements
                // IDisposable; otherwise nothing is released.
                IDisposable held = m_CoordinateSystem as IDisposable;
                if (held != null)
                {
                    held.Dispose();
                }
            }
        }

        private bool IsValid()
        {
            // The cast to object makes this a reference comparison with null, not one that goes
            // through an == operator defined on the type.
            return (object)m_CoordinateSystem != null;
        }

        protected virtual void Dispose(bool isDisposing)
        {
            if (isDisposing)
            {
                // The field keeps its reference after disposal, so op_MemberSelection can still
                // return the disposed object.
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
