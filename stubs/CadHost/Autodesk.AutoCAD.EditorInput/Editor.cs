// Stand-in for the CAD program's command-line editor (Autodesk.AutoCAD.EditorInput.Editor): each
// prompt reads the next line of the host's input, messages go to the host's output.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using CadHost;

namespace Autodesk.AutoCAD.EditorInput
{
    /// <summary>
    /// Prompts are answered from typed text: points, numbers and keywords are parsed from it,
    /// entities are found by their hex handles in the document's database, and a selection filter
    /// checks only entity type names, with its operator groups nested by recursion.
    /// </summary>
    public enum PromptStatus { OK, Cancel, None, Error, Keyword }

    public class PromptResult
    {
        internal PromptResult(PromptStatus status, string stringResult) { Status = status; StringResult = stringResult; }

        public PromptStatus Status { get; private set; }
        public string StringResult { get; private set; }
    }

    public sealed partial class PromptPointResult : PromptResult
    {
        internal PromptPointResult(PromptStatus status, Point3d value) : base(status, null) { Value = value; }

        public Point3d Value { get; private set; }
    }

    public sealed class PromptNestedEntityResult : PromptResult
    {
        internal PromptNestedEntityResult(PromptStatus status, ObjectId objectId) : base(status, null) { ObjectId = objectId; }

        public ObjectId ObjectId { get; private set; }

        /// <summary>Entities are picked by handle at the top level, so there are no containers.</summary>
        public ObjectId[] GetContainers() { return new ObjectId[0]; }
    }

    public sealed partial class SelectedObject
    {
        internal SelectedObject(ObjectId objectId) { ObjectId = objectId; }

        public ObjectId ObjectId { get; private set; }

        /// <summary>Objects are picked whole, by handle: there is no subentity marker.</summary>
        public IntPtr GraphicsSystemMarkerPtr { get { return IntPtr.Zero; } }
    }

    public sealed class SelectionSet : System.Collections.IEnumerable
    {
        private readonly ObjectId[] ids;

        internal SelectionSet(ObjectId[] ids) { this.ids = ids; }

        public int Count { get { return ids.Length; } }

        public SelectedObject this[int index] { get { return new SelectedObject(ids[index]); } }

        public ObjectId[] GetObjectIds() { return (ObjectId[])ids.Clone(); }

        public System.Collections.IEnumerator GetEnumerator()
        {
            foreach (ObjectId id in ids)
                yield return new SelectedObject(id);
        }
    }

    /// <summary>Entity conditions as in drawing files: 0 (Start) compares the entity name (a
    /// comma-separated list with * and ? wildcards); -4 opens and closes &lt;or, &lt;and and &lt;not
    /// groups.</summary>
    public sealed class SelectionFilter
    {
        private readonly TypedValue[] values;

        public SelectionFilter(TypedValue[] value) { values = value; }

        internal bool Accepts(Entity entity)
        {
            int index = 0;
            return Group(entity, "and", ref index, values.Length);
        }

        private bool Group(Entity entity, string kind, ref int index, int end)
        {
            List<bool> results = new List<bool>();
            while (index < end)
            {
                TypedValue value = values[index++];
                if (value.TypeCode == (int)DxfCode.Operator)
                {
                    string op = ((string)value.Value).Trim().ToLowerInvariant();
                    if (op.EndsWith(">"))
                        break;
                    results.Add(Group(entity, op.TrimStart('<'), ref index, end));
                }
                else
                    results.Add(Condition(entity, value));
            }
            switch (kind)
            {
                case "or": return results.Any(r => r);
                case "not": return !results.All(r => r);
                case "xor": return results.Count(r => r) == 1;
                default: return results.All(r => r);
            }
        }

        private static bool Condition(Entity entity, TypedValue value)
        {
            string text;
            switch (value.TypeCode)
            {
                case (int)DxfCode.Start: text = RXObject.GetClass(entity.GetType()).DxfName; break;
                // Any condition code other than 0 passes in this stub, unlike AutoCAD, which also
                // filters on layer, color and other group codes.
                default: return true;
            }
            foreach (string pattern in Convert.ToString(value.Value).Split(','))
            {
                string regex = "^" + System.Text.RegularExpressions.Regex.Escape(pattern.Trim()).Replace("\\*", ".*").Replace("\\?", ".") + "$";
                if (System.Text.RegularExpressions.Regex.IsMatch(text, regex, System.Text.RegularExpressions.RegexOptions.IgnoreCase))
                    return true;
            }
            return false;
        }
    }

    public sealed class PromptSelectionResult
    {
        internal PromptSelectionResult(PromptStatus status, SelectionSet value) { Status = status; Value = value; }

