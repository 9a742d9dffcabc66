// Stand-in for the CAD program's dragging (jigs) as the map add-on's label editor (078) uses it: a
// jig samples one typed point per line (x,y[,z]), an empty line ends the drag (None), a declared
// keyword is returned as such and the end of input cancels. Also the last entity drawn (SelectLast).
using System;
using System.Globalization;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.AutoCAD.EditorInput
{
    public enum SamplerStatus { OK, NoChange, Cancel }

    [Flags]
    public enum UserInputControls
    {
        Accept3dCoordinates = 0x80,
        NoNegativeResponseAccepted = 0x4,
        NounValueSeparatorAllowed = 0x800,
    }

    public abstract class JigPromptOptions
    {
        public string Message { get; set; } = "";
        public UserInputControls UserInputControls { get; set; }
        public KeywordCollection Keywords { get; } = new KeywordCollection();
    }

    public sealed class JigPromptPointOptions : JigPromptOptions
    {
        public Point3d BasePoint { get; set; }
        public bool UseBasePoint { get; set; }
    }

    /// <summary>What the jig is sampled with: each acquisition reads the next input line.</summary>
    public sealed class JigPrompts
    {
        internal PromptStatus LastStatus { get; private set; } = PromptStatus.OK;

        public PromptPointResult AcquirePoint(JigPromptPointOptions options)
        {
            while (true)
            {
                string line = CadHost.Host.Ask(options.Message);
                LastStatus = PromptStatus.Cancel;
                if (line == null)
                    return new PromptPointResult(PromptStatus.Cancel, Point3d.Origin);
                line = line.Trim();
                LastStatus = PromptStatus.None;
                if (line.Length == 0)
                    return new PromptPointResult(PromptStatus.None, options.BasePoint);
                Keyword keyword = options.Keywords.Items.FirstOrDefault(k => string.Equals(k.GlobalName, line, StringComparison.OrdinalIgnoreCase)
                    || string.Equals(k.LocalName, line, StringComparison.OrdinalIgnoreCase));
                LastStatus = PromptStatus.Keyword;
                if (keyword != null)
                    return new PromptPointResult(PromptStatus.Keyword, options.BasePoint, keyword.GlobalName);
                string[] parts = line.Split(',');
                double[] values = new double[3];
                if ((parts.Length == 2 || parts.Length == 3)
                    && parts.Select((p, i) => double.TryParse(p, NumberStyles.Float, CultureInfo.InvariantCulture, out values[i])).All(ok => ok))
                {
                    LastStatus = PromptStatus.OK;
                    return new PromptPointResult(PromptStatus.OK, new Point3d(values[0], values[1], values[2]));
                }
                CadHost.Host.Write("Invalid point.\n");
            }
        }
    }

    public abstract class Jig
    {
        protected abstract SamplerStatus Sampler(JigPrompts prompts);

        protected abstract bool Update();

        /// <summary>One sample; the jig is updated when the sample changed it.</summary>
        internal PromptResult Drag()
        {
            JigPrompts prompts = new JigPrompts();
            SamplerStatus status = Sampler(prompts);
            if (prompts.LastStatus == PromptStatus.None || prompts.LastStatus == PromptStatus.Cancel)
                return new PromptResult(prompts.LastStatus, null);
            if (status == SamplerStatus.Cancel)
                return new PromptResult(PromptStatus.Cancel, null);
            if (status == SamplerStatus.OK)
                Update();
            return new PromptResult(PromptStatus.OK, null);
        }
    }

    /// <summary>A jig that drags one entity not yet in the drawing.</summary>
    public abstract class EntityJig : Jig
    {
        protected EntityJig(Entity entity) { Entity = entity; }

        protected Entity Entity { get; private set; }
    }

    public delegate SamplerStatus DragCallback(Point3d pt, ref Matrix3d mat);

    public sealed partial class PromptPointResult
    {
        internal PromptPointResult(PromptStatus status, Point3d value, string keyword) : base(status, keyword) { Value = value; }
    }

    public sealed partial class Editor
    {
        public PromptResult Drag(Jig jig) { return jig.Drag(); }

        /// <summary>Drags the selection by the point typed; the callback gives the displacement it
        /// would be drawn with (the selection itself is not moved).</summary>
        public PromptPointResult Drag(SelectionSet selection, string message, DragCallback callback)
        {
            PromptPointResult point = GetPoint(message);
            if (point.Status == PromptStatus.OK)
            {
                Matrix3d transform = Matrix3d.Identity;
                callback(point.Value, ref transform);
            }
            return point;
        }

        /// <summary>The entity drawn last in model space that is not erased.</summary>
        public PromptSelectionResult SelectLast()
        {
            Database database = document.Database;
            BlockTableRecord model = (BlockTableRecord)database.Lookup(SymbolUtilityServices.GetBlockModelSpaceId(database).Value);
            ObjectId[] ids = model.Cast<ObjectId>().ToArray();
            return ids.Length == 0 ? new PromptSelectionResult(PromptStatus.Error, null) : new PromptSelectionResult(PromptStatus.OK, new SelectionSet(new[] { ids[ids.Length - 1] }));
        }
    }
}

namespace Autodesk.AutoCAD.EditorInput
{
    /// <summary>While it lasts, a modal window steps aside for picking in the drawing; disposing it
    /// gives the window back. The console host has no window to move aside.</summary>
    public sealed class EditorUserInteraction : System.IDisposable
    {
        internal EditorUserInteraction() { }

        public void End() { }

        public void Dispose() { End(); }
    }

    public sealed partial class Editor
    {
        public EditorUserInteraction StartUserInteraction(System.IntPtr hwnd) { return new EditorUserInteraction(); }
    }
}
