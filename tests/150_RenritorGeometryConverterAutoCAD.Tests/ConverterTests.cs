/*
 * Checks the AutoCAD converter in both directions. A Polyline bulge becomes arc points in a
 * LineString and comes back as a bulge. A closed polyline becomes a Polygon only when Polygon is
 * asked for, and a 3D polyline keeps its Z values. Points renders each vertex with its
 * interpretation into one string, so a whole shape is compared in a single assert. The tests
 * expect null for unsupported sources and targets, and an exception for an empty polyline.
 */
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Renritor.GeometryConverter.API;
using Renritor.GeometryConverter.AutoCAD;
using Renritor.Graphic;
using Xunit;

namespace Renritor.GeometryConverter.AutoCAD.Tests
{
    /// <summary>The converter between the CAD stand-in's entities and Renritor geometry, both ways.</summary>
    public class ConverterTests
    {
        /// <summary>
        /// xUnit creates a new class instance for each test, so each test gets its own converter.
        /// </summary>
        private readonly Converter converter = new Converter();

        /// <summary>(0,0) straight to (10,0), a half circle (bulge 1) to (10,10), straight to (0,10).</summary>
        private static Polyline WithArc(bool closed)
        {
            Polyline polyline = new Polyline();
            polyline.AddVertexAt(0, new Point2d(0, 0), 0, 0, 0);
            // Bulge 1 on vertex 1 makes the segment from (10,0) to (10,10) a half circle around
            // (10,5) with radius 5. Its midpoint lies at (15,5), the Arc point the tests expect.
            polyline.AddVertexAt(1, new Point2d(10, 0), 1, 0, 0);
            polyline.AddVertexAt(2, new Point2d(10, 10), 0, 0, 0);
            polyline.AddVertexAt(3, new Point2d(0, 10), 0, 0, 0);
            polyline.Closed = closed;
            return polyline;
        }

        private static string Points(LineString line)
        {
            // One entry per vertex, written as "x,y Interpretation" and joined with " | ".
            return string.Join(" | ", Enumerable.Range(0, line.Count).Select(i => line[i].X + "," + line[i].Y + " " + line[i].Interpretation));
        }

        [Fact]
        public void APolylineWithAnArcBecomesALineStringAndComesBackWithItsBulge()
        {
            // An open polyline ends at its last vertex, whatever bulge that vertex keeps.
            Polyline polyline = WithArc(false);
            polyline.SetBulgeAt(3, 1);
            LineString line = (LineString)converter.ConvertFrom(polyline);
            // The arc segment turns into three entries: (10,0) stays Line, the midpoint (15,5) is
            // Arc and (10,10) is End. The bulge on the last vertex adds nothing, so there are five
            // entries.
            Assert.Equal("0,0 Line | 10,0 Line | 15,5 Arc | 10,10 End | 0,10 Line", Points(line));

            Polyline back = (Polyline)converter.ConvertTo(line);
            // Back to four vertices, because the Arc and End points fold into the bulge on vertex
            // 1.
            Assert.Equal(4, back.NumberOfVertices);
            Assert.Equal(1.0, back.GetBulgeAt(1), 9);
            Assert.Equal(new Point2d(0, 10).ToString(), back.GetPoint2dAt(3).ToString());
            Assert.False(back.Closed);
        }

        [Fact]
        public void AClosedPolylineAskedForAsPolygonIsClosedAndBecomesAClosedPolylineAgain()
        {
            // Without a target type, even a closed polyline gives a LineString.
            Assert.Equal(typeof(LineString), converter.ConvertFrom(WithArc(true)).GetType());
            Polygon polygon = (Polygon)converter.ConvertFrom(WithArc(true), typeof(Polygon));
            // The polygon repeats the first point (0,0) at its end, which makes six entries.
            Assert.Equal("0,0 Line | 10,0 Line | 15,5 Arc | 10,10 End | 0,10 Line | 0,0 Line", Points(polygon));

            Polyline back = (Polyline)converter.ConvertTo(polygon, typeof(Polyline));
            Assert.True(back.Closed);
            // The repeated closing point does not come back as a fifth vertex; the Closed flag
            // carries the closure instead.
            Assert.Equal(4, back.NumberOfVertices);
        }

        [Fact]
        public void A3dPolylineKeepsItsHeightsAndALineStringBecomesOneWhenAskedFor()
        {
            Point3dCollection points = new Point3dCollection(new[] { new Point3d(0, 0, 1), new Point3d(5, 0, 2), new Point3d(5, 5, 3) });
            LineString line = (LineString)converter.ConvertFrom(new Polyline3d(Poly3dType.SimplePoly, points, false));
            Assert.Equal(new[] { 1.0, 2.0, 3.0 }, Enumerable.Range(0, line.Count).Select(i => line[i].Z));
            // Three points of a closed 3D polyline give a polygon of four, because the first point
            // is repeated.
            Assert.Equal(4, ((Polygon)converter.ConvertFrom(new Polyline3d(Poly3dType.SimplePoly, points, true), typeof(Polygon))).Count);

            Polyline3d back = (Polyline3d)converter.ConvertTo(line, typeof(Polyline3d));
            Assert.Equal(new Point3d(5, 5, 3), back.EndPoint);
            // Both directions that are not supported give null rather than throwing.
            Assert.Null(converter.ConvertTo(line, typeof(Line)));
            Assert.Null(converter.ConvertFrom(new Line(Point3d.Origin, new Point3d(1, 1, 0))));
        }

        [Fact]
        public void APolylineWithoutVerticesIsRefused()
        {
            // An empty polyline throws ConversionException instead of returning null.
            Assert.Throws<ConversionException>(() => converter.ConvertFrom(new Polyline()));
        }
    }
}
