namespace NativeTypes { }

namespace ResourceManagement
{
    /// <summary>The native resource a MapResource wraps; opaque here (its native half is not here).</summary>
    internal struct IMapResource { }
}

namespace Autodesk.Gis.Map3d.Resources
{
    using System.Collections;
    using System.Collections.Generic;
    using System.Linq;
    using Autodesk.Gis.Map.Internal.ResourceManager;
    using OSGeo.MapGuide;

    /// <summary>A resource the manager holds.</summary>
    public interface IMapResource { }

    public partial class MapResourceManager
    {
        const string RdfType = "http://www.w3.org/1999/02/22-rdf-syntax-ns#type";
        const string Definitions = "http://www.autodesk.com/gis/resource/definitions/";
        const uint ModelVersion = 1;

        /// <summary>The manager holds no resources of its own between saves.</summary>
        public IEnumerator GetEnumerator() { return Enumerable.Empty<IMapResource>().GetEnumerator(); }

        /// <summary>
        /// Writes the given repository resources into one layer file, an RDF model serialized as
        /// the resource manager's schema is: per resource its type (after the identifier's
        /// extension) and its content as a literal, and the statement (LayerSchema, schema type,
        /// model version).
        /// </summary>
        public void Save(IEnumerable<string> resourceIds, string url)
        {
            var repository = (MgResourceService)new MgSiteConnection().CreateService(MgServiceType.ResourceService);
            var model = new Model();
            foreach (string id in resourceIds)
            {
                var resId = new MgResourceIdentifier(id);
                var subject = new Node(new Uri(id));
                model.AddStatement(new Statement(subject, new Node(new Uri(RdfType)), new Node(new Uri(Definitions + resId.GetResourceType()))));
                model.AddStatement(new Statement(subject, new Node(new Uri(Definitions + "Stream")),
                    new Node(repository.GetResourceContent(resId).ToString(), "en", true)));
            }
            model.AddStatement(new Statement(new Node(new Uri("LayerSchema")), new Node(new Uri(Definitions + "Schema")), new Node(ModelVersion.ToString(), "en", true)));
            new Serializer().SerializeModel(url, model);
        }
    }
}

internal unsafe partial class Module1
{
    /// <summary>The add-on's resource manager (id 0: the current one). Its native half is not
    /// here; the managed manager keeps no native state, so there is no pointer to give.</summary>
    internal static void* GetResourceManager(long id) { return (void*)0; }
}
