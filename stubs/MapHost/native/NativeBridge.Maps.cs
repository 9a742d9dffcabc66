// Stand-in for the map add-on's native engine: each drawing's maps (name, layers and groups, the
// drawing's coordinate system as its SRS, metres per drawing unit, the view's scale, zooms on the
// drawing's view) and its layers (a feature class of a feature source in the map server stand-in's
// library: name, visibility, class definition, features selected and extents read through the feature
// service stand-in, updates saved to its feature source).
using System;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Xml.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;
using Autodesk.Gis.Map;
using Autodesk.Gis.Map.Platform;
using Autodesk.Gis.Map.Project;
using CadHost.Native;
using OSGeo.MapGuide;

namespace MapHost
{
    /// <summary>A drawing's map as the engine keeps it.</summary>
    internal sealed class EngineMap
    {
        internal EngineMap(ProjectModel project)
        {
            Project = project;
            Layers.Map = Groups.Map = this;
        }

        public readonly ProjectModel Project;
        public string Name = "Map";
        public readonly EngineLayerCollection Layers = new EngineLayerCollection();
        public readonly EngineGroupCollection Groups = new EngineGroupCollection();
    }

    /// <summary>A map's layers: one added raises LayerAdded on the map's listeners, one removed LayerRemoved.</summary>
    public sealed class EngineLayerCollection : MgLayerCollection
    {
        internal EngineMap Map;

        internal EngineLayerCollection() { }
        public EngineLayerCollection(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }

        public override void Add(MgLayerBase value)
        {
            base.Add(value);
            NativeBridge.Draw(NativeBridge.Layer(MgDisposable.getCPtr(value)), Map);
            NativeBridge.Raise("AcMapMap_LayerAdded", Map, new MappingEvent { Name = value.GetName() }, "AcMapMappingEventArgs");
        }

        public override void Insert(int index, MgLayerBase value)
        {
            base.Insert(index, value);
            NativeBridge.Draw(NativeBridge.Layer(MgDisposable.getCPtr(value)), Map);
            NativeBridge.Raise("AcMapMap_LayerAdded", Map, new MappingEvent { Name = value.GetName() }, "AcMapMappingEventArgs");
        }

        public override bool Remove(MgLayerBase value)
        {
            if (!base.Remove(value)) return false;
            NativeBridge.Raise("AcMapMap_LayerRemoved", Map, new MappingEvent { Name = value.GetName() }, "AcMapMappingEventArgs");
            return true;
        }
    }

    /// <summary>A map's layer groups: one added raises GroupAdded on the map's listeners.</summary>
    public sealed class EngineGroupCollection : MgLayerGroupCollection
    {
        internal EngineMap Map;

        internal EngineGroupCollection() { }
        public EngineGroupCollection(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }

        public override void Add(MgLayerGroup value)
        {
            base.Add(value);
            NativeBridge.Raise("AcMapMap_GroupAdded", Map, new MappingEvent { Name = value.GetName() }, "AcMapMappingEventArgs");
        }
    }

    /// <summary>What the engine keeps of a layer besides what its wrappers carry.</summary>
    internal sealed class LayerState
    {
        public bool Visible = true;
        // The ids of the features checked out for editing and not yet saved.
        public readonly MgBatchPropertyCollection EditSet = new MgBatchPropertyCollection();
        // The layer's element in its drawing's display map.
        public ObjectId Element;
        // The entity drawing the layer's features in its drawing.
        public ObjectId BulkEntity;
    }

    /// <summary>A drawing's map management service: the drawing's maps (its current map first, then those made).</summary>
    internal sealed class EngineMapService
    {
        public EngineMap Map;
        public System.Collections.Generic.List<EngineMap> Maps;
    }

    /// <summary>A layer group: its name.</summary>
    internal sealed class EngineGroup
    {
        public string Name;
    }

