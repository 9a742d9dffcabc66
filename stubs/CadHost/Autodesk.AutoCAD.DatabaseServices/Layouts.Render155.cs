// Stand-in for the CAD program's paper space members 155's plot rendering uses: the viewport entity's
// view values and per-viewport frozen layers, a layout's viewports, the layout manager's current layout,
// the editor's UCS and model/paper space switch, view twist and direction, the plot settings the
// validator sets (origin, type, paper units, standard scale, rotation), the plot engine's state, draw
// order tables, undo recording, the quiescent state, scale factors of a block reference, a few
// geometry helpers, and a plot engine that writes a line for each plotted layout. The console host
// shows nothing: each value is kept as set; CVPORT holds the current viewport's number.
using System.Collections;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class Viewport
    {
        private readonly System.Collections.Generic.List<ObjectId> frozenLayers = new System.Collections.Generic.List<ObjectId>();

        public Point3d CenterPoint { get; set; }
        public double Width { get; set; }
        public double Height { get; set; }
        public Point2d ViewCenter { get; set; }
        public double ViewHeight { get; set; }
        public double TwistAngle { get; set; }
        public bool Locked { get; set; }
        public bool On { get; set; }
        public bool Visible { get; set; } = true;
        public bool UcsPerViewport { get; set; }
        public bool UcsFollowModeOn { get; set; }

        /// <summary>The viewport's number in its layout (1 is the layout's own paper space view).</summary>
        public int Number { get; internal set; }

        public void SetUcsToWorld() { }

        public ObjectIdCollection GetFrozenLayers()
        {
            ObjectIdCollection ids = new ObjectIdCollection();
            foreach (ObjectId id in frozenLayers)
                ids.Add(id);
            return ids;
        }

        public void FreezeLayersInViewport(IEnumerator layerIds)
        {
            while (layerIds.MoveNext())
                if (!frozenLayers.Contains((ObjectId)layerIds.Current))
                    frozenLayers.Add((ObjectId)layerIds.Current);
        }

        public void ThawLayersInViewport(IEnumerator layerIds)
        {
            while (layerIds.MoveNext())
                frozenLayers.Remove((ObjectId)layerIds.Current);
        }
    }

    public sealed partial class Layout
    {
        /// <summary>The viewports in the layout's block, in the order they were added.</summary>
        public ObjectIdCollection GetViewports()
        {
            ObjectIdCollection ids = new ObjectIdCollection();
            BlockTableRecord block = (BlockTableRecord)Database.Lookup(BlockTableRecordId.Value);
            foreach (ObjectId id in block)
                if (Database.Lookup(id.Value) is Viewport)
                    ids.Add(id);
            return ids;
        }
    }

    public enum OrthographicView { NonOrthoView = 0, TopView = 1, BottomView = 2, FrontView = 3, BackView = 4, LeftView = 5, RightView = 6 }

    public sealed partial class ViewTableRecord
    {
        public double ViewTwist { get; set; }

        public OrthographicView ViewDirection { get; private set; }

        public void SetViewDirection(OrthographicView view) { ViewDirection = view; }
    }

    public sealed partial class LayerTableRecord
    {
        public bool IsOff { get; set; }
    }

    public enum PlotType { Display = 0, Extents = 1, Limits = 2, View = 3, Window = 4, Layout = 5 }

    public enum PlotPaperUnit { Inches = 0, Millimeters = 1, Pixels = 2 }

    public enum StdScaleType { ScaleToFit = 0, StdScale1To1 = 16 }

    public enum PlotRotation { Degrees000 = 0, Degrees090 = 1, Degrees180 = 2, Degrees270 = 3 }

    public partial class PlotSettings
    {
        public Point2d PlotOrigin { get; internal set; }
        public PlotType PlotType { get; internal set; }
        public PlotPaperUnit PlotPaperUnits { get; internal set; }
        public bool UseStandardScale { get; internal set; }
        public StdScaleType StdScaleType { get; internal set; }
        public PlotRotation PlotRotation { get; internal set; }
    }

    public sealed partial class PlotSettingsValidator
    {
        public void SetPlotOrigin(PlotSettings plotSet, Point2d origin) { plotSet.PlotOrigin = origin; }
        public void SetPlotType(PlotSettings plotSet, PlotType plotType) { plotSet.PlotType = plotType; }
        public void SetPlotPaperUnits(PlotSettings plotSet, PlotPaperUnit units) { plotSet.PlotPaperUnits = units; }
        public void SetUseStandardScale(PlotSettings plotSet, bool useStandard) { plotSet.UseStandardScale = useStandard; }
        public void SetStdScaleType(PlotSettings plotSet, StdScaleType scaleType) { plotSet.StdScaleType = scaleType; }
        public void SetPlotRotation(PlotSettings plotSet, PlotRotation rotation) { plotSet.PlotRotation = rotation; }
    }

    /// <summary>The order entities of a block are drawn in (first drawn first).</summary>
    [System.Serializable]
    public sealed class DrawOrderTable : DBObject
    {
        private readonly System.Collections.Generic.List<ObjectId> order = new System.Collections.Generic.List<ObjectId>();

        internal ObjectId Block { get; set; }

        public ObjectIdCollection GetFullDrawOrder(byte honorSortentsMask)
        {
            ObjectIdCollection ids = new ObjectIdCollection();
            foreach (ObjectId id in order)
                ids.Add(id);
            foreach (ObjectId id in (BlockTableRecord)Database.Lookup(Block.Value))
                if (!order.Contains(id))
                    ids.Add(id);
            return ids;
        }

        /// <summary>Draws the given entities in the given order, in the places they held among the others.</summary>
        public void SetRelativeDrawOrder(ObjectIdCollection ids)
        {
            ObjectIdCollection all = GetFullDrawOrder(0);
            System.Collections.Generic.Queue<ObjectId> reordered = new System.Collections.Generic.Queue<ObjectId>();
            foreach (ObjectId id in ids)
                if (all.Contains(id))
                    reordered.Enqueue(id);
            order.Clear();
            foreach (ObjectId id in all)
                order.Add(ids.Contains(id) ? reordered.Dequeue() : id);
        }
    }

    public sealed partial class BlockTableRecord
    {
        private ObjectId drawOrderTableId;

        /// <summary>The block's draw order table (made when first asked for).</summary>
        public ObjectId DrawOrderTableId
        {
            get
            {
                if (drawOrderTableId.IsNull)
                    drawOrderTableId = Database.AddObject(new DrawOrderTable { Block = ObjectId });
                return drawOrderTableId;
            }
        }
    }

    public sealed partial class Database
    {
        /// <summary>The stand-in keeps no undo record: recording is off.</summary>
        public bool UndoRecording { get { return false; } }
    }

    public sealed partial class BlockReference
    {
        /// <summary>The reference's scale, as the lengths of its transform's axes.</summary>
        public Scale3d ScaleFactors
        {
            get
            {
                return new Scale3d(Vector3d.XAxis.TransformBy(BlockTransform).Length,
                    Vector3d.YAxis.TransformBy(BlockTransform).Length, Vector3d.ZAxis.TransformBy(BlockTransform).Length);
            }
            set
            {
                Scale3d current = ScaleFactors;
                BlockTransform = BlockTransform * Matrix3d.Scaling(value.X / current.X, Point3d.Origin);
            }
        }

        /// <summary>No native object stands behind the stand-in's entities.</summary>
        public System.IntPtr UnmanagedObject { get { return System.IntPtr.Zero; } }
    }


    /// <summary>The layouts of the active drawing and which one is current.</summary>
    public sealed class LayoutManager
    {
        private static readonly LayoutManager current = new LayoutManager();

        public static LayoutManager Current { get { return current; } }

        /// <summary>The current layout's name; setting a layout makes paper space current, "Model" model space.</summary>
        public string CurrentLayout
        {
            get
            {
                Database database = HostApplicationServices.WorkingDatabase;
                return database.TileMode ? "Model" : (currentLayout ?? "Layout1");
            }
            set
            {
                Database database = HostApplicationServices.WorkingDatabase;
                DBDictionary layouts = (DBDictionary)database.Lookup(database.LayoutDictionaryId.Value);
                if (!layouts.Contains(value))
                    throw new Runtime.Exception(Runtime.ErrorStatus.InvalidInput);
                database.TileMode = value == "Model";
                currentLayout = database.TileMode ? null : value;
                if (!database.TileMode)
                    Runtime.SystemObjects.Variables.Set("CVPORT", (short)1);
            }
        }

        private string currentLayout;
    }
}

