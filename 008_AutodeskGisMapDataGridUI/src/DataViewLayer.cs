/*
 * Presents a map layer as a grid data view and keeps its row selection in step with highlighting
 * in the drawing and with the editor's pickfirst set. The constructor captures the active
 * document's editor and listens for pickfirst changes, which rebuild the row selection through
 * SelectRowsFromSelectionSet. Selection methods work out which rows changed and pass them to
 * HighlightFeatures with a HighlightType, while the active row gets SuperGlow. Methods share the
 * inherited m_rSelectList and m_nActiveRow, so each method that changes highlighting also updates
 * them. Notification overrides ignore other GWS instances and other source names before they
 * requery or raise refresh or reload.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Windows;
using System.Windows.Controls;
using Autodesk.AutoCAD.EditorInput;

namespace Autodesk.Gis.Map.DataGrid.UI
{
    unsafe internal partial class DataViewLayer : DataView, IDataViewEntity
    {
        /// <summary>
        /// Called from both branches of Dispose(bool), so OnObjectDisposed runs whether or not
        /// disposal is explicit.
        /// </summary>
        private void IDisposable_Dispose()
        {
            OnObjectDisposed();
        }

        /// <summary>
        /// The editor is taken from whichever document is active at construction and is kept for
        /// later SelectImplied calls. If getting it or subscribing fails, the base is disposed and
        /// the exception rethrown.
        /// </summary>
        public DataViewLayer(DocumentStorage rDocumentStorage, QualifiedDataName name)
            : base(rDocumentStorage, name)
        {
            m_layerName = "";
            m_elementId = 0;
            m_bulkId = 0;
            m_nLastIndexRequested = -1;
            m_pLastFeatureRequested = null;
            m_cacheIdName = null;
            m_bTransEditEntityCreated = false;
            m_bTransDefaultAutoCommit = false;
            m_SearchToSelectFilter = null;
            try
            {
                 m_editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor;
                 Storage.SelSetManager.PickfirstChanged += new EventHandler(SelectionSetManager_PickfirstChanged);
            }
            catch
            {
                base.Dispose(true);
                throw;
            }
        }

        /// <summary>
        /// Equal only when the other object is a DataViewLayer, base equality holds, and the native
        /// layer-name strings compare to 0 with the culture-sensitive string.CompareTo.
        /// </summary>
        public override bool Equals(Object obj)
        {
            DataViewLayer other = obj as DataViewLayer;
            if (other == null)
                return false;

            if (base.Equals(obj) == false)
                return false;

            string thisLayerName = new string(this.GetLayerName());
            string otherLayerName = new string(other.GetLayerName());

            int nCompare = thisLayerName.CompareTo(otherLayerName);
            return (nCompare == 0);
        }

        public override string ToString()
        {
            return m_rQualifiedDataName.ToString();
        }

        /// <summary>
        /// Reacts only when the notification comes from this storage's GWS and names this view's
        /// feature source. ForceRequery then releases the current query.
        /// </summary>
        public override unsafe void FeatureSourceSchemaModified(IGWS* gws, char* fsname)
        {
            string defnName = new string(fsname);

            if (gws != Storage.Gws())
                return;

            if (!DataName.PrefixFeatureSource.Equals(defnName))
                return;

            ForceRequery();
        }

        /// <summary>
        /// Any handled delete triggers a reload, whatever the owner or feature.
        /// </summary>
        public override unsafe void FeatureInstanceDeleteHandled(IGWSObject* owner, IGWSFeature* feat, bool bCancelled)
        {
            raise_ReloadNeeded();
        }

        /// <summary>
        /// DelayRefresh is cleared before the refresh event is raised, and only for this layer in
        /// this storage's GWS.
        /// </summary>
        public override unsafe void LayerSourceRefreshed(IGWS* gws, char* lsname, FdoIEnvelope* pEnvelope)
        {
            string lyrName = new string(lsname);

            if (gws != Storage.Gws())
                return;

            if (!Layer.Equals(lyrName))
                return;

            DelayRefresh = false;
            raise_RefreshNeeded();
        }

        public override unsafe void AfterEditSetSave(IGWSLayerSource* ls, IGWSFeatureReport* pRep)
        {
            // If you Reject changes, so it is possible
            // that some layers deleted changes, so just refresh all datagrids
            raise_RefreshNeeded();
        }


        #region Selection methods
        /// <summary>
        /// The active row is appended to the selection list so that its super-glow is cleared in
        /// the same highlight call.
        /// </summary>
        public override void SelectClear()
        {
            int nOldIndex = m_nActiveRow;
            if (nOldIndex != -1)
            {
                m_rSelectList.Add(nOldIndex);
            }

            HighlightFeatures(m_rSelectList, HighlightType.ClearSelection);
            Util.acedUpdateDisplay();

            base.SelectClear();
        }

        /// <summary>
        /// A null list is ignored and an empty list clears the selection. Otherwise two passes
        /// compute the difference: with old rows {1,2,3} and new {2,3,4}, row 1 is unglowed and row
        /// 4 glowed. The caller's list object becomes the internal selection list.
        /// </summary>
        public override void SelectSet(List<int> listToSelect)
        {
            const UInt32 UpdateFrequency = 1000;
            GridProgressIndicator indicator = null;
            
            if (listToSelect == null)
                return;

            if (listToSelect.Count < 1)
            {
                SelectClear();
                return;
            }

            try
            {
               indicator = new GridProgressIndicator();
               indicator.ShowCancel = true;
               indicator.Start(GridUtil.GetGridResString("StringMapDataGridPaletteName"), GridUtil.GetGridResString("StringProgressSelectingRows"), 2);
               
                int nCounter;

                nCounter = 0;
                List<int> listToGlow = new List<int>(1000);
                List<int> _listToUnglow = new List<int>(1000);
                foreach (int nRow in m_rSelectList)
                {
                    // This is nCounter modulo 1000, so cancel is checked at 0, 1000, 2000 and so
                    // on. For example, 2001 gives 1 and is skipped.
                    int nInternalCounter = nCounter - (nCounter / (int)UpdateFrequency) * (int)UpdateFrequency;
                    nCounter++;

                    // Check cancel every UpdateFrequency iterations
                    if (nInternalCounter == 0)
                        if (indicator.IsCanceled())
                            break;

                    if (!listToSelect.Contains(nRow))
                        _listToUnglow.Add(nRow);
                }

                int nCounter1;
                nCounter1 = 0;
                foreach (int nRow in listToSelect)
                {
                    int nInternalCounter = nCounter1 - (nCounter1 / (int)UpdateFrequency) * (int)UpdateFrequency;
                    nCounter1++;

                    // Check cancel every UpdateFrequency iterations
                    if (nInternalCounter == 0)
                        if (indicator.IsCanceled())
                            break;

                    if (!m_rSelectList.Contains(nRow))
                        listToGlow.Add(nRow);
                }



                // The loops stop early on cancel, but their partial lists are applied only when
                // nothing was canceled.
                if ( indicator.IsCanceled() == false )
                {
                    // --- Set List to Select
                    m_rSelectList = listToSelect;

                    // --- Unglow rows
                    HighlightFeatures(_listToUnglow, HighlightType.Unglow);

                    // --- Glow rows
                    HighlightFeatures(listToGlow, HighlightType.Selection);
                }
                else
                {
                    // On cancel, all glow and grid selection are cleared along with the drawing's
                    // pickfirst set, rather than keeping a partial selection.
                    HighlightFeatures(null, HighlightType.NoGlow);
                    base.SelectClear();

                    Storage.SelSetManager.ClearPickfirst();
                }

                Autodesk.AutoCAD.ApplicationServices.Application.UpdateScreen();

                indicator.End();
            }
            finally
            {
                if(indicator != null)
                    indicator.Dispose();
            }
        }

        public override void SelectActive(int index)
        {
            SuperGlowRow(index);
        }
        #endregion
        #region Checkin/Checkout

        /// <summary>
        /// Checked-out rows are counted only while features are available; otherwise the count is
        /// 0.
        /// </summary>
        public override Int32 GetCheckedOutCount()
        {
            if (FeaturesAvailable())
                return GetEditEntityCount();

            return 0;
        }

        #endregion

        #region Properties
        public override IDataViewEntity IEntity
        {
            get
            {
                return this;
            }
        }

        public override bool HasExtension
        {
            get
            {
                // An extension exists exactly when ExtensionName is non-empty.
                return ExtensionName.Length > 0 ? true : false;
            }
        }

        public override bool HasJoin
        {
            get
            {
                if (!HasExtension)
                    return false;

                return Storage.HasExtensionWithJoin(this);
            }
        }

        public override bool SupportsSearchToSelect
        {
            get
            {
                return true;
            }
        }

        /// <summary>
        /// The selection is copied, the view is zoomed to those rows, and then the same rows are
        /// reselected. Because the lists match, SelectSet glows and unglows nothing, and
        /// SelectActive restores the saved active row's super-glow.
        /// </summary>
        public virtual void ZoomToSelectedRows()
        {
            int nOldIndex = GetActiveIndex();
            List<int> list = new List<int>(SelectCount());
            {
                foreach (int nIndex in SelectEnumerator())
                {
                    list.Add(nIndex);
                }
            }

            ZoomToRowList(list);

            SelectSet(list);
            SelectActive(nOldIndex);
        }

        /// <summary>
        /// Rebuilds the row selection from the editor's pickfirst set. If SelectImplied does not
        /// return OK, a null selection set is passed to GetSelectionSetIndexes. When no rows are
        /// found or the operation is canceled, the grid is cleared only if something was selected
        /// or active, and the result is true unless canceled.
        /// </summary>
        public virtual bool SelectRowsFromSelectionSet()
        {
            GridProgressIndicator progressIndicator = null;
            SelectionSet editorSelection = null;
            PromptSelectionResult result = m_editor.SelectImplied();
            if (result.Status == PromptStatus.OK)
                editorSelection = result.Value;

            try
            {
                progressIndicator = new GridProgressIndicator();
                progressIndicator.ShowCancel = true;
                progressIndicator.Start(GridUtil.GetGridResString("StringMapDataGridPaletteName"), GridUtil.GetGridResString("StringProgressSelectingPickfirst"), 2);

                List<int> listToSelect;
                listToSelect = GetSelectionSetIndexes(editorSelection);

                int indexToActiveFrom = -1; // first row that was not selected before

                if (listToSelect == null || listToSelect.Count < 1 || progressIndicator.IsCanceled())
                {
                    if (m_rSelectList.Count > 0 || m_nActiveRow != -1)
                    {
                        base.SelectClear();
                        HighlightFeatures(null, HighlightType.NoGlow);
                        raise_SelectionChanged();
                    }

                    return !progressIndicator.IsCanceled();
                }

                // find first newly selected row
                int nCounter;
                const UInt32 UpdateFrequency = 100;
                nCounter = 0;
                foreach (int nRow in listToSelect)
                {
                    nCounter += 1;
                    // The counter is incremented before this check, so cancel is tested at 100,
                    // 200 and so on, never on the first row.
                    if (nCounter - (nCounter / (int)UpdateFrequency) * (int)UpdateFrequency == 0) // check cancel every 100 iteration 
                        if (progressIndicator.IsCanceled())
                            break;

                    // Finds the first row not already selected. With old {3,5} and new {3,5,8},
                    // row 8 becomes active.
                    if (nRow != -1 && !m_rSelectList.Contains(nRow))
                    {
                        indexToActiveFrom = nRow;
                        break;
                    }
                }

                m_rSelectList.Clear();
                m_rSelectList = listToSelect;

                // The whole new list is highlighted only when a newly added row exists. If the new
                // rows were all selected before, such as {3} after {3,5}, the list is replaced
                // with no highlight and no SelectionChanged event.
                if (progressIndicator.IsCanceled() == false)
                    if (indexToActiveFrom != -1)
                        if (HighlightFeatures(m_rSelectList, HighlightType.Selection))
                            SelectActive(indexToActiveFrom);

                if (progressIndicator.IsCanceled())
                {
                    base.SelectClear();
                    HighlightFeatures(null, HighlightType.NoGlow);
                    raise_SelectionChanged();

                    return false;
                }
                else
                {
                    if (indexToActiveFrom != -1)
                        raise_SelectionChanged();
                    return true;
                }
            }
            finally
            {
                if(progressIndicator != null)
                    progressIndicator.Dispose();
            }
        }
        #endregion
        #region Data Extraction

        public virtual string Layer
        {
            get
            {
                return m_layerName;
            }
        }

        #endregion
        #region Cache Methods
        /// <summary>
        /// Highlighting and the active row are removed before the feature iterator is destroyed and
        /// base state is released. It always reports true.
        /// </summary>
        protected override bool ReleaseQuery()
        {
            // Un hilite the rows
            UnGlowAll();

            // Destroy the iterator
            DestroyIterator();

            base.ReleaseQuery();

            return true;
        }

        /// <summary>
        /// For a layer, a forced requery only releases the current query.
        /// </summary>
        protected override bool ForceRequery()
        {
            ReleaseQuery();

            return true;
        }

        #endregion
        #region Highlight methods

        /// <summary>
        /// An empty non-null list succeeds with nothing to do, while null is passed through, as the
        /// NoGlow calls do. Without a database the result is false. Exceptions are only written to
        /// the debug output, and the method then returns false.
        /// </summary>
        protected bool HighlightFeatures(List<int> rowList, HighlightType highlight)
        {
            if (rowList != null)
                if (rowList.Count == 0)
                    return true;
            bool bSucceeded = false;

            if (GetAcDbDatabase() == null)
                return false;

            try
            {
                bSucceeded = HighlightRowsGeometry(rowList, highlight);
            }
            catch (Exception ex)
            {
                Debug.WriteLine(ex.Message);
            }

            return bSucceeded;
        }

        /// <summary>
        /// With active row 4 selected, SuperGlowRow(7) returns row 4 to Selection, super-glows row
        /// 7 and makes 7 active. Passing -1 only removes the current super-glow.
        /// </summary>
        protected void SuperGlowRow(int index)
        {
            if (index != m_nActiveRow)
                SuperGlowRemove(m_nActiveRow);

            if (index != -1)
            {
                List<int> list = new List<int>();
                list.Add(index);
                HighlightFeatures(list, HighlightType.SuperGlow);
                m_nActiveRow = index;
            }
        }

        protected void SuperGlowRemove(int index)
        {
            if (index != -1)
            {
                List<int> list = new List<int>();
                list.Add(index);

                // A row that was only active returns to no glow, while a selected row keeps its
                // selection glow.
                HighlightType typeToSet = (m_rSelectList.Contains(index)) ? HighlightType.SuperGlowToSelection : HighlightType.SuperGlowToNoGlow;
                HighlightFeatures(list, typeToSet);
            }

            // Reset even when index is -1, so the active row is always cleared afterwards.
            m_nActiveRow = -1;
        }

        /// <summary>
        /// Like SelectClear but uses NoGlowAll, and clears the grid selection as well.
        /// </summary>
        protected void UnGlowAll()
        {
            int nOldIndex = m_nActiveRow;
            if (nOldIndex != -1)
            {
                m_rSelectList.Add(nOldIndex);
            }

            HighlightFeatures(m_rSelectList, HighlightType.NoGlowAll);
            Util.acedUpdateDisplay();

            base.SelectClear();
        }

        /// <summary>
        /// Runs only after the edit-entity flag is set. It removes every glow, reapplies selection
        /// and the active row's super-glow, then clears the flag so later commits skip this.
        /// </summary>
        protected void TransactionCommitReselect()
        {
            if (m_bTransEditEntityCreated == false)
                return;

            HighlightFeatures(null, HighlightType.NoGlow);
            HighlightFeatures(m_rSelectList, HighlightType.Selection);

            List<int> list = new List<int>();
            list.Add(m_nActiveRow);

            HighlightFeatures(list, HighlightType.SuperGlow);

            m_bTransEditEntityCreated = false;
        }
        #endregion

        protected void SelectionSetManager_PickfirstChanged(object sender, EventArgs e)
        {
            SelectRowsFromSelectionSet();
        }
        #region Internal Variables
        protected string m_layerName;
        protected Int64 m_elementId;
        protected Int64 m_bulkId;
        protected Int32 m_nLastIndexRequested;
        protected IGWSMutableFeature* m_pLastFeatureRequested;
        FdoFilter* m_SearchToSelectFilter;
        IGWSFeatureIterator* m_pFeatureIterator;
        string m_cacheIdName;
        bool m_bTransEditEntityCreated;
        bool m_bTransDefaultAutoCommit;
        /// <summary>
        /// The editor of the document that was active when the view was built.
        /// </summary>
        Autodesk.AutoCAD.EditorInput.Editor m_editor;
        #endregion

        #region IDisposable Members

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                try
                {
                    IDisposable_Dispose();
                }
                finally
                {
                    // In a finally block so base disposal happens even if OnObjectDisposed throws.
                    base.Dispose(true);
                }
            }
            else
            {
                try
                {
                    IDisposable_Dispose();
                }
                finally
                {
                    base.Dispose(false);
                }
            }

        }

        #endregion
    }
}
