using System;

namespace Autodesk.Gis.Map.Platform.DataExchange
{
    /// <summary>A **MappingSchema** object specifies which Map 3D schema is used in the
    /// data exchange, the mapping option for FDO features not being mapped, and the unique
    /// name for the schema mapping object, if there is one.</summary>
    public class MappingSchema : OSGeo.FDO.Common.Xml.XmlSaxHandler
    {

        // Internal constructor. For internal use only.
        internal MappingSchema(System.IntPtr unmanaged, bool autoDelete) : base(unmanaged, autoDelete){ }

        // Internal accessor for unmanaged implementation object pointer
        unsafe internal AcDxMappingSchema* GetImpObj()
        {
            // Nothing checks the pointer type, so the handle must refer to a native mapping
            // schema.
            return (AcDxMappingSchema*)UnmanagedObject.ToPointer();
        }

        /// <summary>Gets the contained IDisposable interface (if any).</summary>
        /// <returns>Returns the IDisposable object.</returns>
        unsafe public override System.IntPtr GetDisposableObject()
        {
            // Gives back the address GetImpObj reads, so disposal acts on the wrapped native
            // schema.
            return new System.IntPtr((void*)GetImpObj());
        }
    }
}