        public PromptStatus Status { get; private set; }
        public SelectionSet Value { get; private set; }
    }

    public sealed class PromptEntityResult : PromptResult
    {
        internal PromptEntityResult(PromptStatus status, ObjectId objectId) : base(status, null) { ObjectId = objectId; }

        public ObjectId ObjectId { get; private set; }
    }

    public sealed class PromptDoubleResult : PromptResult
    {
        internal PromptDoubleResult(PromptStatus status, double value) : base(status, null) { Value = value; }

        public double Value { get; private set; }
    }

    public class PromptOptions
    {
        public PromptOptions(string message) { Message = message; }

        public string Message { get; set; }
    }

    public sealed class PromptStringOptions : PromptOptions
    {
        public PromptStringOptions(string message) : base(message) { }

        public bool AllowSpaces { get; set; }
        public string DefaultValue { get; set; }
        public bool UseDefaultValue { get; set; }
    }

    public sealed partial class PromptPointOptions : PromptOptions
    {
        public PromptPointOptions(string message) : base(message) { }
    }

    public sealed partial class PromptDistanceOptions : PromptOptions
    {
        public PromptDistanceOptions(string message) : base(message) { }

        public bool Only2d { get; set; }
    }

    public sealed class PromptAngleOptions : PromptOptions
    {
        public PromptAngleOptions(string message) : base(message) { }
    }

    /// <summary>Allowed classes, when given, limit what a pick takes; other picks show the reject message.</summary>
    public sealed class PromptEntityOptions : PromptOptions
    {
        internal readonly List<KeyValuePair<Type, bool>> Allowed = new List<KeyValuePair<Type, bool>>();
        internal string RejectMessage = "\nInvalid selection.";

        public PromptEntityOptions(string message) : base(message) { }

        public void SetRejectMessage(string message) { RejectMessage = message; }

        /// <summary>
        /// This stub takes allowed classes with no reject message set, unlike AutoCAD, which throws
        /// unless SetRejectMessage was called first.
        /// </summary>
        public void AddAllowedClass(Type type, bool exactMatch) { Allowed.Add(new KeyValuePair<Type, bool>(type, exactMatch)); }
    }

    public sealed partial class PromptSelectionOptions
    {
        public string MessageForAdding { get; set; }
        public bool SinglePickInSpace { get; set; }
        public bool SingleOnly { get; set; }
    }

    public sealed partial class Keyword
    {
        internal Keyword(string globalName, string localName) { GlobalName = globalName; LocalName = localName; }

        public string GlobalName { get; private set; }
        public string LocalName { get; private set; }
    }

    public sealed partial class KeywordCollection
    {
        internal readonly List<Keyword> Items = new List<Keyword>();

        /// <summary>The keyword an empty answer gives.</summary>
        public string Default { get; set; }

        public void Add(string globalName) { Items.Add(new Keyword(globalName, globalName)); }
    }

    public sealed partial class PromptKeywordOptions
    {
        /// <summary>The local keywords are the ones in the message's last [A/B] bracket, the global
        /// ones the space-separated list; without a bracket of as many names both are the list.</summary>
        public PromptKeywordOptions(string messageAndKeywords, string globalKeywords)
        {
            Message = messageAndKeywords;
            Keywords = new KeywordCollection();
            string[] globals = globalKeywords.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            int open = messageAndKeywords.LastIndexOf('['), close = messageAndKeywords.LastIndexOf(']');
            string[] locals = open >= 0 && close > open ? messageAndKeywords.Substring(open + 1, close - open - 1).Split('/') : globals;
            if (locals.Length != globals.Length)
                locals = globals;
            for (int i = 0; i < globals.Length; i++)
                Keywords.Items.Add(new Keyword(globals[i], locals[i]));
        }

        public string Message { get; set; }
        public KeywordCollection Keywords { get; private set; }
    }

    public sealed partial class InputPointContext
    {
        private readonly FullSubentityPath[] picked;

        internal InputPointContext(FullSubentityPath[] picked) { this.picked = picked; }

        public FullSubentityPath[] GetPickedEntities() { return picked; }
    }

    public sealed class PointMonitorEventArgs : EventArgs
    {
        internal PointMonitorEventArgs(InputPointContext context) { Context = context; ToolTipText = ""; }

        public InputPointContext Context { get; private set; }

        internal string ToolTipText { get; private set; }

        public void AppendToolTipText(string value) { ToolTipText += value; }
    }

    public delegate void PointMonitorEventHandler(object sender, PointMonitorEventArgs e);

