// Stand-in for the civil add-on's assemblies and intersections
// (Autodesk.Civil.Roadway.DatabaseServices): an intersection names its corridor and the curb
// return and offset alignments and profiles it made.
using System;
using System.Collections;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using Entity = Autodesk.Civil.DatabaseServices.Entity;

namespace Autodesk.Civil.Roadway.DatabaseServices
{
    public enum SubassemblyGeometryGenerateMode { UseDotNet = 0, PolylineOnly = 2 }

    /// <summary>
    /// This stub's Assembly has no members of its own, unlike the add-on's class, which holds
    /// groups of subassemblies.
    /// </summary>
    [Serializable]
    public sealed class Assembly : Entity { }

    [Serializable]
    public sealed class SubassemblyGenerator
    {
        public SubassemblyGeometryGenerateMode GeometryGenerateMode { get; set; } = SubassemblyGeometryGenerateMode.UseDotNet;
    }

    [Serializable]
    public sealed class Subassembly : Entity
    {
        public ObjectId AssemblyId { get; set; }

        public SubassemblyGenerator GeometryGenerator { get; } = new SubassemblyGenerator();
    }

    [Serializable]
    public sealed class IntersectionRegion
    {
        public ObjectId CurbReturnAlignmentId { get; set; }
        public ObjectId CurbReturnProfileId { get; set; }
    }

    [Serializable]
    public sealed class IntersectionRoad
    {
        public ObjectId OffsetLeftAlignmentId { get; set; }
        public ObjectId OffsetRightAlignmentId { get; set; }
        public ObjectId OffsetLeftProfileId { get; set; }
        public ObjectId OffsetRightProfileId { get; set; }
    }

    public sealed class IntersectionRegionCollection : IEnumerable
    {
        private readonly List<IntersectionRegion> items;

        internal IntersectionRegionCollection(List<IntersectionRegion> items) { this.items = items; }

        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }

    public sealed class IntersectionRoadCollection : IEnumerable
    {
        private readonly List<IntersectionRoad> items;

        internal IntersectionRoadCollection(List<IntersectionRoad> items) { this.items = items; }

        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }

    [Serializable]
    public sealed class Intersection : Entity
    {
        internal readonly List<IntersectionRegion> Regions = new List<IntersectionRegion>();
        internal readonly List<IntersectionRoad> Roads = new List<IntersectionRoad>();

        public ObjectId CorridorId { get; set; }

        public IntersectionRegionCollection IntersectionRegions { get { return new IntersectionRegionCollection(Regions); } }

        public IntersectionRoadCollection IntersectionRoads { get { return new IntersectionRoadCollection(Roads); } }
    }
}
