using System;
using System.Globalization;
using Autodesk.AutoCAD.DatabaseServices;

namespace Renritor.Plot.Api
{
    /// <summary>
    ///     Writes data to the XDataStack of some DBObject
    /// </summary>
    public partial class PltXDataWriter
    {
        /// <summary>
        ///     The DBObject the data is to be written for
        /// </summary>
        private DBObject m_dbObject;
        /// <summary>
        ///     The database the DBObject is/was opened with
        /// </summary>
        /// <remarks>
        ///     Since we need to track the transaction within in the
        ///     write operation, we cannot open the DBObject
        ///     ourselves, but must rely on it being opened
        ///     externally.
        ///     <para>If this is null we do not have to bother about a transaction</para>
        /// </remarks>
        private Database m_database;
        /// <summary>
        ///     Indicates whether a write operation has already been performed
        /// </summary>
        /// <remarks>
        ///     We need this because if a write opearation is currently under way we
        ///     cannot use the Xdata stack of the DBObject safely
        /// </remarks>
        private Boolean m_alreadyPerformedWriteOperation;
        /// <summary>
        ///     The current Xdata stack storing the xdata
        /// </summary>
        private ResultBuffer m_xdataStack;

        /// <summary>
        ///     Creates a new PToXDataWriter for effectively writing XData for the given PtObject
        /// </summary>
        /// <param name="dbObject">
        ///     The DBObject XData is to be written for - it must be open and writable while writing is in progress.
        ///     <para>
        ///         Additionally, the transaction the object is open with also must not be committed or aborted until
        ///         writing
        ///         is finished.
        ///     </para>
        /// </param>
        /// <param name="database">
        ///     The database the DBObject is/was opened with
        /// </param>
        public PltXDataWriter(DBObject dbObject, Database database)
        {
            // Fields are assigned before the null checks, so a failed check still leaves them set,
            // but the exception means the instance is never handed out.
            m_dbObject = dbObject;
            m_database = database;
            m_alreadyPerformedWriteOperation = false;
            if (null == dbObject)
            {
                throw new ArgumentNullException("dbObject");
            }
            if (null == database)
            {
                throw new ArgumentNullException("database");
            }
            // Initialize resets the stack and writes the header first, so every value added later
            // follows the header.
            this.Initialize();
        }

        /// <summary>
        ///     Creates a new PToXDataWriter for effectively writing XData for the given PtObject without using a transaction,
        ///     i.e. the xdata is written directly to the given DBObject
        /// </summary>
        /// <param name="dbObject">
        ///     The DBObject XData is to be written for - it must be open and writable while writing is in progress
        /// </param>
        public PltXDataWriter(DBObject dbObject)
        {
            m_dbObject = dbObject;
            m_database = null;
            m_alreadyPerformedWriteOperation = false;
            if (null == dbObject)
            {
                throw new ArgumentNullException("dbObject");
            }
            this.Initialize();
        }

        /// <summary>
        ///     Writes the current contents of the Xdata into the DBObject
        /// </summary>
        public void WriteXDataStack()
        {
            Transaction trans = null;
            DBObject obj = null;
            // A writer can be used for a single write only; a second call throws even if the first
            // one failed partway through.
            if (m_alreadyPerformedWriteOperation)
            {
                throw new InvalidOperationException("This object has already been used for in a writing operation");
            }
            // The flag is set before the try block, so an exception during the write still uses up
            // this writer.
            m_alreadyPerformedWriteOperation = true;
            try
            {
                // When a database was given, the object is reopened by its id inside a new
                // transaction rather than written through the instance the caller passed in.
                if (null != m_database)
                {
                    trans = m_database.TransactionManager.StartTransaction();
                    ObjectId id = m_dbObject.ObjectId;
                    obj = trans.GetObject(id, OpenMode.ForWrite);
                }
                else
                {
                    obj = m_dbObject;
                }
                // This replaces the object's whole xdata with the stack built here; existing xdata
                // of other applications is not merged in.
                obj.XData = m_xdataStack;
                if (null != trans)
                {
                    // The transaction is committed only after XData has been assigned; if that
                    // assignment throws, the transaction is disposed without a commit, so the
                    // change is not kept.
                    trans.Commit();
                }
            }
            finally
            {
                if (null != trans)
                {
                    trans.Dispose();
                }
            }
        }

        /// <summary>
        ///     Adds the given parameter/value pair to the Xdata used for plotting-related purposes
        /// </summary>
        /// <param name="parameterName">
        ///     Obtains the name that is to be used for hte parameter
        /// </param>
        /// <param name="objectId">
        ///     The plotinfo/specifictank/moldtank etc.-object to be stored
        /// </param>
        public void AddValue(String parameterName, ObjectId objectId)
        {
            // Only the handle value is stored, not the ObjectId, so a reader has to map the handle
            // back to an object itself.
            this.AddValue(parameterName, objectId.Handle.Value);
        }

        /// <summary>
        ///     Adds the given parameter/value pair to the Xdata used for plotting-related purposes
        /// </summary>
        /// <param name="parameterName">
        ///     Obtains the name that is to be used for hte parameter
        /// </param>
        /// <param name="parameterValue">
        ///     Obtains the long value to be stored
        /// </param>
        public void AddValue(String parameterName, long parameterValue)
        {
            String valueString = null;
            Int64 value = parameterValue;
            // The invariant culture keeps the digits free of culture-specific formatting, so
            // PltXDataReader.TryGetLong can parse them back with the same culture.
            valueString = value.ToString(CultureInfo.InvariantCulture);
            this.AddValue(parameterName, valueString);
        }

        #region private functions

        /// <summary>
        ///     Initializes this object
        /// </summary>
        private void Initialize()
        {
            // The order matters: the stack is reset before the header is added, so the header
            // always comes first.
            this.ResetXDataStack();
            this.AddXDataHeader();
        }

        #endregion
        #region deprecated methods

        /// <summary>
        ///     Adds string parameters to XDATA stack without duplication
        /// </summary>
        [Obsolete("Don't use - will be removed in TB2012", false)]
        public void AddToStack(String parameterName, String parameterValue)
        {
            // This forwards to AddValue, so it adds the pair the same way AddValue does.
            this.AddValue(parameterName, parameterValue);
        }

        /// <summary>
        ///     Changes exist string Xdata "ParameterValue" to new value
        /// </summary>
        [Obsolete("Don't use - will be removed in TB2012", false)]
        public void ChangeParameter(String parameterName, String newParameterValue)
        {
        }

        /// <summary>
        ///     Makes the local stack empty without really saving it
        /// </summary>
        [Obsolete("Don't use - will be removed in TB2012", false)]
        public void Clear()
        {
        }

        /// <summary>
        ///     Clears the XData to be assigned
        /// </summary>
        [Obsolete("Don't use - will be removed in TB2012", false)]
        public void Empty()
        {
        }

        #endregion
    }
}