    /// <summary>An empty answer takes a prompt's default (or gives None), the end of input cancels,
    /// an answer a prompt cannot take is reported and asked again.</summary>
    public sealed partial class Editor
    {
        private readonly Document document;

        internal Editor(Document document) { this.document = document; }

        public event PointMonitorEventHandler PointMonitor;

        internal void OnPointMonitor(PointMonitorEventArgs e)
        {
            PointMonitorEventHandler handler = PointMonitor;
            if (handler != null)
                handler(this, e);
        }

        public void WriteMessage(string message, params object[] parameter)
        {
            Host.Write(parameter.Length == 0 ? message : string.Format(message, parameter));
        }

        /// <summary>
        /// Regen and UpdateScreen do nothing in this stub, unlike AutoCAD, which regenerates the
        /// drawing or refreshes the display.
        /// </summary>
        public void Regen() { }

        public void UpdateScreen() { }

        private ObjectId[] implied = new ObjectId[0];
        private ViewTableRecord view = Fitted(new ViewTableRecord { Height = 100 });

        public ViewTableRecord GetCurrentView() { return view; }

        /// <summary>The console host has no screen: the view is kept as the display shows it.</summary>
        public void SetCurrentView(ViewTableRecord value) { view = Fitted(value); }

        /// <summary>The view at the display's proportions around the one asked for (a side of 0 follows the other).</summary>
        private static ViewTableRecord Fitted(ViewTableRecord value)
        {
            System.Drawing.Size display = new GraphicsSystem.Manager().DisplaySize;
            double proportion = (double)display.Width / display.Height;
            if (value.Width < value.Height * proportion)
                value.Width = value.Height * proportion;
            else
                value.Height = value.Width / proportion;
            return value;
        }

        /// <summary>The pickfirst selection: what was selected before the command started.</summary>
        public PromptSelectionResult SelectImplied()
        {
            return implied.Length == 0 ? new PromptSelectionResult(PromptStatus.Error, null) : new PromptSelectionResult(PromptStatus.OK, new SelectionSet(implied));
        }

        public void SetImpliedSelection(ObjectId[] selectedObjects) { implied = selectedObjects ?? new ObjectId[0]; document.OnImpliedSelectionChanged(); }

        public PromptResult GetString(PromptStringOptions options)
        {
            string line = Host.Ask(options.Message);
            if (line == null)
                return new PromptResult(PromptStatus.Cancel, null);
            if (!options.AllowSpaces && line.IndexOf(' ') >= 0)
                line = line.Substring(0, line.IndexOf(' '));
            if (line.Length == 0 && options.UseDefaultValue)
                line = options.DefaultValue ?? "";
            return new PromptResult(PromptStatus.OK, line);
        }

        public PromptPointResult GetPoint(PromptPointOptions options) { return GetPoint(options.Message); }

        /// <summary>
        /// The base point is ignored here, unlike AutoCAD, which anchors the corner's rubber-band
        /// rectangle to it.
        /// </summary>
        public PromptPointResult GetCorner(string message, Point3d basePoint) { return GetPoint(message); }

        /// <summary>A distance is typed as a number.</summary>
        public PromptDoubleResult GetDistance(PromptDistanceOptions options) { return GetNumber(options.Message); }

        /// <summary>An angle is typed in degrees, counter-clockwise from east; it is returned in radians.</summary>
        public PromptDoubleResult GetAngle(PromptAngleOptions options)
        {
            PromptDoubleResult result = GetNumber(options.Message);
            return result.Status == PromptStatus.OK ? new PromptDoubleResult(PromptStatus.OK, result.Value * Math.PI / 180) : result;
        }

        private PromptDoubleResult GetNumber(string message)
        {
            while (true)
            {
                string line = Host.Ask(message);
                if (line == null)
                    return new PromptDoubleResult(PromptStatus.Cancel, 0);
                if (line.Trim().Length == 0)
                    return new PromptDoubleResult(PromptStatus.None, 0);
                double value;
                if (double.TryParse(line.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, out value))
                    return new PromptDoubleResult(PromptStatus.OK, value);
                Host.Write("Requires numeric value.\n");
            }
        }