namespace Autodesk.AutoCAD.DatabaseServices.Filters
{
    public sealed partial class SpatialFilter
    {
        public System.IntPtr UnmanagedObject { get { return System.IntPtr.Zero; } }
    }
}

namespace Autodesk.AutoCAD.Geometry
{
    public struct Scale3d
    {
        public Scale3d(double factor) : this(factor, factor, factor) { }

        public Scale3d(double x, double y, double z) { X = x; Y = y; Z = z; }

        public double X { get; private set; }
        public double Y { get; private set; }
        public double Z { get; private set; }
    }

    public static class Render155Geometry
    {
        public static Vector3d GetAsVector(this Point3d point) { return new Vector3d(point.X, point.Y, point.Z); }

        public static Point2d RotateBy(this Point2d point, double angle, Point2d center)
        {
            Vector2d offset = (point - center).RotateBy(angle);
            return center + offset;
        }
    }

    public partial struct Matrix3d
    {
        public static bool operator ==(Matrix3d a, Matrix3d b)
        {
            for (int row = 0; row < 4; row++)
                for (int column = 0; column < 4; column++)
                    if (a[row, column] != b[row, column])
                        return false;
            return true;
        }

        public static bool operator !=(Matrix3d a, Matrix3d b) { return !(a == b); }

