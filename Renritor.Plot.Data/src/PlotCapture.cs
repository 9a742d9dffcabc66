using System;
using Renritor.Data.UnitSupport;
using Renritor.Graphic;
using Renritor.Plot.Data.Model;

namespace Renritor.Plot.Data
{
    /// <summary>The world point a map place holder shows and how the world is turned in it.</summary>
    public class PlotCaptureInsertionPoint
    {
        public PlotCaptureInsertionPoint(double worldX, double worldY, double worldOrientation, MeasuringUnit orientationUnit)
        {
            WorldX = worldX;
            WorldY = worldY;
            WorldOrientation = worldOrientation;
            OrientationUnit = orientationUnit;
        }

        public double WorldX { get; set; }

        public double WorldY { get; set; }

        public Point WorldInsertion
        {
            get { return new Point(WorldX, WorldY); }
        }

        /// <summary>The world's rotation in the place holder, in <see cref="OrientationUnit"/>.</summary>
        public double WorldOrientation { get; set; }

        public MeasuringUnit OrientationUnit { get; set; }
    }

    /// <summary>
    /// What is captured for a map place holder: its world point and orientation (as the place holder has them, the
    /// orientation in the connection's angle unit; 0 where not set) and the scale it is drawn at.
    /// </summary>
    public class PlotCaptureInfo
    {
        public PlotCaptureInfo(IPlotMap map)
        {
            if (null == map)
                throw new ArgumentNullException("map");
            MeasuringUnit angleUnit = map.Connection.Connection.GetUnit(MeasuringUnitType.Angle);
            Point world = map.WorldCapture;
            double orientation = map.IsCaptureDefined(CaptureDefinitions.Orientation) ? map.Orientation : 0.0;
            Capture = new PlotCaptureInsertionPoint(null == world ? 0.0 : world.X, null == world ? 0.0 : world.Y, orientation, angleUnit);
            MaxScale = map.PlotMapScale;
        }

        /// <summary>The captured point and orientation as set.</summary>
        public PlotCaptureInsertionPoint Capture { get; private set; }

        /// <summary>The captured point with the orientation in radians, within [0, 2 pi).</summary>
        public PlotCaptureInsertionPoint NormalizedCapture
        {
            get
            {
                double radians = Conversion.FromUnitToUnit(Capture.WorldOrientation, Capture.OrientationUnit, MeasuringUnit.Radian) % (2 * Math.PI);
                if (radians < 0)
                    radians += 2 * Math.PI;
                return new PlotCaptureInsertionPoint(Capture.WorldX, Capture.WorldY, radians, MeasuringUnit.Radian);
            }
        }

        /// <summary>The scale the place holder is drawn at.</summary>
        public Scale MaxScale { get; set; }

        /// <summary>Whether the capture can be placed: a valid scale and a finite point and orientation.</summary>
        public bool IsValid
        {
            get
            {
                return MaxScale.IsNumeratorValid && MaxScale.IsDenominatorValid && !double.IsNaN(Capture.WorldX + Capture.WorldY + Capture.WorldOrientation)
                    && !double.IsInfinity(Capture.WorldX + Capture.WorldY + Capture.WorldOrientation);
            }
        }
    }
}
