using System;

using Autodesk.AutoCAD.DatabaseServices;

namespace Renritor.Map.MapServices.ModificationService
{
    /// <summary>
    /// Transaction context
    /// </summary>
    public class GwsTransactionContext: IDisposable
    {
        //Backing fields
        private Database _targetDatabase;
        private Transaction _transaction;
        private BlockTable _blockTable;
        private BlockTableRecord _blockTableRecord;

        private OpenMode _openMode;
        /// <summary>
        /// _active is true from a successful begin until commit or abort. _finalized is true once
        /// the resources have been released.
        /// </summary>
        private bool _finalized;
        private bool _active;
        private bool _disableUndoRecording;

        /// <summary>
        /// Begin a new transaction
        /// </summary>
        private void BeginTransaction()
        {
            // This is reset first so that the Cleanup that follows will release this new
            // transaction.
            _finalized = false;

            // Undo recording is turned off only when the flag is set. Cleanup turns it back on
            // under the same flag.
            _targetDatabase.DisableUndoRecording(_disableUndoRecording);
            _transaction = _targetDatabase.TransactionManager.StartTransaction();
            // The two trues are openErased and forceOpenOnLockedLayer. The block table opens in
            // the caller's mode.
            _blockTable = (BlockTable)_transaction.GetObject(_targetDatabase.BlockTableId, _openMode, true, true);
            // Model space always opens ForWrite, whatever _openMode is.
            _blockTableRecord = (BlockTableRecord)_transaction.GetObject(_blockTable[BlockTableRecord.ModelSpace], OpenMode.ForWrite, true, true);
         
            // This is set last, so a throw while opening leaves the context inactive.
            _active = true;
        }

        public GwsTransactionContext(Database targetDatabase, OpenMode openMode, bool disableUndoRecording)
        {
            if (null == targetDatabase)
                throw new ArgumentNullException("targetDatabase");

            _targetDatabase = targetDatabase;
            _disableUndoRecording = disableUndoRecording;
            _openMode = openMode;
            // The context is already active when the constructor returns; there is no separate
            // start call.
            BeginTransaction();

            
        }

        public GwsTransactionContext(Database targetDatabase)
        {
            if (null == targetDatabase)
                throw new ArgumentNullException("targetDatabase");

            //default to ForWrite and UndoRecording disabled
            _targetDatabase = targetDatabase;
            // Defaults: undo recording off and ForWrite.
            _disableUndoRecording = true;
            _openMode = OpenMode.ForWrite;

            BeginTransaction();
        }

        ~GwsTransactionContext()
        {
            Dispose(false);
        }

        //Public Members
        /// <summary>
        /// Start a new AutoCAD transaction (if another is still active it will be aborted)
        /// </summary>
        public void StartNewTransaction()
        {
            // An unreleased earlier transaction is aborted if still active, then released. After a
            // commit or abort _finalized is already true, so nothing is released twice.
            if(!_finalized)
                Cleanup();

            BeginTransaction();
        }

        /// <summary>
        /// Commit the active transaction and clean up the internal resources
        /// </summary>
        public void CommitTransaction()
        {
            if (!_active)
                throw new ArgumentException("TransactionContext is not active, call StartNewTransaction to begin a new transaction");

            //Commit and cleanup
            _transaction.Commit();
            // This is cleared before Cleanup so that Cleanup does not try to abort a committed
            // transaction.
            _active = false;
            Cleanup();
        }

        /// <summary>
        /// Abort the active transaction and clean up the internal resources
        /// </summary>
        public void AbortTransaction()
        {
            if (!_active)
                throw new ArgumentException("TransactionContext is not active, call StartNewTransaction to begin a new transaction");

            //Abort and Cleanup
            _transaction.Abort();
            _active = false; 
            Cleanup();
        }

        /// <summary>
        /// Cleanup inernal resources
        /// </summary>
        public void Cleanup()
        {
            // Every call after the first does nothing, until BeginTransaction resets _finalized.
            if (_finalized)
                return;

            //If not explicitly commited, than abort
            try
            {
                // A transaction that is still active was neither committed nor aborted, so it is
                // aborted here.
                if (_active)
                    _transaction.Abort();
            }
            finally
            {
                //Close the modelspace blocktablerecord
                if (null != _blockTableRecord)
                    _blockTableRecord.Dispose();

                //Close the blocktable
                if (null != _blockTable)
                    _blockTable.Dispose();

                //Close the associated transaction
                if (null != _transaction)
                    _transaction.Dispose();

                // Undo recording is restored only when this context turned it off.
                if (_disableUndoRecording)
                    _targetDatabase.DisableUndoRecording(false);

                // Fields are nulled so the properties return null until the next
                // StartNewTransaction.
                _blockTableRecord = null;
                _blockTable = null;
                _transaction = null;
                _finalized = true;
            }
        }

        //Public Properties

        /// <summary>
        /// TransactionContext's current AutoCAD transaction
        /// </summary>
        public Transaction GwsTransaction
        {
            get
            {
                return _transaction;
            }
        }

        /// <summary>
        /// Current TransactionContext state
        /// </summary>
        public bool IsActive
        {
            get
            {
                return _active;
            }
        }

        /// <summary>
        /// Database associated with the transaction
        /// </summary>
        public Database GwsDatabase
        {
            get
            {
                return _targetDatabase;
            }
        }

        /// <summary>
        /// BlockTable open in the specified mode
        /// </summary>
        public BlockTable GwsBlockTable
        {
            get
            {
                return _blockTable;
            }
        }

        /// <summary>
        /// GwsBlockTable's ModelSpace BlockTableRecord (open for write)
        /// </summary>
        public BlockTableRecord GwsBlockTableRecord
        {
            get
            {
                return _blockTableRecord;
            }
        }


        protected virtual void Dispose(bool isExplicit)
        {
            // Both paths run Cleanup, so a context that is never disposed is also aborted and
            // released from the finalizer.
            if (isExplicit)
                Cleanup();
            else
            {
                //We need to cleanup the unmanaged resources explicitly, even if the object has been disposed
                Cleanup();
            }
        }

        public void Dispose()
        {
            Dispose(true);

            GC.SuppressFinalize(this);
        }


    }
}