    /// <summary>The arguments of a map's layer or group event (the layer's or group's name) or of a map added.</summary>
    internal sealed class MappingEvent
    {
        public string Name;
        public EngineMap Map;
    }

    public static partial class NativeBridge
    {
        private static readonly ConditionalWeakTable<ProjectModel, EngineMap> maps = new ConditionalWeakTable<ProjectModel, EngineMap>();
        private static readonly ConditionalWeakTable<MgLayerBase, LayerState> layerStates = new ConditionalWeakTable<MgLayerBase, LayerState>();

        /// <summary>The map of a drawing's project (made when first asked for).</summary>
        internal static EngineMap MapOf(ProjectModel project)
        {
            return maps.GetValue(project, p => new EngineMap(p));
        }

        // The map of a program that runs without a drawing (a program of its own, such as Bulk Copy).
        private static readonly EngineMap alone = new EngineMap(new ProjectModel(null));

        // The map a drawing's map service made current (where it is not the drawing's first map).
        private static readonly ConditionalWeakTable<ProjectModel, EngineMap> currentMaps = new ConditionalWeakTable<ProjectModel, EngineMap>();

        internal static EngineMap CurrentMap
        {
            get
            {
                ProjectModel project = HostMapApplicationServices.Application.ActiveProject;
                EngineMap current;
                return project == null ? alone : currentMaps.TryGetValue(project, out current) ? current : MapOf(project);
            }
        }

        [NativeEntry("CSharp_AcMapMapManagementService_SetCurrentMap")]
        private static void MapManagementServiceSetCurrentMap(IntPtr handle, IntPtr map)
        {
            EngineMap current = Target<EngineMap>(map);
            currentMaps.Remove(current.Project);
            currentMaps.Add(current.Project, current);
        }

        /// <summary>The engine's layer behind a layer wrapper's handle.</summary>
        internal static MgLayerBase Layer(IntPtr handle)
        {
            return Target<MgLayerBase>(handle);
        }

        internal static LayerState StateOf(MgLayerBase layer)
        {
            return layerStates.GetOrCreateValue(layer);
        }

        internal static MgFeatureService FeatureService
        {
            get { return (MgFeatureService)new MgSiteConnection().CreateService(MgServiceType.FeatureService); }
        }

        internal static MgResourceService ResourceService
        {
            get { return (MgResourceService)new MgSiteConnection().CreateService(MgServiceType.ResourceService); }
        }

        private static readonly ConditionalWeakTable<EngineMap, EngineMapService> services = new ConditionalWeakTable<EngineMap, EngineMapService>();

        /// <summary>The map management service of a drawing (one per drawing).</summary>
        [NativeEntry("CSharp_AcMapMapManagementService_GetInstanceInternal")]
        private static IntPtr GetMapManagementService(long database)
        {
            var drawing = (Database)GCHandle.FromIntPtr(new IntPtr(database)).Target;
            EngineMap map = MapOf(HostMapApplicationServices.Application.GetProject(drawing));
            return Handle(services.GetValue(map, m => new EngineMapService { Map = m, Maps = new System.Collections.Generic.List<EngineMap> { m } }), Platform + "AcMapMapManagementService");
        }

        [NativeEntry("CSharp_AcMapMapManagementService_GetMaps")]
        private static IntPtr MapManagementServiceGetMaps(IntPtr handle)
        {
            return Handle(new System.Collections.Generic.List<EngineMap>(Target<EngineMapService>(handle).Maps), Platform + "AcMapMapCollection");
        }

        /// <summary>A new map of the drawing under that name; MapAdded tells the service's listeners.</summary>
        [NativeEntry("CSharp_AcMapMapManagementService_CreateNewMap")]
        private static IntPtr MapManagementServiceCreateNewMap(IntPtr handle, string name)
        {
            EngineMapService service = Target<EngineMapService>(handle);
            var map = new EngineMap(service.Map.Project) { Name = name };
            service.Maps.Add(map);
            Raise("AcMapMapManagementService_MapAdded", service, new MappingEvent { Name = name, Map = map }, "AcMapMappingEventArgs");
            return Handle(map, Platform + "AcMapMap");
        }

