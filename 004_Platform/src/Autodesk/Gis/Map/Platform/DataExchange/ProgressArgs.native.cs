using System;

namespace Autodesk.Gis.Map.Platform.DataExchange
{
    /// <summary>Defines progress constants passed to event handlers. 
    /// </summary>
    public partial class ProgressArgs : OSGeo.FDO.Runtime.Disposable, IProgressArgs
    {
        // Internal constructor. For internal use only.
        internal ProgressArgs(System.IntPtr unmanaged, bool autoDelete) : base(unmanaged, autoDelete){ }

        /// <summary>The default constructor for ProgressArgs instances.</summary>
        public ProgressArgs() : base(System.IntPtr.Zero, false){ }
        // Internal accessor for unmanaged implementation object pointer
        unsafe internal IAcDxDataExchangeProgressArgs* GetImpObj()
        {
            // For an instance made by the public constructor, the handle is zero, so this returns
            // a null pointer that must not be dereferenced.
            return (IAcDxDataExchangeProgressArgs*)UnmanagedObject.ToPointer();
        }

        /// <summary>Gets the contained IDisposable interface (if any).</summary>
        /// <returns>Returns the IDisposable object.</returns>
        unsafe public override System.IntPtr GetDisposableObject()
        {
            // For a default-constructed instance this returns IntPtr.Zero, because no native
            // object is wrapped.
            return new System.IntPtr((void*)GetImpObj());
        }
    }
}
