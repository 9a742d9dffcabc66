using System;
using OSGeo.FDO.Common.Io;
using OSGeo.FDO.Common.Xml;

namespace Autodesk.Fdo.Fdo.Utilities.Schema
{
    /// <summary>
    /// The schema utilities' XMI (UML model) to feature schema XML transform that the XMI import calls.
    /// The transform (a style sheet of the feature data library's utilities) is not in the first
    /// commit; the import of XMI models ends here.
    /// </summary>
    public static class XmiSchemaTransform
    {
        public static void XmiToFdo(XmlReader reader, XmlWriter writer, IoTextWriter log)
        {
            throw new NotSupportedException("The XMI to feature schema transform is not here.");
        }
    }
}
