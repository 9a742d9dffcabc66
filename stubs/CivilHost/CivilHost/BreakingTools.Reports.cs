// Stand-in for the civil add-on's native breaking-tools module (aeccuibreakingtools.arx), which the
// breakline reports load with LoadArx: it checks the segments of breaklines (length, elevation
// step, elevation range) and finds where breaklines cross in plan with their elevation difference.
// Its sources are a surface's breaklines; the stand-in keeps no survey data, so survey figures and
// survey databases give no breaklines. Rows are text, numbers with three decimals and a point.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.Civil.Land.DatabaseServices;
using AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application;

namespace CivilHost
{
    public static class BreakingToolsModule
    {
        public const string ModuleName = "aeccuibreakingtools.arx";

        private static void RequireLoaded()
        {
            if (!((Autodesk.AutoCAD.Interop.QuadatorApplication)AcadApplication.QuadatorApplication).ListArx().Contains(ModuleName))
                throw new InvalidOperationException(ModuleName + " is not loaded.");
        }

        private static string Text(double value) { return value.ToString("0.000", CultureInfo.InvariantCulture); }

        /// <summary>The breaklines of the surface with this object id in the working drawing.</summary>
        public static IList<SurfaceBreakline> SurfaceBreaklines(long surfaceId)
        {
            RequireLoaded();
            Database database = HostApplicationServices.WorkingDatabase;
            return Objects.Get<TinSurface>(database.GetObjectId(false, new Handle(surfaceId), 0)).Breaklines;
        }

        /// <summary>The breakline figures of the drawing's survey data: none in the stand-in.</summary>
        public static IList<SurfaceBreakline> SurveyFigureBreaklines()
        {
            RequireLoaded();
            return new SurfaceBreakline[0];
        }

        /// <summary>The breakline figures of a survey database: none in the stand-in.</summary>
        public static IList<SurfaceBreakline> SurveyDatabaseBreaklines(string projectGuid)
        {
            RequireLoaded();
            return new SurfaceBreakline[0];
        }

        /// <summary>One row per failing segment: name, start northing, easting, elevation, end
        /// northing, easting, elevation, and the problems found.</summary>
        public static List<string[]> CheckSegments(IEnumerable<SurfaceBreakline> breaklines, double maxLength, double maxDeltaZ, double minElevation, double maxElevation)
        {
            List<string[]> rows = new List<string[]>();
            foreach (SurfaceBreakline line in breaklines)
                for (int i = 1; i < line.Vertices.Count; i++)
                {
                    Point3d a = line.Vertices[i - 1], b = line.Vertices[i];
                    List<string> problems = new List<string>();
                    if (new Point2d(a.X, a.Y).GetDistanceTo(new Point2d(b.X, b.Y)) > maxLength)
                        problems.Add("Segment longer than " + Text(maxLength));
                    if (Math.Abs(b.Z - a.Z) > maxDeltaZ)
                        problems.Add("Elevation difference greater than " + Text(maxDeltaZ));
                    if (Math.Min(a.Z, b.Z) < minElevation)
                        problems.Add("Elevation below " + Text(minElevation));
                    if (Math.Max(a.Z, b.Z) > maxElevation)
                        problems.Add("Elevation above " + Text(maxElevation));
                    if (problems.Count > 0)
                        rows.Add(new[] { line.Name, Text(a.Y), Text(a.X), Text(a.Z), Text(b.Y), Text(b.X), Text(b.Z), string.Join("; ", problems) });
                }
            return rows;
        }

        /// <summary>One row per plan crossing of two breaklines whose elevations there differ by
        /// more than the threshold: both names, northing, easting, elevation difference.</summary>
        public static List<string[]> Crossings(IList<SurfaceBreakline> breaklines, double threshold)
        {
            List<string[]> rows = new List<string[]>();
            for (int m = 0; m < breaklines.Count; m++)
                for (int n = m + 1; n < breaklines.Count; n++)
                    for (int i = 1; i < breaklines[m].Vertices.Count; i++)
                        for (int j = 1; j < breaklines[n].Vertices.Count; j++)
                        {
                            Point3d a = breaklines[m].Vertices[i - 1], b = breaklines[m].Vertices[i];
                            Point3d c = breaklines[n].Vertices[j - 1], d = breaklines[n].Vertices[j];
                            double den = (b.X - a.X) * (d.Y - c.Y) - (b.Y - a.Y) * (d.X - c.X);
                            if (Math.Abs(den) < 1e-12)
                                continue;
                            double t = ((c.X - a.X) * (d.Y - c.Y) - (c.Y - a.Y) * (d.X - c.X)) / den;
                            double u = ((c.X - a.X) * (b.Y - a.Y) - (c.Y - a.Y) * (b.X - a.X)) / den;
                            if (t < 0 || t > 1 || u < 0 || u > 1)
                                continue;
                            double difference = Math.Abs(a.Z + t * (b.Z - a.Z) - (c.Z + u * (d.Z - c.Z)));
                            if (difference > threshold)
                                rows.Add(new[] { breaklines[m].Name, breaklines[n].Name, Text(a.Y + t * (b.Y - a.Y)), Text(a.X + t * (b.X - a.X)), Text(difference) });
                        }
            return rows;
        }
    }
}
