using System;
using System.IO;
using System.Globalization;
using Autodesk.AutoCAD.DatabaseServices;

namespace Renritor.Plot.Api
{
    using Exception = Autodesk.AutoCAD.Runtime.Exception;

    /// <summary>
    /// Inserts a DWG file into a database as a block definition
    /// </summary>
    public class PltDwgBlockImporter
    {
        /// <summary>
        /// Dwg file to be inserted into current drawing
        /// </summary>
        private String m_dwgFilename;

        /// <summary>
        /// Initializes the importer for the given DWG file
        /// </summary>
        /// <param name="fileName">Required. The DWG file to be inserted.</param>
        public PltDwgBlockImporter(String fileName)
        {
            if (null == fileName)
            {
                throw new ArgumentNullException("fileName");
            }
            if (String.IsNullOrEmpty(fileName))
            {
                throw new ArgumentException("Parameter must not be an empty string", "fileName");
            }
            m_dwgFilename = fileName;
        }



        /// <summary>
        /// Imports the external block as a legacy block.
        /// </summary>
        /// <param name="blockName">Required. The name of the block definition to be assigned to the inserted block.</param>
        /// <param name="destinationDB">Required. The database to insert the given block into.</param>
        /// <returns>The block object created.</returns>
        [Obsolete("Don't use - will be removed in TB2012", false)]
        public PltDwgBlock InsertDwgAsBlock(String blockName, Database destinationDB)
        {
            PltDwgBlock block;
            ObjectId btrId = this.InsertDwgAsBlock(blockName, false, destinationDB, null);
            block = new PltDwgBlock(destinationDB, btrId, blockName);
            return block;
        }
        /// <summary>
        /// Imports the external block as a legacy block into the working database.
        /// </summary>
        /// <param name="blockName">Required. The name of the block definition to be assigned to the inserted block.</param>
        /// <returns>The block object created if the attempt doesn't fail.</returns>
        [Obsolete("Don't use - will be removed in TB2012", false)]
        public PltDwgBlock InsertDwgAsBlock(String blockName)
        {
            PltDwgBlock block = this.InsertDwgAsBlock(blockName, HostApplicationServices.WorkingDatabase);
            return block;
        }

        /// <summary>
        /// Imports the external drawing as a block definition.
        /// </summary>
        /// <param name="blockName">Required. The name of the block definition to be assigned to the inserted block.</param>
        /// <param name="nameIsPattern">Optional. Indicates whether to interprete the block name as a pattern.<para>If set to true and a block definition named like the parameter already exists, the names '%1_1', '%1_2' etc. are tried.</para>
        ///  <para>If set to false, the parameter must not denote an existing block.</para>
        /// </param>
        /// <param name="destinationDB">Required. The database to insert the given block into.</param>
        /// <param name="insertingHandler">Optional (can be null). Client code can inspect the database being inserted - and cancel if needed.</param>
        /// <returns>The id of the block table record created, or ObjectId.Null if the handler cancelled.</returns>
        public ObjectId InsertDwgAsBlock(String blockName, Boolean nameIsPattern, Database destinationDB, BlockInsertingHandler insertingHandler)
        {
            Exception exc = null;
            TransactionManager txMan = null;
            if (null == destinationDB)
            {
                throw new ArgumentNullException("destinationDB");
            }
            if (null == blockName)
            {
                throw new ArgumentNullException("blockName");
            }
            if (String.IsNullOrEmpty(blockName))
            {
                throw new ArgumentException("Parameter must not be an empty string", "blockName");
            }
            txMan = destinationDB.TransactionManager;
            // The method requires a transaction that the caller has already started.
            if (null == txMan.TopTransaction)
            {
                throw new InvalidOperationException("No active transaction found");
            }
            ObjectId targetBTId = destinationDB.BlockTableId;

            // The block table is opened through the caller's transaction, so it stays open after
            // this method returns.
            BlockTable mainDwgBt = txMan.GetObject(targetBTId, OpenMode.ForRead, false, false) as BlockTable;
            String candidateBlockName = blockName;
            try
            {
                // The loop only ends when a name is free or an exception is thrown. With blockName
                // "X" the names tried are X, X_1, X_2 and so on, each derived from the original
                // name rather than the previous candidate.
                for (Int32 nameIteration = 1; ; ++nameIteration)
                {
                    // The validity check runs on every candidate, so a suffix that pushes the name
                    // past the valid symbol rules stops the loop with an exception.
                    if (!PltApiUtils.IsValidSymbolName(candidateBlockName))
                    {
                        throw new ArgumentException(
                            "The parameter does not denote a valid block name and/or cannot be used as a pattern for a valid block name - make sure, the pattern isn't too long already",
                            "blockName");
                    }
                    if (mainDwgBt.Has(candidateBlockName))
                    {
                        if (nameIsPattern)
                        {
                            candidateBlockName = String.Format(CultureInfo.InvariantCulture, "{0}_{1}", blockName, nameIteration);
                            continue;
                        }
                        throw new ArgumentException(String.Format("A block named '{0}' already exists", candidateBlockName), "blockName");
                    }
                    break;
                }
            }
            catch (Exception)
            {
                throw;
            }

            // The source database is created without a document and is disposed after Insert,
            // which copies its content into destinationDB.
            using (Database sourceDatabase = new Database(false, false))
            {
                try
                {
                    // FileShare.ReadWrite lets the file be read even while another process holds
                    // it open.
                    sourceDatabase.ReadDwgFile(m_dwgFilename, FileShare.ReadWrite, true, "");

                    BlockInsertingHandler handler = insertingHandler;
                    if (null != handler)
                    {
                        if (!handler(sourceDatabase))
                        {
                            // When the handler cancels, ObjectId.Null is returned and nothing is
                            // inserted into destinationDB.
                            return ObjectId.Null;
                        }
                    }

                    // The third argument true keeps the source database intact during the insert.
                    ObjectId btrId = destinationDB.Insert(candidateBlockName, sourceDatabase, true);

                    return btrId;
                }
                catch (Exception ex)
                {
                    // Only AutoCAD runtime exceptions are wrapped; any other exception type passes
                    // through unchanged.
                    exc = ex;
                }
                // if still here - the block reading an inserting of the external dwg file failed
                throw new ExternalDwgNotReadableException(exc);
            }
        }
    }
}
