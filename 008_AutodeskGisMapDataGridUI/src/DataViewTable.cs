/*
 * Presents a data table as a grid data view whose rows are RowId objects held in a list. The class
 * is its own IComparer<RowId>, so Sort orders that list by ordering values ascending or
 * descending. Each comparison polls an optional progress indicator, and a cancel aborts the sort.
 * A second list records the positions of rows whose caches are filled, so those caches can be
 * released oldest first. Most feature notifications are ignored.
 */
using System;
using System.Collections.Generic;

namespace Autodesk.Gis.Map.DataGrid.UI
{
    unsafe internal partial class DataViewTable : DataView, IComparer<RowId>
    {
        /// <summary>
        /// The table name becomes the visible name. If that fails, the base is disposed and the
        /// exception rethrown.
        /// </summary>
        public DataViewTable(DocumentStorage rDocumentStorage, DataTableDataName name)
            : base(rDocumentStorage, name)
        {
            m_IdType = FdoDataType.FdoDataType_Int32;
            m_IdIsMultiple = false;
            m_rlistRowIds = new List<RowId>();
            m_rlistCachedIndexes = new List<int>();
            m_rProgress = null;
            m_sortCounter = 0;

            try
            {
                VisibleName = name.DataTable;
            }
            catch
            {
                base.Dispose(true);
                throw;
            }
        }

        /// <summary>
        /// Cancel is polled every 100th comparison. Throwing aborts List.Sort, which reports it
        /// wrapped in an InvalidOperationException. The progress field is read once into a local
        /// before the null check. Descending order swaps the arguments instead of negating the
        /// result.
        /// </summary>
        public virtual int Compare(RowId x, RowId y)
        {
            m_sortCounter++;
            // stop sorting if progress canceled
            if (0 == (m_sortCounter % 100))
            {
                GridProgressIndicator progress = m_rProgress;
                if (null != progress && progress.IsCanceled())
                    throw new Exception("Sort Canceled");
            }

            if (m_bAsc)
                return (RowId.CompareOrderByValues(x, y)); //normal sort
            else
                return (RowId.CompareOrderByValues(y, x)); //reverse sort
        }

        public override unsafe void FeatureSourceSchemaModified(IGWS* gws, char* fsname)
        {
        }

        public override unsafe void FeatureInstanceInserted(IGWSObject* owner, IGWSFeature* feat)
        {
        }

        public override unsafe void FeatureInstanceToBeDeleted(IGWSObject* owner, IGWSFeature* feat)
        {
        }

        public override unsafe void FeatureInstanceDeleteHandled(IGWSObject* owner, IGWSFeature* feat, bool bCancelled)
        {
        }

        /// <summary>
        /// Reloads only for a non-spatial update from this storage's GWS when the view is a valid
        /// survey store showing the survey point class. The session is released before the reload
        /// is requested.
        /// </summary>
        public override unsafe void LayerSourceModified(IGWS* gws, char* lsname, _EGwsLSAttributes modification)
        {
            if (gws != Storage.Gws())
                return;

            if (modification != _EGwsLSAttributes.GwsLSAttributes_NonSpatialUpdated)
                return;

            if (DataName == null)
                return;

            if (IsValidSurveyDataStore() == false)
                return;

            DataTableDataName dataTableDataName = DataName as DataTableDataName;
            if (dataTableDataName == null)
                return;

            if (dataTableDataName.DataTable != Autodesk.Gis.Map.Survey.SurveyEngine.SURVEY_POINTCLASS_NAME)
                return;

            ReleaseSession();
            raise_ReloadNeeded();
        }

        #region Data Extraction
        /// <summary>
        /// This is the size of the RowId list, so it is 0 after ClearRowIdCache until rows are
        /// loaded again.
        /// </summary>
        public override Int32 GetCount()
        {
            return m_rlistRowIds.Count;
        }

        public override unsafe IGWSFeature* GetFeatureByIndex(Int32 index)
        {
            return (IGWSFeature*)GetMutableFeature(index);
        }

        public override unsafe IGWSMutableFeature* GetMutableFeatureByIndex(Int32 index)
        {
            return GetMutableFeature(index);
        }

        /// <summary>
        /// Table rows are never reported as checked out, and the count below is always 0.
        /// </summary>
        public override bool IsRowCheckedOut(Int32 index)
        {
            return false;
        }

        public FdoDataType GetIdType()
        {
            return m_IdType;
        }

        public bool GetIdIsMultiple()
        {
            return m_IdIsMultiple;
        }
        #endregion
        #region Checkin/Checkout

        public override Int32 GetCheckedOutCount()
        {
            return 0;
        }

        #endregion
        #region Overrides

        protected override bool ReleaseQuery()
        {
            // clear Cache
            ClearRowIdCache();

            base.ReleaseQuery();
            return true;
        }

        /// <summary>
        /// Unlike ReleaseQuery, this clears only the row cache and leaves base query state alone.
        /// </summary>
        protected override bool ForceRequery()
        {
            ClearRowIdCache();
            return true;
        }

        #endregion
        #region RowId cache methods
        /// <summary>
        /// Cached positions point into the RowId list, which reordering invalidates, so every
        /// cached row is released first. The counter is reset so cancel polling starts fresh for
        /// this sort.
        /// </summary>
        protected virtual void Sort()
        {
            ReleaseCachedRows(m_rlistCachedIndexes.Count);
            m_rlistCachedIndexes.Clear();
            m_sortCounter = 0;
            m_rlistRowIds.Sort(this);
        }

        protected void ClearRowIdCache()
        {
            // Clean the cache
            foreach (IDisposable sp in m_rlistRowIds)
            {
                if (sp != null)
                    sp.Dispose();
            }
            m_rlistRowIds.Clear();
            m_rlistCachedIndexes.Clear();
        }

        /// <summary>
        /// Releases the oldest numItems cached rows from the front of the list. With cached
        /// positions [7,2,9] and numItems 2, rows 7 and 2 are cleared and [9] remains. Values above
        /// the count are clamped, and values below 1 do nothing.
        /// </summary>
        protected void ReleaseCachedRows(Int32 numItems)
        {
            if (numItems >= 1)
            {
                if (numItems > m_rlistCachedIndexes.Count)
                {
                    numItems = m_rlistCachedIndexes.Count;
                }

                for (Int32 i = 0; i < numItems; i++)
                {
                    Int32 index = m_rlistCachedIndexes[i];
                    RowId rowId = m_rlistRowIds[index];
                    if (null != rowId)
                        rowId.CacheClear();
                }
                m_rlistCachedIndexes.RemoveRange(0, numItems);
            }
        }
        #endregion
        #region Internal Variables
        private FdoDataType m_IdType;
        private bool m_IdIsMultiple;
        private List<RowId> m_rlistRowIds;
        /// <summary>
        /// Positions in m_rlistRowIds whose RowId caches are filled, oldest first.
        /// </summary>
        private List<Int32> m_rlistCachedIndexes;
        /// <summary>
        /// Null unless set elsewhere; Compare treats null as never canceled.
        /// </summary>
        private GridProgressIndicator m_rProgress;
        int m_sortCounter;
        #endregion
        #region IDisposable Members

        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
        }

        #endregion
    }
}