        [NativeEntry("CSharp_AcMapMappingEventArgs_GetMap")]
        private static IntPtr MappingEventGetMap(IntPtr handle)
        {
            return Handle(Target<MappingEvent>(handle).Map, Platform + "AcMapMap");
        }

        [NativeEntry("CSharp_AcMapMapCollection_GetCount")]
        private static int MapsGetCount(IntPtr handle)
        {
            return Target<System.Collections.Generic.List<EngineMap>>(handle).Count;
        }

        [NativeEntry("CSharp_AcMapMapCollection_GetItem__SWIG_0")]
        private static IntPtr MapsGetItem(IntPtr handle, int index)
        {
            return Handle(Target<System.Collections.Generic.List<EngineMap>>(handle)[index], Platform + "AcMapMap");
        }

        /// <summary>The map of that name; none (0) where the drawing has no such map.</summary>
        [NativeEntry("CSharp_AcMapMapCollection_GetItem__SWIG_1")]
        private static IntPtr MapsGetItem(IntPtr handle, string name)
        {
            return Handle(Target<System.Collections.Generic.List<EngineMap>>(handle).FirstOrDefault(m => m.Name == name), Platform + "AcMapMap");
        }

        [NativeEntry("CSharp_AcMapMapCollection_Contains__SWIG_0")]
        private static bool MapsContain(IntPtr handle, string name)
        {
            return Target<System.Collections.Generic.List<EngineMap>>(handle).Any(m => m.Name == name);
        }

        /// <summary>Adds the map to the collection (a drawing's maps as they were listed), unless it holds it.</summary>
        [NativeEntry("CSharp_AcMapMapCollection_Add")]
        private static void MapsAdd(IntPtr handle, IntPtr map)
        {
            var list = Target<System.Collections.Generic.List<EngineMap>>(handle);
            if (!list.Contains(Target<EngineMap>(map)))
                list.Add(Target<EngineMap>(map));
        }

        [NativeEntry("CSharp_AcMapMap_GetCurrentMapInternal")]
        private static IntPtr GetCurrentMap()
        {
            return Handle(CurrentMap, Platform + "AcMapMap");
        }

        [NativeEntry("CSharp_AcMapMap_GetName")]
        private static IntPtr MapGetName(IntPtr map)
        {
            return NativeEntries.String(Target<EngineMap>(map).Name);
        }

        [NativeEntry("CSharp_AcMapMap_GetLayers")]
        private static IntPtr MapGetLayers(IntPtr map)
        {
            return Handle(Target<EngineMap>(map).Layers);
        }

        [NativeEntry("CSharp_AcMapMap_GetLayerGroups")]
        private static IntPtr MapGetLayerGroups(IntPtr map)
        {
            return Handle(Target<EngineMap>(map).Groups);
        }

        /// <summary>The map's definition, written for it into the library (the add-on's maps folder): its coordinate
        /// system and its layers (each layer's definition in the library), top layer first.</summary>
        [NativeEntry("CSharp_AcMapMap_GetMapDefinition")]
        private static IntPtr MapGetMapDefinition(IntPtr handle)
        {
            EngineMap map = Target<EngineMap>(handle);
            var definition = new MgResourceIdentifier("Library://AcMap/Maps/" + map.Name + ".MapDefinition");
            var document = new XElement("MapDefinition", new XElement("Name", map.Name),
                new XElement("CoordinateSystem", map.Project.Projection.Length == 0 ? "" : new MgCoordinateSystemFactory().ConvertCoordinateSystemCodeToWkt(map.Project.Projection)),
                map.Layers.Where(l => l.GetLayerDefinition() != null).Select(l => new XElement("MapLayer",
                    new XElement("Name", l.GetName()), new XElement("ResourceId", l.GetLayerDefinition().ToString()),
                    new XElement("Selectable", l.Selectable), new XElement("Visible", StateOf(Layer(MgDisposable.getCPtr(l))).Visible))));
            ResourceService.SetResource(definition, new MgByteReader(document.ToString(), MgMimeType.Xml), null);
            return Handle(definition);
        }

