// Stand-in for the CAD program: the members the product's map service (152) calls: the document of a
// drawing, the pickfirst selection's change notice, unhighlighting, idle state, picked subentities,
// insertion units, undo recording, block and text rotation, text position and justification.
using System;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.AutoCAD.ApplicationServices
{
    public sealed partial class DocumentCollection
    {
        /// <summary>The open document of the drawing; null when none shows it.</summary>
        public Document GetDocument(Database database)
        {
            foreach (Document document in documents)
                if (document.Database == database)
                    return document;
            return null;
        }
    }

    public sealed partial class Document
    {
        /// <summary>Raised when the pickfirst selection is set (host command PICKFIRST).</summary>
        public event EventHandler ImpliedSelectionChanged;

        internal void OnImpliedSelectionChanged()
        {
            EventHandler handler = ImpliedSelectionChanged;
            if (handler != null)
                handler(this, EventArgs.Empty);
        }
    }
}

namespace Autodesk.AutoCAD.DatabaseServices
{
    public abstract partial class DBObject
    {
        public void Unhighlight() { CadHost.Host.Show("Unhighlighted " + Handle); }
    }

    public sealed partial class BlockReference
    {
        /// <summary>The block's rotation about its normal: the angle of its X axis in the XY plane.</summary>
        public double Rotation
        {
            get
            {
                Vector3d x = Vector3d.XAxis.TransformBy(blockTransform);
                return Math.Atan2(x.Y, x.X);
            }
            set { blockTransform = Matrix3d.Rotation(value - Rotation, Normal, Position) * blockTransform; }
        }
    }

    public sealed partial class DBPoint
    {
        /// <summary>The rotation of the point's display about its normal.</summary>
        public double EcsRotation { get; set; }
    }

    public partial class DBText
    {
        public Point3d Position { get; set; }
        public double Rotation { get; set; }
        public string TextString { get; set; } = string.Empty;
        public AttachmentPoint Justify { get; set; } = AttachmentPoint.BaseLeft;
    }

    public sealed partial class Polyline3d
    {
        /// <summary>Takes the vertices and closure of another 3D polyline (the CAD program's CopyFrom, for this type).</summary>
        public void CopyFrom(Polyline3d source)
        {
            points.Clear();
            points.AddRange(source.points);
            Closed = source.Closed;
        }
    }

    public sealed partial class Database
    {
        /// <summary>The drawing's insertion units (INSUNITS).</summary>
        public UnitsValue Insunits { get; set; }

        /// <summary>The stand-in's drawing keeps no undo record: switching it off or on changes nothing.</summary>
        public void DisableUndoRecording(bool disable) { }
    }
}

namespace Autodesk.AutoCAD.EditorInput
{
    public sealed partial class Editor
    {
        /// <summary>The console host queues no commands or scripts behind the running one.</summary>
        public bool IsQuiescent { get { return true; } }
    }

    public sealed partial class SelectedObject
    {
        /// <summary>Objects are picked whole: null, as for an object picked without subentities.</summary>
        public SelectedSubObject[] GetSubentities() { return null; }
    }
}
