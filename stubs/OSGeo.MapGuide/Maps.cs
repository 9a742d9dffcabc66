// Stand-in for the map server platform API: maps, layers, layer groups and selections. The map and layer bases are abstract in the
// platform; the map add-on's wrappers (Autodesk.Gis.Map.Platform) derive from them and do the work.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace OSGeo.MapGuide
{
    public abstract partial class MgMapBase : MgResource
    {
        protected MgMapBase(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
        protected MgMapBase() { }

        public abstract string GetObjectId();
        public abstract MgResourceIdentifier GetMapDefinition();
        public abstract string GetMapSRS();
        public abstract MgEnvelope GetMapExtent();
        public abstract MgLayerCollection GetLayers();
        public abstract MgLayerGroupCollection GetLayerGroups();
        public abstract void Create(MgResourceService resourceService, MgResourceIdentifier mapDefinition, string mapName);
        public abstract void Create(string mapSRS, MgEnvelope mapExtent, string mapName);
        public abstract void Open(MgResourceService resourceService, string mapName);
        public abstract MgPoint GetViewCenter();
        public abstract double GetViewScale();
        public abstract MgEnvelope GetDataExtent();
        public abstract int GetDisplayDpi();
        public abstract int GetDisplayWidth();
        public abstract int GetDisplayHeight();
        public abstract int GetFiniteDisplayScaleCount();
        public abstract double GetFiniteDisplayScaleAt(int index);
        public abstract string GetBackgroundColor();
        public abstract string GetName();
    }

    public abstract partial class MgLayerBase : MgNamedSerializable
    {
        protected MgLayerBase(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
        protected MgLayerBase() { }

        public abstract void SetVisible(bool bVisible);
        public abstract bool IsVisible();
        private string name;
        public virtual void SetName(string layerName) { name = layerName; }
        public virtual string GetName() { return name; }
        public abstract void ForceRefresh();
        public abstract MgClassDefinition GetClassDefinition();
        public abstract MgFeatureReader SelectFeatures(MgFeatureQueryOptions options);
        public abstract MgDataReader SelectAggregate(MgFeatureAggregateOptions options);
        public abstract MgPropertyCollection UpdateFeatures(MgFeatureCommandCollection commands);
        public abstract bool GetExpandInLegend();
        public abstract void SetLayerDefinition(MgResourceIdentifier layerDefinition, MgResourceService resourceService);

        private MgLayerGroup group;
        protected MgResourceIdentifier layerDefinition;
        protected string featureSourceId, featureClassName;

        /// <summary>A layer of the given layer definition: its feature source and class are read from the document.</summary>
        protected MgLayerBase(MgResourceIdentifier layerDefinition, MgResourceService resourceService)
        {
            this.layerDefinition = layerDefinition;
            var vector = System.Xml.Linq.XDocument.Parse(resourceService.GetResourceContent(layerDefinition).ToString()).Root.Elements().First();
            featureSourceId = (string)vector.Elements().FirstOrDefault(e => e.Name.LocalName == "ResourceId");
            featureClassName = (string)vector.Elements().FirstOrDefault(e => e.Name.LocalName == "FeatureName");
        }

        public string Name { get { return GetName(); } set { SetName(value); } }
        public bool Selectable { get; set; }
        public virtual MgResourceIdentifier GetLayerDefinition() { return layerDefinition; }
        public MgResourceIdentifier LayerDefinition { get { return GetLayerDefinition(); } }
        public virtual string GetFeatureSourceId() { return featureSourceId; }
        public string FeatureSourceId { get { return GetFeatureSourceId(); } }
        public virtual string GetFeatureClassName() { return featureClassName; }
        public string FeatureClassName { get { return GetFeatureClassName(); } }
        public virtual MgLayerGroup GetGroup() { return group; }
        public virtual void SetGroup(MgLayerGroup group) { this.group = group; }
    }

    public abstract partial class MgLayerGroup : MgNamedSerializable
    {
        protected MgLayerGroup(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
        protected MgLayerGroup() { }

        public abstract string GetName();
        public abstract void SetVisible(bool visible);
        public string Name { get { return GetName(); } }
    }

    /// <summary>A selection of a map: feature ids per layer and class; the selected features are read through the layer.</summary>
    public partial class MgSelectionBase : MgResource
    {
        private readonly List<Tuple<MgLayerBase, string, long>> ids = new List<Tuple<MgLayerBase, string, long>>();

        protected MgSelectionBase(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
        protected MgSelectionBase() { }
        public MgSelectionBase(MgMapBase map) { Map = map; }

        public MgMapBase Map { get; private set; }

        public virtual void AddFeatureIdInt32(MgLayerBase layer, string className, int identifier)
        {
            ids.Add(Tuple.Create(layer, className, (long)identifier));
        }

        /// <summary>The filter on the layer's identity property that matches the selected ids of the class.</summary>
        public virtual string GenerateFilter(MgLayerBase layer, string className)
        {
            string identity = layer.GetClassDefinition().GetIdentityProperties()[0].Name;
            var terms = ids.Where(i => i.Item1 == layer && i.Item2 == className).Select(i => identity + " = " + i.Item3).ToArray();
            return terms.Length == 0 ? null : string.Join(" OR ", terms);
        }

        public virtual MgFeatureReader GetSelectedFeatures(MgLayerBase layer, string featureClass, bool mappedOnly)
        {
            // The mappedOnly flag is dropped in this stub, so every property is returned; in the
            // platform, true limits the reader to the properties that the layer definition maps.
            return GetSelectedFeatures(layer, featureClass, (MgStringCollection)null);
        }

        public virtual MgFeatureReader GetSelectedFeatures(MgLayerBase layer, string featureClass, MgStringCollection propertyNames)
        {
            var options = new MgFeatureQueryOptions();
            options.SetFilter(GenerateFilter(layer, featureClass) ?? "1 = 0");
            if (propertyNames != null)
                foreach (string name in propertyNames)
                    options.AddFeatureProperty(name);
            return layer.SelectFeatures(options);
        }
    }

    public partial class MgLayerCollection : MgListCollection<MgLayerBase>
    {
        public MgLayerCollection(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
        public MgLayerCollection() { }
        public MgLayerBase GetItem(string name) { return items.Find(l => l.GetName() == name); }
        public bool Contains(string name) { return GetItem(name) != null; }
    }

    public class MgReadOnlyLayerCollection : MgListCollection<MgLayerBase>
    {
        public MgReadOnlyLayerCollection(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
        public MgReadOnlyLayerCollection() { }
    }

    public class MgLayerGroupCollection : MgListCollection<MgLayerGroup>
    {
        public MgLayerGroupCollection(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
        public MgLayerGroupCollection() { }
        public MgLayerGroup GetItem(string name) { return items.Find(g => g.GetName() == name); }
        public bool Contains(string name) { return GetItem(name) != null; }
    }
}
