using System.Xml.Linq;

namespace Renritor.Graphic
{
    /// <summary>A coordinate system as its well-known text describes it.</summary>
    public interface ICsDescription
    {
        string Wkt { get; }
    }
}

namespace Renritor.Data
{
    public partial class TBConnection
    {
        /// <summary>The coordinate system the connection's geometries are kept in; null where none is set.</summary>
        public Renritor.Graphic.ICsDescription DefaultCoordinateSystem { get; set; }

        /// <summary>The feature source the map's layers read the connection's document from (Library://Renritor/Documents/&lt;document&gt;.FeatureSource).</summary>
        public string DocumentName { get { return "Library://Renritor/Documents/" + DocumentStore + ".FeatureSource"; } }

        /// <summary>The document's feature source: the product's provider on the connection's database (its Oracle service, else its file), the document its data store.</summary>
        public string DocumentFeatureSource
        {
            get
            {
                var oracle = Identifier as Provider.ConnectionIdentifier.Oracle;
                return new XElement("FeatureSource", new XElement("Provider", "Autodesk.Renritor"),
                    new XElement("Parameter", new XElement("Name", oracle != null ? "Service" : "File"), new XElement("Value", oracle != null ? oracle.ServiceName : ((Provider.ConnectionIdentifier.SQLite)Identifier).FileName)),
                    new XElement("Parameter", new XElement("Name", "DataStore"), new XElement("Value", DocumentStore))).ToString();
            }
        }

        /// <summary>The document: the Oracle service's or database file's name.</summary>
        private string DocumentStore
        {
            get { var oracle = Identifier as Provider.ConnectionIdentifier.Oracle; return oracle != null ? oracle.ServiceName : System.IO.Path.GetFileNameWithoutExtension(((Provider.ConnectionIdentifier.SQLite)Identifier).FileName); }
        }
    }
}
