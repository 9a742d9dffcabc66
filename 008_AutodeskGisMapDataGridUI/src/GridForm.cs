/*
 * Shows the rows of an IDataView (created through DocumentStorage) in a virtual-mode DataGridView
 * and keeps the grid, both toolbars, the context menus and the view in step. Cell values are
 * pulled on demand in dataGridView_CellValueNeeded and written back through SetCellValue.
 * Selection flows both ways: dataGridView_SelectionChanged pushes grid selection into the view,
 * and SelectRowsFromDataView pulls the view's selection back into the grid. Several public
 * DataView_On* methods and the search-select link only set flags, and Application_Idle acts on
 * them later in a fixed order. Three nested IDisposable helpers detach grid or text-box handlers
 * for the span of a using block, so that changes made in code do not re-enter those handlers.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Resources;
using System.Windows.Forms;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Windows;
using Autodesk.Gis.Map.DataGrid.UI.Properties;
using Autodesk.Gis.Map.Constants;
using Autodesk.Gis.Map.UI;
using MapArray = Autodesk.Gis.Map.Utilities.MapArray;
using MapApplication = Autodesk.AutoCAD.ApplicationServices.Application;

namespace Autodesk.Gis.Map.DataGrid.UI
{
    /// <summary>
    /// The GridForm.
    /// </summary>
    internal partial class GridForm : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Palette hosting the control. Its AutoRollUp and KeepFocus flags are switched off or on
        /// while a combo drop-down is open. When it is null, the drop-down handlers do nothing.
        /// </summary>
        private Autodesk.AutoCAD.Windows.PaletteSet m_ps;
        /// <summary>
        /// Backing field for Storage. Every new data view in this class is created through it, so
        /// SelectData, SelectSurveyPointData and the idle handler do nothing when it is null.
        /// </summary>
        private DocumentStorage m_pDocumentStorage;
        /// <summary>
        /// Backing field for the DataView property. The getter reads it directly. OnHandleDestroyed
        /// and ReleaseResources dispose it when it implements IDisposable.
        /// </summary>
        private IDataView m_rDataView;
        private bool m_bIsClosing;
        /// <summary>
        /// Last state passed through SetFilterButtonState. The Find button reads it to decide
        /// between applying and removing the filter, and TextUpdate reads it to drop an applied
        /// filter when the text changes.
        /// </summary>
        private FilterState m_currentFilterState;
        /// <summary>
        /// Set when a column is picked in the find combo. The next Paint of the combo then writes
        /// m_filterComboValue back into the box, because picking an item replaces the typed filter
        /// text with the column name.
        /// </summary>
        private bool m_bEventTextChangedByDropDown;
        /// <summary>
        /// Filter text typed into the find combo. Only TextUpdate changes it. An empty value means
        /// no filter can be applied, and the button falls back to kInactive.
        /// </summary>
        private string m_filterComboValue;
        /// <summary>
        /// Header text of the column last right-clicked. The calculation edit and delete menu items
        /// read it after the menu closes.
        /// </summary>
        private string m_clickedHeaderName;
        /// <summary>
        /// Records that Enter was pressed while the find list was dropped down. KeyUp then ignores
        /// that one Enter instead of applying or removing the filter.
        /// </summary>
        private bool m_bComboFindEnterPressedOnDropDown;
        /// <summary>
        /// Set by the search-select link. Application_Idle runs SearchSelect on the next idle and
        /// then clears the flag.
        /// </summary>
        private bool m_bDoSearchSelect;
        /// <summary>
        /// Pending refresh. It is set by DataView_OnRefreshNeeded, consumed by Application_Idle,
        /// and it also blocks DataView_OnRowChanged and DataView_OnSelectionChanged while it is
        /// set.
        /// </summary>
        private bool m_bNeedDataViewRefresh;
        /// <summary>
        /// Pending reload. While it is true, the cell value, formatting, painting and mouse
        /// handlers skip all data access, because the view's row layout may no longer match the
        /// grid.
        /// </summary>
        private bool m_bNeedDataViewReload;
        /// <summary>
        /// Pending teardown, set by DataView_OnDestroyed. Application_Idle clears DataView when it
        /// sees it, and also drops any pending reload and refresh.
        /// </summary>
        private bool m_bNeedDataViewDestroy;
        /// <summary>
        /// Row count without a property filter. ResetRows copies it only when no filter is set, and
        /// row add and remove callbacks adjust it, so the filtered label can show "visible of
        /// total".
        /// </summary>
        private int m_nTotalCount;
        /// <summary>
        /// AutoRollUp value saved when the data combo drops down. It is restored on close only when
        /// it was true, because only then was it switched off.
        /// </summary>
        private bool m_bAutoRollupOverride;
        /// <summary>
        /// Direction of the current sort. For column sorts it mirrors the header glyph. For status
        /// sorts it drives the icon drawn in the top-left header cell.
        /// </summary>
        private System.Windows.Forms.SortOrder m_sortOrder;
        /// <summary>
        /// Column whose header shows the sort glyph. It is also passed as the secondary name for a
        /// status sort started from the top-left header.
        /// </summary>
        private System.Windows.Forms.DataGridViewColumn m_pSortedColumn;
        /// <summary>
        /// True when the last sort came from the top-left header cell. Column header clicks reset
        /// it to false.
        /// </summary>
        private bool m_bSortByStatus;
        /// <summary>
        /// Icon sizes and header-width thresholds for the top-left header painting. The static
        /// constructor sets them.
        /// </summary>
        private static int m_knHeaderIconSize;
        private static int m_knHeaderIconOffset;
        private static int m_knMinHeaderLengthForHeaderIcon;
        private static int m_knMinHeaderLengthForSortIcon;
        private static int m_knMaxIconSize;
        /// <summary>
        /// Row and column under the last right click. A column of -1 means the row header was
        /// clicked. The context menu item handlers use these after the menu closes.
        /// </summary>
        private int m_nContextRow;
        private int m_nContextColumn;
        /// <summary>
        /// Lazily created by the ResourceManager property.
        /// </summary>
        private System.Resources.ResourceManager m_pResourceManager;
        /// <summary>
        /// Culture passed to GetString. It stays null unless the setter is used, and a null culture
        /// makes ResourceManager.GetString use the current UI culture.
        /// </summary>
        private System.Globalization.CultureInfo m_pCultureInfo;
        /// <summary>
        /// XAML template for help tooltips. UpdateToolTips replaces its ToolTipText and
        /// ToolTipTitle placeholders.
        /// </summary>
        private static string m_contentString;
        /// <summary>
        /// View waiting to be installed. Application_Idle installs it only after FeaturesAvailable
        /// returns true, and returns early until then.
        /// </summary>
        protected IDataView m_idleDataView;
        /// <summary>
        /// Name queued for the idle handler, which creates the view from it. DataName reports this
        /// name while no view is installed.
        /// </summary>
        protected QualifiedDataName m_idleDataName;

        /// <summary>
        /// States of the Find button. kCanBeApplied means there is filter text that is not yet
        /// applied, and kApplied means the view's property filter is active.
        /// </summary>
        private enum FilterState
        {
            kInactive = 0,
            kCanBeApplied = 1,
            kApplied = 2
        }

        /// <summary>
        /// Detaches the form's SelectionChanged and CurrentCellChanged handlers for the lifetime of
        /// a using block. Nested instances are allowed: only the outermost instance detaches and
        /// re-attaches.
        /// </summary>
        private class SuspendGridSelectionChangedEvent : IDisposable
        {
            /// <summary>
            /// Static and therefore shared by every grid form. A flag set by an instance belonging
            /// to one form also stops other forms' instances from detaching their handlers until it
            /// is released.
            /// </summary>
            private static bool m_GlobalSuspended = false;
            private DataGridView m_dataGridView;
            private GridForm m_form;
            private bool m_thisSuspended;

            /// <summary>
            /// Private, so an instance cannot be created without a grid and a form to work on.
            /// </summary>
            private SuspendGridSelectionChangedEvent()
            {
            }

            public SuspendGridSelectionChangedEvent
            (
                DataGridView dataGridView,
                GridForm form
            )
            {
                m_dataGridView = dataGridView;
                m_form = form;
                // When an outer instance already holds the flag, this instance leaves
                // m_thisSuspended false, so its Dispose re-attaches nothing and the handlers are
                // added back exactly once.
                if (!m_GlobalSuspended)
                {
                    m_GlobalSuspended = true;
                    m_thisSuspended = true;
                    m_dataGridView.SelectionChanged -= m_form.dataGridView_SelectionChanged;
                    m_dataGridView.CurrentCellChanged -= m_form.dataGridView_CurrentCellChanged;
                }
            }

            /// <summary>
            /// Re-attaches the handlers only if this instance detached them. A second Dispose is
            /// therefore harmless, because m_thisSuspended is already false.
            /// </summary>
            private void ResumeEvents()
            {
                if (m_thisSuspended)
                {
                    m_GlobalSuspended = false;
                    m_thisSuspended = false;
                    m_dataGridView.SelectionChanged += m_form.dataGridView_SelectionChanged;
                    m_dataGridView.CurrentCellChanged += m_form.dataGridView_CurrentCellChanged;
                }
            }

            /// <summary>
            /// Standard dispose pattern. Handlers are re-attached only on an explicit Dispose,
            /// never from a finalizer path.
            /// </summary>
            protected virtual void Dispose(bool disposing)
            {
                if (disposing)
                {
                    ResumeEvents();
                }
            }

            #region IDisposable Members
            /// <summary>
            /// Usually reached through a using block, which also covers exceptions thrown inside
            /// the block.
            /// </summary>
            public void Dispose()
            {
                Dispose(true);
                GC.SuppressFinalize(this);
            }
            #endregion
        }

        /// <summary>
        /// Detaches CellValueNeeded while rows are cleared or RowCount is reset, so that the grid
        /// does not query a view whose query is being rebuilt. Unlike the selection helper it keeps
        /// no shared flag: each instance removes the handler in its constructor and adds it back in
        /// Dispose.
        /// </summary>
        private class SuspendGridCellValueNeeded : IDisposable
        {
            private DataGridView m_dataGridView;
            private GridForm m_form;

            private SuspendGridCellValueNeeded()
            {
            }

            public SuspendGridCellValueNeeded
            (
                DataGridView dataGridView,
                GridForm form
            )
            {
                m_dataGridView = dataGridView;
                m_form = form;
                // Removing a handler that is not attached does nothing, but ResumeEvents always
                // adds one back. Each instance must therefore be disposed exactly once.
                m_dataGridView.CellValueNeeded -= m_form.dataGridView_CellValueNeeded;
            }

            private void ResumeEvents()
            {
                m_dataGridView.CellValueNeeded += m_form.dataGridView_CellValueNeeded;
            }

            protected virtual void Dispose(bool disposing)
            {
                if (disposing)
                {
                    ResumeEvents();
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

        /// <summary>
        /// Detaches toolStripTextBoxRow_TextChanged while code writes the row number, so that
        /// writing the box does not call JumpToRow again.
        /// </summary>
        private class SuspendCurrentRowTextChangedEvent : IDisposable
        {
            private ToolStripTextBox m_textBox;
            private GridForm m_form;

            private SuspendCurrentRowTextChangedEvent()
            {
            }

            public SuspendCurrentRowTextChangedEvent
            (
                ToolStripTextBox textBox,
                GridForm form
            )
            {
                m_textBox = textBox;
                m_form = form;
                // The handler is re-added in ResumeEvents. Disposing the same instance twice would
                // attach it twice.
                m_textBox.TextChanged -= m_form.toolStripTextBoxRow_TextChanged;
            }

            private void ResumeEvents()
            {
                m_textBox.TextChanged += m_form.toolStripTextBoxRow_TextChanged;
            }

            protected virtual void Dispose(bool disposing)
            {
                if (disposing)
                {
                    ResumeEvents();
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

        /// <summary>
        /// Shows a feature class table or a layer. When the requested data is already displayed it
        /// returns without rebuilding, and otherwise it replaces the view with one created by
        /// storage.
        /// </summary>
        public void SelectData
        (
            string rsFeatureSourceName,
            string rsSchemaName,
            string rsClassTableName,
            string rsLayerName
        )
        {
            try
            {
                if (null != m_rDataView)
                {
                    // When a layer name is given, only the layer is compared. Otherwise source,
                    // schema and table are compared against a DataTableDataName.
                    if (!String.IsNullOrEmpty(rsLayerName))
                    {
                        LayerDataName layerDataName = m_rDataView.DataName as LayerDataName;
                        if (null != layerDataName)
                        {
                            if (layerDataName.Layer.Equals(rsLayerName))
                            {
                                return;
                            }
                        }
                    }
                    else
                    {
                        DataTableDataName dataTableName = m_rDataView.DataName as DataTableDataName;
                        if (null != dataTableName)
                        {
                            // The source matches under either its plain or its prefixed name. For
                            // example, a caller passing the prefixed name still hits the early
                            // return.
                            if (dataTableName.FeatureSource.Equals(rsFeatureSourceName) ||
                                dataTableName.PrefixFeatureSource.Equals(rsFeatureSourceName))
                            {
                                if (dataTableName.Schema.Equals(rsSchemaName) &&
                                    dataTableName.DataTable.Equals(rsClassTableName))
                                {
                                    return;
                                }
                            }
                        }
                    }
                }
                // The old view is released before the new one is created, so no handlers of the
                // old view remain active while storage builds the new one.
                DataView = null;
                DocumentStorage storage = m_pDocumentStorage;
                if (null != storage)
                {
                    IDataView rDataView = storage.CreateDataView
                    (
                        rsFeatureSourceName,
                        rsSchemaName,
                        rsClassTableName,
                        rsLayerName
                    );
                    if (null != rDataView)
                    {
                        DataView = rDataView;
                        // Keeps the data combo showing the name of the newly installed view.
                        RefreshComboboxSelection();
                    }
                }
            }
            catch (System.Exception __exception)
            {
                // Every failure is only written to the debug output, so a failed creation leaves
                // the grid with no view at all.
                System.Diagnostics.Debug.WriteLine(__exception.Message);
            }
        }

        /// <summary>
        /// Shows the points of a survey point group. Unlike SelectData, it reloads the view when
        /// the same data is already displayed.
        /// </summary>
        public void SelectSurveyPointData
        (
            string rsFeatureSourceName,
            string rsProjectName,
            string rsSurveyName,
            string rsPointGroupName,
            bool bShowUnclassified
        )
        {
            try
            {
                if (null != m_rDataView)
                {
                    QualifiedDataName surveyDataName = new SurveyPointsDataName
                    (
                        rsFeatureSourceName,
                        rsProjectName,
                        rsSurveyName,
                        rsPointGroupName,
                        bShowUnclassified
                    );
                    if (null != surveyDataName)
                    {
                        // Survey views are compared by the string form of their data names. The view shown
                        // is read again: the survey engine shows it after changing its points (Create point).
                        if (m_rDataView.DataName.ToString() == surveyDataName.ToString())
                        {
                            // Rebuilds from the view's own DataName through ReloadDataView, so the
                            // query runs again and the combo is not touched.
                            ReloadDataView();
                            return;
                        }
                    }
                }
                // Clears the current view first, as SelectData does.
                DataView = null;
                DocumentStorage storage = m_pDocumentStorage;
                if (null != storage)
                {
                    IDataView rDataView = storage.CreateSurveyDataView
                    (
                        rsFeatureSourceName,
                        rsProjectName,
                        rsSurveyName,
                        rsPointGroupName,
                        bShowUnclassified
                    );
                    if (null != rDataView)
                    {
                        DataView = rDataView;
                        RefreshComboboxSelection();
                    }
                }
            }
            catch (System.Exception __exception)
            {
                System.Diagnostics.Debug.WriteLine(__exception.Message);
            }
        }

        /// <summary>
        /// Refresh the DataView, update total number of rows,
        /// current row number and selection.
        /// </summary>
        protected void RefreshDataView()
        {
            // Re-queries the current view in place and re-syncs the row count, the labels and the
            // filter button. Application_Idle calls it when m_bNeedDataViewRefresh is set.
            if (null != DataView)
            {
                // The button state follows the view first and the typed text second. An active
                // filter gives kApplied, no text gives kInactive, and text without an active
                // filter gives kCanBeApplied.
                if (DataView.IsPropertyFilterSet)
                {
                    SetFilterButtonState(FilterState.kApplied);
                }
                else if (string.IsNullOrEmpty(m_filterComboValue))
                {
                    SetFilterButtonState(FilterState.kInactive);
                }
                else
                {
                    SetFilterButtonState(FilterState.kCanBeApplied);
                }
                // UpdateQuery must run before ResetRows, because ResetRows takes the new count
                // from DataView.GetCount.
                DataView.UpdateQuery();
                ResetRows();
                // In virtual mode the repaint makes the grid ask for visible values again through
                // CellValueNeeded.
                dataGridView.Invalidate();
            }
        } // RefreshDataView

        /// <summary>
        /// Refresh the DataView, forcing a new query.
        /// </summary>
        protected void ReloadDataView()
        {
            // Forces a completely new view from the same name. The name is read before DataView is
            // cleared, because clearing it drops the old view.
            if (null != DataView)
            {
                QualifiedDataName dataName = DataView.DataName;
                DataView = null;
                DataView = Storage.CreateDataView(dataName);
            }
        } // ReloadDataView

        /// <summary>
        /// refresh the comboboxdata selection by checking the current dataview dataname
        /// then looking for it in the doctreenode until it finds it.
        /// </summary>
        protected void RefreshComboboxSelection()
        {
            // Syncs the data combo with the current view: it writes the visible name, rebuilds the
            // tree and selects the matching node if one exists.
            if (DataView != null)
            {
                DataViewComboBoxTreeStrip comboStrip = toolStripComboBoxData;
                if (comboStrip != null && comboStrip.ComboTree != null)
                {
                    toolStripComboBoxData.SetText(DataView.VisibleName);
                    QualifiedDataName dataName = DataView.DataName;
                    DataNameComboBoxTree tree = (DataNameComboBoxTree)toolStripComboBoxData.ComboTree;
                    // The tree is rebuilt and its selection cleared first, so no stale node stays
                    // selected when the name is not found.
                    tree.InitializeTree();
                    ((Autodesk.Gis.Map.UI.ComboBoxTree)toolStripComboBoxData.ComboTree).SelectedNode = null;
                    if (toolStripComboBoxData.ComboTree.FindTreeNode(dataName) != null)
                    {
                        tree.SelectedDataName = dataName;
                    }
                }
            }
        } // RefreshComboboxSelection

        /// <summary>
        /// Save the content of the currently selected cells into the clipboard.
        /// </summary>
        protected void CutToClipboard()
        {
            // Copies the selected cells to the clipboard, then empties each editable selected cell
            // inside one view transaction.
            System.Exception exception = null;
            if (null != DataView)
            {
                try
                {
                    // The copy happens before any cell is changed, so the clipboard holds the old
                    // values even if emptying fails partway.
                    Clipboard.SetDataObject(dataGridView.GetClipboardContent());
                    dataGridView.SuspendLayout();
                    DataGridViewSelectedCellCollection cells = dataGridView.SelectedCells;
                    if (cells.Count >= 1)
                    {
                        // Each cell is written with bCommit false and the whole batch is committed
                        // once. For example, cutting 5 cells gives one commit.
                        DataView.TransactionStart();
                        foreach (DataGridViewCell cell in cells)
                        {
                            if (false == cell.ReadOnly)
                            {
                                // Read-only cells are skipped, so they stay in the clipboard but
                                // keep their values in the grid.
                                SetCellValue(cell.RowIndex, cell.ColumnIndex, string.Empty, false);
                                dataGridView.InvalidateCell(cell);
                            }
                        }
                        DataView.TransactionCommit();
                    }
                }
                catch (System.Exception __exception)
                {
                    exception = __exception;
                    // Any failure rolls back the whole batch. SetCellValue catches its own
                    // exceptions, so per-cell failures do not reach this handler.
                    DataView.TransactionRollback();
                    System.Diagnostics.Debug.WriteLine(exception.Message);
                }
                // Runs after the catch as well, because the catch swallows the exception.
                dataGridView.ResumeLayout();
            }
        } // CutToClipboard

        /// <summary>
        /// Get whatever the contents of the clipboard and place them into the grid control.
        /// </summary>
        protected void PasteClipboard()
        {
            // Pastes clipboard text into the grid starting at the top-left selected cell. It
            // widens the target to fit the clipboard and can repeat the clipboard rows to fill a
            // taller selection. If some cells fail, the user may keep the partial paste or restore
            // the old values.
            string strClipboard = null;
            string colExp = null;
            string[] strArray = null;
            string[] colExpStrArray = null;
            string nullString = null;
            System.Exception exception = null;
            // Selection events stay detached for the whole paste, so the many Selected changes
            // below do not push selection into the view or zoom the map.
            SuspendGridSelectionChangedEvent suspendGridSelectionChangedEvent = new SuspendGridSelectionChangedEvent(dataGridView, this);
            // Every exit path disposes explicitly and clears this flag, so the finally block
            // disposes only when an exit path has not.
            bool suspendEnabled = true;
            try
            {
                TextDataFormat textFormat = TextDataFormat.Text;
                // CSV is preferred over Unicode text, and Unicode over plain text. The choice sets
                // both the format read and the column separator.
                if (Clipboard.ContainsText(TextDataFormat.CommaSeparatedValue))
                {
                    textFormat = TextDataFormat.CommaSeparatedValue;
                    // Splits on commas that are followed by an even number of double quotes up to
                    // the end of the line, meaning commas outside quoted fields. For example,
                    // a,"b,c" gives a and "b,c".
                    colExp = @",(?=(?:[^\042]*\042[^\042]*\042)*(?![^\042]*\042))";
                }
                else if (Clipboard.ContainsText(TextDataFormat.UnicodeText))
                {
                    textFormat = TextDataFormat.UnicodeText;
                    // Tab-separated text, which is also what the grid itself produces when
                    // copying.
                    colExp = "\t";
                }
                else if (Clipboard.ContainsText(TextDataFormat.Text))
                {
                    textFormat = TextDataFormat.Text;
                    colExp = "\t";
                }
                // No text format was found, so nothing is pasted.
                if (null == colExp)
                {
                    suspendEnabled = false;
                    suspendGridSelectionChangedEvent.Dispose();
                    return;
                }
                strClipboard = null;
                strClipboard = Clipboard.GetText(textFormat);
                // Drops a single trailing newline so it does not become an empty last line. For
                // example, "a\tb\n" pastes one row, not two.
                if (strClipboard.EndsWith("\n"))
                {
                    strClipboard = strClipboard.Substring(0, strClipboard.Length - 1);
                }
                DataGridViewSelectedCellCollection cells = dataGridView.SelectedCells;
                // With no selected cell there is no anchor, so nothing is pasted.
                if (cells.Count < 1)
                {
                    suspendEnabled = false;
                    suspendGridSelectionChangedEvent.Dispose();
                    return;
                }
                int nNumRows;
                int nMaxRow;
                int nMinRow;
                int nMaxCol;
                int nMinCol;
                // Starts with inverted bounds (min at the count, max at -1), so the loop below
                // finds the bounding rectangle of all selected cells even when the selection is
                // scattered.
                nNumRows = dataGridView.RowCount;
                nMaxRow = -1;
                nMinRow = nNumRows;
                nMaxCol = -1;
                nMinCol = dataGridView.ColumnCount;
                foreach (DataGridViewCell cell in cells)
                {
                    if (cell.RowIndex < nMinRow)
                    {
                        nMinRow = cell.RowIndex;
                    }
                    if (cell.RowIndex > nMaxRow)
                    {
                        nMaxRow = cell.RowIndex;
                    }
                    if (cell.ColumnIndex < nMinCol)
                    {
                        nMinCol = cell.ColumnIndex;
                    }
                    if (cell.ColumnIndex > nMaxCol)
                    {
                        nMaxCol = cell.ColumnIndex;
                    }
                }

                string[] rsLineSeperator = { "\n", "\n\r" };
                // Splits the text into clipboard rows and keeps empty entries, so blank lines
                // still take up a row.
                strArray = strClipboard.Split(rsLineSeperator, StringSplitOptions.None);
                int nNumStrings = strArray.GetLength(0);
                if (nNumStrings < 1)
                {
                    suspendEnabled = false;
                    suspendGridSelectionChangedEvent.Dispose();
                    return;
                }
                // The target grows down to fit the clipboard, then is clamped to the grid. For
                // example, a selection in rows 3 to 3 with 2 clipboard lines gives 2 + 3 - 1 = 4,
                // so the rows wanted are 3 to 4.
                int nPermNumRows = nNumStrings + nMinRow - 1;
                nMaxRow = ((nMaxRow > nPermNumRows) ? nMaxRow : nPermNumRows);
                if (nMaxRow >= dataGridView.RowCount)
                {
                    nMaxRow = dataGridView.RowCount - 1;
                }

                System.Text.RegularExpressions.Regex objColExp = new System.Text.RegularExpressions.Regex(colExp);
                foreach (string tmpStrClipboard in strArray)
                {
                    colExpStrArray = objColExp.Split(tmpStrClipboard);
                    // The widest clipboard line decides the width. For example, anchor column 1
                    // and 3 fields gives 3 + 1 - 1 = 3, so columns 1 to 3.
                    int nPermNumCols = colExpStrArray.Length + nMinCol - 1;
                    nMaxCol = ((nMaxCol > nPermNumCols) ? nMaxCol : nPermNumCols);
                }
                if (nMaxCol >= dataGridView.ColumnCount)
                {
                    nMaxCol = dataGridView.ColumnCount - 1;
                }

                int nNumRowsWanted;
                int nNumColsWanted;
                int nNumRepeats;

                // For example, rows 3 to 8 give 6 rows wanted. With 2 clipboard lines, 6 % 2 == 0,
                // so the 2 lines are repeated 3 times. With 4 lines, 6 % 4 != 0, so there is no
                // repeat.
                nNumRowsWanted = nMaxRow - nMinRow + 1;
                nNumColsWanted = nMaxCol - nMinCol + 1;
                nNumRepeats = 1;
                if (nNumStrings < nNumRowsWanted &&
                    0 == nNumRowsWanted % nNumStrings)
                {
                    nNumRepeats = nNumRowsWanted / nNumStrings;
                }

                // Selects the whole target rectangle. GetClipboardContent then captures exactly
                // the cells that are about to be overwritten.
                for (int nRow = nMinRow; nRow <= nMaxRow; nRow++)
                {
                    for (int nCol = nMinCol; nCol <= nMaxCol; nCol++)
                    {
                        dataGridView[nCol, nRow].Selected = true;
                    }
                }
                // Tab-separated copy of the old values. It is taken before anything is written and
                // is used for the restore below.
                DataObject saveClipboardObject = dataGridView.GetClipboardContent();
                // SetCellsToText returns false when any target cell is read-only or refused its
                // value, or when the transaction failed.
                if (false == SetCellsToText(strClipboard, textFormat, colExp,
                                          nNumRowsWanted, nNumColsWanted,
                                          nMinRow, nMinCol, nNumRepeats))
                {
                    if (DialogResult.Yes != System.Windows.Forms.MessageBox.Show(
                                                 GetResString("StringPasteWarning") + "\n" +
                                                 GetResString("StringPasteValidation"),
                                                 GetResString("StringPasteWarningTitle"),
                                                 MessageBoxButtons.YesNo,
                                                 MessageBoxIcon.Warning
                                            ))
                    {
                        // The user declined the partial paste, so the saved old values are written
                        // back once over the same rectangle, with no repeat.
                        nullString = saveClipboardObject.GetData(DataFormats.UnicodeText).ToString();
                        SetCellsToText(nullString, TextDataFormat.UnicodeText, "\t",
                                            nNumRowsWanted, nNumColsWanted,
                                            nMinRow, nMinCol, 1);
                    }
                }
                // Disposes here on the normal path. Clearing the flag first keeps the finally
                // block from disposing again.
                suspendEnabled = false;
                suspendGridSelectionChangedEvent.Dispose();
                return;
            }
            catch (System.Exception __exception)
            {
                exception = __exception;
                System.Diagnostics.Debug.WriteLine(exception.Message);
                suspendEnabled = false;
                suspendGridSelectionChangedEvent.Dispose();
                return;
            }
            finally
            {
                // Covers an exception thrown from inside the catch block itself. A second Dispose
                // would be a no-op anyway, because the helper tracks whether it detached the
                // handlers.
                if (suspendEnabled)
                {
                    suspendGridSelectionChangedEvent.Dispose();
                }
            }
        } // PasteClipboard

        /// <summary>
        /// Set the given cell value to the given text.
        /// </summary>
        protected bool SetCellValue(int rowIndex, int columnIndex, object value, bool bCommit)
        {
            System.Exception exception = null;
            string toolTipText = null;
            bool jobDone = false;
            // Clears any earlier error text on the cell first, so a successful write removes the
            // red frame drawn by RowPostPaint.
            UpdateCellToolTipText(columnIndex, rowIndex, string.Empty);
            if (null == DataView)
            {
                // Without a view nothing can be written, and false is reported as a failed cell.
                return false;
            }
            try
            {
                // The value is written only if the view can be made writable. Otherwise false is
                // returned with no tooltip.
                if (DataView.MakeWritable())
                {
                    // Properties are addressed by the grid column's Name, which ties the grid
                    // columns to the view's property names.
                    jobDone = DataView.SetPropertyValue(
                                                rowIndex, dataGridView.Columns[columnIndex].Name,
                                                value, bCommit);
                }
            }
            catch (System.Exception __exception)
            {
                // The error text stored on the cell starts with the toolTipTextError resource.
                // RowPostPaint looks for that prefix to draw the red frame.
                exception = (System.Exception)__exception;
                UpdateCellToolTipText(columnIndex, rowIndex, GetResString("toolTipTextError") + exception.Message);
                // toolTipText is still null here, and concatenating null in C# adds nothing.
                toolTipText = GetResString("toolTipTextError") + exception.Message + toolTipText;
                toolTipText = toolTipText + String.Format("\n{0}", GetResString("toolTipTryAgain"));
                toolTipText = toolTipText + String.Format("\n{0}", dataGridView.Columns[columnIndex].CellTemplate.ToolTipText);
                UpdateToolTips(toolTipText, true);
            }
            return jobDone;
        } // SetCellValue

        /// <summary>
        /// Get the properties from the given string into the given DataView.
        /// </summary>
        protected bool SetCellsToText
        (
            string strText,
            TextDataFormat textFormat,
            string colExp,
            int nNumRows,
            int nNumCols,
            int nMinRow,
            int nMinCol,
            int nNumRepeats
        )
        {
            int nRepeat;
            int nRow;
            int nRow2;
            int nCol;
            int nCol2;
            // Starts true and becomes false as soon as any cell is skipped or refused, so the
            // caller can offer a restore.
            bool scc = true;
            if (null == DataView)
            {
                // With no view nothing is attempted, and true is returned so no restore prompt
                // appears.
                return true;
            }
            dataGridView.SuspendLayout();

            try
            {
                string[] rsLineSeperator2 = { "\n", "\n\r" };
                // Splits the text into rows the same way PasteClipboard does, so the row counts
                // agree.
                string[] strStringArray = strText.Split(rsLineSeperator2, StringSplitOptions.None);
                int nNumStrings = strStringArray.GetLength(0);

                DataView.TransactionStart();
                System.Text.RegularExpressions.Regex objColExp = new System.Text.RegularExpressions.Regex(colExp);
                nRow = 0;
                // A field equal to the grid's display text for null is written as a real null. For
                // example, pasting back a copied null cell keeps it null instead of writing that
                // text.
                string stringNullValue = dataGridView.DefaultCellStyle.NullValue.ToString();
                foreach (string tmpStrClipboard in strStringArray)
                {
                    string[] colExpStrArray = objColExp.Split(tmpStrClipboard);
                    // Stops after nNumRows clipboard lines even if the text has more.
                    if (nRow >= nNumRows) break;
                    for (nRepeat = 0; nRepeat < nNumRepeats; nRepeat++)
                    {
                        int nCurrentRow = nRepeat * nNumStrings + nRow + nMinRow;
                        if (nCurrentRow >= dataGridView.RowCount)
                        {
                            break;
                        }
                        nCol = 0;
                        foreach (string tmpstrVar in colExpStrArray)
                        {
                            string strVar = tmpstrVar;
                            if (nCol >= nNumCols)
                            {
                                break;
                            }
                            // Trailing white space is dropped. This also removes a stray carriage
                            // return left by splitting on "\n".
                            strVar = strVar.TrimEnd(null);
                            // A CSV field that contains a comma is taken to be quoted, so its
                            // first and last characters are dropped. For example, "b,c" becomes
                            // b,c.
                            if (TextDataFormat.CommaSeparatedValue == textFormat &&
                                strVar.Contains(","))
                            {
                                strVar = strVar.Substring(1, strVar.Length - 2);

                            }
                            strVar = strVar.TrimEnd(null);
                            int nCurrentCol = nCol + nMinCol;
                            // Fields beyond the last grid column are ignored for this line.
                            if (nCurrentCol >= dataGridView.ColumnCount)
                            {
                                break;
                            }
                            // Read-only columns are skipped and their cells deselected, so the
                            // selection left behind shows only the cells that took a value.
                            if (dataGridView.Columns[nCurrentCol].ReadOnly)
                            {
                                dataGridView[nCurrentCol, nCurrentRow].Selected = false;
                                scc = false;
                            }
                            else
                            {
                                if (stringNullValue.Equals(strVar))
                                {
                                    strVar = null;
                                }
                                // Written with bCommit false, so the values are committed together
                                // with the transaction below.
                                if (true != SetCellValue(nCurrentRow, nCurrentCol, strVar, false))
                                {
                                    dataGridView[nCurrentCol, nCurrentRow].Selected = false;
                                    scc = false;
                                }
                                else
                                {
                                    dataGridView[nCurrentCol, nCurrentRow].Selected = true;
                                    dataGridView.InvalidateRow(nCurrentRow);
                                }
                            }
                            nCol++;
                        }
                        // Deselects target cells this line left unfilled, for example when the
                        // line has fewer fields than the widest line.
                        for (nCol2 = nCol; nCol2 < nNumCols; nCol2++)
                        {
                            int nPastedCol = nCol2 + nMinCol;
                            dataGridView[nPastedCol, nCurrentRow].Selected = false;
                        }
                    }
                    nRow++;
                }
                // Without repeats, target rows past the last clipboard line are deselected. With
                // repeats the loop above already reached every target row.
                if (1 == nNumRepeats)
                {
                    for (nRow2 = nRow; nRow2 < nNumRows; nRow2++)
                    {
                        for (nCol2 = 0; nCol2 < nNumCols; nCol2++)
                        {
                            int nPartialRow = nRow2 + nMinRow;
                            int nPartialCol = nCol2 + nMinCol;
                            dataGridView[nPartialCol, nPartialRow].Selected = false;
                        }
                    }
                }
                // One commit for the whole paste.
                DataView.TransactionCommit();

            }
            catch (System.Exception __exception)
            {
                System.Exception exception = __exception;
                // A failure rolls back every value written in this call, and false triggers the
                // restore prompt.
                DataView.TransactionRollback();
                System.Diagnostics.Debug.WriteLine(exception.Message);
                scc = false;
            }

            dataGridView.ResumeLayout();
            return scc;
        } // SetCellsToText

        /// <summary>
        /// Update the total for all the rows.
        /// </summary>
        protected void UpdateTotalRowsControl()
        {
            // With a filter the label shows the visible count and the unfiltered total. For
            // example, 12 of 340 is RowCount 12 and m_nTotalCount 340. Without a filter only
            // RowCount is shown.
            if ((null != DataView) && DataView.IsPropertyFilterSet)
            {
                toolStripLabelTotalRows.Text =
                    String.Format
                    (
                        ResourceManager.GetString("StringTotalRowsControlFiltered", CultureInfo),
                        dataGridView.RowCount,
                        m_nTotalCount
                    );
            }
            else
            {
                toolStripLabelTotalRows.Text =
                    String.Format
                    (
                        ResourceManager.GetString("StringTotalRowsControl", CultureInfo),
                        dataGridView.RowCount
                    );
            }
        } // UpdateTotalRowsControl

        /// <summary>
        /// Update the index for the current rows.
        /// </summary>
        protected void UpdateCurrentRowControl()
        {
            // TextChanged is detached while the box is written, so the write does not jump to the
            // row again.
            SuspendCurrentRowTextChangedEvent suspendCurrentRowTextChangedEvent;
            using (suspendCurrentRowTextChangedEvent = new SuspendCurrentRowTextChangedEvent(toolStripTextBoxRow, this))
            {
                if (dataGridView.CurrentCell != null)
                {
                    // The box is 1-based: grid row 0 is shown as 1. The TextChanged handler
                    // subtracts 1 again.
                    toolStripTextBoxRow.Text = String.Format("{0:D}", (dataGridView.CurrentCell.RowIndex + 1));
                }
                else
                {
                    toolStripTextBoxRow.Text = string.Empty;
                }
            }
        } // UpdateCurrentRowControl

        protected void UpdateTotalSelectRowsControl()
        {
            // Counts the rows whose Selected state is set. The grid counts rows from state flags.
            toolStripLabelNbSelected.Text =
                String.Format
                (
                    ResourceManager.GetString("StringTotalSelectRowsControl", CultureInfo),
                    dataGridView.Rows.GetRowCount(DataGridViewElementStates.Selected)
                );
        } // UpdateTotalSelectRowsControl

        /// <summary>
        /// Set the current cell to the same as the first cell of the indicated
        /// row and scroll it into view.
        /// </summary>
        protected void JumpToRow(int nRowIndex, bool bRestoreSelection)
        {
            // Makes the given row current, keeping the current column, and tells the view which
            // row is active. Any exception is only written to debug output.
            SuspendGridSelectionChangedEvent suspendGridSelectionChangedEvent = null;
            try
            {
                using (suspendGridSelectionChangedEvent = new SuspendGridSelectionChangedEvent(dataGridView, this))
                {
                    List<DataGridViewRow> selectedRows = new List<DataGridViewRow>();
                    // Setting CurrentCell changes the selection, so the selected rows are captured
                    // first and re-selected afterwards when bRestoreSelection is true.
                    if (bRestoreSelection)
                    {
                        foreach (DataGridViewRow row in dataGridView.SelectedRows)
                        {
                            selectedRows.Add(row);
                        }
                    }
                    // Keeps the column of the current cell. With no current cell the jump lands on
                    // column 0.
                    int nCurrentCol = 0;
                    if (null != dataGridView.CurrentCell)
                    {
                        nCurrentCol = dataGridView.CurrentCell.ColumnIndex;
                    }
                    dataGridView.CurrentCell = dataGridView[nCurrentCol, nRowIndex];
                    foreach (DataGridViewRow row in selectedRows)
                    {
                        row.Selected = true;
                    }
                    if (null != DataView)
                    {
                        // Makes the view's active row match the grid's current row.
                        DataView.SelectActive(nRowIndex);
                    }
                    // Shows the column's help tooltip for editable cells that have one.
                    UpdateCellToolTip(dataGridView.CurrentCell.ColumnIndex, dataGridView.CurrentCell.RowIndex);
                }
            }
            catch (System.Exception __exception)
            {
                System.Diagnostics.Debug.WriteLine(__exception.Message);
            }
        }// JumpToRow

        /// <summary>
        /// Set the grid to match the selection criteria.
        /// </summary>
        protected void SearchSelect()
        {
            // Runs when the search-select link was clicked, called from Application_Idle. If the
            // entity's SelectSearch succeeds, the grid selection is rebuilt from the view's
            // selection and optionally zoomed.
            SuspendGridSelectionChangedEvent suspendGridSelectionChangedEvent = null;
            try
            {
                if (null == DataView)
                {
                    return;
                }
                IDataViewEntity idataViewEntity = DataView.IEntity;
                if (null == idataViewEntity)
                {
                    return;
                }
                // Returns false when the search produced no selection, and then the grid is left
                // untouched.
                bool ok = idataViewEntity.SelectSearch();
                if (ok)
                {

                    using (suspendGridSelectionChangedEvent = new SuspendGridSelectionChangedEvent(dataGridView, this))
                    {
                        // An applied filter button is reset and the row count reread, so the rows
                        // selected by the search can be shown. SetFilterButtonState may turn
                        // kInactive into kCanBeApplied when filter text remains.
                        if (FilterState.kApplied == m_currentFilterState)
                        {
                            SetFilterButtonState(FilterState.kInactive);
                            dataGridView.RowCount = DataView.GetCount();
                            UpdateTotalRowsControl();
                        }
                        SelectRowsFromDataView();
                        // Zooms only while the auto-zoom toolbar button is checked.
                        if (toolStripButtonZoomTo.Checked)
                        {
                            ZoomToSelectedRows();
                        }
                    }
                }
            }
            catch (System.Exception __exception)
            {
                System.Diagnostics.Debug.WriteLine(__exception.Message);
            }
        }// SearchSelect

        /// <summary>
        /// Show or hide menu right click menus entries based on dataview current state.
        /// The full control menu (survey points) or a restricted one.
        /// </summary>
        protected void SetMenuStripVisibility()
        {
            // Survey views get the full row menu, and their enabled states come from
            // UpdateSurveyMenuState. Every other view hides the survey items and enables the
            // remaining ones from the selection and row count.
            if ((null != DataView) && (null != DataView.ISurvey))
            {
                this.toolStripSeparator6.Visible = true;
                this.createPointRowMenuItem.Visible = true;
                this.createCoGoPointRowMenuItem.Visible = true;
                this.toolStripSeparator7.Visible = true;
                this.copyPointRowMenuItem.Visible = true;
                this.pastePointRowMenuItem.Visible = true;
                this.toolStripSeparator8.Visible = true;
                this.removePointRowMenuItem.Visible = true;
                this.deletePointRowMenuItem.Visible = true;
                this.toolStripSeparator9.Visible = true;
                this.UpdateSurveyMenuState();
            }
            else
            {
                this.toolStripSeparator6.Visible = false;
                this.createPointRowMenuItem.Visible = false;
                this.createCoGoPointRowMenuItem.Visible = false;
                this.toolStripSeparator7.Visible = false;
                this.copyPointRowMenuItem.Visible = false;
                this.pastePointRowMenuItem.Visible = false;
                this.toolStripSeparator8.Visible = false;
                this.removePointRowMenuItem.Visible = false;
                this.deletePointRowMenuItem.Visible = false;
                this.toolStripSeparator9.Visible = false;

                // GetSelectedIndexes scans every row and may show a progress dialog. A canceled
                // scan returns an empty list, which disables the selection-based items.
                List<int> aBitSet = new List<int>(GetSelectedIndexes());
                bool someSelected = (null != DataView) && (aBitSet.Count >= 1);
                // Zoom needs a view entity. Views without one cannot be zoomed even when rows are
                // selected.
                bool zoomToAvailible = (null != DataView) && (null != DataView.IEntity);
                this.zoomToRowContextMenuItem.Enabled = zoomToAvailible && someSelected;
                this.exportRowContextMenuItem.Enabled = someSelected;
                this.selectNoneRowContextMenuItem.Enabled = someSelected;
                bool atLeastOneRow = (null != DataView) && (null != dataGridView) && (dataGridView.RowCount > 0);
                this.selectAllRowContextMenuItem.Enabled = atLeastOneRow;
                this.selectRowContextMenuItem.Enabled = atLeastOneRow;
            }
        }

        /// <summary>
        /// Update survey enabled/disabled menus state according to
        /// the culent selection state.
        /// </summary>
        protected void UpdateSurveyMenuState()
        {
            // Disables every item first, so each item is enabled only when a check below passes.
            this.copyPointRowMenuItem.Enabled = false;
            this.pastePointRowMenuItem.Enabled = false;
            this.removePointRowMenuItem.Enabled = false;
            this.deletePointRowMenuItem.Enabled = false;
            this.zoomToRowContextMenuItem.Enabled = false;
            this.exportRowContextMenuItem.Enabled = false;
            this.createPointRowMenuItem.Enabled = false;
            this.createCoGoPointRowMenuItem.Enabled = false;
            this.selectNoneRowContextMenuItem.Enabled = false;
            this.selectAllRowContextMenuItem.Enabled = false;
            this.selectRowContextMenuItem.Enabled = false;

            if ((null != DataView) && (null != DataView.ISurvey))
            {
                DataGridViewEx dataGrid = this.dataGridView;
                if (null != dataGrid)
                {
                    List<int> aBitSet = null;
                    // An empty grid skips the selection scan and leaves aBitSet null, which keeps
                    // the selection-based items disabled.
                    if (dataGrid.Rows.Count > 0)
                    {
                        aBitSet = GetSelectedIndexes();
                    }
                    if (null != aBitSet)
                    {
                        if (aBitSet.Count >= 1)
                        {
                            // Zoom is enabled only for views that have an entity.
                            int codeZoomToScan = (null != DataView.IEntity) ? 1 : 0;
                            this.zoomToRowContextMenuItem.Enabled = ((byte)codeZoomToScan != 0); // zoom
                            this.exportRowContextMenuItem.Enabled = true; // export
                            this.selectNoneRowContextMenuItem.Enabled = true;
                        }
                        if (aBitSet.Count >= 1)
                        {
                            this.copyPointRowMenuItem.Enabled = true; // copy
                            // Remove depends on both a selection and the survey's own CanRemove.
                            // Paste depends only on CanPaste.
                            this.removePointRowMenuItem.Enabled = DataView.ISurvey.CanRemove; // remove
                        }
                    }
                    int codeForRow = (this.dataGridView.RowCount > 0) ? 1 : 0;
                    this.selectAllRowContextMenuItem.Enabled = ((byte)codeForRow != 0);
                    this.selectRowContextMenuItem.Enabled = ((byte)codeForRow != 0);
                    this.pastePointRowMenuItem.Enabled = DataView.ISurvey.CanPaste; // paste
                    // Creating and deleting points need a view that is not read-only, and delete
                    // also needs at least one selected row.
                    if (false == DataView.IsReadOnly())
                    {
                        this.createPointRowMenuItem.Enabled = true; // create pt
                        this.createCoGoPointRowMenuItem.Enabled = true; // create cogo pt
                        if ((null != aBitSet) && (aBitSet.Count >= 1))
                        {
                            this.deletePointRowMenuItem.Enabled = true; // delete pt
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Show or hide dropthrough menu selection based on dataview selection andr read/write state.
        /// </summary>
        protected void UpdateMenuDataGridCellState()
        {
            // Cut, paste and edit are disabled only when a view exists and cannot be made
            // writable. With no view the else branch enables them.
            if ((null != DataView) && (false == DataView.MakeWritable()))
            {
                cutCellContexMenuItem.Enabled = false;
                pasteCellContexMenuItem.Enabled = false;
                editCellContexMenuItem.Enabled = false;
            }
            else
            {
                cutCellContexMenuItem.Enabled = true;
                pasteCellContexMenuItem.Enabled = true;
                editCellContexMenuItem.Enabled = true;
            }
        }

        /// <summary>
        /// Build a list of selected rows index.
        /// </summary>
        protected List<int> GetSelectedIndexes()
        {
            // Returns the indexes of the selected rows in ascending order by scanning every row. A
            // progress dialog with a Cancel button is shown, and a canceled scan returns an empty
            // list.
            int nRow;
            List<int> aBitSet = new List<int>(1000);
            GridProgressIndicator pi = new GridProgressIndicator();
            using (GridProgressIndicator pi2 = pi)
            {
                pi2.ShowCancel = true;
                pi2.Start(GridUtil.GetGridResString("StringMapDataGridPaletteName"),
                          GridUtil.GetGridResString("StringProgressGettingSelected"), 2);

                int nNumRows = dataGridView.RowCount;
                nRow = 0;
                if (0 < nNumRows)
                {
                    do
                    {
                        // Checks for cancel only every 100 rows (nRow % 100 == 0), at rows 0, 100,
                        // 200 and so on, so the check costs little on large grids.
                        if (0 == (nRow - ((uint)nRow / 100 * 100)) && pi2.IsCanceled())
                        {
                            break;
                        }
                        // Reads the state through SharedRow(nRow).GetState(nRow), so the scan does
                        // not unshare rows, which keeps memory flat in virtual mode.
                        if (DataGridViewElementStates.Selected == (dataGridView.Rows.SharedRow(nRow).GetState(nRow) & DataGridViewElementStates.Selected))
                        {
                            aBitSet.Add(nRow);
                        }
                        nRow++;
                    } while (nRow < nNumRows);
                }
                // A cancel partway through discards the partial list, so callers never act on only
                // part of the selection.
                if (pi2.IsCanceled())
                {
                    aBitSet.Clear();
                }

                pi2.End();
            }

            return aBitSet;
        } // GetSelectedIndexes

        /// <summary>
        /// Update the selection set in the current data view.
        /// </summary>
        protected void UpdateSelectionStateFromSelectedRows()
        {
            // Pushes the grid's selected row indexes into the view's selection set. An empty or
            // canceled scan pushes an empty set.
            try
            {
                if (null != DataView)
                {
                    GridProgressIndicator pi = new GridProgressIndicator();
                    using (pi)
                    {
                        pi.Start(GridUtil.GetGridResString("StringMapDataGridPaletteName"),
                                 GridUtil.GetGridResString("StringProgressSelectingRows"), 2);

                        // Has its own progress dialog and also starts the one inside
                        // GetSelectedIndexes.
                        DataView.SelectSet(GetSelectedIndexes());
                        pi.End();
                    }
                }

            }
            catch (System.Exception __exception)
            {
                System.Diagnostics.Debug.WriteLine(__exception.Message);
            }
        }

        /// <summary>
        /// Update the grid selection set from the current data view.
        /// </summary>
        protected void SelectRowsFromDataView()
        {
            GridProgressIndicator pi;

            pi = null;
            // Needs rows and a view entity. Without them the grid selection is left as it is.
            if (dataGridView.RowCount >= 1 && null != DataView)
            {
                IDataViewEntity idataViewEntity = DataView.IEntity;
                if (null != idataViewEntity)
                {
                    using (SuspendGridSelectionChangedEvent suspendGridSelectionChangedEvent = new SuspendGridSelectionChangedEvent(dataGridView, this))
                    {
                        // With a view selection the grid is cleared and rebuilt from it. With
                        // none, the grid is only cleared and the labels are updated.
                        if (DataView.SelectCount() >= 1)
                        {
                            using (GridProgressIndicator pi2 = new GridProgressIndicator())
                            {
                                pi = pi2;
                                pi.ShowCancel = true;
                                pi.Start(GridUtil.GetGridResString("StringMapDataGridPaletteName"),
                                            GridUtil.GetGridResString("StringProgressSelectingDataTablePickfirst"), 2);

                                // Clears the grid first so rows no longer selected in the view do
                                // not stay selected.
                                SelectNone();
                                int nIndex = DataView.GetActiveIndex();
                                // Scrolls to the view's active row only when auto-scroll is on and
                                // an active index exists (-1 means none).
                                if ((toolStripButtonScrollTo.Checked) && (-1 != nIndex))
                                {
                                    JumpToRow(nIndex, false);
                                    UpdateCurrentRowControl();
                                    DeleteToolTips();
                                }
                                int nSelected = 0;
                                using (IEnumerator<int> enumerator = DataView.SelectEnumerator().GetEnumerator())
                                {
                                    while (enumerator.MoveNext())
                                    {
                                        int nRow = enumerator.Current;
                                        nSelected++;
                                        // Checks for cancel every 100 selected rows. For example,
                                        // 250 selected rows check after the 100th and the 200th.
                                        if ((0 == (nSelected - (nSelected / 100 * 100)))
                                            && (pi.IsCanceled()))
                                        {
                                            break;
                                        }
                                        dataGridView.Rows[nRow].Selected = true;
                                    }
                                }
                                // A canceled pass clears the grid rather than leaving a partial
                                // selection.
                                if (pi.IsCanceled())
                                {
                                    SelectNone();
                                }
                                pi.End();
                                UpdateTotalSelectRowsControl();
                            }
                        }
                        else
                        {
                            SelectNone();
                            UpdateTotalSelectRowsControl();
                            UpdateCurrentRowControl();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Select all the rows.
        /// </summary>
        protected void SelectAll()
        {
            // Does nothing on an empty grid. Selection events are not suspended, so
            // SelectionChanged pushes the full selection to the view.
            if (0 != dataGridView.Rows.Count)
            {
                WaitCursor waitCursor = null;
                using (WaitCursor waitCursor2 = new WaitCursor())
                {
                    waitCursor = waitCursor2;
                    try
                    {
                        dataGridView.SelectAll();
                    }
                    catch (System.Exception __exception)
                    {
                        System.Diagnostics.Debug.WriteLine(__exception.Message);
                    }
                }
            }
        }

        /// <summary>
        /// Remove the entire selection.
        /// </summary>
        protected void SelectNone()
        {
            WaitCursor waitCursor = null;
            using (WaitCursor waitCursor2 = new WaitCursor())
            {
                waitCursor = waitCursor2;
                try
                {
                    // Clears the selection when there is no current cell, and otherwise only sets
                    // the current cell to null.
                    if (null == dataGridView.CurrentCell)
                    {
                        dataGridView.ClearSelection();
                    }
                    else
                    {
                        dataGridView.CurrentCell = null;
                    }
                }
                catch (System.Exception __exception)
                {
                    System.Diagnostics.Debug.WriteLine(__exception.Message);
                }
            }
        }

        /// <summary>
        /// zoom to all the selcted rows.
        /// </summary>
        protected void ZoomToSelectedRows()
        {
            // Zoom is delegated to the view entity, which uses the view's own selection. Views
            // without an entity cannot zoom.
            if (null != DataView)
            {
                IDataViewEntity idataViewEntity = DataView.IEntity;
                if (null != idataViewEntity)
                {
                    idataViewEntity.ZoomToSelectedRows();
                }
            }
        }

        /// <summary>
        /// Scroll all the selected rows into view.
        /// </summary>
        protected void ScrollToSelectedRows()
        {

            int nNumRows;
            int nRow;

            // Finds only the first selected row and stops there. ScrollToRowList then scrolls to
            // it with the selection kept.
            List<int> aBitSet = new List<int>();
            nNumRows = dataGridView.RowCount;
            nRow = 0;
            if (0 < nNumRows)
            {
                do
                {

                    if (DataGridViewElementStates.Selected == (dataGridView.Rows.SharedRow(nRow).GetState(nRow) & DataGridViewElementStates.Selected))
                    {
                        aBitSet.Add(nRow);
                        break;
                    }
                    nRow++;

                } while (nRow < nNumRows);
            }
            ScrollToRowList(aBitSet, true);
        }

        /// <summary>
        /// Scroll to the fist row in the given set.
        /// </summary>
        protected void ScrollToRowList(List<int> rdictRowList, bool bRestoreSelection)
        {
            // Uses only the first entry of the list. For example, [7, 2] jumps to row 7.
            if (rdictRowList.Count != 0)
            {
                try
                {
                    using (List<int>.Enumerator enumerator = rdictRowList.GetEnumerator())
                    {
                        if (enumerator.MoveNext())
                        {
                            int nRow = enumerator.Current;
                            JumpToRow(nRow, bRestoreSelection);
                        }
                    }
                    // Rewrites the row number box after the jump, with its TextChanged handler
                    // suspended.
                    UpdateCurrentRowControl();
                }
                catch (System.Exception __exception)
                {
                    System.Diagnostics.Debug.WriteLine(__exception.Message);
                }
            }
        }

        /// <summary>
        /// Change the look of the filter button to follow the filter state.
        /// </summary>
        private void SetFilterButtonState(FilterState filterState)
        {
            // Updates the Find button's image, text and tooltip for the given state and records
            // that state. The Checked look always follows whether the view really has a filter
            // set.
            try
            {
                if (null != DataView)
                {
                    // kInactive is turned into kCanBeApplied while filter text remains, so
                    // clearing a filter with text still typed leaves the button ready to apply it
                    // again.
                    if (FilterState.kInactive == filterState &&
                        (false == string.IsNullOrEmpty(m_filterComboValue)))
                    {
                        filterState = FilterState.kCanBeApplied;
                    }
                }
                switch (filterState)
                {
                    case FilterState.kInactive:
                        {
                            Icon innactiveIcon = GetResIcon("query");
                            toolStripButtonFind.Image = innactiveIcon.ToBitmap();
                            toolStripButtonFind.Text = GetResString("toolStripButtonFind.Text");
                            toolStripButtonFind.ToolTipText = GetResString("toolStripButtonFind.ToolTipText");
                        }
                        break;
                    case FilterState.kCanBeApplied:
                        {
                            Icon activeIcon = GetResIcon("query");
                            toolStripButtonFind.Image = activeIcon.ToBitmap();
                            toolStripButtonFind.Text = GetResString("toolStripButtonFind.Text");
                            toolStripButtonFind.ToolTipText = GetResString("toolStripButtonFind.ToolTipText");
                        }
                        break;
                    case FilterState.kApplied:
                        {
                            // Only the applied state uses the image list, with its
                            // remove_find_filter image. The other two states use the same query
                            // icon.
                            toolStripButtonFind.Image = imageListFilter.Images["remove_find_filter"];
                            toolStripButtonFind.Text = GetResString("StringClearFilter");
                            toolStripButtonFind.ToolTipText = GetResString("StringClearFilterTooltip");
                        }
                        break;
                }

                // Stored after the possible promotion, so the Find button and TextUpdate see the
                // state actually shown.
                m_currentFilterState = filterState;
                if (null != DataView)
                {
                    // The Checked look follows the view, not filterState. A button set to kApplied
                    // while the view has no filter is not shown checked.
                    toolStripButtonFind.Checked = DataView.IsPropertyFilterSet;
                }
                else
                {
                    toolStripButtonFind.Checked = false;
                }
            }
            catch (System.Exception __exception)
            {
                System.Diagnostics.Debug.WriteLine(__exception.Message);
            }
        } // SetFilterButtonState

        /// <summary>
        /// Apply a new filter.
        /// </summary>
        protected void ApplyFilter()
        {
            // Applies m_filterComboValue as the view's property filter and rebuilds the rows.
            // CellValueNeeded is detached while the rows are cleared and the query rebuilt.
            SuspendGridCellValueNeeded suspendGridCellValueNeeded;
            WaitCursor waitCursor = null;
            suspendGridCellValueNeeded = null;
            try
            {
                if (null != DataView)
                {
                    using (WaitCursor waitCursor2 = new WaitCursor())
                    {
                        waitCursor = waitCursor2;
                        using (suspendGridCellValueNeeded = new SuspendGridCellValueNeeded(dataGridView, this))
                        {
                            // Rows are cleared before the query changes, so the grid never asks
                            // for row indexes the new query no longer has.
                            dataGridView.Rows.Clear();
                            // The property searched is set separately through FilterPropertyName
                            // by the find combo. An empty name came from choosing the first combo
                            // item.
                            DataView.FilterPropertyValue = m_filterComboValue;
                            DataView.UpdateQuery();
                            SetFilterButtonState(FilterState.kApplied);
                            ResetRows();
                        }

                    }
                }
            }
            catch (System.Exception __exception)
            {
                System.Diagnostics.Debug.WriteLine(__exception.Message);
            }
        } // ApplyFilter

        /// <summary>
        /// Remove a previouly filter.
        /// </summary>
        protected void RemoveFilter()
        {
            // Clears the view's property filter and rebuilds the rows. It does nothing unless a
            // filter is actually set on the view.
            SuspendGridCellValueNeeded suspendGridCellValueNeeded;
            WaitCursor waitCursor = null;
            suspendGridCellValueNeeded = null;
            System.Exception exception = null;
            try
            {
                if ((DataView != null) && DataView.IsPropertyFilterSet)
                {
                    using (WaitCursor waitCursor2 = new WaitCursor())
                    {
                        waitCursor = waitCursor2;
                        using (suspendGridCellValueNeeded = new SuspendGridCellValueNeeded(dataGridView, this))
                        {
                            dataGridView.Rows.Clear();
                            DataView.FilterPropertyValue = string.Empty;
                            DataView.UpdateQuery();
                            // Set before ResetRows, so the total row count is captured again now
                            // that no filter is set.
                            SetFilterButtonState(FilterState.kInactive);
                            ResetRows();
                        }

                    }
                }
            }
            catch (System.Exception __exception)
            {
                exception = (System.Exception)__exception;
                System.Diagnostics.Debug.WriteLine(exception.Message);
            }

        } // RemoveFilter

        /// <summary>
        /// Read-only access to the state last recorded by SetFilterButtonState.
        /// </summary>
        private FilterState CurrentFilterState
        {
            get
            {
                return m_currentFilterState;
            }
        }

        /// <summary>
        /// Open the help file and jump to the indicated page.
        /// </summary>
        protected void Help()
        {
            // Opens the help topic keyed by data_grid in the host application's help.
            Autodesk.AutoCAD.ApplicationServices.Application.InvokeHelp("", "data_grid");
        }

        /// <summary>
        /// Set new ordering of rows based on whatever the user has selected.
        /// </summary>
        protected void OrderRows(string[] strNames, bool bAscending, bool byStatus)
        {
            // Sorts through the view, then rebuilds the rows. CellValueNeeded is detached while
            // the rows are cleared, and the rows are reset even when there is no view.
            SuspendGridCellValueNeeded suspendGridCellValueNeeded;
            WaitCursor waitCursor = null;
            suspendGridCellValueNeeded = null;
            try
            {
                using (WaitCursor waitCursor2 = new WaitCursor())
                {
                    waitCursor = waitCursor2;
                    using (suspendGridCellValueNeeded = new SuspendGridCellValueNeeded(dataGridView, this))
                    {
                        dataGridView.Rows.Clear();
                        if (null != DataView)
                        {
                            // byStatus asks the view to order by row status, with strNames as the
                            // other ordering names.
                            DataView.SetOrderBy(strNames, bAscending, byStatus);
                            DataView.UpdateQuery();
                        }
                        ResetRows();
                    }
                }
            }
            catch (System.Exception __exception)
            {
                System.Diagnostics.Debug.WriteLine(__exception.Message);
            }
        } // OrderRows

        /// <summary>
        /// Single-column form, used by header clicks.
        /// </summary>
        protected void OrderRows(string strColumnName, bool bAscending, bool byStatus)
        {
            string[] namesArray = { strColumnName };
            OrderRows(namesArray, bAscending, byStatus);
        } // OrderRows

        /// <summary>
        /// Created on first use with the base name of the form's resources, taken from the assembly
        /// that contains the runtime type.
        /// </summary>
        protected System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (null == m_pResourceManager)
                {
                    m_pResourceManager = new ResourceManager("Autodesk.Gis.Map.DataGrid.UI.GridForm",
                                                                this.GetType().Assembly);
                }
                return m_pResourceManager;
            }
        }

        /// <summary>
        /// No default is set here, so GetString falls back to the current UI culture until a value
        /// is assigned.
        /// </summary>
        protected CultureInfo CultureInfo
        {
            get
            {
                return m_pCultureInfo;
            }
            set
            {
                m_pCultureInfo = value;
            }
        }

        /// <summary>
        /// Set the data view to none on form loading and avoid to load it
        /// at each time a palette dock operation is performed.
        /// </summary>
        /// <param name="e"> Event that caused the call</param>
        protected override void OnLoad(EventArgs e)
        {
            // The control starts with no view. Both grid handler groups are detached while the
            // view is cleared, so no selection or value events fire during loading.
            SuspendGridCellValueNeeded suspendGridCellValueNeeded;
            using (SuspendGridSelectionChangedEvent suspendGridSelectionChangedEvent = new SuspendGridSelectionChangedEvent(dataGridView, this))
            {
                using (suspendGridCellValueNeeded = new SuspendGridCellValueNeeded(dataGridView, this))
                {
                    DataView = null;
                }
            }
        } // OnLoad

        /// <summary>
        /// Clean up ressources.
        /// </summary>
        protected override void OnHandleDestroyed(EventArgs e)
        {
            // Releases the same things as ReleaseResources in the designer half, and also nulls
            // them, so a later Dispose does not dispose them again.
            UnRegisterIdle(this);
            if (components != null)
            {
                components.Dispose();
                components = null;
            }
            if (null != m_rDataView)
            {
                IDisposable obj = m_rDataView as IDisposable;
                if (null != obj)
                {
                    obj.Dispose();
                }
                // Nulling the backing field directly skips the DataView setter.
                m_rDataView = null;
            }
        } // OnHandleDestroyed()

        /// <summary>
        /// Apply the new selected data to grid and toolbar.
        /// </summary>
        private void toolStripComboBoxData_DropDownClosed(object sender, System.EventArgs e)
        {
            // Installs the data item picked in the combo, but only when it differs from the
            // current view's name. Picking the shown item again does nothing.
            PaletteSet palette = m_ps;
            if (null != palette)
            {
                // AutoRollUp is restored only if it was on when the list opened, since only then
                // did the DropDown handler switch it off.
                if (m_bAutoRollupOverride)
                {
                    palette.AutoRollUp = true;
                }
                try
                {
                    if (null != m_pDocumentStorage)
                    {
                        QualifiedDataName name = toolStripComboBoxData.SelectedItem;
                        if (null != name)
                        {
                            if ((null == DataView) || (false == DataView.DataName.Equals(name)))
                            {
                                IDataView dataView = m_pDocumentStorage.CreateDataView(name);
                                if (null != dataView)
                                {
                                    // The new view is created first and the old one cleared just
                                    // before the new one is installed, so a failed creation leaves
                                    // the old view in place.
                                    DataView = null;
                                    DataView = dataView;
                                }
                            }
                        }
                    }
                }
                catch (System.Exception __exception)
                {
                    System.Diagnostics.Debug.WriteLine(__exception.Message);
                }
            }
        }

        /// For current palette site instance to not roll-up since we will be displaying a child window
        private void toolStripComboBoxData_DropDown(object sender, System.EventArgs e)
        {
            // Saves AutoRollUp and switches it off while the list is open. The closing handler
            // turns it back on.
            PaletteSet palette = m_ps;
            if (null != palette)
            {
                m_bAutoRollupOverride = palette.AutoRollUp;
                if (m_bAutoRollupOverride)
                {
                    m_ps.AutoRollUp = false;
                }
            }
        }

        /// <summary>
        /// Set cell selection, dataview selection and current cell from the
        /// new value of the editable row index.
        /// </summary>
        private void toolStripTextBoxRow_TextChanged(object sender, System.EventArgs e)
        {
            // Jumps to the 1-based row typed in the box, clamped to the grid. Bad input restores
            // the box from the current row.
            try
            {
                if (false == string.IsNullOrEmpty(toolStripTextBoxRow.Text))
                {
                    // Int32.Parse throws FormatException or OverflowException on text such as
                    // "abc". Both derive from SystemException and are caught below.
                    int new_index = Int32.Parse(toolStripTextBoxRow.Text) - 1;
                    int rowIndex = new_index;

                    // Clamps the index. For example, "0" gives -1, which becomes 0, and "999" in a
                    // 50-row grid gives 998, which becomes 49.
                    if (rowIndex < 0)
                    {
                        rowIndex = 0;
                    }
                    else if (rowIndex > dataGridView.Rows.Count - 1)
                    {
                        rowIndex = dataGridView.Rows.Count - 1;
                    }
                    JumpToRow(rowIndex, true);
                    // The box is rewritten only when clamping changed the row. For example, "0"
                    // becomes "1".
                    if (rowIndex != new_index)
                    {
                        UpdateCurrentRowControl();
                    }
                }
            }
            catch (System.SystemException)
            {
                UpdateCurrentRowControl();
            }
        }

        /// <summary>
        /// Update sync state for zomming to selected rows.
        /// </summary>
        private void toolStripButtonZoomTo_CheckedChanged(object sender, System.EventArgs e)
        {
            // Checking the button zooms to the current selection at once. Unchecking only stops
            // later zooms.
            if (toolStripButtonZoomTo.Checked)
            {
                ZoomToSelectedRows();
            }
        }

        /// <summary>
        /// Scroll to selected rows if checked.
        /// </summary>
        private void toolStripButtonScrollTo_CheckedChanged(object sender, System.EventArgs e)
        {
            // Checking the button scrolls to the first selected row at once, under a wait cursor.
            using (WaitCursor waitCursor = new WaitCursor())
            {
                if (toolStripButtonScrollTo.Checked)
                {
                    ScrollToSelectedRows();
                }
            }
        }

        /// <summary>
        /// Tell the help system we want more infos.
        /// </summary>
        private void toolStripButtonHelp_Click(object sender, System.EventArgs e)
        {
            Help();
        }

        /// <summary>
        /// Update state of pulldown menu selections.
        /// </summary>
        private void toolStripSplitButtonOptions_Opening(object sender, System.EventArgs e)
        {
            // Export, select none and zoom start disabled and are enabled only when rows are
            // selected. Select all is enabled whenever a view exists.
            exportToolStripMenuItem.Enabled = false;
            selectAllToolStripMenuItem.Enabled = false;
            selectNoneToolStripMenuItem.Enabled = false;
            zoomToToolStripMenuItem.Enabled = false;
            if (null == DataView)
            {
                showInMapExplorerToolStripMenuItem.Visible = false;
                createExtendedPropertiesToolStripMenuItem.Visible = false;
                manageExtendedPropertiesToolStripMenuItem.Visible = false;
                manageCalculationToolStripMenuItem.Visible = false;
                createCalculationToolStripMenuItem.Visible = false;
                secondToolStripSeparator.Visible = false;
                splitMergeRulesToolStripMenuItem.Visible = false;
                thirdToolStripSeparator.Visible = false;
            }
            else
            {
                bool hasEntity = (null != DataView.IEntity);
                // The full selection scan runs each time the menu opens, and its progress dialog
                // may show.
                List<int> aBitSet = GetSelectedIndexes();
                if ((null != aBitSet) && (aBitSet.Count >= 1))
                {
                    exportToolStripMenuItem.Enabled = true;
                    selectNoneToolStripMenuItem.Enabled = true;
                    zoomToToolStripMenuItem.Enabled = hasEntity;
                }
                selectAllToolStripMenuItem.Enabled = true;
                // This item stays hidden both with and without a view.
                showInMapExplorerToolStripMenuItem.Visible = false;
                bool hasJoin = DataView.HasJoin;
                bool hasCalculation = Storage.HasExtensionWithCalculation(DataView);
                bool hasExtension = DataView.HasExtension;
                // Create is offered only for entity views without a join. Manage needs an entity,
                // an extension and a join.
                createExtendedPropertiesToolStripMenuItem.Visible = hasEntity && !hasJoin;
                manageExtendedPropertiesToolStripMenuItem.Visible = (hasEntity && (hasExtension) && hasJoin);
                // The calculation items are split on whether the view already has a calculation:
                // manage when it does, create when it does not.
                manageCalculationToolStripMenuItem.Visible = (hasEntity && (hasExtension) && hasCalculation);
                createCalculationToolStripMenuItem.Visible = (hasEntity && (!hasCalculation));
                secondToolStripSeparator.Visible = (hasEntity || hasExtension);
                splitMergeRulesToolStripMenuItem.Visible = true;
                thirdToolStripSeparator.Visible = true;
            }
            // Runs with and without a view, and storage decides whether the extension items are
            // enabled. Storage is used even when DataView is null.
            bool canBeChanged = Storage.CanExtensionBeChanged(DataView);
            createExtendedPropertiesToolStripMenuItem.Enabled = canBeChanged;
            createCalculationToolStripMenuItem.Enabled = canBeChanged;
            manageExtendedPropertiesToolStripMenuItem.Enabled = canBeChanged;
            manageCalculationToolStripMenuItem.Enabled = canBeChanged;
        }

        /// <summary>
        /// Override find selection change from user selection in dropdown box or manual selection.
        /// </summary>
        private void toolStripComboBoxFind_SelectionChangeCommitted(object sender, System.EventArgs e)
        {
            // Sets which property the find text is matched against. Index 0 means no property
            // name, and any other item names the property. An applied filter is applied again with
            // the new property.
            string nullString = null;
            SuspendGridSelectionChangedEvent suspendGridSelectionChangedEvent = null;
            System.Exception exception = null;
            try
            {
                // Set before any early return, so the next Paint puts the typed filter text back
                // over the item text the combo just showed.
                m_bEventTextChangedByDropDown = true;
                if (-1 == toolStripComboBoxFind.ComboBox.SelectedIndex)
                {
                    return;
                }
                if (null == DataView)
                {
                    return;
                }
                // The first item gives an empty property name and the plain Find label. Any other
                // item names the column in the label.
                if (0 == toolStripComboBoxFind.ComboBox.SelectedIndex)
                {
                    DataView.FilterPropertyName = string.Empty;
                    toolStripLabelFind.Text = ResourceManager.GetString("StringFilterFind", CultureInfo);
                }
                else
                {
                    DataView.FilterPropertyName = (string)toolStripComboBoxFind.ComboBox.SelectedItem;
                    nullString = ResourceManager.GetString("StringFilterFindColumn", CultureInfo);
                    toolStripLabelFind.Text = String.Format(nullString, DataView.FilterPropertyName);
                }
                // Only an active filter is rebuilt. A filter that is merely ready waits for Enter
                // or the Find button.
                if (false == string.IsNullOrEmpty(m_filterComboValue) &&
                    (FilterState.kApplied == m_currentFilterState))
                {
                    using (SuspendGridSelectionChangedEvent suspendGridSelectionChangedEvent2 = new SuspendGridSelectionChangedEvent(dataGridView, this))
                    {
                        suspendGridSelectionChangedEvent = suspendGridSelectionChangedEvent2;
                        ApplyFilter();
                    }
                }
            }
            catch (System.Exception __exception)
            {
                exception = __exception;
                System.Diagnostics.Debug.WriteLine(exception.Message);
            }
        }

        /// <summary>
        /// Update labelfind tooltip with latest string set in the combowindow.
        /// </summary>
        private void toolStripComboBoxFind_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
        {
            // Puts the stored filter text back once after an item was picked, because picking an
            // item replaces the combo text.
            if (m_bEventTextChangedByDropDown)
            {
                m_bEventTextChangedByDropDown = false;
                toolStripComboBoxFind.ComboBox.Text = m_filterComboValue;
            }
        }

        /// <summary>
        /// Update find from manually entered result.
        /// </summary>
        private void toolStripComboBoxFind_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            // Enter in the find box applies the typed text as a filter, or removes the filter when
            // the text is empty. Selection events are detached meanwhile.
            SuspendGridSelectionChangedEvent suspendGridSelectionChangedEvent = null;
            try
            {
                using (SuspendGridSelectionChangedEvent suspendGridSelectionChangedEvent2 = new SuspendGridSelectionChangedEvent(dataGridView, this))
                {
                    suspendGridSelectionChangedEvent = suspendGridSelectionChangedEvent2;
                    if (Keys.Return == e.KeyCode)
                    {
                        // An Enter that closed the drop-down list is consumed here instead of
                        // filtering.
                        if (false == m_bComboFindEnterPressedOnDropDown)
                        {
                            if (null == DataView)
                            {
                                return;
                            }
                            if (string.IsNullOrEmpty(m_filterComboValue))
                            {
                                RemoveFilter();
                            }
                            else
                            {
                                ApplyFilter();
                            }
                        }
                        else
                        {
                            m_bComboFindEnterPressedOnDropDown = false;
                        }
                    }
                }
            }
            catch (System.Exception __exception)
            {
                System.Diagnostics.Debug.WriteLine(__exception.Message);
            }
        }

        /// <summary>
        /// Check if return key was used.
        /// </summary>
        private void toolStripComboBoxFind_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            // Records Enter only while the list is open, so the matching KeyUp can tell that it
            // closed the list.
            try
            {
                if ((Keys.Return == e.KeyCode) &&
                    toolStripComboBoxFind.ComboBox.DroppedDown)
                {
                    m_bComboFindEnterPressedOnDropDown = true;
                }
            }
            catch (System.Exception __exception)
            {
                System.Diagnostics.Debug.WriteLine(__exception.Message);
            }
        }

        /// <summary>
        /// Each text change updates m_filterComboValue. An applied filter is removed at once, and
        /// the button shows whether the new text can be applied.
        /// </summary>
        private void toolStripComboBoxFind_TextUpdate(object sender, System.EventArgs e)
        {
            string text = toolStripComboBoxFind.ComboBox.Text;
            if (false == text.Equals(m_filterComboValue))
            {
                m_filterComboValue = text;
                // Any edit to the text drops an applied filter, so the rows shown never belong to
                // text that is no longer in the box.
                if (FilterState.kApplied == m_currentFilterState)
                {
                    RemoveFilter();
                }
                if (string.IsNullOrEmpty(m_filterComboValue))
                {
                    SetFilterButtonState(FilterState.kInactive);
                }
                else
                {
                    SetFilterButtonState(FilterState.kCanBeApplied);
                }
            }
        }

        /// <summary>
        /// While the find list is open the palette keeps focus, and the closing handler releases it
        /// again.
        /// </summary>
        private void toolStripComboBoxFind_DropDown(object sender, System.EventArgs e)
        {
            PaletteSet palette = m_ps;
            if (null != palette)
            {
                palette.KeepFocus = true;
            }
        }

        private void toolStripComboBoxFind_DropDownClosed(object sender, System.EventArgs e)
        {
            PaletteSet palette = m_ps;
            if (null != palette)
            {
                palette.KeepFocus = false;
            }
        }

        /// <summary>
        /// Apply or remove a filter.
        /// </summary>
        private void toolStripButtonFind_Click(object sender, System.EventArgs e)
        {
            // Toggles the filter: applied means remove and ready means apply. kInactive does
            // nothing.
            using (SuspendGridSelectionChangedEvent suspendGridSelectionChangedEvent = new SuspendGridSelectionChangedEvent(dataGridView, this))
            {
                if (FilterState.kApplied == CurrentFilterState)
                {
                    RemoveFilter();
                }
                else if (FilterState.kCanBeApplied == CurrentFilterState)
                {
                    ApplyFilter();
                }
            }
        }

        /// <summary>
        /// Tell the system we want to do a new select.
        /// </summary>
        private void toolStripLabelSearchSelect_Click(object sender, System.EventArgs e)
        {
            // Only sets the flag. SearchSelect runs on the next idle, from Application_Idle.
            m_bDoSearchSelect = true;
        }

        /// <summary>
        /// Simulate zoom click on zoom to button.
        /// </summary>
        private void zoomToToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
            ZoomToSelectedRows();
        }

        /// <summary>
        /// Simulate export click on export to button.
        /// </summary>
        private void exportToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
            ExportSelectionToCsv();
        }

        /// <summary>
        /// Select all the rows.
        /// </summary>
        private void selectAllToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
            SelectAll();
        }

        /// <summary>
        /// Update the selection by unselecting all the rows.
        /// </summary>
        private void selectNoneToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
            SelectNone();
        }

        /// <summary>
        /// Add a 'join' or an 'extension' into this dataview.
        /// </summary>
        private void createExtendedPropertiesToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
            // Storage prompts the user. The grid is not rebuilt here.
            Storage.PromptCreateExtension(DataView);
        }

        /// <summary>
        /// Remove an extended properties.
        /// </summary>
        private void manageExtendedPropertiesToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
            Storage.PromptManageExtension(DataView);
        }

        private void manageCalculationToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
            // Calls the same storage prompt as the extended-properties manage item.
            Storage.PromptManageExtension(DataView);
        }

        /// <summary>
        /// Create an extension with calculation.
        /// </summary>
        private void createCalculationToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
            Storage.PromptCreateCalculation(DataView);
        }

        /// <summary>
        /// Tell the map explorer to select this layer.
        /// </summary>
        private void showInMapExplorerToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
            System.Windows.Forms.MessageBox.Show("showInMapExplorerToolStripMenuItem_Click not implemented yet");
        }

        /// <summary>
        /// Tell the grid to show the split/merge rules.
        /// </summary>
        private void splitMergeRulesToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
            // Split and merge rules are refused on views with a join, with a warning instead of
            // the storage prompt.
            if (DataView.HasJoin)
            {
                System.Windows.Forms.MessageBox.Show(GetResString("SplitMergeOnJoinedLayer"),
                              GetResString("SplitMergeOnJoinedLayerTitle"), MessageBoxButtons.OK,
                              MessageBoxIcon.Warning);
            }
            else
            {
                Storage.PromptSplitMerge(DataView);
            }
        }

        /// <summary>
        /// Help menu simulation.
        /// </summary>
        private void helpToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
            Help();
        }

        /// <summary>
        /// Gotten cell value at the given row column.
        /// </summary>
        private void dataGridView_CellValueNeeded(object sender, System.Windows.Forms.DataGridViewCellValueEventArgs e)
        {
            // Supplies virtual-mode cell values from the view by row index and column Name.
            // Nothing is supplied while a reload is pending, and errors become a cell tooltip and
            // a popup.
            if (false == m_bNeedDataViewReload)
            {
                try
                {
                    // Rows past the view's count get no value, which can happen when RowCount is
                    // larger than the new query's count before a reset.
                    if (null != DataView && (e.RowIndex < DataView.GetCount()))
                    {
                        object value = DataView.GetPropertyValue(e.RowIndex,
                                                                            dataGridView.Columns[e.ColumnIndex].Name);
                        e.Value = value;
                        // Marks read-only values per cell. Indexing Rows[...] here unshares that
                        // row, and only read-only rows pay that cost.
                        if (DataView.GetPropertyValueReadOnly(e.RowIndex,
                                                                        dataGridView.Columns[e.ColumnIndex].Name))
                        {
                            dataGridView.Rows[e.RowIndex].Cells[e.ColumnIndex].ReadOnly = true;
                        }
                    }
                }
                catch (System.Exception __exception)
                {
                    System.Exception exception = __exception;
                    // The error text stored on the cell also makes RowPostPaint draw a red frame
                    // around it.
                    UpdateCellToolTipText(e.ColumnIndex, e.RowIndex, GetResString("toolTipTextError") + exception.Message);
                    UpdateToolTips(GetResString("toolTipTextError") + exception.Message, true);
                }
            }
        }

        /// <summary>
        /// Set a flag if cell edit not supported.
        /// </summary>
        private void dataGridView_CellBeginEdit(object sender, System.Windows.Forms.DataGridViewCellCancelEventArgs e)
        {
            // Refuses edits on rows the view reports as deleted, and clears the cell's error
            // tooltip when an edit starts.
            if (null != DataView)
            {
                if (DataView.IsDeleted(e.RowIndex))
                {
                    // Editing of deleted cells not allowed
                    e.Cancel = true;
                }
                dataGridView[e.ColumnIndex, e.RowIndex].ToolTipText = string.Empty;
            }
        }

        /// <summary>
        /// Set the deleted rows to italic type.
        /// </summary>
        /// <param name="sender"> DataGridView</param>
        /// <param name="e"> DataGridViewCellFormatting event args containing info on new value</param>
        private void dataGridView_CellFormatting(object sender, System.Windows.Forms.DataGridViewCellFormattingEventArgs e)
        {

            // Null values and deleted rows are drawn in italics, and deleted rows also get a faded
            // text color.
            if (false == m_bNeedDataViewReload)
            {
                try
                {
                    if (null != DataView)
                    {
                        bool bDeleted = DataView.IsDeleted(e.RowIndex) ? true : false;
                        // All italic is used to signal Null
                        if (null == e.Value || bDeleted)
                        {
                            e.CellStyle.Font = new Font(e.CellStyle.Font, FontStyle.Italic);
                            if (bDeleted)
                            {
                                Color color1 = e.CellStyle.BackColor;
                                Color color2 = e.CellStyle.ForeColor;
                                // Moves the text color 70% of the way toward the background. For
                                // example, black on white gives 0 + 255 × 0.7 = 178.5, truncated
                                // to 178, a mid gray.
                                Color color3 = ColorBetween(color2, color1, 0.7f);
                                e.CellStyle.ForeColor = color3;
                            }
                        }
                    }

                }
                catch (System.Exception __exception)
                {
                    System.Exception exception = __exception;
                    UpdateCellToolTipText(e.ColumnIndex, e.RowIndex, GetResString("toolTipTextError") + exception.Message);
                    UpdateToolTips(GetResString("toolTipTextError") + exception.Message, true);
                }
            }
        }

        /// <summary>
        /// Tell the DataView it that selection changed.
        /// </summary>
        private void dataGridView_SelectionChanged(object sender, EventArgs e)
        {
            // Pushes the grid selection into the view, updates labels and the active row, and
            // zooms if auto-zoom is on. The handler detaches itself while it runs, so its own
            // selection changes do not re-enter it.
            using (WaitCursor waitCursor = new WaitCursor())
            {
                using (SuspendGridSelectionChangedEvent suspendGridSelectionChangedEvent = new SuspendGridSelectionChangedEvent(dataGridView, this))
                {
                    try
                    {
                        // A full selection with no current cell (for example after selecting all
                        // from the header) gets cell [0,0] as current. Setting it can change the
                        // selection, so SelectAll is called again after it.
                        if ((dataGridView.CurrentCell == null) && (dataGridView.AreAllCellsSelected(true)))
                        {
                            dataGridView.CurrentCell = dataGridView[0, 0];
                            // force full selection set to file to avoid bug with 
                            // right click + control then left click selection
                            dataGridView.SelectAll();
                        }
                        // Scans every row and sends the selected indexes to the view, with
                        // progress shown.
                        UpdateSelectionStateFromSelectedRows();
                        UpdateTotalSelectRowsControl();
                        if (null != DataView)
                        {
                            Point dataCell = dataGridView.CurrentCellAddress;
                            // The current cell row becomes the view's active row.
                            // CurrentCellAddress is (-1,-1) when no cell is current.
                            DataView.SelectActive(dataCell.Y);
                        }
                        UpdateCurrentRowControl();
                        if (toolStripButtonZoomTo.Checked)
                        {
                            ZoomToSelectedRows();
                        }
                    }
                    catch (System.Exception __exception)
                    {
                        System.Diagnostics.Debug.WriteLine(__exception.Message);
                    }
                }
            }
        }

        /// <summary>
        /// update the dataview active cell pointer and row editable row number.
        /// After calculation and updates.
        /// </summary>
        private void dataGridView_CurrentCellChanged(object sender, EventArgs e)
        {
            try
            {
                // Keeps the view's active row and the row number box in step with the current
                // cell, then shows the help tooltip of its column.
                if (null != DataView)
                {
                    Point dataCell = dataGridView.CurrentCellAddress;
                    DataView.SelectActive(dataCell.Y);
                }
                UpdateCurrentRowControl();
                int dataRow = dataGridView.CurrentCell.RowIndex;
                UpdateCellToolTip(dataGridView.CurrentCell.ColumnIndex, dataRow);
            }
            catch (System.Exception __exception)
            {
                System.Diagnostics.Debug.WriteLine(__exception.Message);
            }
        }

        /// <summary>
        /// Workaround to select click on header, if select current cell when none is selected.
        /// </summary>
        private void dataGridView_CellMouseDown(object sender, DataGridViewCellMouseEventArgs e)
        {
            // A header click with no current cell makes the first displayed cell current, with
            // selection events detached. A data cell click shows the column tooltip while editing,
            // and otherwise closes any tooltip.
            SuspendGridSelectionChangedEvent suspendGridSelectionChangedEvent = null;
            if (false == m_bNeedDataViewReload)
            {
                // RowIndex -1 means a column header was clicked.
                if ((-1 == e.RowIndex) && (null == dataGridView.CurrentCell))
                {
                    using (suspendGridSelectionChangedEvent = new SuspendGridSelectionChangedEvent(dataGridView, this))
                    {
                        dataGridView.CurrentCell = dataGridView.FirstDisplayedCell;
                    }
                }
                else if ((e.RowIndex != -1) && (e.ColumnIndex != -1))
                {
                    // While editing, an editable cell whose column template has tooltip text shows
                    // that text.
                    if (true == dataGridView.IsCurrentCellInEditMode)
                    {
                        if (!DataView.GetPropertyValueReadOnly(e.RowIndex,
                                                                dataGridView.Columns[e.ColumnIndex].Name) &&
                            !string.IsNullOrEmpty(dataGridView.Columns[e.ColumnIndex].CellTemplate.ToolTipText))
                        {
                            UpdateToolTips(dataGridView.Columns[e.ColumnIndex].CellTemplate.ToolTipText, true);
                        }
                    }
                    else
                    {
                        DeleteToolTips();
                    }
                }
            }
        }

        /// <summary>
        /// Sort all by progress or status when you click the top left corner button.
        /// </summary>
        private void dataGridView_TopLeftHeaderCellMouseDown(object sender, DataGridViewCellMouseEventArgs e)
        {
            SuspendGridSelectionChangedEvent suspendGridSelectionChangedEvent = null;
            // Status sort is offered only while the view has checked-out rows. Otherwise a click
            // on the top-left header does nothing.
            if ((null != DataView) && (DataView.GetCheckedOutCount() > 0))
            {
                using (SuspendGridSelectionChangedEvent suspendGridSelectionChangedEvent2 = new SuspendGridSelectionChangedEvent(dataGridView, this))
                {
                    suspendGridSelectionChangedEvent = suspendGridSelectionChangedEvent2;
                    try
                    {
                        string[] names = null;
                        // The sorted column's name goes along as the other ordering name. Its
                        // glyph is cleared, unless a status sort already cleared it.
                        if (null != m_pSortedColumn)
                        {
                            if (false == m_bSortByStatus)
                            {
                                m_pSortedColumn.HeaderCell.SortGlyphDirection = System.Windows.Forms.SortOrder.None;
                            }
                            names = new string[] { m_pSortedColumn.HeaderText };
                        }
                        // Repeated clicks alternate the direction. A first click, coming after a
                        // column sort, starts with Descending.
                        if (m_bSortByStatus)
                        {
                            SortOrder dirty_sortOrder = m_sortOrder;
                            if (SortOrder.Ascending == dirty_sortOrder)
                            {
                                m_sortOrder = SortOrder.Descending;
                            }
                            else if (SortOrder.Descending == dirty_sortOrder)
                            {
                                m_sortOrder = SortOrder.Ascending;
                            }
                            else
                            {
                                m_sortOrder = SortOrder.Ascending;
                            }
                        }
                        else
                        {
                            m_sortOrder = SortOrder.Descending;
                            m_bSortByStatus = true;
                        }
                        bool bAscending = SortOrder.Ascending == m_sortOrder;
                        // The grid is rebuilt by OrderRows. In CellPainting, m_bSortByStatus and
                        // m_sortOrder choose the arrow drawn in this corner.
                        OrderRows(names, bAscending, m_bSortByStatus);
                    }
                    catch (System.Exception __exception)
                    {
                        System.Diagnostics.Debug.WriteLine(__exception.Message);
                    }
                }
            }
        } // dataGridView_TopLeftHeaderCellMouseDown

        private void dataGridView_CellValuePushed(object sender, System.Windows.Forms.DataGridViewCellValueEventArgs e)
        {
            System.Exception exception = null;
            // Writes an edited value back to the view with an immediate commit. Nothing is written
            // while a reload is pending.
            if (false == m_bNeedDataViewReload)
            {
                UpdateCellToolTipText(e.ColumnIndex, e.RowIndex, string.Empty);
                try
                {
                    if (null != DataView && (e.RowIndex < DataView.GetCount()))
                    {
                        // bCommit true here, unlike paste and cut, which commit once through a
                        // transaction.
                        SetCellValue(e.RowIndex, e.ColumnIndex, e.Value, true);
                    }
                }
                catch (System.Exception __exception)
                {
                    exception = (System.Exception)__exception;
                    UpdateCellToolTipText(e.ColumnIndex, e.RowIndex, GetResString("toolTipTextError") + exception.Message);
                    UpdateToolTips(GetResString("toolTipTextError") + exception.Message, true);
                }
            }
        }

        private void dataGridView_ColumnHeaderMouseClick(object sender, System.Windows.Forms.DataGridViewCellMouseEventArgs e)
        {
            bool bCanBeChanged;
            SuspendGridSelectionChangedEvent suspendGridSelectionChangedEvent = null;
            // Right click opens the calculation menu for the column. Left click sorts by the
            // column and toggles the direction on repeated clicks.
            using (IDisposable disposable = new SuspendGridSelectionChangedEvent(dataGridView, this))
            {
                suspendGridSelectionChangedEvent = disposable as SuspendGridSelectionChangedEvent;
                try
                {
                    // Right click open calculation menu
                    if (MouseButtons.Right == e.Button)
                    {
                        // With an extension, edit and delete are shown only for calculated
                        // properties. Without one, only add is shown.
                        if (DataView != null && DataView.HasExtension)
                        {
                            string fieldName = dataGridView.Columns[e.ColumnIndex].HeaderText;
                            m_clickedHeaderName = fieldName;
                            bool isCalculated = Storage.IsCalculatedProperty(DataView, fieldName);
                            contextCalculationAdd.Visible = true;
                            contextCalculationEdit.Visible = isCalculated;
                            contextCalculationDelete.Visible = isCalculated;
                            System.Drawing.Point mousePosition = System.Windows.Forms.Control.MousePosition;
                            contextMenuCalculationOption.Show(mousePosition);
                        }
                        else
                        {
                            m_clickedHeaderName = dataGridView.Columns[e.ColumnIndex].HeaderText;
                            contextCalculationAdd.Visible = true;
                            contextCalculationEdit.Visible = false;
                            contextCalculationDelete.Visible = false;
                            Point mousePos = System.Windows.Forms.Control.MousePosition;
                            contextMenuCalculationOption.Show(mousePos);
                        }
                        // All three items share one enabled state from storage, and they are
                        // disabled when there is no view.
                        bCanBeChanged = (DataView != null) ? Storage.CanExtensionBeChanged(DataView) : false;
                        bool enabled = bCanBeChanged;
                        contextCalculationAdd.Enabled = bCanBeChanged;
                        contextCalculationEdit.Enabled = bCanBeChanged;
                        contextCalculationDelete.Enabled = bCanBeChanged;
                        // Early dispose before return. The using block's second Dispose does
                        // nothing, because the helper already re-attached the handlers.
                        suspendGridSelectionChangedEvent.Dispose();
                        return;
                    }
                    // A repeated click on the sorted column flips the direction: Ascending to
                    // Descending and back.
                    if ((false == m_bSortByStatus) && (dataGridView.Columns[e.ColumnIndex] == m_pSortedColumn))
                    {
                        SortOrder dirty_sortOrder = m_sortOrder;
                        if (System.Windows.Forms.SortOrder.Ascending == dirty_sortOrder)
                        {
                            m_sortOrder = SortOrder.Descending;
                        }
                        else if (SortOrder.Descending == dirty_sortOrder)
                        {
                            m_sortOrder = SortOrder.Ascending;
                        }
                    }
                    else
                    {
                        // Another column, or any column after a status sort, starts Ascending. The
                        // old glyph is cleared only after a column sort, since a status sort
                        // already cleared it.
                        if (false == m_bSortByStatus)
                        {
                            if (null != m_pSortedColumn)
                            {
                                m_pSortedColumn.HeaderCell.SortGlyphDirection = SortOrder.None;
                            }
                        }
                        m_pSortedColumn = dataGridView.Columns[e.ColumnIndex];
                        m_sortOrder = SortOrder.Ascending;
                    }
                    // The glyph is set by hand, because the grid does not sort rows itself in
                    // virtual mode.
                    m_pSortedColumn.HeaderCell.SortGlyphDirection = m_sortOrder;
                    m_bSortByStatus = false;
                    bool bAscending = SortOrder.Ascending == m_sortOrder;
                    OrderRows(dataGridView.Columns[e.ColumnIndex].HeaderText, bAscending, false);
                }
                catch (System.Exception __exception)
                {
                    System.Diagnostics.Debug.WriteLine(__exception.Message);
                }
            }
        }

        /// <summary>
        /// Update tooltip for an errored row.
        /// </summary>
        private void dataGridView_RowPostPaint(Object sender, DataGridViewRowPostPaintEventArgs e)
        {
            // Draws row decorations after the row paints: a red frame around cells that carry
            // error text, and in the row header an exclamation icon for errors or a check-out icon
            // for checked-out rows.
            if (null != DataView)
            {
                bool badCellSet = false;
                // SharedRow(...).Index is -1 for a shared row, so rows still shared skip the cell
                // scan, which would unshare them.
                DataGridViewRow sharedRow = dataGridView.Rows.SharedRow(e.RowIndex);
                if (-1 != sharedRow.Index)
                {
                    string errorString = GetResString("toolTipTextError");
                    using (Pen redPen = new Pen(Color.Red))
                    {
                        foreach (DataGridViewCell cell in dataGridView.Rows[e.RowIndex].Cells)
                        {
                            // Cells whose tooltip carries the error prefix written by the error
                            // handlers are framed.
                            if (cell.ToolTipText.Contains(errorString))
                            {
                                Rectangle displayCell = dataGridView.GetCellDisplayRectangle(cell.ColumnIndex, cell.RowIndex, false);
                                // For a partly scrolled cell the display rectangle is narrower, so
                                // the frame is widened to full cell width, anchored at the visible
                                // right edge.
                                if (displayCell.Width < cell.Size.Width)
                                {
                                    displayCell.Location = new Point(displayCell.Right - cell.Size.Width, displayCell.Top);
                                    displayCell.Width = cell.Size.Width;
                                }
                                // Shrinks by 1 on each side and shifts up-left by 1, so the frame
                                // sits inside the grid lines.
                                displayCell.Inflate(-1, -1);
                                displayCell.Offset(-1, -1);
                                e.Graphics.DrawRectangle(redPen, displayCell);
                                badCellSet = true;
                                // Clearing the error text means the frame is drawn once and
                                // disappears at the next repaint of the row.
                                cell.ToolTipText = string.Empty;
                            }
                        }
                    }
                }
                if (DataView.HasError(e.RowIndex) || badCellSet)
                {
                    Rectangle rectangle = dataGridView.GetCellDisplayRectangle(-1, e.RowIndex, false);
                    Icon iconExclamation = new Icon(SystemIcons.Exclamation, 16, 16);
                    // Icon size is min(16, height - 2), and the vertical shift is max(0, (height -
                    // size) / 2). For example, a 22-pixel row gives 16 and 3, and a 12-pixel row
                    // gives 10 and 1.
                    int iconSize = (16 < (e.RowBounds.Height - 2)) ? 16 : ((e.RowBounds.Height - 2));
                    int iconShift = (0 > (e.RowBounds.Height - iconSize) / 2) ? 0 : ((e.RowBounds.Height - iconSize) / 2);
                    // Right-aligned in the row header with a 2-pixel gap.
                    Rectangle iconRect = new Rectangle
                    (
                        rectangle.Right + (-2 - iconSize),
                        rectangle.Top + iconShift,
                        iconSize,
                        iconSize
                    );
                    e.Graphics.DrawIcon(iconExclamation, iconRect);
                    iconExclamation.Dispose();
                }
                else if (DataView.IsRowCheckedOut(e.RowIndex))
                {
                    // Same placement as the error icon. Errors take precedence, so a checked-out
                    // row with an error shows only the exclamation.
                    Rectangle rectangle = dataGridView.GetCellDisplayRectangle(-1, e.RowIndex, false);
                    int iconSize = (16 < (e.RowBounds.Height - 2)) ? 16 : ((e.RowBounds.Height - 2));
                    int iconShift = (0 > (e.RowBounds.Height - iconSize) / 2) ? 0 : ((e.RowBounds.Height - iconSize) / 2);
                    Rectangle iconRect = new Rectangle
                    (
                        rectangle.Right + (-2 - iconSize),
                        rectangle.Top + iconShift,
                        iconSize,
                        iconSize
                    );
                    Icon iconCheckOut = new Icon(GetResIcon("ModifiedFeature"), 16, 16);
                    e.Graphics.DrawIcon(iconCheckOut, iconRect);
                    iconCheckOut.Dispose();
                }
            }
        } // dataGridView_RowPostPaint

        /// <summary>
        /// Add copy pasting and cut support.
        /// </summary>
        private void dataGridView_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            try
            {
                // Only plain Ctrl is checked, so Ctrl+Shift+V does not paste. Ctrl+C is left to
                // the grid's own copy.
                if (Keys.Control == e.Modifiers)
                {
                    if (Keys.V == e.KeyCode)
                    {
                        using (WaitCursor waitCursor = new WaitCursor())
                        {
                            PasteClipboard();
                        }
                    }
                    else if (Keys.X == e.KeyCode)
                    {
                        using (WaitCursor waitCursor = new WaitCursor())
                        {
                            CutToClipboard();
                        }
                    }
                }
                else if (Keys.Escape == e.KeyCode)
                {
                    // Escape cancels the edit and closes any tooltip.
                    dataGridView.CancelEdit();
                    DeleteToolTips();
                }
            }
            catch (System.Exception __exception)
            {
                System.Diagnostics.Debug.WriteLine(__exception.Message);
            }
        }

        private void dataGridView_EditingControlShowing(object sender, System.Windows.Forms.DataGridViewEditingControlShowingEventArgs e)
        {
            // Escape inside the hosted editing control arrives here before the editor handles it.
            e.Control.PreviewKeyDown += new PreviewKeyDownEventHandler(dataGridView_PreviewKeyDown);
        }

        /// <summary>
        /// Cancel editionning using escape.
        /// </summary>
        private void dataGridView_PreviewKeyDown(object sender, PreviewKeyDownEventArgs e)
        {
            // Restores the original value and leaves edit mode.
            if (Keys.Escape == e.KeyCode)
            {
                dataGridView.CancelEdit();
                dataGridView.EndEdit();
            }
        }

        /// <summary>
        /// An attached DataError handler stops the grid from showing its default error dialog.
        /// Errors are reported through the cell tooltips instead.
        /// </summary>
        private void dataGridView_DataError(object sender, DataGridViewDataErrorEventArgs e)
        {
            // Do nothing
        }

        /// <summary>
        /// Perform a specific cell painting with odd icons.
        /// </summary>
        private void dataGridView_CellPainting(object sender, DataGridViewCellPaintingEventArgs e)
        {
            // Custom painting of the top-left header only: the standard background, then a
            // notification icon when wide enough, and a sort arrow while a status sort is active.
            if (false == m_bNeedDataViewReload)
            {
                try
                {
                    if ((-1 == e.ColumnIndex) && (-1 == e.RowIndex))
                    {
                        Rectangle clipBounds = e.ClipBounds;
                        // Paints every part except the content, so the icons below are not drawn
                        // over.
                        e.Paint(
                                clipBounds,
                                DataGridViewPaintParts.Background |
                                DataGridViewPaintParts.Border |
                                DataGridViewPaintParts.ContentBackground |
                                DataGridViewPaintParts.ErrorIcon |
                                DataGridViewPaintParts.Focus |
                                DataGridViewPaintParts.SelectionBackground
                                );
                        Rectangle rc = e.ClipBounds;
                        if (rc.Width > GridForm.m_knMinHeaderLengthForHeaderIcon)
                        {
                            // Centered horizontally. For example, a width of 40 gives 40 / 2 - 9 /
                            // 2 = 20 - 4 = 16.
                            Rectangle ascRc = new Rectangle
                                (
                                    ((rc.Right - rc.Left) / 2) - GridForm.m_knHeaderIconSize / 2,
                                    rc.Top + GridForm.m_knHeaderIconOffset,
                                    GridForm.m_knHeaderIconSize,
                                    GridForm.m_knHeaderIconSize
                                );
                            Icon ascIcon = GetResIcon("SortByNotification");
                            e.Graphics.DrawIcon(ascIcon, ascRc);
                        }
                        // The arrow appears only for a status sort with a direction and a width
                        // over 30, placed 9 + 6 = 15 pixels in from the right edge.
                        if (m_bSortByStatus && (SortOrder.None != m_sortOrder) && rc.Width > GridForm.m_knMinHeaderLengthForSortIcon)
                        {
                            Rectangle ascRc = new Rectangle
                                (
                                    rc.Right - (GridForm.m_knHeaderIconSize + 6),
                                    rc.Top + GridForm.m_knHeaderIconOffset,
                                    GridForm.m_knHeaderIconSize,
                                    GridForm.m_knHeaderIconSize
                                );
                            Icon ascIcon = null;
                            // Visual styles pick the _xp variants of the arrow icons.
                            if (System.Windows.Forms.Application.RenderWithVisualStyles)
                            {
                                ascIcon = (m_sortOrder == SortOrder.Ascending) ? GetResIcon("SortAsc_xp") : GetResIcon("SortDesc_xp");
                            }
                            else
                            {
                                ascIcon = (m_sortOrder == SortOrder.Ascending) ? GetResIcon("SortAsc") : GetResIcon("SortDesc");
                            }
                            System.Diagnostics.Debug.Assert(ascIcon != null);
                            e.Graphics.DrawIcon(ascIcon, ascRc);
                        }
                        // Marks the cell as fully painted, so the grid does not paint over the
                        // icons.
                        e.Handled = true;
                    }
                }
                catch (System.Exception __exception)
                {
                    System.Exception exception = __exception;
                    UpdateCellToolTipText(e.ColumnIndex, e.RowIndex, GetResString("toolTipTextError") + exception.Message);
                    UpdateToolTips(GetResString("toolTipTextError") + exception.Message, true);
                }
            }
        }

        /// <summary>
        /// Hide popup error message on cell unfocus.
        /// </summary>
        private void dataGridView_CellLeave(object sender, DataGridViewCellEventArgs e)
        {
            // Header cells are ignored, and leaving a data cell closes its tooltip.
            if (e.RowIndex != -1 && e.ColumnIndex != -1)
            {
                DeleteToolTips();
            }
        }

        /// <summary>
        /// Display cell content in tooltip.
        /// </summary>
        private void dataGridView_CellMouseEnter(object sender, DataGridViewCellEventArgs e)
        {
            // Chooses the hover tooltip: the full text of a truncated value, the cannot-be-null
            // help for empty required cells, error or edited state on row headers, and the sort
            // hint on the top-left corner.
            if (false == m_bNeedDataViewReload)
            {
                if (e.RowIndex != -1)
                {
                    if (e.ColumnIndex != -1)
                    {
                        string cellToolTipText = dataGridView.Columns[e.ColumnIndex].CellTemplate.ToolTipText;
                        string formattedCellValue = dataGridView[e.ColumnIndex, e.RowIndex].FormattedValue.ToString();
                        // A value that is neither the null marker nor empty, or any value when the
                        // column has no help text, goes through the width check below. Other cells
                        // may show the null-field help.
                        if (!formattedCellValue.Equals(GetResString("StringNullValue")) &&
                            (!string.IsNullOrEmpty(formattedCellValue) || string.IsNullOrEmpty(cellToolTipText)))
                        {
                            DataGridViewCell cell = dataGridView[e.ColumnIndex, e.RowIndex];
                            int textWidth;
                            using (Graphics measureGraphics = dataGridView.CreateGraphics())
                            {
                                // Measures the formatted text in the grid's font. The width
                                // decides whether the value is shown in full.
                                textWidth = DataGridViewCell.MeasureTextWidth
                                                            (
                                                                measureGraphics,
                                                                formattedCellValue,
                                                                dataGridView.Font,
                                                                (int)dataGridView.Font.GetHeight(),
                                                                TextFormatFlags.Default
                                                            );
                            }
                            // Read-only cells close any tooltip instead of showing their value.
                            if (DataView.GetPropertyValueReadOnly(e.RowIndex,
                                                                dataGridView.Columns[e.ColumnIndex].Name))
                            {
                                DeleteToolTips();
                            }
                            else if (dataGridView[e.ColumnIndex, e.RowIndex].Size.Width < textWidth)
                            {
                                UpdateToolTips(formattedCellValue, false);
                            }
                            else
                            {
                                DeleteToolTips();
                            }
                        }
                        else
                        {
                            // The column help is shown only when it contains the cannot-be-null
                            // message.
                            string nullToolTipMessage = GetResString("toolTipTextFieldCannotBeNull");
                            if (cellToolTipText.Contains(nullToolTipMessage))
                            {
                                UpdateToolTips(cellToolTipText, true);
                            }
                        }
                    }
                    else if (null != DataView)
                    {
                        // Row header hover shows the check-in error message for error rows, or the
                        // edited notice for checked-out rows.
                        if (DataView.HasError(e.RowIndex))
                        {
                            string errorToolTip = DataView.GetErrorMessage(e.RowIndex);
                            UpdateToolTips(GetResString("toolTipTextErrorOnCheckin") + "\n" + errorToolTip, true);
                        }
                        else if (DataView.IsRowCheckedOut(e.RowIndex))
                        {
                            UpdateToolTips(GetResString("toolTipTextIsEdited"), true);
                        }
                    }
                }
                else if (e.ColumnIndex == -1)
                {
                    // Only the top-left corner reaches this branch, with both indexes -1.
                    UpdateToolTips(GetResString("toolTipTextSortByNotification"), true);
                }
            }
        }

        private void dataGridView_CellMouseLeave(object sender, DataGridViewCellEventArgs e)
        {
            DeleteToolTips();
        }

        /// <summary>
        /// Display tool tip on click on data cell.
        /// </summary>
        private void dataGridView_CellContentClick(System.Object sender, DataGridViewCellEventArgs e)
        {
            // A click on an editable data cell shows its column's help text.
            if (false == m_bNeedDataViewReload)
            {
                if (e.ColumnIndex != -1 && e.RowIndex != -1
                    && dataGridView.Columns[e.ColumnIndex].CellTemplate.ToolTipText != string.Empty)
                {
                    if (!DataView.GetPropertyValueReadOnly(e.RowIndex,
                                                                        dataGridView.Columns[e.ColumnIndex].Name))
                    {
                        UpdateToolTips(dataGridView.Columns[e.ColumnIndex].CellTemplate.ToolTipText, true);
                    }
                }
            }
        }

        /// <summary>
        /// Remove tool tip on mouse leave grid are.
        /// </summary>
        void dataGridView_MouseLeave(object sender, EventArgs e)
        {
            DeleteToolTips();
        }

        /// <summary>
        /// Update the crosshair on map actual screen
        /// when a row is selected.
        /// </summary>
        private void dataGridView_RowHeaderMouseClick(System.Object sender, DataGridViewCellMouseEventArgs e)
        {
            // Clicking a row header sends the row to the view entity's FeedPoint.
            if ((null != DataView) && (null != DataView.IEntity)
                    && (e.RowIndex >= 0))
            {
                DataView.IEntity.FeedPoint(e.RowIndex);
            }
        }

        /// <summary>
        /// Registrieren the popup menu for right click.
        /// </summary>
        private void dataGridView_CellContextMenuStripNeeded(object sender, DataGridViewCellContextMenuStripNeededEventArgs e)
        {
            // Records the right-clicked row and column and picks the menu: row header gives the
            // row menu, data cell gives the cell menu, and top-left gives the row menu.
            if (false == m_bNeedDataViewReload)
            {
                m_nContextRow = e.RowIndex;
                m_nContextColumn = e.ColumnIndex;
                // Column headers (row -1, column ≥ 0) get no menu here. ColumnHeaderMouseClick
                // shows the calculation menu instead.
                if (m_nContextRow >= 0)
                {
                    // Do we clicked on a header row or some cells
                    if (-1 == m_nContextColumn)
                    {
                        SetMenuStripVisibility();
                        e.ContextMenuStrip = contextMenuDataGridRow;
                    }
                    else
                    {

                        // A right click outside the selection moves the current cell there. If the
                        // grid refuses the move, no menu opens.
                        if (false == dataGridView.Rows[m_nContextRow].Cells[m_nContextColumn].Selected)
                        {
                            bool xok = TrySetCurrentCell(dataGridView.Rows[m_nContextRow].Cells[m_nContextColumn]);
                            if (!xok)
                            {
                                return;
                            }
                        }
                        UpdateMenuDataGridCellState();
                        e.ContextMenuStrip = contextMenuDataGridCell;
                    }
                }
                else
                {
                    // Row -1 and column -1 is the top-left corner.
                    if (m_nContextColumn < 0)
                    {
                        SetMenuStripVisibility();
                        e.ContextMenuStrip = contextMenuDataGridRow;
                    }
                }
            }
        }

        /// <summary>
        /// Zooms to the right-clicked row only, not to the whole selection.
        /// </summary>
        private void zoomtoCellContexMenuItem_Click(object sender, System.EventArgs e)
        {
            WaitCursor waitCursor = null;
            using (WaitCursor waitCursor2 = new WaitCursor())
            {
                waitCursor = waitCursor2;
                try
                {
                    if (null == DataView)
                    {
                        return;
                    }
                    IDataViewEntity idataViewEntity = DataView.IEntity;
                    if (null == idataViewEntity)
                    {
                        return;
                    }
                    List<int> rowsToZoom = new List<int>();
                    rowsToZoom.Add(m_nContextRow);
                    idataViewEntity.ZoomToRowList(rowsToZoom);
                }
                catch (System.Exception __exception)
                {
                    System.Diagnostics.Debug.WriteLine(__exception.Message);
                }
            }
        }// zoomtoCellContexMenuItem_Click

        private void editCellContexMenuItem_Click(object sender, System.EventArgs e)
        {
            try
            {
                // Edits the right-clicked cell, not the selection.
                dataGridView.CurrentCell = dataGridView.Rows[m_nContextRow].Cells[m_nContextColumn];
                dataGridView.BeginEdit(true);
            }
            catch (System.Exception __exception)
            {
                System.Exception exception = __exception;
                UpdateCellToolTipText(dataGridView.CurrentCell.ColumnIndex, dataGridView.CurrentCell.RowIndex,
                                            GetResString("toolTipTextError") + exception.Message);
                UpdateToolTips(GetResString("toolTipTextError") + exception.Message, true);
            }
        }

        private void cutCellContexMenuItem_Click(object sender, System.EventArgs e)
        {
            WaitCursor waitCursor = null;
            try
            {
                using (WaitCursor waitCursor2 = new WaitCursor())
                {
                    waitCursor = waitCursor2;
                    CutToClipboard();
                }
            }
            catch (System.Exception __exception)
            {
                System.Diagnostics.Debug.WriteLine(__exception.Message);
            }
        }

        /// <summary>
        /// Copies only. The grid was set up to copy without header text.
        /// </summary>
        private void copyCellContexMenuItem_Click(object sender, System.EventArgs e)
        {
            try
            {
                Clipboard.SetDataObject(dataGridView.GetClipboardContent());
            }
            catch (System.Exception __exception)
            {
                System.Diagnostics.Debug.WriteLine(__exception.Message);
            }
        }

        private void pasteCellContexMenuItem_Click(object sender, System.EventArgs e)
        {
            WaitCursor waitCursor = null;
            using (WaitCursor waitCursor2 = new WaitCursor())
            {
                waitCursor = waitCursor2;
                try
                {
                    PasteClipboard();
                }
                catch (System.Exception __exception)
                {
                    System.Diagnostics.Debug.WriteLine(__exception.Message);
                }
            }
        }

        private void helpCellContexMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            Help();
        }

        private void dataGridView_RowContextMenuStripNeeded(System.Object sender, DataGridViewRowContextMenuStripNeededEventArgs e)
        {
            try
            {
                // Resets the column to -1, so the row-level menu items act on the row.
                m_nContextRow = e.RowIndex;
                m_nContextColumn = -1;
                SetMenuStripVisibility();
                e.ContextMenuStrip = contextMenuDataGridRow;
            }
            catch (System.Exception __exception)
            {
                System.Diagnostics.Debug.WriteLine(__exception.Message);
            }
        }

        private void exportRowContextMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            ExportSelectionToCsv();
        }

        private void selectRowContextMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            if (0 != dataGridView.Rows.Count)
            {
                try
                {
                    // Toggles the right-clicked row's selection.
                    DataGridViewRow clickedRow = dataGridView.Rows[m_nContextRow];
                    byte codeSelect = (byte)((false == clickedRow.Selected) ? 1 : 0);
                    clickedRow.Selected = codeSelect != 0;
                }
                catch (System.Exception __exception)
                {
                    System.Diagnostics.Debug.WriteLine(__exception.Message);
                }
            }
        }

        private void selectAllRowContextMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            SelectAll();
        }

        private void selectNoneRowContextMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            SelectNone();
        }

        private void zoomToRowContextMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            ZoomToSelectedRows();
        }

        private void helpRowContextMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            Help();
        }

        private void createPointRowMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            // Both create items call the same survey method and differ only in the COGO operation
            // passed.
            if ((null != DataView) && (null != DataView.ISurvey))
            {
                DataView.ISurvey.CreatePoint(Autodesk.Gis.Map.Survey.SurveyEngineCOGOOperationType.AcDbSurveyCogoOpCreatePoint);
            }
        }

        private void createCoGoPointRowMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            if ((null != DataView) && (null != DataView.ISurvey))
            {
                DataView.ISurvey.CreatePoint(Autodesk.Gis.Map.Survey.SurveyEngineCOGOOperationType.AcDbSurveyCogoOpCreateBestFitNew);
            }
        }

        private void copyPointRowMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            if (0 != dataGridView.Rows.Count)
            {
                if ((null != DataView) && (null != DataView.ISurvey))
                {
                    DataView.ISurvey.CopySelectedPoints();
                }
            }
        }

        private void pastePointRowMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            if ((null != DataView) && (null != DataView.ISurvey))
            {
                // A successful paste asks for a reload on the next idle. Until then the cell
                // handlers skip data access.
                m_bNeedDataViewReload = DataView.ISurvey.PastePoints();
            }
        }

        private void removePointRowMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            if (0 != dataGridView.Rows.Count)
            {
                if ((null != DataView) && (null != DataView.ISurvey))
                {
                    // As with paste, the survey result decides whether a reload is queued.
                    m_bNeedDataViewReload = DataView.ISurvey.RemoveSelectedPoints();
                }
            }
        }

        private void deletePointRowMenuItem_Click(System.Object sender, System.EventArgs e)
        {
            if (0 != dataGridView.Rows.Count)
            {
                if ((null != DataView) && (null != DataView.ISurvey))
                {
                    // Delete queues no reload here.
                    DataView.ISurvey.DeleteSelectedPoints();
                }
            }
        }

        private void contextMenuDataGridRow_MouseLeave(System.Object sender, System.EventArgs e)
        {
            // Leaving the row menu clears the hint pane and restores the status bar panes hidden
            // for it.
            if ((null != rightClickToolTipPane) && rightClickToolTipPane.Visible)
            {
                rightClickToolTipPane.Text = string.Empty;
                rightClickToolTipPane.Visible = false;
                RestoreApplicationStatusBar();
                Autodesk.AutoCAD.ApplicationServices.Application.StatusBar.Update();
            }
        }

        /// <summary>
        /// Shows the hovered menu item's hint from rightClickTooltips in the status bar pane,
        /// hiding the other panes while it shows. Items without a hint restore the status bar
        /// instead.
        /// </summary>
        private void contextMenuDataGridMenuItem_MouseEnter(System.Object sender, System.EventArgs e)
        {
            System.Windows.Forms.ToolStripMenuItem menuItem = sender as System.Windows.Forms.ToolStripMenuItem;
            if ((null != menuItem) && (null != rightClickToolTipPane))
            {
                string tipText = (string)rightClickTooltips[menuItem];
                if (!string.IsNullOrEmpty(tipText))
                {
                    // The other panes are hidden only on the first hint, so their saved visibility
                    // is recorded once per showing.
                    if (!rightClickToolTipPane.Visible)
                    {
                        HideApplicationStatusBarControls();
                        rightClickToolTipPane.Visible = true;
                    }
                    rightClickToolTipPane.Text =  tipText;
                }
                else
                {
                    RestoreApplicationStatusBar();
                    rightClickToolTipPane.Visible = false;
                }
            }
            else
            {
                RestoreApplicationStatusBar();
                rightClickToolTipPane.Visible = false;
            }
            Autodesk.AutoCAD.ApplicationServices.Application.StatusBar.Update();
        }

        private void contextMenuDataGridMenuItem_MouseLeave(System.Object sender, System.EventArgs e)
        {
            // Only blanks the hint. The panes are restored when the pointer leaves the menu
            // itself.
            const bool paneVisibilityExpectedState = true;
            if ((null != rightClickToolTipPane) && rightClickToolTipPane.Visible == paneVisibilityExpectedState)
            {
                rightClickToolTipPane.Text = string.Empty;
                Autodesk.AutoCAD.ApplicationServices.Application.StatusBar.Update();
            }
        }

        private void contextCalculationEdit_Click(System.Object sender, System.EventArgs e)
        {
            if ((DataView != null) && DataView.HasExtension)
            {
                // Uses the column name recorded by the right click on the header.
                Storage.PromptEditCalculation(DataView, m_clickedHeaderName);
            }
        }

        private void contextCalculationDelete_Click(System.Object sender, System.EventArgs e)
        {
            if ((DataView != null) && DataView.HasExtension)
            {
                Storage.PromptDeleteCalculation(DataView, m_clickedHeaderName);
            }
        }

        private void contextCalculationAdd_Click(System.Object sender, System.EventArgs e)
        {
            if (DataView != null)
            {
                Storage.PromptCreateCalculation(DataView);
            }
        }

        /// <summary>
        /// Handle palette data grid
        /// idle operation such as select data view changed
        /// or clear data view without current map document opened.
        /// </summary>
        private void Application_Idle(object sender, System.EventArgs e)
        {
            // Runs on every WinForms idle and does the work deferred by the flags. A queued name
            // comes first, then a waiting view, then teardown, reload, refresh and search select,
            // in that order.
            if (null != m_idleDataName)
            {
                // A queued name replaces any waiting view and clears all pending flags, since the
                // new view starts fresh.
                QualifiedDataName idleDataName = m_idleDataName;
                m_bDoSearchSelect = false;
                m_bNeedDataViewRefresh = false;
                m_bNeedDataViewReload = false;
                m_idleDataView = null;
                DocumentStorage storage = m_pDocumentStorage;
                if (null != storage)
                {
                    DataView = storage.CreateDataView(idleDataName);
                }
                m_idleDataName = null;
            }
            // A waiting view is installed only once its features are available. Until then the
            // handler returns early, so the later flags wait for a later idle.
            if (null != m_idleDataView)
            {
                m_bDoSearchSelect = false;
                m_bNeedDataViewRefresh = false;
                m_bNeedDataViewReload = false;
                if (m_idleDataView.FeaturesAvailable())
                {
                    DataView = m_idleDataView;
                    m_idleDataView = null;
                }
                else
                {
                    return;
                }
            }
            // Teardown wins over reload and refresh, which are dropped.
            if (m_bNeedDataViewDestroy)
            {
                m_bNeedDataViewDestroy = false;
                m_bNeedDataViewReload = false;
                m_bNeedDataViewRefresh = false;
                DataView = null;
            }
            // A reload makes a pending refresh redundant, so both are cleared.
            if (m_bNeedDataViewReload)
            {
                m_bNeedDataViewReload = false;
                m_bNeedDataViewRefresh = false;
                ReloadDataView();
            }
            if (m_bNeedDataViewRefresh)
            {
                m_bNeedDataViewRefresh = false;
                RefreshDataView();
            }
            // Runs last, so it selects against the view as it stands after any reload or refresh.
            if (m_bDoSearchSelect)
            {
                m_bDoSearchSelect = false;
                SearchSelect();
            }
        } // Application_Idle

        private void GridForm_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            // Marks the help event handled so the default handling does not also run.
            hlpevent.Handled = true;
            Help();
        }

        /// <summary>
        /// Static helpers taking object. The argument must be a GridForm, because the cast result
        /// is used directly.
        /// </summary>
        private static void RegisterIdle(object gridObj)
        {
            System.Windows.Forms.Application.Idle +=
                (gridObj as GridForm).Application_Idle;
        }

        private static void UnRegisterIdle(object gridObj)
        {
            System.Windows.Forms.Application.Idle -=
                (gridObj as GridForm).Application_Idle;
        }

        /// <summary>
        /// Hide the tool tip.
        /// </summary>
        private void DeleteToolTips()
        {
            // Empties and closes the popup if one exists, and turns off the grid's built-in cell
            // tooltips.
            if (null != m_pToolTip)
            {
                m_pToolTip.Content = string.Empty;
                m_pToolTip.Close(true);
            }
            dataGridView.ShowCellToolTips = false;
        }

        /// <summary>
        /// Show the tool tip from a given message string.
        /// </summary>
        private unsafe void UpdateToolTips(string toolTipText, bool helpNeeded)
        {
            // Shows the popup. Help requests use the XAML template with the help link, and plain
            // requests show the text alone.
            bool bTrue = true;
            if (null == m_pToolTip)
            {
                m_pToolTip = new Autodesk.Internal.Windows.ToolTip();
            }
            else if (false == m_pToolTip.Content.ToString().Equals(toolTipText))
            {
                // A different text closes the old popup first. The same text keeps it and only
                // shows it again.
                DeleteToolTips();
            }
            if (bTrue == helpNeeded)
            {
                string strURL = new string(Module1.eqs());
                m_pToolTip.HelpSource = new Uri(strURL);
                string strContent = m_contentString;
                // Fills the template's placeholders: ToolTipText with the message and ToolTipTitle
                // with the resource title.
                strContent = strContent.Replace("ToolTipText", toolTipText.ToString());
                strContent = strContent.Replace("ToolTipTitle", GetResString("ToolTipTitle"));
                m_pToolTip.Content = strContent;
            }
            else
            {
                // Plain text with no help section, used for showing truncated cell values.
                m_pToolTip.Content = toolTipText;
            }
            m_pToolTip.Show();
        } // UpdateToolTips

        private void UpdateCellToolTip(int column, int row)
        {
            // Shows the column help only for real, editable data cells whose column template has
            // tooltip text.
            if (column != -1 && row != -1 && DataView != null
                && false == DataView.GetPropertyValueReadOnly(row,
                                                            dataGridView.Columns[column].Name)
                && false == string.IsNullOrEmpty(dataGridView.Columns[column].CellTemplate.ToolTipText))
            {
                UpdateToolTips(dataGridView.Columns[column].CellTemplate.ToolTipText, true);
            }
        }

        private void UpdateCellToolTipText(int iColumn, int iRow, string text)
        {
            // Header cells have no tooltip of their own. A null or empty text clears the cell's
            // text.
            if (iColumn != -1 && iRow != -1)
            {
                if (false == string.IsNullOrEmpty(text))
                {
                    dataGridView[iColumn, iRow].ToolTipText = text;
                }
                else
                {
                    dataGridView[iColumn, iRow].ToolTipText = string.Empty;
                }
            }
        }

        private void RestoreApplicationStatusBar()
        {
            // Restores pane visibility saved by HideApplicationStatusBarControls, then empties the
            // saved state.
            Autodesk.AutoCAD.Windows.StatusBar statusBar = Autodesk.AutoCAD.ApplicationServices.Application.StatusBar;
            foreach (Autodesk.AutoCAD.Windows.Pane pane in statusBar.Panes)
            {
                if (null != statusBarStatusState[pane])
                {
                    // Visibility is stored as the strings "true" and "false".
                    bool visibility = ((string)statusBarStatusState[pane]).Equals("true") ? true : false;
                    pane.Visible = visibility;
                }
            }
            statusBar.Update();
            // Clearing lets the next hide record fresh state. Hashtable.Add would throw on a pane
            // already stored.
            statusBarStatusState.Clear();
        }

        private void HideApplicationStatusBarControls()
        {
            // Saves each pane's visibility and hides it. RestoreApplicationStatusBar must run
            // before the next call, because Add throws on duplicate panes.
            bool bTrue = true;
            Autodesk.AutoCAD.Windows.StatusBar statusBar = Autodesk.AutoCAD.ApplicationServices.Application.StatusBar;
            foreach (Autodesk.AutoCAD.Windows.Pane pane in statusBar.Panes)
            {
                string visibility = (pane.Visible == bTrue) ? "true" : "false";
                statusBarStatusState.Add(pane, visibility);
                pane.Visible = false;
            }
            statusBar.Update();
        }

        public QualifiedDataName DataName
        {
            get
            {
                // Falls back to the queued idle name, so a name set through the setter is reported
                // before the view exists.
                if (null != m_rDataView)
                {
                    return m_rDataView.DataName;
                }
                else
                {
                    return m_idleDataName;
                }
            }
            set
            {
                // Clears the view now, and the next idle creates the view from the name.
                DataView = null;
                m_idleDataName = value;
            }
        }

        public IDataView DataView
        {
            get
            {
                return m_rDataView;
            }
            set
            {
                // Every assignment goes through SetDataView, including assigning null.
                SetDataView(value);
            }
        }

        public DocumentStorage Storage
        {
            get
            {
                return m_pDocumentStorage;
            }
            // Plain setter: no views are created or released.
            set
            {
                m_pDocumentStorage = value;
            }
        }

        public string GetResString(string id)
        {
            return ResourceManager.GetString(id, CultureInfo);
        }

        public Icon GetResIcon(string id)
        {
            // Returns the resource cast to Icon, read with the default culture rather than
            // CultureInfo.
            return (Icon)ResourceManager.GetObject(id);
        }

        public void DataView_OnRowAdded(object sender, int rowIndex)
        {
            // Grows the virtual row count by one and adjusts the total. The grid then asks for the
            // new row's values through CellValueNeeded.
            dataGridView.RowCount++;
            DeleteToolTips();
            ++m_nTotalCount;
            UpdateTotalRowsControl();
        }

        public void DataView_OnRowRemoved(object sender, int rowIndex)
        {
            // Shrinks the count and repaints, because rows after the removed one shift up.
            dataGridView.RowCount--;
            --m_nTotalCount;
            dataGridView.Invalidate();
            UpdateTotalRowsControl();
        }

        public void DataView_OnRowChanged(object sender, int rowIndex)
        {
            // Ignored while a teardown, reload or refresh is pending, since those rebuild the rows
            // anyway.
            if ((false == m_bNeedDataViewDestroy) &&
                (false == m_bNeedDataViewReload) &&
                (false == m_bNeedDataViewRefresh))
            {
                if (rowIndex < dataGridView.RowCount && rowIndex > -1)
                {
                    dataGridView.InvalidateRow(rowIndex);
                }
                else
                {
                    // An out-of-range index only triggers a debug assertion. Release builds ignore
                    // it.
                    System.Diagnostics.Debug.Assert((rowIndex < dataGridView.RowCount) && (rowIndex > -1));
                }
            }
        }

        public void DataView_OnRefreshNeeded()
        {
            // Deferred to Application_Idle rather than refreshed here.
            m_bNeedDataViewRefresh = true;
        }

        public void DataView_OnReloadNeeded()
        {
            m_bNeedDataViewReload = true;
        }

        public void DataView_OnDestroyed()
        {
            m_bNeedDataViewDestroy = true;
        }

        public void DataView_OnVisibleNameChanged()
        {
            RefreshComboboxSelection();
        }

        public void DataView_OnSelectionChanged()
        {
            // Skipped while a rebuild is pending. Otherwise the view's selection is copied into
            // the grid at once.
            if ((false == m_bNeedDataViewDestroy) &&
                (false == m_bNeedDataViewReload) &&
                (false == m_bNeedDataViewRefresh))
            {
                try
                {
                    SelectRowsFromDataView();
                }
                catch (System.Exception __exception)
                {
                    System.Diagnostics.Debug.WriteLine(__exception.Message);
                }
            }
        }

        protected void ResetRows()
        {
            // Sets the grid's row count from the view, or 0 without one. It then records the
            // unfiltered total, reapplies the entity's selection set and updates the labels.
            SuspendGridSelectionChangedEvent suspendGridSelectionChangedEvent = null;
            if (null == DataView)
            {
                dataGridView.RowCount = 0;
                m_nTotalCount = 0;
            }
            else
            {
                using (suspendGridSelectionChangedEvent = new SuspendGridSelectionChangedEvent(dataGridView, this))
                {
                    // The current cell is cleared before and after changing RowCount, with
                    // selection events detached, so the count change does not move selection into
                    // the view.
                    TrySetCurrentCell(null);
                    dataGridView.RowCount = DataView.GetCount();
                    TrySetCurrentCell(null);
                }
                // Under a filter the total is kept from the last unfiltered reset, so the label
                // can still show "of total".
                if (false == DataView.IsPropertyFilterSet)
                {
                    m_nTotalCount = dataGridView.RowCount;
                }
                IDataViewEntity idataViewEntity = DataView.IEntity;
                if (null != idataViewEntity)
                {
                    // Lets the view entity reapply its selection to the new rows.
                    idataViewEntity.SelectRowsFromSelectionSet();
                }
            }
            UpdateTotalRowsControl();
            UpdateCurrentRowControl();
        }

        /// <summary>
        /// Safe way to try set the current
        /// there have been change in the lib code
        /// this avoids an invalid operation exception
        /// to propagate
        /// </summary>
        /// <param name="newCell">the cell wanted to be current</param>
        protected bool TrySetCurrentCell(DataGridViewCell newCell)
        {
            // Returns false instead of throwing when the grid refuses to change its current cell
            // with an InvalidOperationException.
            bool bSucceeded = false;
            try
            {
                dataGridView.CurrentCell = newCell;
                bSucceeded = true;
            }
            catch (InvalidOperationException)
            {

            }
            return bSucceeded;
        }

        protected Color ColorBetween(Color c1, Color c2, float f)
        {
            // Linear blend per channel: c1 + (c2 - c1) × f, truncated. f = 0 gives c1 and f = 1
            // gives c2.
            int A, R, G, B;
            A = (int)(c1.A + (c2.A - c1.A) * f);
            R = (int)(c1.R + (c2.R - c1.R) * f);
            G = (int)(c1.G + (c2.G - c1.G) * f);
            B = (int)(c1.B + (c2.B - c1.B) * f);
            return Color.FromArgb(A, R, G, B);
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // The designer half's ReleaseResources runs first, and the base Dispose runs even if
            // it throws.
            if (disposing)
            {
                try
                {
                    ReleaseResources();
                }
                finally
                {
                    base.Dispose(true);
                }
            }
            else
            {
                base.Dispose(false);
            }
        }

        static GridForm()
        {
            // Only the header constants and the tooltip template are set here. m_knMaxIconSize is
            // set but not read in this code.
            GridForm.m_knMaxIconSize = 16;
            GridForm.m_knMinHeaderLengthForSortIcon = 30;
            GridForm.m_knMinHeaderLengthForHeaderIcon = 20;
            GridForm.m_knHeaderIconOffset = 6;
            GridForm.m_knHeaderIconSize = 9;
            // The TextBlock holds the placeholder ToolTipText and the second TextBlock holds
            // ToolTipTitle. Both are replaced by plain text replacement in UpdateToolTips.
            GridForm.m_contentString =
            "<StackPanel xmlns=\"http://schemas.microsoft.com/winfx/2006/xaml/presentation\" " +
                         "xmlns:x=\"http://schemas.microsoft.com/winfx/2006/xaml\">" +
                         "<TextBlock Margin=\"4,4\" TextWrapping=\"Wrap\" TextAlignment=\"Center\" VerticalAlignment=\"Center\">ToolTipText</TextBlock>" +
                         "<Border Height=\"1\" BorderBrush=\"Black\" BorderThickness=\"1\" Margin=\"0,2,0,2\" />" +
                         "<StackPanel Name=\"mHelpInfo\"  Orientation=\"Horizontal\" Margin=\"5\">" +
                         "<Image Source=\"AdWindows;Component/Resources/Images/helpicon_16x16.ico\"  Width=\"16\" Height=\"16\" VerticalAlignment=\"Center\" />" +
                         "<TextBlock FontWeight=\"Bold\" Text=\"ToolTipTitle\" VerticalAlignment=\"Center\"/>" +
                         "</StackPanel>" +
                         "</StackPanel>";
        }
    }
}
