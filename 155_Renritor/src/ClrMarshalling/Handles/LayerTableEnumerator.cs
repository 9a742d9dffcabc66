/*
 * Wraps a SymbolTableEnumerator in an owning handle. Dispose disposes the wrapped enumerator
 * unless release() has already taken it out, and after that the caller owns it. The two accessors
 * only lend the enumerator.
 */
using System;
using Autodesk.AutoCAD.DatabaseServices;

namespace ClrMarshalling.Handles
{
    /// <summary>
    /// Owns a symbol table enumerator and disposes it with itself.
    /// </summary>
    internal class LayerTableEnumerator : IDisposable
    {
        private SymbolTableEnumerator enumerator;

        public LayerTableEnumerator(SymbolTableEnumerator _ptr)
        {
            enumerator = _ptr;
        }

        public SymbolTableEnumerator GetSymbolTableEnumerator()
        {
            SymbolTableEnumerator result = enumerator;
            return result;
        }

        /// <summary>
        /// Returns the same reference as GetSymbolTableEnumerator and keeps ownership here.
        /// </summary>
        public SymbolTableEnumerator op_MemberSelection()
        {
            SymbolTableEnumerator result = enumerator;
            return result;
        }

        /// <summary>
        /// Clears the field so a later Dispose finds nothing to dispose, and the caller must then
        /// dispose the returned enumerator. A second call returns null.
        /// </summary>
        public SymbolTableEnumerator release()
        {
            SymbolTableEnumerator result = enumerator;
            enumerator = null;
            return result;
        }

        /// <summary>
        /// Does nothing when the field is null, either after release() or when constructed with
        /// null.
        /// </summary>
        private void DisposeHandle()
        {
            if (IsValid())
            {
                IDisposable disposable = enumerator;
                if (disposable != null)
                {
                    disposable.Dispose();
                }
            }
        }

        private bool IsValid()
        {
            bool result = enumerator != null;
            return result;
        }

        /// <summary>
        /// With disposing false nothing is touched, so the enumerator is freed only through an
        /// explicit Dispose.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                DisposeHandle();
            }
        }

        #region implementation of IDisposable
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
        #endregion
    }
}
