using System;

namespace Autodesk.Gis.Map.Platform.DataExchange
{
    /// <summary>Links a Map 3D FDO property to an attribute or property in the AutoCAD DWG
    /// file.</summary>
    public class MappingProperty : OSGeo.FDO.Common.Xml.XmlSaxHandler
    {

        // Internal constructor. For internal use only.
        internal MappingProperty(System.IntPtr unmanaged, bool autoDelete) : base(unmanaged, autoDelete){ }

        // Internal accessor for unmanaged implementation object pointer
        unsafe internal AcDxMappingProperty* GetImpObj()
        {
            // The handle passed to the constructor must point at a native mapping property,
            // because the cast does no check.
            return (AcDxMappingProperty*)UnmanagedObject.ToPointer();
        }

        /// <summary>Gets the contained IDisposable interface (if any).</summary>
        /// <returns>Returns the IDisposable object.</returns>
        unsafe public override System.IntPtr GetDisposableObject()
        {
            // Returns the wrapped native address, so the disposal logic releases this same mapping
            // property.
            return new System.IntPtr((void*)GetImpObj());
        }
    }
}
