// Stand-in for the civil add-on's feature lines, COGO points and point groups
// (Autodesk.Civil.Land.DatabaseServices.FeatureLine, PointEntity, PointGroup): a feature line is a
// 3D line of a site; a COGO point has a number, a name and descriptions; a point group holds the
// points whose raw description matches its list of patterns (* and ? wildcards, comma-separated).
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using CivilHost;
using Entity = Autodesk.Civil.DatabaseServices.Entity;

namespace Autodesk.Civil.Land.DatabaseServices
{
    [Serializable]
    public sealed class FeatureLine : Entity
    {
        internal const string DxfName = "AECC_FEATURE_LINE";

        private readonly List<Point3d> points = new List<Point3d>();

        public ObjectId SiteId { get; internal set; }

        public Point3dCollection GetPoints() { return new Point3dCollection(points.ToArray()); }

        /// <summary>A feature line of a site through the curve's vertices, on the curve's layer.</summary>
        internal static ObjectId Create(ObjectId siteId, Curve curve, ObjectId styleId)
        {
            FeatureLine line = new FeatureLine { SiteId = siteId, StyleId = styleId };
            line.Layer = curve.Layer;
            for (int i = 0; i <= (int)Math.Ceiling(curve.EndParam); i++)
                line.points.Add(curve.GetPointAtParameter(Math.Min(i, curve.EndParam)));
            return Objects.AddToModelSpace(siteId.Database, line);
        }
    }

    [Serializable]
    public class PointEntity : Entity
    {
        internal const string DxfName = "AECC_COGO_POINT";

        /// <summary>A point with the next free number, on the current layer.</summary>
        internal static ObjectId Create(Database database, Point3d location)
        {
            PointEntity point = new PointEntity { Location = location };
            point.PointNumber = Objects.All<PointEntity>(database).Select(p => p.PointNumber).DefaultIfEmpty(0u).Max() + 1;
            point.SetDatabaseDefaults(database);
            return Objects.AddToModelSpace(database, point);
        }

        public uint PointNumber { get; set; }

        /// <summary>Whether the point came from a survey database.</summary>
        public bool IsSurveyPoint { get; set; }
        public string PointName { get; set; } = "";

        public bool IsNamed { get { return !string.IsNullOrEmpty(PointName); } }
        public string RawDescription { get; set; } = "";
        public Point3d Location { get; set; }
    }

    [Serializable]
    public sealed class PointGroup : Autodesk.Civil.DatabaseServices.DBObject
    {
        private readonly List<uint> members = new List<uint>();

        public string IncludeRawDescriptions { get; set; } = "";

        /// <summary>The point numbers the group held at its last update.</summary>
        public uint[] GetPointNumbers() { return members.ToArray(); }

        /// <summary>Takes in the drawing's points whose raw descriptions match.</summary>
        public void Update()
        {
            members.Clear();
            string[] patterns = IncludeRawDescriptions.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries).Select(p => p.Trim()).ToArray();
            foreach (PointEntity point in Objects.All<PointEntity>(Database))
                if (patterns.Any(p => System.Text.RegularExpressions.Regex.IsMatch(point.RawDescription ?? "",
                    "^" + System.Text.RegularExpressions.Regex.Escape(p).Replace("\\*", ".*").Replace("\\?", ".") + "$",
                    System.Text.RegularExpressions.RegexOptions.IgnoreCase)))
                    members.Add(point.PointNumber);
        }
    }

    [Serializable]
    public sealed class PointCloud : Entity
    {
        /// <summary>Made by the civil add-on (not the CAD program's own point cloud).</summary>
        public bool IsCivil { get; set; } = true;
    }

    public static class PointCloudUtility
    {
        public static bool IsCivilPointCloud(ObjectId objectId)
        {
            PointCloud cloud = objectId.Database.Lookup(objectId.OldId) as PointCloud;
            return cloud != null && cloud.IsCivil;
        }
    }
}