        public override bool Equals(object obj) { return obj is Matrix3d && this == (Matrix3d)obj; }

        public override int GetHashCode() { return this[0, 0].GetHashCode() ^ this[0, 3].GetHashCode() ^ this[1, 3].GetHashCode(); }

        /// <summary>The coordinate system the matrix maps the world one to.</summary>
        public DatabaseServices.CoordinateSystem3d CoordinateSystem3d
        {
            get
            {
                return new DatabaseServices.CoordinateSystem3d(Point3d.Origin.TransformBy(this),
                    Vector3d.XAxis.TransformBy(this), Vector3d.YAxis.TransformBy(this));
            }
        }
    }
}

namespace Autodesk.AutoCAD.EditorInput
{
    public sealed partial class Editor
    {
        /// <summary>The current UCS (identity: the world system).</summary>
        public Geometry.Matrix3d CurrentUserCoordinateSystem { get; set; } = Geometry.Matrix3d.Identity;

        /// <summary>Makes paper space current in the layout (the layout's own view, CVPORT 1, not a viewport).</summary>
        public void SwitchToPaperSpace()
        {
            DatabaseServices.HostApplicationServices.WorkingDatabase.TileMode = false;
            Runtime.SystemObjects.Variables.Set("CVPORT", (short)1);
        }
    }
}

namespace Autodesk.AutoCAD.ApplicationServices
{
    public static partial class Application
    {
        /// <summary>The console host runs one command at a time: between commands it is quiescent.</summary>
        public static bool IsQuiescent { get { return true; } }
    }
}

namespace Autodesk.AutoCAD.PlottingServices
{
    public enum ProcessPlotState { NotPlotting = 0, ForegroundPlotting = 1, BackgroundPlotting = 2 }

    /// <summary>The plot engine's state and the engine itself.</summary>
    public static class PlotFactory
    {
        internal static ProcessPlotState state = ProcessPlotState.NotPlotting;

        public static ProcessPlotState ProcessPlotState { get { return state; } }

        public static PlotEngine CreatePublishEngine() { return new PlotEngine(); }
    }

    /// <summary>
    /// The CAD program's plot engine as a plain stand-in: the console host has no device to send a
    /// sheet to, so plotting a layout writes one line to the output naming the layout, device, sheet,
    /// rotation and copies (the engine is busy from BeginPlot to EndPlot).
    /// </summary>
    public sealed class PlotEngine : System.IDisposable
    {
        public void BeginPlot(object progressDialog, object parameters)
        {
            if (ProcessPlotState.NotPlotting != PlotFactory.state)
                throw new Runtime.Exception(Runtime.ErrorStatus.NotApplicable);
            PlotFactory.state = ProcessPlotState.ForegroundPlotting;
        }

        /// <summary>Plots the layout with its own plot settings.</summary>
        public void PlotLayout(DatabaseServices.Layout layout, string documentName, int copies)
        {
            if (ProcessPlotState.NotPlotting == PlotFactory.state)
                throw new Runtime.Exception(Runtime.ErrorStatus.NotApplicable);
            CadHost.Host.Show(string.Format("Plotted {0} of {1}: {2}, {3}, {4}, {5} cop{6}", layout.LayoutName, documentName,
                layout.PlotConfigurationName, layout.CanonicalMediaName, layout.PlotRotation, copies, copies == 1 ? "y" : "ies"));
        }

        public void EndPlot(object parameters) { PlotFactory.state = ProcessPlotState.NotPlotting; }

        public void Dispose() { PlotFactory.state = ProcessPlotState.NotPlotting; }
    }
}
