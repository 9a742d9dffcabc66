using System;

namespace Autodesk.Gis.Map.Platform.DataExchange
{
    /// <summary>
    /// This wrapper holds a native identity-property mapping object and gives access to its
    /// pointer.
    /// </summary>
    public class MappingIdentityProperty : OSGeo.FDO.Common.Xml.XmlSaxHandler
    {
        // Internal constructor. For internal use only.
        internal MappingIdentityProperty(System.IntPtr unmanaged, bool autoDelete) : base(unmanaged, autoDelete){ }

        // Internal accessor for unmanaged implementation object pointer
        unsafe internal AcDxMappingIdentityProperty* GetImpObj()
        {
            // The handle is reinterpreted as a native identity property without any check, so it
            // must come from the constructor.
            return (AcDxMappingIdentityProperty*)UnmanagedObject.ToPointer();
        }

        /// <summary>Gets the contained IDisposable interface (if any).</summary>
        /// <returns>Returns the IDisposable object.</returns>
        unsafe public override System.IntPtr GetDisposableObject()
        {
            // The same pointer GetImpObj reads is returned, so disposal targets the wrapped
            // identity property.
            return new System.IntPtr((void*)GetImpObj());
        }
    }
}
