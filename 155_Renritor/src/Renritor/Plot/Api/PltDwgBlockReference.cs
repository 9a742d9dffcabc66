using System;
using Autodesk.AutoCAD.DatabaseServices;
using Renritor.Graphic;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.DatabaseServices.Filters;
using Autodesk.AutoCAD.Runtime;

namespace Renritor.Plot.Api
{
    /// <summary>
    /// An object encapsulating a reference to a dwg block instance.
    /// </summary>
    /// <exception cref="System.ArgumentNullException">If the block parameter is null.</exception>
    /// <exception cref="System.ArgumentException">If the id parameter is null object id.</exception>
    [Obsolete("Use PltExternalDrawingRepository instead - will be removed in TB2012")]
    public class PltDwgBlockReference : IEquatable<PltDwgBlockReference>
    {
        /// <summary>
        /// The object id of the block reference referenced by this object.
        /// </summary>
        private ObjectId _id;
        /// <summary>
        /// A reference to the dwg block for which this is an instance.
        /// </summary>
        private PltDwgBlock _block;
        /// <summary>
        /// The hash code for this object.
        /// </summary>
        private int _hash;

        /// <summary>
        /// Internal constructor for PltDwgBlockReference.
        /// </summary>
        /// <remarks>
        /// This method is called by <see cref="PltDwgBlock"/> as part of creating
        /// references.
        /// </remarks>
        /// <param name="id">This is the ObjectId for the associated BlockReference.</param>
        /// <param name="block">The block containing the associated BlockReference.</param>
        internal PltDwgBlockReference(ObjectId id, PltDwgBlock block)
        {
            if (null == block)
            {
                throw new ArgumentNullException("block");
            }
            if (id.IsNull)
            {
                throw new ArgumentException("Parameter must not be a NULL ObjectId", "id");
            }

            _id = id;
            _block = block;
            // The hash is taken once from the id alone, the same field Equals compares, so equal
            // instances always share a hash and it never changes.
            _hash = id.GetHashCode();
        }

        /// <summary>
        /// Clip the contents of a block instance to a region.
        /// </summary>
        /// <param name="clipArea">A <see cref="Polygon"/> in drawing coordinates defining the area to which
        /// contents should be clipped</param>
        public void Clip(Polygon clipArea)
        {
            Database db = null;

            //Retrieve the block reference.
            db = _block.InsertedDatabase;
            // This uses the caller's open top transaction and never commits, so Clip must run
            // inside a transaction that the caller later commits.
            Transaction trans = db.TransactionManager.TopTransaction;
            BlockReference blkRef = trans.GetObject(_id, OpenMode.ForWrite) as BlockReference;

            using (SpatialFilter filter = new SpatialFilter())
            {
                //Transform the points from drawing space to block reference space.
                Matrix3d mat = blkRef.BlockTransform;
                // The filter boundary must lie in the block's own coordinates, so drawing points
                // go through the inverse insertion transform. For example, with an insertion at
                // (100,50), scale 2 and no rotation, the drawing point (110,60) becomes (5,5).
                mat = mat.Inverse();
                Point2dCollection points = new Point2dCollection();
                foreach (LinePoint pt in clipArea)
                {
                    Point3d p = new Point3d(pt.X, pt.Y, pt.Z);
                    p = p.TransformBy(mat);
                    // Z is dropped after the transform because the boundary is a 2D outline placed
                    // by the normal and elevation below.
                    Point2d p2d = new Point2d(p.X, p.Y);
                    points.Add(p2d);
                }

                //Define the normal/elevation pair as follows:
                //   a) When working in the model space (TileMode == true) use
                //          (Cross Product (Ucsxdir Ucsydir), Elevation).
                //   b) When working in paperspace (TileMode == false) use the following:
                //          (Cross Product (Pucsxdir Pucsydir), Pelevation).
                Vector3d normal = new Vector3d();
                double elevation;
                // TileMode picks the model space UCS and elevation; otherwise the paper space ones
                // are used.
                if (db.TileMode)
                {
                    Vector3d UCSdirX = db.Ucsxdir;
                    Vector3d UCSdirY = db.Ucsydir;
                    normal = UCSdirX.CrossProduct(UCSdirY);

                    elevation = db.Elevation;
                }
                else
                {
                    Vector3d UCSdirX = db.Pucsxdir;
                    Vector3d UCSdirY = db.Pucsydir;
                    normal = UCSdirX.CrossProduct(UCSdirY);

                    elevation = db.Pelevation;
                }

                // Front and back clips of plus and minus 1e300 leave depth effectively unclipped,
                // and true turns the filter on.
                SpatialFilterDefinition definition =
                    new SpatialFilterDefinition(points, normal, elevation, 1.0E300, -1.0E300, true);

                filter.Definition = definition;
                ErrorStatus retStatus = blkRef.SpatialFilter(filter);
                // If attaching fails, the method returns without a signal, and the using block
                // disposes the filter it never handed to the database.
                if (retStatus != ErrorStatus.OK)
                {
                    return;
                }
                // Only after a successful attach is the filter registered with the transaction, so
                // it is written when the caller commits.
                trans.AddNewlyCreatedDBObject(filter, true);
            }
        }

