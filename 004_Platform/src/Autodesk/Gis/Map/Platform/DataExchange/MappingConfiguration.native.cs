using System;

namespace Autodesk.Gis.Map.Platform.DataExchange
{
    public partial class MappingConfiguration : OSGeo.FDO.Common.Xml.XmlSaxHandler, OSGeo.FDO.Xml.IXmlDeserializable, OSGeo.FDO.Xml.IXmlSerializable
    {
        // Internal constructor. For internal use only.
        internal MappingConfiguration(System.IntPtr unmanaged, bool autoDelete) : base(unmanaged, autoDelete){ }

        // Internal accessor for unmanaged implementation object pointer
        unsafe internal AcDxMappingConfiguration* GetImpObj()
        {
            // This is an unchecked reinterpretation of the handle as a native mapping
            // configuration. Unlike its siblings, this class does not override
            // GetDisposableObject.
            return (AcDxMappingConfiguration*)UnmanagedObject.ToPointer();
        }
    }
}
