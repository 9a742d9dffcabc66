// Stand-in for the map server platform API: maps, layers, layer groups and selections. These bases are abstract in the platform;
// the map add-on's wrappers (Autodesk.Gis.Map.Platform) derive from them and do the work.
using System;
using System.Collections;
using System.Collections.Generic;

namespace OSGeo.MapGuide
{
    public abstract class MgMapBase : MgResource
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
    }

    public abstract class MgLayerGroup : MgNamedSerializable
    {
        protected MgLayerGroup(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
        protected MgLayerGroup() { }

        public abstract string GetName();
        public abstract void SetVisible(bool visible);
    }

    public abstract partial class MgSelectionBase : MgResource
    {
        protected MgSelectionBase(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
        protected MgSelectionBase() { }

        public abstract MgFeatureReader GetSelectedFeatures(MgLayerBase layer, string featureClass, bool mappedOnly);
        public abstract MgFeatureReader GetSelectedFeatures(MgLayerBase layer, string featureClass, MgStringCollection propertyNames);
    }

    public class MgLayerCollection : MgListCollection<MgLayerBase>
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
