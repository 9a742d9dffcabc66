/*
 * Implements the standard dispose pattern for two partial classes, and lets a record reader step
 * through data through a read delegate. For the reader, explicit disposal and the non-disposing
 * path both end in _DisposeAndClearPointer, differing only in the flag they pass.
 */
using System;

namespace Renritor.Map.Gws
{
    public partial class GwsSwitchOffErrorReporting : IDisposable
    {
        private bool bDisposable = false;
        private System.Int16 ErrorReport = 0;
        
        protected virtual void Dispose(bool disposing)
        {
            if (disposing) _Dispose();
        }
        public void Dispose()
        {
            // Cleanup runs first, then finalization is suppressed so the object is not cleaned up
            // a second time.
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }

    internal unsafe partial class RecordReader : IDisposable
    {
        #region static Attribute
        private const Int32 nBatch = 10;
        #endregion 

        #region private attribute
        private GwsInterface gws;
        private NativeRecord* _deleted = null;

        private Renritor.Collections.Generic.HashSet<Int64> _AlreadyRead;
        //the method to detect end-of-read of data sources
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
        private delegate Boolean ReadStep();
        /// <summary>
        /// ReadNext invokes this directly, so it must be assigned before the first read.
        /// </summary>
        private ReadStep _Read;
        private Boolean _Disposed = false;

        #endregion

        private void _Dispose()
        {
            _DisposeAndClearPointer(true);
        }
        private void _Finalize()
        {
            _DisposeAndClearPointer(false);
        }
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
        public Boolean ReadNext()
        {
            Boolean bRead = _Read();
            return bRead;
        }

        #region Properties
        public NativeRecord* _Deleted
        {
            get { return _deleted; }
        }
        #endregion

        /// <summary>
        /// A true flag goes through _Dispose and a false flag through _Finalize.
        /// </summary>
        protected virtual void Dispose(Boolean disposing)
        {
            if (disposing) _Dispose();
            else _Finalize();
        }
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