        /// <summary>The WKT of the drawing's coordinate system; empty where the drawing has none.</summary>
        [NativeEntry("CSharp_AcMapMap_GetMapSRS")]
        private static IntPtr MapGetSrs(IntPtr map)
        {
            string code = Target<EngineMap>(map).Project.Projection;
            return NativeEntries.String(code.Length == 0 ? string.Empty : new MgCoordinateSystemFactory().ConvertCoordinateSystemCodeToWkt(code));
        }

        /// <summary>Metres per drawing unit: from the drawing's coordinate system (its unit; a degree on the equator for
        /// longitude/latitude), else from its insertion units.</summary>
        [NativeEntry("CSharp_AcMapMap_GetMetersPerWorldUnitInternal")]
        private static double MetersPerWorldUnit(long database)
        {
            return MetersPerUnit(HostMapApplicationServices.Application.GetProject((Database)GCHandle.FromIntPtr(new IntPtr(database)).Target));
        }

        private static double MetersPerUnit(ProjectModel project)
        {
            MgCoordinateSystem system = project.Projection.Length > 0 ? new MgCoordinateSystemFactory().CreateFromCode(project.Projection) : null;
            if (system != null)
                return system.GetProjectionCode() == MgCoordinateSystemProjectionCode.LL ? Math.PI * 6378137.0 / 180 : system.ConvertCoordinateSystemUnitsToMeters(1);
            return project.Database == null || project.Database.Insunits == UnitsValue.Undefined ? 1 : UnitsConverter.GetConversionFactor(project.Database.Insunits, UnitsValue.Meters);
        }

        /// <summary>The scale of the drawing's view: its height on the ground over its height on the screen
        /// (CadHost's display at 96 dots per inch).</summary>
        [NativeEntry("CSharp_AcMapMap_GetViewScale")]
        private static double MapGetViewScale(IntPtr map)
        {
            var document = Application.DocumentManager.MdiActiveDocument;
            return document.Editor.GetCurrentView().Height * MetersPerUnit(Target<EngineMap>(map).Project) / (document.GraphicsManager.DisplaySize.Height * 0.0254 / 96);
        }

        /// <summary>Sets the drawing's view on the envelope.</summary>
        [NativeEntry("CSharp_AcMapMap_ZoomToExtent")]
        private static void MapZoomToExtent(IntPtr map, IntPtr envelope)
        {
            ZoomTo(Target<MgEnvelope>(envelope));
        }

        private static void ZoomTo(MgEnvelope extent)
        {
            if (extent == null || extent.IsNull()) return;
            Editor editor = Application.DocumentManager.MdiActiveDocument.Editor;
            ViewTableRecord view = editor.GetCurrentView();
            view.CenterPoint = new Autodesk.AutoCAD.Geometry.Point2d((extent.LowerLeft.X + extent.UpperRight.X) / 2, (extent.LowerLeft.Y + extent.UpperRight.Y) / 2);
            // The view is set on the extent (CadHost fits it into the display's proportions); one without size (one
            // point) is centred at the view's size.
            if (extent.GetWidth() > 0 || extent.GetHeight() > 0)
            {
                view.Width = extent.GetWidth();
                view.Height = extent.GetHeight();
            }
            editor.SetCurrentView(view);
        }