        /// <summary>
        /// Get or set the visibility of the block reference.
        /// </summary>
        public bool Visible
        {
            get
            {
                Transaction trans = null;
                BlockReference blkRef = null;
                try
                {
                    // Each accessor runs in its own short transaction and does not depend on any
                    // outer one.
                    trans = _block.InsertedDatabase.TransactionManager.StartTransaction();
                    blkRef = trans.GetObject(_id, OpenMode.ForRead) as BlockReference;
                    bool ret = blkRef.Visible;
                    trans.Commit();
                    // Clearing trans after Commit stops the finally block from aborting a
                    // committed transaction. Any exception before this leaves trans set, so the
                    // work is aborted.
                    trans = null;
                    return ret;
                }
                finally
                {
                    if(null != trans)
                    {
                        trans.Abort();
                    }
                }
            }
            set
            {
                Transaction trans = null;
                BlockReference blkRef = null;
                try
                {
                    trans = _block.InsertedDatabase.TransactionManager.StartTransaction();
                    blkRef = trans.GetObject(_id, OpenMode.ForWrite) as BlockReference;
                    blkRef.Visible = value;
                    trans.Commit();
                    trans = null;
                }
                finally
                {
                    if (null != trans)
                    {
                        trans.Abort();
                    }
                }
            }
        }

        /// <summary>
        /// Get or set the rotation of the block reference.
        /// </summary>
        public double Rotation
        {
            get
            {
                Transaction trans = null;
                BlockReference blkRef = null;
                try
                {
                    trans = _block.InsertedDatabase.TransactionManager.StartTransaction();
                    blkRef = trans.GetObject(_id, OpenMode.ForRead) as BlockReference;
                    double ret = blkRef.Rotation;
                    trans.Commit();
                    trans = null;
                    return ret;
                }
                finally
                {
                    if (null != trans)
                    {
                        trans.Abort();
                    }
                }
            }
            set
            {
                Transaction trans = null;
                BlockReference blkRef = null;
                try
                {
                    trans = _block.InsertedDatabase.TransactionManager.StartTransaction();
                    blkRef = trans.GetObject(_id, OpenMode.ForWrite) as BlockReference;
                    // BlockReference.Rotation is in radians.
                    blkRef.Rotation = value;
                    trans.Commit();
                    trans = null;
                }
                finally
                {
                    if (null != trans)
                    {
                        trans.Abort();
                    }
                }
            }
        }

        /// <summary>
        /// Get the id for this object.
        /// </summary>
        public ObjectId Id
        {
	        get
	        {
		        return _id;
	        }
        }
        #region IEquatable<PltDwgBlockReference> Members

        public virtual bool Equals(PltDwgBlockReference other)
        {
            // A null argument gives false. Identity is the ObjectId only, so two wrappers over the
            // same id are equal even if they hold different block objects.
            return (null != other && other._id.Equals(this._id));
        }

        #endregion
        #region Object overrides
        public override bool Equals(object other)
        {
            // Anything that is not a PltDwgBlockReference becomes null here and so compares
            // unequal.
            return Equals(other as PltDwgBlockReference);
        }
        public override int GetHashCode()
        {
            return _hash;
        }
        #endregion
    }
}
