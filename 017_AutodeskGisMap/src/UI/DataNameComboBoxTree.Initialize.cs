using System;
using System.Collections.Specialized;
using System.Xml.Linq;
using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.UI
{
    public partial class DataNameComboBoxTree
    {
        /// <summary>
        /// Fills the tree from the site's feature sources: each feature source of the library, its
        /// schemas, and in each schema its feature classes (classes with a geometry, named with
        /// their geometry label) and data tables (classes without). Every new node goes through the
        /// NodeInserted hooks, which may take it out again.
        /// </summary>
        public virtual void InitializeTree()
        {
            InitializeTreeWithGeomType(new StringCollection(), 0);
        }

        /// <summary>
        /// Fills the tree as InitializeTree does, leaving out the feature classes whose geometry
        /// label is in geomFilter. The overlay window passes which kind of source the tree is for
        /// (0 the source itself, 1 a feature class source, 2 a layer source); the tree lists the
        /// site's feature classes for each.
        /// </summary>
        public virtual void InitializeTreeWithGeomType(StringCollection geomFilter, int mode)
        {
            Nodes.Clear();
            SelectedNode = null;

            MgSiteConnection site = new MgSiteConnection();
            site.Open(new MgUserInformation());
            MgResourceService resourceService = (MgResourceService)site.CreateService(MgServiceType.ResourceService);
            MgFeatureService featureService = (MgFeatureService)site.CreateService(MgServiceType.FeatureService);

            MgByteReader sources = resourceService.EnumerateResources(new MgResourceIdentifier("Library://"), -1, MgResourceType.FeatureSource);
            foreach (XElement resourceId in XDocument.Parse(sources.ToString()).Root.Elements("ResourceDocument").Elements("ResourceId"))
            {
                MgResourceIdentifier sourceId = new MgResourceIdentifier(resourceId.Value);
                FeatureSourceNode sourceNode = AddFeatureSource(Nodes, sourceId.GetName());
                foreach (MgFeatureSchema schema in featureService.DescribeSchema(sourceId, ""))
                {
                    SchemaNode schemaNode = sourceNode.AddSchema(schema.Name);
                    foreach (MgClassDefinition classDefinition in schema.GetClasses())
                    {
                        string geometryName = classDefinition.DefaultGeometryPropertyName;
                        if (string.IsNullOrEmpty(geometryName))
                        {
                            DataNode tableNode = schemaNode.AddDataTable(classDefinition.Name);
                            NodeInserted(ref tableNode);
                            continue;
                        }
                        MgGeometricPropertyDefinition geometry = (MgGeometricPropertyDefinition)classDefinition.GetProperties()[geometryName];
                        FeatureClassNode classNode = schemaNode.AddFeatureClass(classDefinition.Name);
                        NodeInserted(ref classNode, GeomTypeName(geometry.GeometryTypes), geomFilter);
                    }
                }
            }
        }

        /// <summary>The geometry label of a class: polygons when it holds surfaces, else lines when
        /// it holds curves, else points.</summary>
        private static string GeomTypeName(int geometryTypes)
        {
            if ((geometryTypes & MgFeatureGeometricType.Surface) != 0)
                return "(Polygons)";
            if ((geometryTypes & MgFeatureGeometricType.Curve) != 0)
                return "(Lines)";
            return "(Points)";
        }
    }
}