        /// <summary>A layer of a layer definition in the library (its feature source and class), named after it.</summary>
        [NativeEntry("CSharp_AcMapLayer_Create")]
        private static IntPtr LayerCreate(IntPtr layerDefinition, IntPtr resourceService)
        {
            var definition = Target<MgResourceIdentifier>(layerDefinition);
            var service = Target<MgResourceService>(resourceService) ?? ResourceService;
            XElement vector = XDocument.Parse(service.GetResourceContent(definition).ToString()).Root.Elements().First();
            var layer = new AcMapLayer(IntPtr.Zero, false);
            layer.Define(definition.GetName(), definition,
                (string)vector.Elements().FirstOrDefault(e => e.Name.LocalName == "ResourceId"),
                (string)vector.Elements().FirstOrDefault(e => e.Name.LocalName == "FeatureName"));
            return Handle(layer, Platform + "AcMapLayer");
        }

        [NativeEntry("CSharp_AcMapLayer_SetName")]
        private static void LayerSetName(IntPtr handle, string name)
        {
            MgLayerBase layer = Layer(handle);
            layer.Define(name, layer.GetLayerDefinition(), layer.GetFeatureSourceId(), layer.GetFeatureClassName());
            RaiseLayerModified(layer);
        }

        [NativeEntry("CSharp_AcMapLayer_IsVisible")]
        private static bool LayerIsVisible(IntPtr handle)
        {
            return StateOf(Layer(handle)).Visible;
        }

        [NativeEntry("CSharp_AcMapLayer_SetVisible")]
        private static void LayerSetVisible(IntPtr handle, bool visible)
        {
            StateOf(Layer(handle)).Visible = visible;
            RaiseLayerModified(Layer(handle));
        }

        [NativeEntry("CSharp_AcMapLayer_ForceRefresh__SWIG_0")]
        private static void LayerForceRefresh(IntPtr handle)
        {
        }

        private static string[] SchemaAndClass(MgLayerBase layer)
        {
            string qualified = layer.GetFeatureClassName();
            int colon = qualified.IndexOf(':');
            return colon < 0 ? new[] { string.Empty, qualified } : new[] { qualified.Substring(0, colon), qualified.Substring(colon + 1) };
        }

        [NativeEntry("CSharp_AcMapLayer_GetClassDefinition")]
        private static IntPtr LayerGetClassDefinition(IntPtr handle)
        {
            MgLayerBase layer = Layer(handle);
            string[] name = SchemaAndClass(layer);
            return Handle(FeatureService.GetClassDefinition(new MgResourceIdentifier(layer.GetFeatureSourceId()), name[0], name[1]));
        }

        [NativeEntry("CSharp_AcMapLayer_SelectFeatures")]
        private static IntPtr LayerSelectFeatures(IntPtr handle, IntPtr options)
        {
            MgLayerBase layer = Layer(handle);
            return Handle(FeatureService.SelectFeatures(new MgResourceIdentifier(layer.GetFeatureSourceId()), layer.GetFeatureClassName(), Target<MgFeatureQueryOptions>(options)));
        }

        /// <summary>The layer's feature source takes the commands as the add-on's feature service does them.</summary>
        [NativeEntry("CSharp_AcMapLayer_UpdateFeatures")]
        private static IntPtr LayerUpdateFeatures(IntPtr handle, IntPtr commands)
        {
            var service = (MgFeatureService)AcMapServiceFactory.GetService(MgServiceType.FeatureService);
            return Handle(service.UpdateFeatures(new MgResourceIdentifier(Layer(handle).GetFeatureSourceId()), Target<MgFeatureCommandCollection>(commands), false));
        }

        /// <summary>The envelope of the geometries of the layer's features (those its definition's filter selects).</summary>
        [NativeEntry("CSharp_AcMapLayer_GetExtents")]
        private static IntPtr LayerGetExtents(IntPtr handle)
        {
            return Handle(Extents(Layer(handle)));
        }

