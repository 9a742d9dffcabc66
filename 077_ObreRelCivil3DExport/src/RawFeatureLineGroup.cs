/*
 * Holds a point code together with the list of raw feature lines filed under it. The list is
 * created with the group and only exposed through a getter, so callers add lines to it directly.
 * The parameterless constructor leaves PointCode null.
 */
using System.Collections.Generic;

using Autodesk.AutoCAD.Interop;

using QuadatorDbEnt           = Autodesk.AutoCAD.DatabaseServices;

using ObreRel.Civil3D.Export.Resources;

namespace ObreRel.Civil3D.Export
{
    // Groups the raw feature lines from Civil3D that share one point code.
    public class RawFeatureLineGroup
    {
        public string PointCode { get; set; }

        public List<RawFeatureLine> RawFeatureLines { get { return this.rawFeatureLines; } }
        readonly List<RawFeatureLine> rawFeatureLines = new List<RawFeatureLine>();

        public RawFeatureLineGroup() { }

        public RawFeatureLineGroup(string pointCode)
        {
            this.PointCode = pointCode;
        }
    }
}
