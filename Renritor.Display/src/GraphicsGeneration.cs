using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Gis.Map.Platform;
using OSGeo.MapGuide;
using Renritor.Display.DisplayModelManagement.Schema;
using Renritor.Collections.Generic;
using Renritor.Display.DisplayModelManagement;

namespace Renritor.Display.GraphicsGeneration
{
    /// <summary>A layer of a display model map is being drawn.</summary>
    public class GraphicsGeneratorLayerEventArgs : EventArgs
    {
        public GraphicsGeneratorLayerEventArgs(IDisplayModelMap displayModelMap, IDisplayModelMapLayer displayModelMapLayer)
        {
            DisplayModelMap = displayModelMap;
            DisplayModelMapLayer = displayModelMapLayer;
        }

        public IDisplayModelMap DisplayModelMap { get; private set; }

        public IDisplayModelMapLayer DisplayModelMapLayer { get; private set; }
    }

    /// <summary>Draws display model maps into a drawing.</summary>
    public interface IGraphicsGenerator
    {
        /// <summary>The repository display models are loaded from by default.</summary>
        IDisplayModelRepository DisplayModelRepository { get; }

        /// <summary>Whether the view zooms to a map after drawing it.</summary>
        bool ZoomAfterDraw { get; set; }

        event EventHandler<GraphicsGeneratorLayerEventArgs> LayerGenerating;

        /// <summary>
        /// Draws the maps into the document, each into the drawing's map of its name (made where the drawing
        /// has none) with a map layer per layer, each layer onto a drawing layer of its feature class (frozen where the layer is hidden);
        /// gives the names of the maps drawn for each display model map.
        /// </summary>
        MultiHashMap<IDisplayModelMap, string, List<string>> DrawMapsToDwg(ICollection<IDisplayModelMap> maps, Document document, bool addCurrentMap);
    }

    /// <summary>The map renderer of the session.</summary>
    public static class GraphicsGeneratorFactory
    {
        private static readonly IGraphicsGenerator instance = new GraphicsGenerator(
            Path.Combine(Path.GetDirectoryName(typeof(GraphicsGeneratorFactory).Assembly.Location), "DisplayModels"));

        public static IGraphicsGenerator Instance { get { return instance; } }
    }

    internal sealed class GraphicsGenerator : IGraphicsGenerator
    {
        public GraphicsGenerator(string repositoryDirectory)
        {
            DisplayModelRepository = DisplayModelsRepositoryFactory.Create(repositoryDirectory);
            ZoomAfterDraw = true;
        }

        public IDisplayModelRepository DisplayModelRepository { get; private set; }

        public bool ZoomAfterDraw { get; set; }

        public event EventHandler<GraphicsGeneratorLayerEventArgs> LayerGenerating;

        public MultiHashMap<IDisplayModelMap, string, List<string>> DrawMapsToDwg(ICollection<IDisplayModelMap> maps, Document document, bool addCurrentMap)
        {
            if (null == maps)
                throw new ArgumentNullException("maps");
            if (null == document)
                throw new ArgumentNullException("document");
            MultiHashMap<IDisplayModelMap, string, List<string>> drawn =
                new MultiHashMap<IDisplayModelMap, string, List<string>>(ContainerManipulators.ListManipulator<string>.Instance);
            Database database = document.Database;
            using (document.LockDocument())
            using (Transaction transaction = database.TransactionManager.StartTransaction())
            {
                LayerTable layers = (LayerTable)transaction.GetObject(database.LayerTableId, OpenMode.ForWrite);
                foreach (IDisplayModelMap map in maps)
                {
                    foreach (IDisplayModelMapLayer layer in map.Layers)
                    {
                        EventHandler<GraphicsGeneratorLayerEventArgs> handler = LayerGenerating;
                        if (null != handler)
                            handler(this, new GraphicsGeneratorLayerEventArgs(map, layer));
                        if (string.IsNullOrEmpty(layer.FeatureClassName) || layers.Has(layer.FeatureClassName))
                            continue;
                        LayerTableRecord record = new LayerTableRecord();
                        record.Name = layer.FeatureClassName;
                        record.IsFrozen = !layer.DisplayModelMapLayerType.MapLayer.Visible;
                        layers.Add(record);
                        transaction.AddNewlyCreatedDBObject(record, true);
                    }
                    AcMapMapManagementService service = AcMapMapManagementService.GetInstance(database);
                    MgMapBase drawnMap = service.GetMaps().Contains(map.Definition.Name)
                        ? service.GetMaps().GetItem(map.Definition.Name) : service.CreateNewMap(map.Definition.Name);
                    foreach (IDisplayModelMapLayer layer in map.Layers)
                        AddMapLayer(drawnMap, layer.DisplayModelMapLayerType);
                    drawn.Add(map, map.Definition.Name);
                }
                transaction.Commit();
            }
            return drawn;
        }

