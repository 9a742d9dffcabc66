// Stand-in for the map server API (OSGeo.MapGuide): the members the bulk copy program (075) reads
// beside the rest of this stand-in: a data or geometric property's remaining attributes, a feature
// reader's values by position, a layer's geometry property (from its layer definition), and the
// coordinate system catalog's WKT-to-code conversion.
using System;
using System.Linq;
using System.Xml.Linq;

namespace OSGeo.MapGuide
{
    public partial class MgDataPropertyDefinition
    {
        public string GetDefaultValue() { return DefaultValue; }
        public bool GetReadOnly() { return ReadOnly; }
        public int GetPrecision() { return Precision; }
        public int GetScale() { return Scale; }
        public string GetQualifiedName() { return Name; }
    }

    public partial class MgGeometricPropertyDefinition
    {
        public bool ReadOnly { get; set; }
        public bool GetHasElevation() { return HasElevation; }
        public bool GetHasMeasure() { return HasMeasure; }
        public bool GetReadOnly() { return ReadOnly; }
        public string GetQualifiedName() { return Name; }
    }

    public partial class MgFeatureReader
    {
        public virtual int GetPropertyIndex(string propertyName) { return classDefinition.GetProperties().IndexOf(classDefinition.GetProperties()[propertyName]); }
        public virtual bool IsNull(int index) { return IsNull(GetPropertyName(index)); }
        public virtual string GetString(int index) { return GetString(GetPropertyName(index)); }
        public virtual bool GetBoolean(int index) { return GetBoolean(GetPropertyName(index)); }
        public virtual byte GetByte(int index) { return GetByte(GetPropertyName(index)); }
        public virtual MgDateTime GetDateTime(int index) { return GetDateTime(GetPropertyName(index)); }
        public virtual double GetDouble(int index) { return GetDouble(GetPropertyName(index)); }
        public virtual short GetInt16(int index) { return GetInt16(GetPropertyName(index)); }
        public virtual int GetInt32(int index) { return GetInt32(GetPropertyName(index)); }
        public virtual long GetInt64(int index) { return GetInt64(GetPropertyName(index)); }
        public virtual float GetSingle(int index) { return GetSingle(GetPropertyName(index)); }
        public virtual MgByteReader GetGeometry(int index) { return GetGeometry(GetPropertyName(index)); }
    }

    public abstract partial class MgLayerBase
    {
        /// <summary>The geometry property the layer definition draws (its Geometry element).</summary>
        public virtual string GetFeatureGeometryName()
        {
            if (layerDefinition == null)
                return string.Empty;
            XElement vector = XDocument.Parse(new MgResourceService().GetResourceContent(layerDefinition).ToString()).Root.Elements().First();
            return (string)vector.Elements().FirstOrDefault(e => e.Name.LocalName == "Geometry") ?? string.Empty;
        }
    }

    public partial class MgCoordinateSystemFactory
    {
        /// <summary>The catalog code a WKT names (its first quoted name; a local system is the catalog's arbitrary
        /// X-Y system in its unit); an unknown one throws.</summary>
        public string ConvertWktToCoordinateSystemCode(string wkt)
        {
            if (wkt.TrimStart().StartsWith("LOCAL_CS", StringComparison.Ordinal))
            {
                double metres = new MgCoordinateSystem(wkt, wkt, MgCoordinateSystemProjectionCode.Nerth, 0, false) { Wkt = wkt }.ConvertCoordinateSystemUnitsToMeters(1);
                MgCoordinateSystem local = MgCoordinateSystemCatalog.Systems.FirstOrDefault(s => !s.IsEarth && Math.Abs(s.ConvertCoordinateSystemUnitsToMeters(1) - metres) < 1e-9 * metres);
                if (local == null)
                    throw new MgException("No arbitrary X-Y system of the catalog has the unit of: " + wkt);
                return local.CsCode;
            }
            int start = wkt.IndexOf('"') + 1;
            int end = start > 0 ? wkt.IndexOf('"', start) : -1;
            if (end <= start)
                throw new MgException("Not a coordinate system WKT: " + wkt);
            return CreateFromCode(wkt.Substring(start, end - start)).CsCode;
        }
    }
}
