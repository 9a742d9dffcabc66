// Stand-in for the CAD program's multileader (MLeader), entity visibility, erase/modify notices,
// extension dictionaries, a multiline text's moving and a drawing's linetype loading, as the map
// add-on's label editor (078) uses them.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed class ObjectErasedEventArgs : EventArgs
    {
        internal ObjectErasedEventArgs(bool erased) { Erased = erased; }

        public bool Erased { get; private set; }
    }

    public delegate void ObjectErasedEventHandler(object sender, ObjectErasedEventArgs e);

    public abstract partial class DBObject
    {
        private long extensionDictionary;

        /// <summary>Raised when the object is erased or unerased.</summary>
        [field: NonSerialized]
        public event ObjectErasedEventHandler Erased;

        /// <summary>The stand-in's drawing sends no notice of changed objects.</summary>
#pragma warning disable 67
        [field: NonSerialized]
        public event EventHandler Modified;
#pragma warning restore 67

        protected void OnErased(bool erasing)
        {
            ObjectErasedEventHandler handler = Erased;
            if (handler != null)
                handler(this, new ObjectErasedEventArgs(erasing));
        }

        public ObjectId ExtensionDictionary { get { return extensionDictionary == 0 ? ObjectId.Null : new ObjectId(Database, extensionDictionary); } }

        /// <summary>Gives the object a dictionary of its own (once) in its drawing.</summary>
        public void CreateExtensionDictionary()
        {
            if (Database == null)
                throw new Exception(ErrorStatus.NotInDatabase);
            if (extensionDictionary == 0)
                extensionDictionary = Database.AddObject(new DBDictionary()).Value;
        }
    }

    public abstract partial class Entity
    {
        private bool invisible;

        public bool Visible { get { return !invisible; } set { invisible = !value; } }
    }

    public partial class MText
    {
        public double Height { get; set; }

        /// <summary>
        /// Only the location moves here. Height and rotation stay as they were, unlike AutoCAD,
        /// where transforming a multiline text also turns and scales it.
        /// </summary>
        public override void TransformBy(Matrix3d transform) { Location = Location.TransformBy(transform); }
    }

    public enum ContentType { NoneContent = 0, BlockContent = 1, MTextContent = 2 }

    public enum TextAttachmentType
    {
        AttachmentTopOfTop = 0, AttachmentMiddleOfTop = 1, AttachmentBottomOfTop = 2, AttachmentBottomOfTopLine = 3,
        AttachmentMiddle = 4, AttachmentMiddleOfBottom = 5, AttachmentBottomOfBottom = 6, AttachmentBottomLine = 7,
        AttachmentAllLine = 8,
    }

    public enum TextAlignmentType { LeftAlignment = 0, CenterAlignment = 1, RightAlignment = 2 }

    public enum TextAttachmentDirection { AttachmentHorizontal = 0, AttachmentVertical = 1 }

    public enum TextAngleType { InsertAngle = 0, HorizontalAngle = 1, AlwaysRightReadingAngle = 2 }

    /// <summary>A multileader: leaders (clusters) of leader lines, each a list of vertices from the
    /// arrow head to the landing, and its content (here a multiline text placed at the text location).</summary>
    [Serializable]
    public sealed class MLeader : Entity
    {
        private readonly List<List<int>> leaders = new List<List<int>>();
        private readonly Dictionary<int, List<Point3d>> lines = new Dictionary<int, List<Point3d>>();
        private int nextLine;
        private MText text;

        public MText MText
        {
            // Returns the stored text itself, so changes made to it reach the leader at once,
            // whereas AutoCAD's MLeader.MText gives a copy that has to be set back.
            get { return text; }
            set { text = value; }
        }

        public ContentType ContentType { get; set; }
        public TextAttachmentType TextAttachmentType { get; set; }
        public TextAlignmentType TextAlignmentType { get; set; }
        public TextAttachmentDirection TextAttachmentDirection { get; set; }
        public TextAngleType TextAngleType { get; set; }
        public bool EnableLanding { get; set; }
        public bool EnableDogleg { get; set; }
        public double ArrowSize { get; set; }
        public double DoglegLength { get; set; }
        public double LandingGap { get; set; }

        /// <summary>Where the content is placed: the text's location.</summary>
        public Point3d TextLocation
        {
            get { return text == null ? Point3d.Origin : text.Location; }
            set
            {
                if (text == null)
                    throw new Exception(ErrorStatus.NotApplicable);
                text.Location = value;
            }
        }

        public int AddLeader()
        {
            leaders.Add(new List<int>());
            return leaders.Count - 1;
        }

        public int AddLeaderLine(int leaderIndex)
        {
            Leader(leaderIndex).Add(nextLine);
            lines[nextLine] = new List<Point3d>();
            return nextLine++;
        }

        public void AddFirstVertex(int leaderLineIndex, Point3d point) { Line(leaderLineIndex).Insert(0, point); }

        public void AddLastVertex(int leaderLineIndex, Point3d point) { Line(leaderLineIndex).Add(point); }

        public void RemoveLastVertex(int leaderLineIndex)
        {
            List<Point3d> line = Line(leaderLineIndex);
            if (line.Count == 0)
                throw new Exception(ErrorStatus.InvalidIndex);
            line.RemoveAt(line.Count - 1);
        }

        public void SetLastVertex(int leaderLineIndex, Point3d point)
        {
            List<Point3d> line = Line(leaderLineIndex);
            if (line.Count == 0)
                throw new Exception(ErrorStatus.InvalidIndex);
            line[line.Count - 1] = point;
        }

        public override void TransformBy(Matrix3d transform)
        {
            foreach (List<Point3d> line in lines.Values)
                for (int i = 0; i < line.Count; i++)
                    line[i] = line[i].TransformBy(transform);
            if (text != null)
                text.TransformBy(transform);
        }

        private List<int> Leader(int index)
        {
            if (index < 0 || index >= leaders.Count)
                throw new Exception(ErrorStatus.InvalidIndex);
            return leaders[index];
        }

        private List<Point3d> Line(int index)
        {
            List<Point3d> line;
            if (!lines.TryGetValue(index, out line))
                throw new Exception(ErrorStatus.InvalidIndex);
            return line;
        }
    }

    public sealed partial class Database
    {
        /// <summary>Adds the named linetypes (* for all) of a linetype file (lines `*NAME,description`
        /// followed by their pattern line) to the drawing's linetypes; a name the file lacks is
        /// UndefinedLineType.</summary>
        public void LoadLineTypeFile(string ltName, string filename)
        {
            // The file is looked for only at the path as given. AutoCAD also searches its support
            // file paths when the name carries no folder.
            if (!File.Exists(filename))
                throw new Exception(ErrorStatus.FileNotFound);
            string[] names = File.ReadAllLines(filename).Where(l => l.StartsWith("*")).Select(l => l.Substring(1).Split(',')[0].Trim()).ToArray();
            string[] wanted = ltName == "*" ? names : names.Where(n => string.Equals(n, ltName, StringComparison.OrdinalIgnoreCase)).ToArray();
            if (wanted.Length == 0)
                throw new Exception(ErrorStatus.UndefinedLineType);
            foreach (string name in wanted)
                if (!loadedLinetypes.Contains(name, StringComparer.OrdinalIgnoreCase))
                    loadedLinetypes.Add(name);
        }

        /// <summary>
        /// Loaded names live only in this list, so the drawing's linetype table gains no records,
        /// unlike AutoCAD, which adds a record for each loaded linetype.
        /// </summary>
        private readonly List<string> loadedLinetypes = new List<string>();
    }
}