        /// <summary>Adds the display model layer to the map (unless the map has a layer of its name): a layer of
        /// its feature source and class with its filter, defined in the library, named and shown as its map layer.</summary>
        private static void AddMapLayer(MgMapBase map, DisplayModelMapLayerType layer)
        {
            string name = string.IsNullOrEmpty(layer.MapLayer.Name) ? layer.FeatureClass : layer.MapLayer.Name;
            if (string.IsNullOrEmpty(name) || map.GetLayers().Contains(name))
                return;
            MgResourceService resources = (MgResourceService)AcMapServiceFactory.GetService(MgServiceType.ResourceService);
            // A definition of its own: a same-named map of another drawing keeps its layers' definitions.
            string path = "Library://Renritor/Maps/" + map.GetName() + "/" + name;
            MgResourceIdentifier id = new MgResourceIdentifier(path + ".LayerDefinition");
            for (int i = 1; resources.ResourceExists(id); i++)
                id = new MgResourceIdentifier(path + i + ".LayerDefinition");
            // The class within its source's schema (schema:class), as the map's callers read it.
            string featureName = string.IsNullOrEmpty(layer.FeatureSourceResourceId) ? layer.FeatureClass
                : ((MgFeatureService)AcMapServiceFactory.GetService(MgServiceType.FeatureService)).GetSchemas(new MgResourceIdentifier(layer.FeatureSourceResourceId)).GetItem(0) + ":" + layer.FeatureClass;
            XElement definition = new XElement("LayerDefinition", new XElement(layer.Raster ? "GridLayerDefinition" : "VectorLayerDefinition",
                new XElement("ResourceId", layer.FeatureSourceResourceId), new XElement("FeatureName", featureName), new XElement("Filter", layer.Filter)));
            resources.SetResource(id, new MgByteReader(definition.ToString(), MgMimeType.Xml), null);
            AcMapLayer mapLayer = AcMapLayer.Create(id, resources);
            mapLayer.SetName(name);
            mapLayer.SetVisible(layer.MapLayer.Visible);
            map.GetLayers().Add(mapLayer);
        }
    }

    /// <summary>Sets the filter a display model map layer reads its features with.</summary>
    public interface IFilterSetter
    {
        /// <summary>Whether the filter applies only to the product's own layers.</summary>
        bool OnlyOnRenritorLayers { get; set; }

        /// <summary>Whether the filter's geometry is moved into the layer's coordinate system.</summary>
        bool TransformCoordSysInFilter { get; set; }

        /// <summary>Replaces the layer's filter.</summary>
        void ApplyFilter(string filter);

        /// <summary>Adds a condition to the layer's filter (AND).</summary>
        void CombineFilter(string filter);
    }

    /// <summary>Makes the filter setter of a layer.</summary>
    public static class FilterSetterFactory
    {
        public static IFilterSetter Create(IDisplayModelMapLayer layer)
        {
            if (null == layer)
                throw new ArgumentNullException("layer");
            return new LayerFilterSetter(layer);
        }

        private sealed class LayerFilterSetter : IFilterSetter
        {
            private readonly IDisplayModelMapLayer layer;

            public LayerFilterSetter(IDisplayModelMapLayer layer)
            {
                this.layer = layer;
            }

            public bool OnlyOnRenritorLayers { get; set; }

            public bool TransformCoordSysInFilter { get; set; }

            public void ApplyFilter(string filter)
            {
                layer.DisplayModelMapLayerType.Filter = filter;
            }

            public void CombineFilter(string filter)
            {
                string current = layer.DisplayModelMapLayerType.Filter;
                layer.DisplayModelMapLayerType.Filter = string.IsNullOrEmpty(current) ? filter : "(" + current + ") AND (" + filter + ")";
            }
        }
    }
}
