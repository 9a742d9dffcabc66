// Stand-in for the architecture add-on's walls, curtain walls and slabs
// (Autodesk.Aec.Arch.DatabaseServices, Autodesk.Aec.Arch.Geometry): what the ribbon's contextual
// tabs read of them. A wall keeps how many sweeps, plan modifiers, body modifiers, interference
// conditions and component overrides it has; a slab its edges, each with or without an edge style.
// The host command AECOBJECT makes them.
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Aec.Arch.DatabaseServices
{
    /// <summary>The roof or floor line of a wall; a standard one is the wall's plain top or bottom.</summary>
    [Serializable]
    public sealed class WallCutLine
    {
        public bool IsStandardCutLine { get; private set; } = true;
    }

    [Serializable]
    public sealed class WallComponentOverrideCollection
    {
        public int Count { get; private set; }
    }

    [Serializable]
    public sealed class Wall : Entity
    {
        internal const string DxfName = "AEC_WALL";

        public WallCutLine RoofLine { get; private set; } = new WallCutLine();
        public WallCutLine FloorLine { get; private set; } = new WallCutLine();
        public int WallCustomGeometrySweepCount { get; private set; }
        public int WallModifierCount { get; private set; }
        public int WallCustomGeometryBodyCount { get; private set; }
        public int WallInterferencesCount { get; private set; }
        public WallComponentOverrideCollection WallComponentOverrides { get; private set; } = new WallComponentOverrideCollection();
    }

    [Serializable]
    public sealed class CurtainWallLayout : Entity
    {
        internal const string DxfName = "AEC_CURTAIN_WALL_LAYOUT";

        public WallCutLine RoofLine { get; private set; } = new WallCutLine();
        public WallCutLine FloorLine { get; private set; } = new WallCutLine();
    }

    /// <summary>An edge style: a fascia and a soffit, each with the profile it is drawn with.</summary>
    [Serializable]
    public sealed class SlabEdgeStyle : DBObject
    {
        public bool HasFascia { get; private set; }
        public ObjectId FasciaProfileId { get; private set; }
        public bool HasSoffit { get; private set; }
        public ObjectId SoffitProfileId { get; private set; }
    }

    [Serializable]
    public class SlabBase : Entity
    {
        internal const string DxfName = "AEC_SLAB";

        public Geometry.SlabFace Face { get; private set; } = new Geometry.SlabFace();
    }
}

namespace Autodesk.Aec.Arch.Geometry
{
    [Serializable]
    public sealed class SlabEdge
    {
        public bool HasStyle { get { return !StyleId.IsNull; } }
        public ObjectId StyleId { get; private set; }
    }

    /// <summary>The slab's outline; its edges are added one by one.</summary>
    [Serializable]
    public sealed class SlabFace
    {
        internal readonly List<SlabEdge> Edges = new List<SlabEdge>();

        public int EdgeCount { get { return Edges.Count; } }

        public SlabEdge EdgeAt(int index) { return Edges[index]; }
    }
}
