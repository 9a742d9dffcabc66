/*
 * Checks the FDO converter, which accepts FGF bytes, a native record handle (IntPtr) and
 * IGeometry, and turns Renritor geometry back into each of them. Round trips are compared through
 * Points, which prints X,Y,Z for every vertex. With 2D dimensionality the heights are dropped and
 * an open ring is closed. Asking for a type the input doesn't match gives null, and CanConvertFrom
 * is false for inputs that are not supported.
 */
using System;
using System.Linq;
using OSGeo.FDO.Geometry;
using Renritor.GeometryConverter.API;
using Renritor.GeometryConverter.Fdo;
using Renritor.Graphic;
using Xunit;
using Dimensionality = Renritor.GeometryConverter.API.Dimensionality;

namespace Renritor.GeometryConverter.Fdo.Tests
{
    /// <summary>The converter between feature data geometry (FGF, IGeometry) and Renritor geometry, both ways.</summary>
    public class ConverterTests
    {
        private readonly Converter converter = new Converter();
        /// <summary>
        /// Builds geometries from WKT text and encodes them as FGF, which provides both the inputs
        /// and the expected bytes.
        /// </summary>
        private readonly FgfGeometryFactory factory = new FgfGeometryFactory();

        private static string Points(LineString line)
        {
            return string.Join(" | ", Enumerable.Range(0, line.Count).Select(i => line[i].X + "," + line[i].Y + "," + line[i].Z));
        }

        [Fact]
        public void FgfBecomesAPolygonAndComesBackAsANativeRecordFgfAndIGeometry()
        {
            // A ring of four points whose last point repeats the first, each with its own Z.
            byte[] fgf = factory.GetFgf(factory.CreateGeometry("POLYGON XYZ ((0 0 1, 10 0 2, 10 10 3, 0 0 1))"));
            Polygon polygon = (Polygon)converter.ConvertFrom(fgf);
            Assert.Equal("0,0,1 | 10,0,2 | 10,10,3 | 0,0,1", Points(polygon));

            object record = converter.ConvertTo(polygon);
            // Without a target type, ConvertTo returns an IntPtr record, which ConvertFrom accepts
            // back.
            Assert.IsType<IntPtr>(record);
            Assert.Equal(Points(polygon), Points((Polygon)converter.ConvertFrom(record)));
            // The byte[] target must reproduce the original FGF byte for byte.
            Assert.Equal(fgf, converter.ConvertTo(polygon, typeof(byte[])));
            IGeometry geometry = (IGeometry)converter.ConvertTo(polygon, typeof(IPolygon));
            Assert.Equal(Points(polygon), Points((Polygon)converter.ConvertFrom(geometry)));
        }

        [Fact]
        public void TwoDimensionsDropHeightsAndAnOpenRingIsClosed()
        {
            Polygon ring = new Polygon();
            ring.Add(new LinePoint(0, 0, 5));
            ring.Add(new LinePoint(4, 0, 5));
            ring.Add(new LinePoint(4, 4, 5));
            IGeometry geometry = (IGeometry)converter.ConvertTo(ring, typeof(IGeometry), Dimensionality.Dimension2d);
            // The three-point ring is not closed on input; the 2D text closes it with (0 0) and
            // leaves out every Z of 5.
            Assert.Equal("POLYGON ((0 0, 4 0, 4 4, 0 0))", geometry.Text);
            // The point's Z of 3 is dropped the same way.
            Assert.Equal("POINT (1 2)", ((IGeometry)converter.ConvertTo(new Renritor.Graphic.Point(1, 2, 3), typeof(IGeometry), Dimensionality.Dimension2d)).Text);
        }

        [Fact]
        public void OnlyTheExactTypeOrAKnownInputConverts()
        {
            byte[] line = factory.GetFgf(factory.CreateGeometry("LINESTRING (0 0, 1 1)"));
            Assert.IsType<LineString>(converter.ConvertFrom(line, typeof(LineString)));
            // An FGF line asked for as Polygon gives null instead of being converted.
            Assert.Null(converter.ConvertFrom(line, typeof(Polygon)));
            // Plain WKT text is not an accepted input, and neither is a multipoint geometry.
            Assert.False(converter.CanConvertFrom("LINESTRING (0 0, 1 1)"));
            Assert.False(converter.CanConvertFrom(factory.CreateGeometry("MULTIPOINT ((0 0), (1 1))")));
            Assert.Null(converter.ConvertTo(new LineString(), typeof(IPolygon)));
            // A null target type throws instead of meaning any type.
            Assert.Throws<ArgumentException>(() => converter.ConvertFrom(line, null));
        }
    }
}
