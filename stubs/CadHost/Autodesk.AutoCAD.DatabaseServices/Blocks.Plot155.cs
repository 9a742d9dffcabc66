// Stand-in for the CAD program's members the plot API calls on drawings and blocks: block units,
// a block reference's transform, visibility
// and clip (Autodesk.AutoCAD.DatabaseServices.Filters.SpatialFilter), the UCS system variables,
// the inverse of a matrix, the document's lock state and modeless dialogs.
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.AutoCAD.DatabaseServices.Filters;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class Database
    {
        public Vector3d Ucsxdir { get; set; } = Vector3d.XAxis;
        public Vector3d Ucsydir { get; set; } = Vector3d.YAxis;
        public double Elevation { get; set; }
        public Vector3d Pucsxdir { get; set; } = Vector3d.XAxis;
        public Vector3d Pucsydir { get; set; } = Vector3d.YAxis;
        public double Pelevation { get; set; }
    }

    public sealed partial class BlockTableRecord
    {
        /// <summary>The units the block's contents are drawn in (INSUNITS of a block).</summary>
        public UnitsValue Units { get; set; }
    }

    public sealed partial class BlockReference
    {
        private bool hidden;
        private SpatialFilterDefinition clip;

        public Matrix3d BlockTransform { get { return blockTransform; } set { blockTransform = value; } }

        public bool Visible { get { return !hidden; } set { hidden = !value; } }

        /// <summary>Clips the reference by the filter's boundary; a boundary of fewer than three points is InvalidInput.</summary>
        public ErrorStatus SpatialFilter(SpatialFilter filter)
        {
            if (filter.Definition == null || filter.Definition.Boundary.Count < 3)
                return ErrorStatus.InvalidInput;
            clip = filter.Definition;
            return ErrorStatus.OK;
        }
    }

    public partial class TransactionManager
    {
        public DBObject GetObject(ObjectId id, OpenMode mode, bool openErased, bool forceOpenOnLockedLayer)
        {
            return TopTransaction.GetObject(id, mode, openErased, forceOpenOnLockedLayer);
        }
    }
}

namespace Autodesk.AutoCAD.DatabaseServices.Filters
{
    /// <summary>A clip boundary: points in the plane given by normal and elevation, with front and back clip distances.</summary>
    [Serializable]
    public sealed class SpatialFilterDefinition
    {
        public SpatialFilterDefinition(Point2dCollection points, Vector3d normal, double elevation, double frontClip, double backClip, bool enabled)
        {
            Boundary = new List<Point2d>();
            foreach (Point2d point in points)
                Boundary.Add(point);
            Normal = normal;
            Elevation = elevation;
            FrontClip = frontClip;
            BackClip = backClip;
            Enabled = enabled;
        }

        public List<Point2d> Boundary { get; private set; }
        public Vector3d Normal { get; private set; }
        public double Elevation { get; private set; }
        public double FrontClip { get; private set; }
        public double BackClip { get; private set; }
        public bool Enabled { get; private set; }
    }

    [Serializable]
    public sealed partial class SpatialFilter : DBObject
    {
        public SpatialFilterDefinition Definition { get; set; }
    }
}

namespace Autodesk.AutoCAD.Geometry
{
    public partial struct Matrix3d
    {
        /// <summary>The inverse by Gauss-Jordan elimination; a singular matrix is InvalidInput.</summary>
        public Matrix3d Inverse()
        {
            double[] a = new double[16], r = new double[16];
            for (int i = 0; i < 4; i++)
                for (int j = 0; j < 4; j++)
                {
                    a[i * 4 + j] = this[i, j];
                    r[i * 4 + j] = i == j ? 1 : 0;
                }
            for (int c = 0; c < 4; c++)
            {
                int p = c;
                for (int i = c + 1; i < 4; i++)
                    if (Math.Abs(a[i * 4 + c]) > Math.Abs(a[p * 4 + c]))
                        p = i;
                if (Math.Abs(a[p * 4 + c]) < 1e-300)
                    throw new Exception(ErrorStatus.InvalidInput);
                for (int j = 0; j < 4; j++)
                {
                    double t = a[c * 4 + j]; a[c * 4 + j] = a[p * 4 + j]; a[p * 4 + j] = t;
                    t = r[c * 4 + j]; r[c * 4 + j] = r[p * 4 + j]; r[p * 4 + j] = t;
                }
                double d = a[c * 4 + c];
                for (int j = 0; j < 4; j++) { a[c * 4 + j] /= d; r[c * 4 + j] /= d; }
                for (int i = 0; i < 4; i++)
                {
                    if (i == c) continue;
                    double f = a[i * 4 + c];
                    for (int j = 0; j < 4; j++) { a[i * 4 + j] -= f * a[c * 4 + j]; r[i * 4 + j] -= f * r[c * 4 + j]; }
                }
            }
            return new Matrix3d(r);
        }
    }
}

namespace Autodesk.AutoCAD.ApplicationServices
{
    public sealed partial class Document
    {
        /// <summary>The console host runs one command at a time; between commands the document is not locked.</summary>
        public DocumentLockMode LockMode(bool includeMyLocks) { return DocumentLockMode.NotLocked; }

        public bool IsReadOnly { get; internal set; }
    }

    public static partial class Application
    {
        /// <summary>Modeless dialogs open as real Windows Forms beside the host.</summary>
        public static void ShowModelessDialog(IWin32Window owner, Form formToShow, bool persistSizeAndPosition)
        {
            formToShow.Show(owner);
        }
    }
}