        /// <summary>An entity is picked by its handle (hex).</summary>
        public PromptEntityResult GetEntity(PromptEntityOptions options)
        {
            while (true)
            {
                string line = Host.Ask(options.Message);
                if (line == null)
                    return new PromptEntityResult(PromptStatus.Cancel, ObjectId.Null);
                if (line.Trim().Length == 0)
                    return new PromptEntityResult(PromptStatus.Cancel, ObjectId.Null);
                ObjectId id = FindEntity(line);
                if (id.IsNull)
                {
                    Host.Write("Nothing selected.\n");
                    continue;
                }
                Type type = document.Database.Lookup(id.Value).GetType();
                if (options.Allowed.Count == 0 || options.Allowed.Any(a => a.Value ? a.Key == type : a.Key.IsAssignableFrom(type)))
                    return new PromptEntityResult(PromptStatus.OK, id);
                Host.Write(options.RejectMessage.TrimStart('\r', '\n') + "\n");
            }
        }

        public PromptSelectionResult GetSelection(PromptSelectionOptions options) { return GetSelection(options, null); }

        public PromptResult GetString(string message)
        {
            string line = Host.Ask(message);
            return line == null ? new PromptResult(PromptStatus.Cancel, null) : new PromptResult(PromptStatus.OK, line);
        }

        public PromptResult GetKeywords(PromptKeywordOptions options)
        {
            while (true)
            {
                string line = Host.Ask(options.Prompt);
                if (line == null)
                    return new PromptResult(PromptStatus.Cancel, null);
                line = line.Trim();
                if (line.Length == 0)
                    return options.Keywords.Default != null
                        ? new PromptResult(PromptStatus.OK, options.Keywords.Default)
                        : new PromptResult(PromptStatus.None, "");
                Keyword keyword = options.Keywords.Items.Where(k => k.Enabled).FirstOrDefault(k => string.Equals(k.LocalName, line, StringComparison.OrdinalIgnoreCase)
                    || string.Equals(k.GlobalName, line, StringComparison.OrdinalIgnoreCase));
                if (keyword != null)
                    return new PromptResult(PromptStatus.OK, keyword.GlobalName);
                Host.Write("Invalid option keyword.\n");
            }
        }

        /// <summary>A point is typed as x,y or x,y,z.</summary>
        public PromptPointResult GetPoint(string message)
        {
            while (true)
            {
                string line = Host.Ask(message);
                if (line == null)
                    return new PromptPointResult(PromptStatus.Cancel, Point3d.Origin);
                if (line.Trim().Length == 0)
                    return new PromptPointResult(PromptStatus.None, Point3d.Origin);
                string[] parts = line.Split(',');
                double[] values = new double[3];
                if ((parts.Length == 2 || parts.Length == 3)
                    && parts.Select((p, i) => double.TryParse(p, NumberStyles.Float, CultureInfo.InvariantCulture, out values[i])).All(ok => ok))
                    return new PromptPointResult(PromptStatus.OK, new Point3d(values[0], values[1], values[2]));
                Host.Write("Invalid point.\n");
            }
        }

        /// <summary>Objects are picked by their handles (hex), separated by spaces or commas.</summary>
        public PromptSelectionResult GetSelection(PromptSelectionOptions options, SelectionFilter filter)
        {
            string line = Host.Ask(options.MessageForAdding ?? "Select objects: ");
            if (line == null)
                return new PromptSelectionResult(PromptStatus.Cancel, null);
            ObjectId[] ids = line.Split(new[] { ' ', ',' }, StringSplitOptions.RemoveEmptyEntries)
                .Select(FindEntity).Where(id => !id.IsNull)
                .Where(id => filter == null || filter.Accepts((Entity)document.Database.Lookup(id.Value))).ToArray();
            if (options.SingleOnly)
                ids = ids.Take(1).ToArray();
            return ids.Length == 0 ? new PromptSelectionResult(PromptStatus.Error, null) : new PromptSelectionResult(PromptStatus.OK, new SelectionSet(ids));
        }

        /// <summary>An entity is picked by its handle (hex).</summary>
        public PromptNestedEntityResult GetNestedEntity(string message)
        {
            while (true)
            {
                string line = Host.Ask(message);
                if (line == null)
                    return new PromptNestedEntityResult(PromptStatus.Cancel, ObjectId.Null);
                if (line.Trim().Length == 0)
                    return new PromptNestedEntityResult(PromptStatus.None, ObjectId.Null);
                ObjectId id = FindEntity(line);
                if (!id.IsNull)
                    return new PromptNestedEntityResult(PromptStatus.OK, id);
                Host.Write("Nothing selected.\n");
            }
        }

        private ObjectId FindEntity(string handle)
        {
            long value;
            if (!long.TryParse(handle.Trim(), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out value))
                return ObjectId.Null;
            ObjectId id = document.Database.GetObjectId(false, new Handle(value), 0);
            Entity entity = id.IsNull ? null : document.Database.Lookup(value) as Entity;
            return entity != null && !entity.IsErased ? id : ObjectId.Null;
        }
    }
}
