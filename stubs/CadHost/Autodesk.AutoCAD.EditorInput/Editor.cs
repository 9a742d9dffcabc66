// Stand-in for the CAD program's command-line editor (Autodesk.AutoCAD.EditorInput.Editor): each
// prompt reads the next line of the host's input, messages go to the host's output.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using CadHost;

namespace Autodesk.AutoCAD.EditorInput
{
    public enum PromptStatus { OK, Cancel, None, Error }

    public class PromptResult
    {
        internal PromptResult(PromptStatus status, string stringResult) { Status = status; StringResult = stringResult; }

        public PromptStatus Status { get; private set; }
        public string StringResult { get; private set; }
    }

    public sealed class PromptPointResult : PromptResult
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

    public sealed class SelectionSet
    {
        private readonly ObjectId[] ids;

        internal SelectionSet(ObjectId[] ids) { this.ids = ids; }

        public int Count { get { return ids.Length; } }

        public ObjectId[] GetObjectIds() { return (ObjectId[])ids.Clone(); }
    }

    public sealed class PromptSelectionResult
    {
        internal PromptSelectionResult(PromptStatus status, SelectionSet value) { Status = status; Value = value; }

        public PromptStatus Status { get; private set; }
        public SelectionSet Value { get; private set; }
    }

    public sealed class PromptSelectionOptions
    {
        public string MessageForAdding { get; set; }
        public bool SinglePickInSpace { get; set; }
        public bool SingleOnly { get; set; }
    }

    public sealed class Keyword
    {
        internal Keyword(string globalName, string localName) { GlobalName = globalName; LocalName = localName; }

        public string GlobalName { get; private set; }
        public string LocalName { get; private set; }
    }

    public sealed class KeywordCollection
    {
        internal readonly List<Keyword> Items = new List<Keyword>();

        /// <summary>The keyword an empty answer gives.</summary>
        public string Default { get; set; }

        public void Add(string globalName) { Items.Add(new Keyword(globalName, globalName)); }
    }

    public sealed class PromptKeywordOptions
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

    public sealed class InputPointContext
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
    public sealed class Editor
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

        public void Regen() { }

        public void UpdateScreen() { }

        public PromptResult GetString(string message)
        {
            string line = Host.Ask(message);
            return line == null ? new PromptResult(PromptStatus.Cancel, null) : new PromptResult(PromptStatus.OK, line);
        }

        public PromptResult GetKeywords(PromptKeywordOptions options)
        {
            while (true)
            {
                string line = Host.Ask(options.Message);
                if (line == null)
                    return new PromptResult(PromptStatus.Cancel, null);
                line = line.Trim();
                if (line.Length == 0)
                    return options.Keywords.Default != null
                        ? new PromptResult(PromptStatus.OK, options.Keywords.Default)
                        : new PromptResult(PromptStatus.None, "");
                Keyword keyword = options.Keywords.Items.FirstOrDefault(k => string.Equals(k.LocalName, line, StringComparison.OrdinalIgnoreCase)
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
        public PromptSelectionResult GetSelection(PromptSelectionOptions options)
        {
            string line = Host.Ask(options.MessageForAdding ?? "Select objects: ");
            if (line == null)
                return new PromptSelectionResult(PromptStatus.Cancel, null);
            ObjectId[] ids = line.Split(new[] { ' ', ',' }, StringSplitOptions.RemoveEmptyEntries)
                .Select(FindEntity).Where(id => !id.IsNull).ToArray();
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
