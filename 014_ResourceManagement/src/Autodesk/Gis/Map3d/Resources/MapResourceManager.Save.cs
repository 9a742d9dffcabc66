namespace NativeTypes { }

namespace ResourceManagement
{
    /// <summary>The native resource a MapResource wraps; opaque here (its native half is not in the first commit).</summary>
    internal struct IMapResource { }
}

namespace Autodesk.Gis.Map3d.Resources
{
    using System.Collections;
    using System.Collections.Generic;
    using System.Linq;
    using System.Xml.Linq;
    using OSGeo.MapGuide;

    /// <summary>A resource the manager holds.</summary>
    public interface IMapResource { }

    public partial class MapResourceManager
    {
        static readonly XNamespace Rdf = "http://www.w3.org/1999/02/22-rdf-syntax-ns#";
        const string Definitions = "http://www.autodesk.com/gis/resource/definitions/";
        const uint ModelVersion = 1;

        /// <summary>The manager holds no resources of its own between saves.</summary>
        public IEnumerator GetEnumerator() { return Enumerable.Empty<IMapResource>().GetEnumerator(); }

        /// <summary>
        /// Writes the given repository resources into one layer file: an RDF description per
        /// resource (its type, after the resource identifier's extension, and its content as a
        /// literal) and the LayerSchema statement with the model version.
        /// </summary>
        public void Save(IEnumerable<string> resourceIds, string url)
        {
            var repository = (MgResourceService)new MgSiteConnection().CreateService(MgServiceType.ResourceService);
            var rdf = new XElement(Rdf + "RDF", new XAttribute(XNamespace.Xmlns + "rdf", Rdf.NamespaceName),
                new XAttribute(XNamespace.Xmlns + "defs", Definitions),
                new XElement(Rdf + "Description", new XAttribute(Rdf + "about", "LayerSchema"),
                    new XElement((XNamespace)Definitions + "Schema", ModelVersion)));
            foreach (string id in resourceIds)
            {
                var resId = new MgResourceIdentifier(id);
                rdf.Add(new XElement(Rdf + "Description", new XAttribute(Rdf + "about", id),
                    new XElement(Rdf + "type", new XAttribute(Rdf + "resource", Definitions + resId.GetResourceType())),
                    new XElement((XNamespace)Definitions + "Stream", repository.GetResourceContent(resId).ToString())));
            }
            new XDocument(rdf).Save(url);
        }
    }
}

internal unsafe partial class Module1
{
    /// <summary>The add-on's resource manager (id 0: the current one). Its native half is not in the
    /// first commit; the managed manager keeps no native state, so there is no pointer to give.</summary>
    internal static void* dmq(long id) { return (void*)0; }
}
