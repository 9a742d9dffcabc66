using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices;
using Exception = Autodesk.AutoCAD.Runtime.Exception;
using Renritor.Plot.Data;

namespace Renritor.Plot.Api
{
    using Exception = Autodesk.AutoCAD.Runtime.Exception;
    /// <summary>
    ///     DWGBLOCK class represent the DWG file inserted into the database as block definition.
    ///     This block is not created yet. This is just a holder for the information about insertion point and scaling for the block and number of references which will be created during the creation of the plot.
    /// </summary>
    /// <deprecated>
    ///     use PltExternalDrawingRepository instead
    /// </deprecated>
    [Obsolete("Use PltExternalDrawingRepository instead - will be removed in TB2012")]
    public class PltDwgBlock
    {
        /// <summary>
        /// Obtains the object id of the block insertion to be modified
        /// </summary>
        private ObjectId m_blockId;
        /// <summary>
        /// The name to use for this block in the current drawing
        /// </summary>
        private String m_name;
        /// <summary>
        /// The database this block is inserted into
        /// </summary>
        private Database m_database;
        /// <summary>
        /// Obtains the references created from this block
        /// </summary>
        private ICollection<PltDwgBlockReference> m_references;

        /// <summary>
        /// stores the scale for the block - represents PLOTSCALE from the plot file
        /// </summary>
        private Scale m_scale;
        /// <summary>
        /// stores the scale for the drawing - represents MAP_SCALE from plot file.
        /// </summary>
        private Scale m_documentScale;

        /// <summary>
        /// Sets up the internal data structures of this object
        /// </summary>
        /// <param name='database'>Required. Database to work upon.</param>
        /// <param name='btrId'>Required. Obtains the id of the block table record the object deals with.</param>
        /// <param name='name'>Required. Name of this block in the given context</param>
        private void Initialize(Database database, ObjectId btrId, String name)
        {
            m_database = database;
            m_blockId = btrId;
            m_name = name;
            m_references = new List<PltDwgBlockReference>();
        }
        /// <summary>
        /// Initializes a new block referring to a DWG file inserted into the given database
        /// </summary>
        /// <param name="database">
        /// Specifies a database containing a block definition requested by this object
        /// </param>
        /// <param name="btrId">
        /// Specifies a valid BlockTableRecord id for this object
        /// </param>
        /// <param name="name">
        /// The name of this block in the given database
        /// </param>
        internal PltDwgBlock(Database database, ObjectId btrId, String name)
        {
            this.Initialize(database, btrId, name);
        }
        #region For use with ExternalDrawingRepository only

        /// <summary>
        ///     Sets the units value of the block 
        /// </summary>
        /// <param name="units">
        /// </param>
        public void SetUnits(UnitsValue units)
        {
            Exception exception = null;
            Transaction transaction = null;
            BlockTableRecord blockTableRecord = null;

            // SetUnits does not start a transaction; it uses the caller's top transaction, and the
            // change is only kept if that transaction is committed.
            transaction = m_database.TransactionManager.TopTransaction;
            if (null == transaction)
            {
                throw new InvalidOperationException("No active transaction found");
            }
            try
            {
                blockTableRecord = transaction.GetObject(m_blockId, OpenMode.ForWrite) as BlockTableRecord;
                blockTableRecord.Units = units;
            }
            catch (Exception exc)
            {
                exception = exc;
                // An erased block table record is reported as an InvalidOperationException; every
                // other runtime error is rethrown unchanged after the debug assertion.
                if (ErrorStatus.WasErased == exception.ErrorStatus)
                {
                    throw new InvalidOperationException("The block has already been deleted");
                }
                PltDebugHelper.AssertRuntimeException(exception);
                throw;
            }
        }

        /// <summary>
        ///     Sets the plot scale and the map scale of the block
        /// </summary>
        /// <param name="plotScale"></param>
        /// <param name="plotMapScale"></param>
        public void SetScale(Scale plotScale, Scale plotMapScale)
        {
            // These values are only stored here; nothing shown in this class reads them.
            m_scale = plotScale;
            m_documentScale = plotMapScale;
        }


        /// <summary>
        /// Creates no block reference
        /// </summary>
        /// <param name="layout">
        /// Target layout receiving the block reference to be created
        /// </param>
        /// <param name="position">
        /// The position of the block insertion in the layout's Ucs
        /// </param>
        /// <returns>
        /// Always null
        /// </returns>
        public PltDwgBlockReference PlaceBlock(Layout layout, Point3d position)
        {
            // The layout and position arguments are ignored, and m_references stays empty.
            PltDwgBlockReference reference = null;

            return reference;
        }


        #endregion
        #region Properties
        /// <summary>
        ///     Obtains the database containing the block definitions
        /// </summary>
        public Database InsertedDatabase
        {
            get
            {
                Database db = m_database;
                return db;
            }
        }
        /// <summary>
        ///     Obtains the currently inserted block references
        /// </summary>
        public ICollection<PltDwgBlockReference> CreatedBlockReferences
        {
            get
            {
                ICollection<PltDwgBlockReference> refs = m_references;
                return refs;
            }
        }
        /// <summary>
        ///     Obtains a valid object identifier or ObjectId.Null
        /// </summary>
        public ObjectId Id
        {
            get
            {
                ObjectId id = m_blockId;
                return id;
            }
        }


        #endregion
    }
}
