using System;

namespace Autodesk.Gis.Map.Platform.DataExchange
{
    /// <summary>The **MappingClass** interface defines methods for working with class mapping. 
    /// <remarks>
    /// Arguments to these methods that specify classes may be either
    /// allocated using wchar_t and fully-qualified name (schema name contained within the
    /// class name), or allocated/deleted via the new/delete keywords and contain a class
    /// name segment with no schema name. 
    /// 
    /// Methods that accept AcDxDataExchangeMgd.im.MappingProperty arguments may be
    /// either allocated using new/delete or allocated as a local or global variable
    /// referenced by pointer. 
    /// 
    /// When passing any object
    /// onto the AutoCAD Map 3D data exchange method or property, the passed-in object is
    /// copied (a reference count is incremented) so the caller of the method must still
    /// release the resources used by the passed-in object and the called object will
    /// release the object copy it created.
    /// </remarks>
    /// </summary>
    public class MappingClass : OSGeo.FDO.Common.Xml.XmlSaxHandler
    {

        // Internal constructor. For internal use only.
        internal MappingClass(System.IntPtr unmanaged, bool autoDelete) : base(unmanaged, autoDelete){ }

        // Internal accessor for unmanaged implementation object pointer
        unsafe internal AcDxMappingClass* GetImpObj()
        {
            // The cast relies on the constructor having received a pointer to a native mapping
            // class; nothing is checked at run time.
            return (AcDxMappingClass*)UnmanagedObject.ToPointer();
        }

        /// <summary>Gets the contained IDisposable interface (if any).</summary>
        /// <returns>Returns the IDisposable object.</returns>
        unsafe public override System.IntPtr GetDisposableObject()
        {
            // Returns the address GetImpObj reads, so disposal acts on the native mapping class
            // held here.
            return new System.IntPtr((void*)GetImpObj());
        }
    }
}
