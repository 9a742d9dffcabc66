using System;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Windows;

namespace Renritor.Plot.Api
{
    /// <summary>
    /// Locks an AutoCAD Document and releases the lock on dispose
    /// </summary>
    public partial class PltDocumentLocker : IDisposable
    {
        Autodesk.AutoCAD.ApplicationServices.Document m_doc;
        DocumentLock m_lock;

        /// <summary>
        /// Shared by every instance, not per document, so disposing or detaching any locker clears
        /// it even while another locker still holds a lock.
        /// </summary>
        static volatile bool m_bDocLocked = false;

        protected virtual void Dispose(bool bDispose)
        {
            if (bDispose == true)
            {
                DisposeLock();
            }
            else
            {
                try
                {
                    Finalize();
                }
                finally
                {
                }
            }
        }


        public void Dispose()
        {
            Dispose(true);
            // The lock has already been released, so the finalizer path must not run for this
            // instance.
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Is the currently checked out Document locked by a PltDocumentLocker?
        /// </summary>
        internal static bool Locked
        {
            get { return m_bDocLocked; }
        }

        /// <summary>
        /// Constructor for the PltDocumentLocker
        /// </summary>
        /// <param name="documentToLock">A valid AutoCAD Document to lock</param>
        /// <param name="forceRelock">If the Document already is locked, forces a relock. 
        /// This may cause incorrect behavior as the Document will not be checked back in until
        /// the last outstanding lock is released. 
        /// If false and the Document is already locked, would throw an exception 
        /// if the PltDocumentLocker was constructed outside a command. 
        /// If called within a command, it silently assumes the lock already in effect</param>
        public PltDocumentLocker(Document documentToLock, bool forceRelock)
        {
            // With both context checks false, this overload takes the default branch.
            Lock(documentToLock, false, false, forceRelock);
        }

        /// <summary>
        /// Constructor for the PltDocumentLocker
        /// </summary>
        /// <param name="documentToLock">A valid AutoCAD Document to lock</param>
        /// <param name="checkOnContext">If true locks immediately if in command context. 
        /// Requests lock if not in command context</param>
        /// <param name="checkOnQuiescent">If true locks immediately if in quiescent context. 
        /// Requests lock if not in quiescent context.</param>
        /// <param name="forceRelock">If the Document already is locked, forces a relock. 
        /// This may cause incorrect behavior as the Document will not be checked back in until
        /// the last outstanding lock is released. 
        /// If false and the Document is already locked, would throw an exception 
        /// if the PltDocumentLocker was constructed outside a command. 
        /// If called within a command, it silently assumes the lock already in effect</param>
        public PltDocumentLocker(Document documentToLock, bool checkOnContext, bool checkOnQuiescent, bool forceRelock)
        {
            Lock(documentToLock, checkOnContext, checkOnQuiescent, forceRelock);
        }

        /// <summary>
        /// Constructor for the PltDocumentLocker
        /// </summary>
        /// <param name="documentToLock">A valid AutoCAD Document to lock</param>
        /// <param name="checkOnAppContext">If true locks immediately if in command context. 
        /// Requests lock if not in command context</param>
        /// <param name="checkOnQuiescent">If true locks immediately if in quiescent context. 
        /// Requests lock if not in quiescent context.</param>
        public PltDocumentLocker(Document documentToLock, bool checkOnAppContext, bool checkOnQuiescent)
        {
            Lock(documentToLock, checkOnAppContext, checkOnQuiescent, true);
        }

        /// <summary>
        /// Constructor for the PltDocumentLocker. 
        /// </summary>
        /// <param name="documentToLock">A valid AutoCAD Document to lock</param>
        /// <remarks>Note. This overload forces a lock regardless of the document lock state.</remarks>
        public PltDocumentLocker(Document documentToLock)
        {
            // All flags true takes the forced relock path when the shared flag is set, otherwise
            // the command-context path.
            Lock(documentToLock, true, true, true);
        }


       

        /// <summary>
        /// Detach method for the PltDocumentLocker. Once called, ownership of the Lock is passed
        /// to the caller of detach. The Lock maintains a static flag that tracks the status of the
        /// Document lock count.
        /// </summary>
        /// <returns>Returns an instance of the DocumentLock.</returns>
        /// <remarks>Note. Detach also clears the static tracking flag</remarks>
        public DocumentLock DetachLock()
        {
            DocumentLock Lock = null;

            if (null == m_lock)
                return null;
            else
            {
                Lock = m_lock;
                // Clearing the field means a later Dispose releases nothing; the returned lock
                // must be disposed by the caller.
                m_lock = null;
                // The shared flag is cleared even though the detached lock is still active.
                m_bDocLocked = false;
                return Lock;
            }
        }

        /// <summary>
        /// Finalization body for the PltDocumentLocker
        /// </summary>
        private void Finalize()
        {
        }

        /// <summary>
        /// Internally determines if already locked
        /// </summary>
        /// <param name="documentToLock">The document to lock</param>
        /// <param name="checkOnContext">If true checks for current app context</param>
        /// <param name="checkOnQuiescent">If true checks for current quiescense</param>
        /// <param name="bForceRelock">If true forces a relock</param>
        private void Lock(Document documentToLock, bool checkOnContext, bool checkOnQuiescent, bool bForceRelock)
        {
            m_doc = documentToLock;

            // The pre-decrement gives 99 attempts, not 100. If every attempt hits a busy document,
            // the method throws TbDocumentLockException.
            int nTries = 100;
            while (--nTries > 0)
            {
                try
                {
                    // The forced path releases only this instance's own lock before taking a new
                    // one. On a new instance m_lock is null, so it simply takes another lock on
                    // top of whatever the flag reports.
                    if (bForceRelock && m_bDocLocked == true)
                    {
                        // Force a relock
                        if (null != m_lock)
                        {
                            m_lock.Dispose();
                            m_lock = null;
                        }
                        m_lock = documentToLock.LockDocument();
                        m_bDocLocked = true;
                    }
                    else
                    {
                        if (checkOnContext)
                        {
                            //Don't check for context because
                            //this is a thread writing to the database,
                            //which can be done outside the AutoCAD context
                            if (m_bDocLocked == true && (null != m_lock))
                            {
                                // Silently ignore
                            }
                            else
                            {
                                m_lock = documentToLock.LockDocument();
                                m_bDocLocked = true;
                            }
                        }
                        else
                            if (checkOnQuiescent)
                        {
                            // Locks only when the document has no current lock and is writable.
                            // Otherwise it falls through to the busy-state handling below.
                            if (documentToLock.LockMode(false) == DocumentLockMode.NotLocked && !documentToLock.IsReadOnly)
                            {
                                if (m_bDocLocked == false || (null == m_lock))
                                {
                                    m_lock = documentToLock.LockDocument();
                                    m_bDocLocked = true;
                                }
                                else
                                {
                                    // Silently ignore
                                }
                            }
                            else
                            {
                                // Not in quiescent state
                                if (m_bDocLocked == true || (null == m_lock))
                                {
                                    // And already got a lock
                                    throw new TbDocumentLockException();
                                }
                                else
                                {
                                    // Get's dicey
                                    Lock(documentToLock, false, false, false);
                                }
                            }
                        }
                        else
                        {
                            // Default behavior
                            if (m_bDocLocked == false || (null == m_lock))
                            {
                                m_lock = documentToLock.LockDocument();
                                m_bDocLocked = true;
                            }
                            else
                            {
                                throw new TbDocumentLockException();
                            }
                        }
                    }


                    // TbDocumentLockException is not an AutoCAD Runtime Exception, so the catch
                    // below does not retry it. It leaves the constructor immediately, as do the
                    // throws in the branches above.
                    if (documentToLock.Database == null)
                        throw new TbDocumentLockException();

                    


                    // Zeroing the counter ends the loop after the first successful pass.
                    nTries = 0;
                }
                catch (Autodesk.AutoCAD.Runtime.Exception e)
                {
                    // Only these two states mean the document is busy, so only they are retried
                    // after a 1 ms sleep. Any other AutoCAD error is rethrown at once.
                    if (e.ErrorStatus == ErrorStatus.DocumentIsLocked || e.ErrorStatus == ErrorStatus.DuplicateLock)
                    {
                        System.Threading.Thread.Sleep(1);
                    }
                    else
                        throw;
                }
            }

            if (null == m_lock)
                throw new TbDocumentLockException();
        }

        /// <summary>
        /// Destroys the Document Lock
        /// </summary>
        private void DisposeLock()
        {
            // Release the Document Lock
            if (null != m_lock)
            {
                IDisposable iDisp = m_lock;
                if (iDisp != null)
                    iDisp.Dispose();

                // Clearing the field makes a repeated Dispose a no-op instead of a second release.
                m_lock = null;
                m_bDocLocked = false;
            }
        }

    }
}
