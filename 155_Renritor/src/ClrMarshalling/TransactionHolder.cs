/*
 * Owns a single Transaction: it disposes it on Dispose, disposes the previous one when reset()
 * swaps in another, and hands it out without disposing on release(). The getters only lend the
 * transaction.
 */
using System;
using Autodesk.AutoCAD.DatabaseServices;

namespace ClrMarshalling
{
    /// <summary>
    /// Owns a transaction and disposes it when released.
    /// </summary>
    internal class TransactionHolder : IDisposable
    {
        private Transaction transaction;

        /// <summary>
        /// Starts empty, so Dispose does nothing until reset() supplies a transaction.
        /// </summary>
        public TransactionHolder()
        {
            transaction = null;
        }

        public TransactionHolder(Transaction _ptr)
        {
            transaction = _ptr;
        }

        public Transaction GetTransaction()
        {
            Transaction result = transaction;
            return result;
        }

        /// <summary>
        /// Same reference as GetTransaction, and ownership stays here.
        /// </summary>
        public Transaction op_MemberSelection()
        {
            Transaction result = transaction;
            return result;
        }

        /// <summary>
        /// Disposes the held transaction before adopting the new one. Passing the instance already
        /// held does nothing, so it is not disposed while still in use. Passing null disposes the
        /// current transaction and leaves the holder empty.
        /// </summary>
        public void reset(Transaction _new_ptr)
        {
            if (transaction != _new_ptr)
            {
                if (IsValid())
                {
                    IDisposable disposable = transaction;
                    if (disposable != null)
                    {
                        disposable.Dispose();
                    }
                }
                transaction = _new_ptr;
            }
        }

        /// <summary>
        /// After this the caller must dispose the transaction, because Dispose on the holder no
        /// longer sees it.
        /// </summary>
        public Transaction release()
        {
            Transaction result = transaction;
            transaction = null;
            return result;
        }

        /// <summary>
        /// Skips disposal when the field is null, as after release() or the parameterless
        /// constructor.
        /// </summary>
        private void DisposeHandle()
        {
            if (IsValid())
            {
                IDisposable disposable = transaction;
                if (disposable != null)
                {
                    disposable.Dispose();
                }
            }
        }

        private bool IsValid()
        {
            return transaction != null;
        }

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
