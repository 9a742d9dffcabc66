/*
 * Wraps a ViewTableRecord so that disposing the handle disposes the record. GetRecord and
 * op_MemberSelection expose the record without passing ownership, and unlike the viewport handle
 * there is no way to detach it.
 */
using System;
using Autodesk.AutoCAD.DatabaseServices;

namespace ClrMarshalling.amsclr
{
    internal class ViewTableRecordHandle : IDisposable
    {
        private ViewTableRecord record;

        public ViewTableRecordHandle(ViewTableRecord _ptr)
        {
            record = _ptr;
        }

        public ViewTableRecord GetRecord()
        {
            return record;
        }

        public ViewTableRecord op_MemberSelection()
        {
            return record;
        }

        private void ReleaseTarget()
        {
            // A handle built around null skips the dispose call entirely.
            if (HasTarget())
            {
                IDisposable disposable = record;
                if (disposable != null)
                {
                    disposable.Dispose();
                }
            }
        }

        private bool HasTarget()
        {
            return record != null;
        }

        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                ReleaseTarget();
            }
        }

        public void Dispose()
        {
            // No finalizer is declared here, so GC.SuppressFinalize only has an effect if a
            // derived type declares one.
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
