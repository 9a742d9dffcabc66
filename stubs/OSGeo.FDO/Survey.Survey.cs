// Stand-in for the feature data access library (FDO), the pieces the map survey add-on (054)
// uses beside the rest of this stand-in: a text reader over a schema file
// (OSGeo.FDO.Common.Io.IoTextReader), reading feature schemas from it
// (FeatureSchemaCollection.ReadXml; the file holds Schema elements in the form this library's
// data files keep them), and the connection's capabilities with Flush (the data file is written).
using System;
using System.Linq;
using System.Xml.Linq;

namespace OSGeo.FDO.Common.Io
{
    /// <summary>A text reader over a file, as the schema reader takes it.</summary>
    public class IoTextReader : IDisposable
    {
        public IoTextReader(string fileName) { FileName = fileName; }
        public string FileName { get; private set; }
        public void Dispose() { }
    }
}

namespace OSGeo.FDO.Schema
{
    public partial class FeatureSchemaCollection
    {
        /// <summary>Adds each Schema element of the document (its root or the root's children).</summary>
        public void ReadXml(Common.Io.IoTextReader reader)
        {
            XElement root = XDocument.Load(reader.FileName).Root;
            var schemas = root.Name.LocalName == "Schema" ? new[] { root } : root.Elements("Schema").ToArray();
            foreach (XElement xs in schemas) Add(Connections.SchemaXml.Read(xs));
        }
    }
}

namespace OSGeo.FDO.Connections.Capabilities
{
    public partial interface IConnectionCapabilities : IDisposable
    {
        bool SupportsFlush();
    }

    internal partial class ConnectionCapabilitiesImp : IConnectionCapabilities
    {
        public bool SupportsFlush() { return true; }
        public void Dispose() { }
    }
}

namespace OSGeo.FDO.Connections
{
    public partial interface IConnection
    {
        Capabilities.IConnectionCapabilities ConnectionCapabilities { get; }
        void Flush();
    }

    public partial class IConnectionImp
    {
        public Capabilities.IConnectionCapabilities ConnectionCapabilities { get { return new Capabilities.ConnectionCapabilitiesImp(); } }

        /// <summary>Writes the data file (each command already does).</summary>
        public void Flush()
        {
            if (Store != null) Store.Save();
        }
    }
}

namespace OSGeo.FDO.Common
{
    /// <summary>A string of a string collection.</summary>
    public class StringElement : IDisposable
    {
        public StringElement(string value) { String = value; }
        public string String { get; private set; }
        public void Dispose() { }
    }

    public class StringCollection : System.Collections.Generic.List<StringElement>, IDisposable
    {
        public void Dispose() { }
    }
}

namespace OSGeo.FDO.Commands
{
    public partial class PropertyValueCollection : IDisposable
    {
        public void Dispose() { }
    }
}

namespace OSGeo.FDO.Commands.Schema
{
    public partial interface IDescribeSchema
    {
        /// <summary>The classes asked for; the stand-in describes whole schemas.</summary>
        Common.StringCollection ClassNames { get; set; }
    }
}

namespace OSGeo.FDO.Connections
{
    internal partial class DescribeSchemaCommand
    {
        public Common.StringCollection ClassNames { get; set; }
    }

    public partial interface IConnectionPropertyDictionary : IDisposable { }
    public partial interface IConnectionInfo : IDisposable { }

    internal partial class PropertyDictionary
    {
        public void Dispose() { }
    }
}

namespace OSGeo.FDO
{
    public partial interface IConnectionManager : IDisposable { }
}

namespace OSGeo.FDO.ClientServices
{
    public static partial class FeatureAccessManager
    {
        private partial class Registry
        {
            public void Dispose() { }
        }
    }
}

namespace OSGeo.FDO.Schema
{
    public partial class SchemaElementCollectionBase<T> : IDisposable
    {
        public void Dispose() { }
    }

    /// <summary>An association between classes (not kept in the data file; the survey schema drops them for SDF).</summary>
    public partial class AssociationPropertyDefinition : PropertyDefinition
    {
        public AssociationPropertyDefinition() { }
        public AssociationPropertyDefinition(string name, string description) : base(name, description) { }
        public override PropertyType PropertyType { get { return PropertyType.PropertyType_AssociationProperty; } }
    }
}

namespace OSGeo.FDO.Geometry
{
    public partial interface IDirectPosition : IDisposable { }

    public partial class DirectPositionImpl
    {
        public void Dispose() { }
    }

    public partial class FgfGeometryFactory
    {
        public IDirectPosition CreatePositionXY(double x, double y)
        {
            return new DirectPositionImpl { X = x, Y = y, Dimensionality = (int)Geometry.Dimensionality.Dimensionality_XY };
        }

        public IDirectPosition CreatePositionXYZ(double x, double y, double z) { return new DirectPositionImpl(x, y, z); }
    }
}
