// Stand-in for the map server platform API: the members the map workflow activities (066) and the
// workflow root activity (138) call beyond the rest of this stand-in: layer and group parents, the
// layer's selectability and geometry property, the layers of a selection, spatial filters of a query
// (answered by the feature data library stand-in by envelopes), linear rings and polygons, the
// geometric type names of the add-on, spatial-context tolerances and the map's name.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;

namespace OSGeo.MapGuide
{
    public abstract partial class MgMapBase
    {
        public string Name { get { return GetName(); } }
    }

    public abstract partial class MgLayerBase
    {
        public MgLayerGroup Group { get { return GetGroup(); } set { SetGroup(value); } }
        public virtual void SetSelectable(bool selectable) { Selectable = selectable; }

        /// <summary>The name of the geometry property of the layer's feature class.</summary>
        public virtual string GetFeatureGeometryName() { return GetClassDefinition().DefaultGeometryPropertyName; }
    }

    public abstract partial class MgLayerGroup
    {
        private MgLayerGroup group;
        public virtual MgLayerGroup GetGroup() { return group; }
        /// <summary>The parent group; null places the group at the top of the map.</summary>
        public virtual void SetGroup(MgLayerGroup parent) { group = parent; }
        public MgLayerGroup Group { get { return GetGroup(); } set { SetGroup(value); } }
    }

    public partial class MgSelectionBase
    {
        /// <summary>The layers that hold selected features, in the order first selected; null when nothing is selected.</summary>
        public virtual MgReadOnlyLayerCollection GetLayers()
        {
            if (ids.Count == 0) return null;
            var layers = new MgReadOnlyLayerCollection();
            foreach (MgLayerBase layer in ids.Select(i => i.Item1).Distinct())
                layers.Add(layer);
            return layers;
        }
    }

    /// <summary>The geometric types of a geometry property (bit mask), under the add-on's names too.</summary>
    public partial class MgFeatureGeometricType
    {
        public const int mfgtPoint = Point;
        public const int mfgtCurve = Curve;
        public const int mfgtSurface = Surface;
        public const int mfgtSolid = Solid;
    }

    public partial class MgFeatureQueryOptions
    {
        private static readonly string[] Operations = { "CONTAINS", "CROSSES", "DISJOINT", "EQUALS", "INTERSECTS", "OVERLAPS",
            "TOUCHES", "WITHIN", "COVEREDBY", "INSIDE", "ENVELOPEINTERSECTS" };

        private string WithSpatialFilter(string filter)
        {
            if (SpatialFilterGeometry == null) return filter;
            string spatialFilter = SpatialFilterProperty + " " + Operations[SpatialFilterOperation] + " GeomFromText('" + SpatialFilterGeometry.ToString() + "')";
            return string.IsNullOrEmpty(filter) ? spatialFilter : "(" + filter + ") AND (" + spatialFilter + ")";
        }
    }

    /// <summary>Spatial tests by envelopes, as the feature data library stand-in answers its spatial filters.</summary>
    public partial class MgGeometry
    {
        public bool Intersects(MgGeometry other) { return Envelope().Intersects(other.Envelope()); }

        public bool Contains(MgGeometry other)
        {
            MgEnvelope a = Envelope(), b = other.Envelope();
            return a.LowerLeft.X <= b.LowerLeft.X && a.LowerLeft.Y <= b.LowerLeft.Y
                && b.UpperRight.X <= a.UpperRight.X && b.UpperRight.Y <= a.UpperRight.Y;
        }
    }

    public partial class MgSpatialContextReader
    {
        private readonly List<double> tolerances = new List<double>();
        public double XYTolerance { get { return tolerances[index]; } }
    }
}
