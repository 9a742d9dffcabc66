/*
 * Wraps an item number, an identity flag and a raw pointer to a native property definition,
 * exposing the number and flag through getters and supporting deterministic disposal.
 */
using System.Runtime.InteropServices;
using System;

namespace Autodesk.Gis.Map.DataGrid.UI
{
    partial class PropertyDefItem : IDisposable
    {
        short m_nItem;

        unsafe FdoPropertyDefinition* m_pDef;

        bool m_bIsIdentity;

        protected PropertyDefItem()
        {
        }

        public short GetNItem() { return m_nItem; }

        [return: MarshalAs(UnmanagedType.U1)]
        public bool GetIsIdentity() { return m_bIsIdentity; }

        public void Dispose()
        {
            Dispose(true);
            // Cleanup already ran through Dispose(true), so the finalizer is skipped.
            GC.SuppressFinalize(this);
        }
    }
}