        internal static MgEnvelope Extents(MgLayerBase layer)
        {
            MgFeatureReader reader = SelectShown(layer);
            string geometry = reader.GetClassDefinition().GetDefaultGeometryPropertyName();
            double minX = double.MaxValue, minY = double.MaxValue, maxX = double.MinValue, maxY = double.MinValue;
            var agf = new MgAgfReaderWriter();
            try
            {
                while (!string.IsNullOrEmpty(geometry) && reader.ReadNext())
                {
                    if (reader.IsNull(geometry)) continue;
                    MgEnvelope e = agf.Read(reader.GetGeometry(geometry)).Envelope();
                    minX = Math.Min(minX, e.LowerLeft.X); minY = Math.Min(minY, e.LowerLeft.Y);
                    maxX = Math.Max(maxX, e.UpperRight.X); maxY = Math.Max(maxY, e.UpperRight.Y);
                }
            }
            finally
            {
                reader.Close();
            }
            return minX > maxX ? new MgEnvelope() : new MgEnvelope(minX, minY, maxX, maxY);
        }

        /// <summary>The layer's features that its definition's filter selects.</summary>
        internal static MgFeatureReader SelectShown(MgLayerBase layer)
        {
            var options = new MgFeatureQueryOptions();
            if (layer.GetLayerDefinition() != null)
                options.SetFilter((string)XDocument.Parse(ResourceService.GetResourceContent(layer.GetLayerDefinition()).ToString()).Root.Elements().First()
                    .Elements().FirstOrDefault(e => e.Name.LocalName == "Filter"));
            return FeatureService.SelectFeatures(new MgResourceIdentifier(layer.GetFeatureSourceId()), layer.GetFeatureClassName(), options);
        }

        [NativeEntry("CSharp_AcMapLayer_ZoomToLayer")]
        private static void LayerZoomTo(IntPtr handle)
        {
            ZoomTo(Extents(Layer(handle)));
        }

        /// <summary>The ids of the layer's features in its edit set (none until features are checked out).</summary>
        [NativeEntry("CSharp_AcMapLayer_GetIdsOfEditSetFeatures")]
        private static IntPtr LayerGetIdsOfEditSetFeatures(IntPtr handle)
        {
            var ids = new MgBatchPropertyCollection();
            foreach (MgPropertyCollection id in StateOf(Layer(handle)).EditSet)
                ids.Add(id);
            return Handle(ids);
        }

        /// <summary>The engine's layers write their edits straight to the feature source: edit mode 1
        /// (direct update).</summary>
        [NativeEntry("CSharp_AcMapLayer_GetEditMode")]
        private static int LayerGetEditMode(IntPtr handle)
        {
            return 1;
        }

        /// <summary>The edit set's changes are in the feature source already (the layer writes through): the set empties.</summary>
        [NativeEntry("CSharp_AcMapLayer_SaveFeatureChanges")]
        private static void LayerSaveFeatureChanges(IntPtr handle, IntPtr options)
        {
            StateOf(Layer(handle)).EditSet.Clear();
        }

        /// <summary>The engine's display management styles layers with composite (enhanced) styles, as the
        /// style tab and the enhanced style editor edit them.</summary>
        [NativeEntry("CSharp_AcMapDisplayManagementService_IsEnhancedModeInternal")]
        private static bool IsEnhancedMode()
        {
            return true;
        }

