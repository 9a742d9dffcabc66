using OSGeo.FDO.Geometry;

namespace Renritor.GeometryConverter.Wkt
{
    /// <summary>
    /// The converter of well-known text (the web map's editing client sends a geometry as WKT): the text
    /// is read as a feature data geometry and converted like one.
    /// </summary>
    public class Converter : Renritor.GeometryConverter.Fdo.Converter
    {
        public override Renritor.Graphic.Geometry ConvertFrom(object geometry)
        {
            string text = geometry as string;
            if (null == text)
                return base.ConvertFrom(geometry);
            using (FgfGeometryFactory factory = new FgfGeometryFactory())
                return base.ConvertFrom(factory.CreateGeometry(text));
        }
    }
}
