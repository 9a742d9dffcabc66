using System;
using Renritor.Data.UnitSupport;
using Renritor.Graphic;
using Renritor.Plot.Data;
using Renritor.Plot.Data.Model;

namespace Renritor.Tools
{
    /// <summary>Geometry of the plot's map place holders in the world.</summary>
    public static class GeomUtils
    {
        /// <summary>Millimetres of paper per meter.</summary>
        private const double PaperUnitsPerMeter = 1000.0;

        /// <summary>
        /// The world area a map place holder shows: its paper extent at the map's scale, in the given
        /// length unit, turned by the map's orientation about the world point at its first corner.
        /// The ring starts at that point, runs along the easting, then the northing, and is closed.
        /// Null where the capture is not fully defined or the unit is no length.
        /// </summary>
        public static Polygon CalculateWorldCapture(IPlotMap plotMap, MeasuringUnit lengthUnit)
        {
            if (null == plotMap)
                throw new ArgumentNullException("plotMap");
            if (!plotMap.IsCaptureDefined(CaptureDefinitions.Excluding_CustomPage))
                return null;
            UnitDefinition unit = UnitDefinitions.UnitDef(lengthUnit);
            if (MeasuringUnitType.Length != unit.UnitType || unit.Factor <= 0)
                return null;
            BoundingCube paper = plotMap.PlotCapture.Bounds;
            double factor = plotMap.PlotMapScale.Denominator / PaperUnitsPerMeter / unit.Factor;
            double width = (paper.MaxX - paper.MinX) * factor;
            double height = (paper.MaxY - paper.MinY) * factor;
            Point origin = plotMap.WorldCapture;
            Polygon ring = BuildPolygon(new Point(origin.X, origin.Y), width, height, 0.0, 0.0);
            return Rotate(origin, ring, Conversion.FromUnitToUnit(plotMap.Orientation, plotMap.Connection.Connection.GetUnit(MeasuringUnitType.Azimuth), MeasuringUnit.Radian));
        }

        /// <summary>A rectangle from a corner: width along x, height along y (the ring closed).</summary>
        public static Polygon BuildPolygon(Point corner, double width, double height)
        {
            return BuildPolygon(corner, width, height, 0.0, 0.0);
        }

        private static Polygon BuildPolygon(Point corner, double width, double height, double dx, double dy)
        {
            Polygon ring = new Polygon();
            ring.Add(new LinePoint(corner.X + dx, corner.Y + dy));
            ring.Add(new LinePoint(corner.X + dx + width, corner.Y + dy));
            ring.Add(new LinePoint(corner.X + dx + width, corner.Y + dy + height));
            ring.Add(new LinePoint(corner.X + dx, corner.Y + dy + height));
            ring.Add(new LinePoint(corner.X + dx, corner.Y + dy));
            return ring;
        }

        /// <summary>The polygon turned counter-clockwise by angle (radians) about center.</summary>
        public static Polygon Rotate(Point center, Polygon polygon, double angle)
        {
            double cos = Math.Cos(angle), sin = Math.Sin(angle);
            Polygon result = new Polygon();
            for (int i = 0; i < polygon.Count; i++)
            {
                LinePoint p = polygon[i];
                double x = p.X - center.X, y = p.Y - center.Y;
                result.Add(new LinePoint(center.X + x * cos - y * sin, center.Y + x * sin + y * cos));
            }
            return result;
        }
    }
}