        /// <summary>The layer's element in the display map of its drawing (made when first asked for), by the
        /// handle that stands for its object id; 0 for a layer of no drawing.</summary>
        [NativeEntry("CSharp_AcMapDisplayManagementService_GetDMElementFromLayerInternal__SWIG_0")]
        private static long GetDMElementFromLayer(IntPtr handle)
        {
            MgLayerBase layer = Layer(handle);
            LayerState state = StateOf(layer);
            ProjectModel project = MapHolding(layer).Project;
            if (state.Element.IsNull && project.Database != null)
            {
                ObjectId managerId = Autodesk.Gis.Map.DisplayManagement.DisplayManager.Create(project).MapManagerId(project, true);
                using (Transaction transaction = project.Database.TransactionManager.StartTransaction())
                {
                    var manager = (Autodesk.Gis.Map.DisplayManagement.MapManager)transaction.GetObject(managerId, OpenMode.ForRead);
                    var displayMap = (Autodesk.Gis.Map.DisplayManagement.Map)transaction.GetObject(manager.CurrentMapId, OpenMode.ForWrite);
                    var element = Autodesk.Gis.Map.DisplayManagement.LayerElement.Create();
                    element.Name = layer.GetName();
                    state.Element = displayMap.AddItem(element, displayMap.NewIterator(true, false));
                    transaction.AddNewlyCreatedDBObject(element, true);
                    transaction.Commit();
                }
            }
            return state.Element.IsNull ? 0 : state.Element.Handle.Value;
        }

        /// <summary>A selection of a map: its features are kept by the selection's wrapper (the map server
        /// stand-in's selection); the engine keeps nothing of it.</summary>
        [NativeEntry("CSharp_new_AcMapSelection__SWIG_0")]
        private static IntPtr NewSelection(IntPtr map)
        {
            return Handle(new object(), Platform + "AcMapSelection");
        }

        /// <summary>The display map of the map's drawing (its display manager's current map, made when first
        /// asked for), by the handle that stands for its object id; 0 for a map of no drawing.</summary>
        [NativeEntry("CSharp_AcMapDisplayManagementService_GetDMMapFromMapInternal")]
        private static long GetDMMapFromMap(IntPtr handle)
        {
            ProjectModel project = Target<EngineMap>(handle).Project;
            if (project.Database == null)
                return 0;
            ObjectId managerId = Autodesk.Gis.Map.DisplayManagement.DisplayManager.Create(project).MapManagerId(project, true);
            using (Transaction transaction = project.Database.TransactionManager.StartTransaction())
                return ((Autodesk.Gis.Map.DisplayManagement.MapManager)transaction.GetObject(managerId, OpenMode.ForRead)).CurrentMapId.Handle.Value;
        }

        [NativeEntry("CSharp_new_AcMapLayerGroup")]
        private static IntPtr NewLayerGroup(string name)
        {
            return Handle(new EngineGroup { Name = name }, Platform + "AcMapLayerGroup");
        }

        [NativeEntry("CSharp_AcMapLayerGroup_GetName")]
        private static IntPtr LayerGroupGetName(IntPtr handle)
        {
            return NativeEntries.String(Target<EngineGroup>(handle).Name);
        }

        /// <summary>The maps of a drawing's project: its first map and those its map service made.</summary>
        internal static System.Collections.Generic.IEnumerable<EngineMap> MapsOf(ProjectModel project)
        {
            EngineMapService service;
            return services.TryGetValue(MapOf(project), out service) ? service.Maps : new System.Collections.Generic.List<EngineMap> { MapOf(project) };
        }

        /// <summary>The map whose layers hold the layer (the current map where none does).</summary>
        private static EngineMap MapHolding(MgLayerBase layer)
        {
            foreach (ProjectModel project in HostMapApplicationServices.Application.Projects)
                foreach (EngineMap map in MapsOf(project))
                    if (map.Layers.Any(l => Target<MgLayerBase>(MgDisposable.getCPtr(l)) == layer))
                        return map;
            return CurrentMap;
        }

        [NativeEntry("CSharp_AcMapMappingEventArgs_GetName")]
        private static IntPtr MappingEventGetName(IntPtr handle)
        {
            return NativeEntries.String(Target<MappingEvent>(handle).Name);
        }

        private static void RaiseLayerModified(MgLayerBase layer)
        {
            Raise("AcMapMap_LayerModified", MapHolding(layer), new MappingEvent { Name = layer.GetName() }, "AcMapMappingEventArgs");
        }
    }
}
