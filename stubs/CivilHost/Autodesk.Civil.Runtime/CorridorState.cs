// Stand-in for the civil add-on's subassembly runtime (Autodesk.Civil.Runtime SATemplate,
// CorridorState, CorridorError): the state a subassembly draws into at one station of a
// corridor region: its origin on the baseline, its parameters and targets, the points, links and
// shapes it adds, the points marked along the station, and the errors it records. Outside a
// corridor (a subassembly drawn on its own) it is the layout of the subassembly at offset 0,
// elevation 0.
using System;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.Land.DatabaseServices;
using Autodesk.Civil.Roadway.DatabaseServices;
using CivilHost;

namespace Autodesk.Civil.Runtime
{
    public enum CorridorMode { Layout = 0, Initialization = 1, Regular = 2 }

    public enum CorridorErrorLevel { Error = 0, Warning = 1 }

    /// <summary>The error codes of the runtime; a subassembly may record others by number.</summary>
    public enum CorridorError
    {
        GeometryTooComplicated = unchecked((int)0x80040020),
        NoOfOcurrencesOutOfRange = unchecked((int)0x80040021),
    }

    /// <summary>The side of the baseline a subassembly draws on.</summary>
    public enum Side { Right = 0, Left = 1 }

    public sealed class CorridorState
    {
        /// <summary>The state the corridor engine is drawing into; null outside it.</summary>
        internal static CorridorState Active { get; set; }

        internal CorridorState(CorridorMode mode, ParamPointCollection markedPoints)
        {
            Mode = mode;
            ParamsPoint = markedPoints;
            Points = new PointCollection(this);
        }

        internal event Action<CorridorErrorLevel, string> Recorded;

        public CorridorMode Mode { get; private set; }

        public ObjectId CurrentAlignmentId { get; internal set; }
        public double CurrentStation { get; internal set; }
        public double CurrentOffset { get; internal set; }
        public double CurrentElevation { get; internal set; }

        public PointCollection Points { get; private set; }
        public LinkCollection Links { get; } = new LinkCollection();
        public ShapeCollection Shapes { get; } = new ShapeCollection();

        public ParamDoubleCollection ParamsDouble { get; } = new ParamDoubleCollection();
        public ParamLongCollection ParamsLong { get; } = new ParamLongCollection();
        public ParamStringCollection ParamsString { get; } = new ParamStringCollection();
        public ParamSurfaceCollection ParamsSurface { get; } = new ParamSurfaceCollection();
        public ParamAlignmentCollection ParamsAlignment { get; } = new ParamAlignmentCollection();
        public ParamElevationTargetCollection ParamsElevationTarget { get; } = new ParamElevationTargetCollection();
        public ParamOffsetTargetCollection ParamsOffsetTarget { get; } = new ParamOffsetTargetCollection();
        public ParamPointCollection ParamsPoint { get; private set; }

        internal void CopyParams(CorridorState from)
        {
            ParamsDouble.CopyFrom(from.ParamsDouble);
            ParamsLong.CopyFrom(from.ParamsLong);
            ParamsString.CopyFrom(from.ParamsString);
            ParamsSurface.CopyFrom(from.ParamsSurface);
            ParamsAlignment.CopyFrom(from.ParamsAlignment);
            ParamsElevationTarget.CopyFrom(from.ParamsElevationTarget);
            ParamsOffsetTarget.CopyFrom(from.ParamsOffsetTarget);
        }

        /// <summary>Shows the error on the command line, as the corridor's event list would.</summary>
        public void RecordError(CorridorError error, CorridorErrorLevel level, string message, string source)
        {
            if (Recorded != null)
                Recorded(level, string.Format("{0} {1} ({2}): {3}", source, level, error, message));
        }

        private static double SurfaceElevation(ObjectId surfaceId, ObjectId alignmentId, double station, double offset)
        {
            double x = 0, y = 0;
            Objects.Get<Alignment>(alignmentId).PointLocation(station, offset, ref x, ref y);
            return Objects.Get<Surface>(surfaceId).FindElevationAtXY(x, y);
        }

        /// <summary>Whether the point (absolute offset and elevation) lies above the surface.</summary>
        public bool IsAboveSurface(ObjectId surfaceId, ObjectId alignmentId, IPoint point)
        {
            return IsAboveSurface(surfaceId, alignmentId, point, 0);
        }

        /// <summary>Whether the point lies more than the height above the surface.</summary>
        public bool IsAboveSurface(ObjectId surfaceId, ObjectId alignmentId, IPoint point, double height)
        {
            return point.Elevation - SurfaceElevation(surfaceId, alignmentId, point.Station, point.Offset) > height;
        }

        /// <summary>Where a line from the point, running away from the baseline to the right (or
        /// left) and rising at the slope (vertical over horizontal), meets the surface. Throws
        /// PointNotOnEntityException when it leaves the surface first.</summary>
        public IPoint IntersectSurface(ObjectId surfaceId, ObjectId alignmentId, IPoint start, bool toRight, double slope)
        {
            double sign = toRight ? 1 : -1, step = 0.05, previous = double.NaN;
            Func<double, double> gap = d => start.Elevation + slope * d - SurfaceElevation(surfaceId, alignmentId, start.Station, start.Offset + sign * d);
            for (double d = 0; d <= 10000; d += step)
            {
                double g = gap(d);
                if (g == 0 || (!double.IsNaN(previous) && Math.Sign(g) != Math.Sign(previous)))
                {
                    double low = Math.Max(0, d - step), high = d;
                    for (int i = 0; i < 50 && g != 0; i++)
                    {
                        double middle = (low + high) / 2;
                        if (Math.Sign(gap(middle)) == Math.Sign(gap(low))) low = middle; else high = middle;
                        d = (low + high) / 2;
                    }
                    return new PointInMem { Station = start.Station, Offset = start.Offset + sign * d, Elevation = start.Elevation + slope * d };
                }
                previous = g;
            }
            throw new PointNotOnEntityException("The slope does not meet the surface.");
        }
    }

    /// <summary>The base of a subassembly: the corridor engine calls its public methods, which
    /// hand the state being drawn to the *Implement methods a subassembly overrides.</summary>
    public abstract class SATemplate
    {
        protected virtual void GetLogicalNamesImplement(CorridorState corridorState) { }
        protected virtual void GetInputParametersImplement(CorridorState corridorState) { }
        protected virtual void GetOutputParametersImplement(CorridorState corridorState) { }
        protected virtual void DrawImplement(CorridorState corridorState) { }

        public void GetLogicalNames() { GetLogicalNamesImplement(State()); }
        public void GetInputParameters() { GetInputParametersImplement(State()); }
        public void GetOutputParameters() { GetOutputParametersImplement(State()); }

        /// <summary>Draws into the corridor's state; outside a corridor, draws the layout of the
        /// subassembly with its default parameters and shows it on the command line.</summary>
        public void Draw()
        {
            if (CorridorState.Active != null)
            {
                DrawImplement(CorridorState.Active);
                return;
            }
            CorridorState layout = CorridorEngine.NewState(CorridorMode.Layout, new ParamPointCollection());
            GetInputParametersImplement(layout);
            DrawImplement(layout);
            CorridorEngine.Show(new CorridorSection(layout));
        }

        private static CorridorState State()
        {
            return CorridorState.Active ?? CorridorEngine.NewState(CorridorMode.Layout, new ParamPointCollection());
        }
    }
}
