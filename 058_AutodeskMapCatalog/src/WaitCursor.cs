/*
 * Shows a wait cursor, or a given one, while an instance lives, and puts the earlier cursor back
 * on Dispose, typically through a using block.
 */
using System;
using System.Windows.Forms;

namespace Autodesk.Map.Catalog
{
    public class WaitCursor : IDisposable
    {
        /// <summary>
        /// Field initializers run before the constructor body, so this holds the cursor in effect
        /// before the swap.
        /// </summary>
        private Cursor m_oldCursor = Cursor.Current;

        public WaitCursor(Cursor cursor)
        {
            if (Cursor.Current != null)
            {
                Cursor.Current = cursor;
            }
        }

        public WaitCursor()
        {
            if (Cursor.Current != null)
            {
                Cursor.Current = Cursors.WaitCursor;
            }
        }

        private void Restore()
        {
            if (m_oldCursor != null)
            {
                Cursor.Current = m_oldCursor;
                // Clearing the saved cursor makes any later Dispose call do nothing.
                m_oldCursor = null;
            }
        }

        protected virtual void Dispose(bool e)
        {
            // The cursor is restored only on an explicit Dispose, not from a finalizer.
            if (e)
            {
                Restore();
            }
        }

        #region IDisposable Members

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        #endregion
    }
}
