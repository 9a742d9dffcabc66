/*
 * Extends the toolkit DataGrid into a list of files and file groups whose contents live in a
 * DataGridItemList held in BaseList. Sorting, adding, removing, regrouping and reordering are
 * passed to BaseList instead of being done by the grid itself. Mouse and keyboard handlers keep
 * each item's IsSelected flag matched to the grid's selection, let Left and Right collapse, expand
 * or leave groups, and turn a drag of selected rows into a DoDragDrop call. The Drop handler
 * stores the target row in _targetItem, and the drag code reads it after DoDragDrop returns. Each
 * change is logged as a waypoint, and the owning PCGenericControl is asked to refresh its buttons.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using Microsoft.Windows.Controls;
using DataGridRow = Microsoft.Windows.Controls.DataGridRow;
using DataGridSortingEventArgs = Microsoft.Windows.Controls.DataGridSortingEventArgs;
using DataGridColumn = Microsoft.Windows.Controls.DataGridColumn;
using System.Windows.Controls;
using System.Collections;
using AcMgd = Autodesk.AutoCAD.ApplicationServices.Application;
using Autodesk.AutoCAD.Utilities.PointCloud;
using Autodesk.Gis.Map.PointCloud.UI.UserControls;
using Autodesk.Gis.Map.Constants;
using Autodesk.Gis.Map.PointCloud.UI.Properties;
using System.IO;
using Autodesk.Gis.Map.PointCloud.Manager;

namespace Autodesk.Gis.Map.PointCloud.UI
{
    public class BaseDataGrid : Microsoft.Windows.Controls.DataGrid
    {
        /// <summary>
        /// Cache for the PCGenericControl found by walking up the visual tree; it is filled the
        /// first time PcControl is read.
        /// </summary>
        private PCGenericControl _owner = null;
        /// <summary>
        /// To sort the List order by preserve the Group state
        /// </summary>
        /// <param name="eventArgs"></param>
        protected override void OnSorting(DataGridSortingEventArgs eventArgs)
        {
            // Do not let item control do the sorting!
            eventArgs.Handled = true;
            // BaseList reorders its own collection from the sort arguments, so the grid never
            // sorts its rows on its own.
            BaseList.Sorting(eventArgs);
        }

        /// <summary>
        /// Used to drag the drop if we selected multiple files using ctrl or shift key
        /// </summary>
        private DataGridItem _targetItem = null;

        /// <summary>
        /// Drag events are wired here. The resize and mouse-enter handlers are attached only after
        /// the control has loaded.
        /// </summary>
        public BaseDataGrid()
        {
            // MouseMove starts the drag. Drop records the row under the pointer, and the MouseMove
            // code reads that row once DoDragDrop returns.
            MouseMove += new MouseEventHandler(BaseDataGrid_MouseMove);
            // DragEnter, DragLeave and DragOver share one check that refuses the drop while the
            // pointer is not over a row.
            DragEnter += new DragEventHandler(BaseDataGrid_CheckDropTarget);
            DragLeave += new DragEventHandler(BaseDataGrid_CheckDropTarget);
            DragOver += new DragEventHandler(BaseDataGrid_CheckDropTarget);
            Drop += new DragEventHandler(BaseDataGrid_Drop);

            SelectionChanged += new SelectionChangedEventHandler(BaseDataGrid_SelectionChanged);
            //to fixed the bug 315962
            MouseLeftButtonDown += new MouseButtonEventHandler(BaseDataGrid_MouseLeftButtonDown);
            PreviewKeyDown += new KeyEventHandler(BaseDataGrid_PreviewKeyDown);
            Loaded += new RoutedEventHandler(BaseDataGrid_Loaded);            
        }

        void BaseDataGrid_Loaded(object sender, RoutedEventArgs e)
        {
            // automatically adjust the column width when resize the datagrid.
            SizeChanged += new SizeChangedEventHandler(BaseDataGrid_SizeChanged);
            MouseEnter += new MouseEventHandler(BaseDataGrid_MouseEnter);
        }
        /// <summary>
        /// Fixes each column to its current width in pixels when the cursor enters the datagrid
        /// </summary>
        void BaseDataGrid_MouseEnter(object sender, MouseEventArgs e)
        {
            // Nothing happens while the list is empty, so columns keep their declared widths until
            // items exist. Turning every column into a fixed pixel width is what lets the
            // SizeChanged handler spread resize changes, because that handler only adjusts
            // absolute widths.
            if (BaseList != null && BaseList.Count > 0)
            {
                foreach (DataGridColumn dgc in this.Columns)
                {
                    dgc.Width = new DataGridLength(dgc.ActualWidth, DataGridLengthUnitType.Pixel);
                }
            }
        }
        /// <summary>
        /// dynamically adjust column width when datagrid size changed
        /// </summary>
        void BaseDataGrid_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            if (e.WidthChanged && this.Columns.Count > 0)
            {
                // Example: the grid grows from 600 to 690 pixels with 3 columns, so each
                // absolute-width column gains 30 pixels. Shrinking gives a negative share. Columns
                // without an absolute width get no share, so in that case the total change is not
                // the full delta.
                double deltaWidth = (e.NewSize.Width - e.PreviousSize.Width);
                double widthToBeAdd = deltaWidth / (this.Columns.Count);
                foreach (Microsoft.Windows.Controls.DataGridColumn dgc in this.Columns)
                {
                    if (dgc.Width.IsAbsolute)
                    {
                        dgc.Width = new DataGridLength(dgc.ActualWidth + widthToBeAdd, DataGridLengthUnitType.Pixel);
                    }
                }
            }
        }

        /// <summary>
        /// Handle Left/Right key when file group have focus
        /// </summary>        
        void BaseDataGrid_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            // Acts only when the current cell is in the SourceColumn and exactly one item is
            // selected. Any other key or situation falls through to the grid's normal handling.
            if (CurrentCell.Column is SourceColumn && 1 == SelectedItems.Count)
            {
                DataGridItem DatumView = CurrentItem as DataGridItem;
                if (DatumView.IsGroup && DatumView.HasChildItems)
                {
                    // Left collapses an expanded group and Right expands a collapsed one. Setting
                    // Handled stops the grid from also moving the current cell.
                    if (Key.Left == e.Key && DatumView.IsExpanded)
                    {
                        DatumView.IsExpanded = false;
                        e.Handled = true;
                        return;
                    }
                    else if (Key.Right == e.Key && false == DatumView.IsExpanded)
                    {
                        DatumView.IsExpanded = true;
                        e.Handled = true;
                        return;
                    }
                }
                else if (DatumView.IsFileInGroup)//Is file in the group
                {
                    // Left on a file inside a group moves the selection to its parent group row.
                    // The parent is reached through the in-group implementation's GroupImp.
                    if (Key.Left == e.Key)
                    {
                        ItemImp_InGroup impInGroup = (ItemImp_InGroup)DatumView._imp;
                        DataGridItem parentItem = impInGroup.GroupImp._dataGridItem;
                        DatumView.IsSelected = false;
                        parentItem.IsSelected = true;
                        DataGridRow rowContainer = ItemContainerGenerator.ContainerFromItem(parentItem) as DataGridRow;
                        // Makes the parent row's first cell focusable so keyboard focus can land
                        // on the group. GetCell may return null, which is why there is a check.
                        DataGridCell cell = GetCell(rowContainer, 0);
                        if (null != cell)
                            cell.Focusable = true;

                        e.Handled = true;
                    }
                }
            }
        }

        /// <summary>
        /// Returns null when no row is given. Otherwise it looks up the cell in the row's cells
        /// presenter; a virtualized cell has no container yet, so the row is scrolled into view and
        /// the lookup is tried again.
        /// </summary>
        private DataGridCell GetCell(DataGridRow rowContainer, int column)
        {
            DataGridCell cell = null;
            if (null != rowContainer)
            {
                Microsoft.Windows.Controls.Primitives.DataGridCellsPresenter presenter = Utility.FindVisualChild<Microsoft.Windows.Controls.Primitives.DataGridCellsPresenter>(rowContainer);
                // try to get the cell but it may possibly be virtualized
                cell = (DataGridCell)presenter.ItemContainerGenerator.ContainerFromIndex(column);
                if (null == cell)
                {
                    // now try to bring into view and retreive the cell
                    base.ScrollIntoView(rowContainer, base.Columns[column]);
                    cell = (DataGridCell)presenter.ItemContainerGenerator.ContainerFromIndex(column);
                }
            }
            return cell;
        }

        //refer to bug 315962
        void BaseDataGrid_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            // GetDataGridRowOnEvent gives null when the click is not on a row. Clicking empty
            // space clears the selection and gives the grid focus.
            bool IsBlankArea = (null == Utility.GetDataGridRowOnEvent(e));
            if (IsBlankArea)
            {
                this.UnselectAll();
                this.Focus();
            }
        }

        void BaseDataGrid_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // With Ctrl held, focus is pulled back to the grid during multi-selection.
            if (Keyboard.IsKeyDown(Key.LeftCtrl) || Keyboard.IsKeyDown(Key.RightCtrl))
                Focus();
            //mark up mapped items
            IList SelectedList = this.SelectedItems;
            // Copies the grid's selection onto each item's IsSelected flag. The flag is written
            // only when it differs, so items that did not change are not set again.
            foreach (DataGridItem itm in this.Items)
            {
                if (SelectedList.Contains(itm))
                {
                    if (itm.IsSelected != true)
                        itm.IsSelected = true;
                }
                else
                {
                    if (itm.IsSelected != false)
                        itm.IsSelected = false;
                }
            }
        }
        /// <summary>
        /// This is for gridSource replace the addfilebutton
        /// </summary>
        public void OpenDlgAndAddFiles(string filter)
        {
            // Dialog work runs inside a PaletteSetRollUpOverride scope built from ParentWindow.
            // The scope is disposed when the block ends, even if an exception is thrown.
            using (new PaletteSetRollUpOverride(this.ParentWindow))
            {
                System.Windows.Forms.OpenFileDialog dlg = new System.Windows.Forms.OpenFileDialog();
                dlg.Filter = filter;
                dlg.Multiselect = true;
                if (System.Windows.Forms.DialogResult.OK == dlg.ShowDialog())
                {
                    // Chooses the target group. No selection means top level. A selected group is
                    // used itself, and a file inside a group sends new files to its GroupView. A
                    // selected top-level file also leaves groupView null.
                    DataGridItem groupItem = this.SelectedItem as DataGridItem;
                    DataGridItem groupView = null;
                    if (groupItem == null)
                        groupView = null;
                    else if (groupItem.IsGroup)
                        groupView = groupItem;
                    else if (groupItem._imp is ItemImp_InGroup)
                        groupView = (groupItem._imp as ItemImp_InGroup).GroupView;
                    foreach (string strName in dlg.FileNames)
                    {
                        if (false == string.IsNullOrEmpty(strName))
                        {
                            AddFile(strName, groupView);
                        }
                    }
                    // The group's grid parameter status is reset once after all files are added,
                    // not once per file.
                    if (groupView != null)
                        (groupView._imp as ItemImp_Group).ResetGridParamsStatus();
                }
            }
        }

        // Use file watcher to trigger this
        public void AddUniqueFileList(List<string> fileNames)
        {
            // Returns without doing anything when the list is null or empty, or when BaseList is
            // not set.
            if (fileNames == null || fileNames.Count == 0 || null == BaseList)
                return;
            // Only top-level file names are compared. Except yields distinct results with ordinal,
            // case-sensitive matching. For example, new names a.las, a.las and b.las with an
            // existing b.las add just a.las, once.
            IEnumerable<string> existingFiles = from item in BaseList where item.IsFileOutGroup select item.Name;
            IEnumerable<string> uniqueFiles = fileNames.Except(existingFiles);

            // Stays null, so every file from this path is added at the top level.
            DataGridItem existingGroup = null;
            List<SelectionDef> filter = null;
            // One filter is fetched and the same list object is assigned to every new item. Each
            // new item is also selected.
            MapPCUtil.GetFilter(ref filter);
            foreach (string newFileName in uniqueFiles)
            {
                DataGridItem newFile = AddFile(newFileName, existingGroup);
                if (newFile != null)
                {
                    newFile.Filter = filter;
                    newFile.IsSelected = true;
                }
            }
        }

        private DataGridItem AddFile(string fileName, DataGridItem group)
        {
            DataGridItem newFileItem = null;
            // A null or empty name returns null before any item or waypoint is created.
            if (String.IsNullOrEmpty(fileName))
                return null;
            // Without a group, a top-level item is created. With a group, the item is created only
            // if CanAddChild accepts the name; otherwise newFileItem stays null, but the waypoint
            // below is still recorded.
            if (null == group)
            {
                newFileItem = BaseList.CreateNewDatumView(fileName);
            }
            else if (((ItemImp_Group)group._imp).CanAddChild(fileName))
            {
                newFileItem = BaseList.CreateNewDatumView(fileName, false, group);
            }
            try
            {
                // Waypoint data holds the operation name, the lowercased extension and the file
                // size in bytes. FileInfo.Length throws if the file is missing, and the empty
                // catch keeps that from affecting the add.
                Hashtable ht = new Hashtable();
                FileInfo fileInfo = new FileInfo(fileName);
                ht.Add("MAP.PCOperationName", "Add File");
                ht.Add("MAP.PCOperationSourceFileType", Path.GetExtension(fileName).ToLowerInvariant());
                ht.Add("MAP.PCOperationFileSize", fileInfo.Length.ToString());
                PCWayPoint.SetWayPoint("MAP.PointcloudCatalog", BaseList.GetCIPStateName(), ht);
            }
            catch (Exception)
            { }

            // Null when the name was empty or the group refused the file.
            return newFileItem;
        }

        /// <summary>
        /// This is for gridSource replace the addgroupbutton
        /// </summary>
        public DataGridItem CreateGroup()
        {
            // A group is created with a null name and the group flag set.
            DataGridItem groupItem = BaseList.CreateNewDatumView(null, true);
            //WayPoint
            PCWayPoint.SetWayPoint("MAP.PointcloudCatalog", BaseList.GetCIPStateName(), "MAP.PCOperationName", "Create Group");
            return groupItem;
        }

        /// <summary>
        /// This is for gridSource replace the rmgroupbutton
        /// </summary>
        public void RemoveGroup()
        {
            // Only group items are removed, and one waypoint is recorded for each removed group.
            List<DataGridItem> list = BaseList.SelectedItems;
            foreach (DataGridItem groupItem in list)
            {
                if ((groupItem != null) && (groupItem.IsGroup))
                {
                    BaseList.RemoveViewAndData(groupItem);
                    //WayPoint
                    PCWayPoint.SetWayPoint("MAP.PointcloudCatalog", BaseList.GetCIPStateName(), "MAP.PCOperationName", "Remove Group");
                }
            }
        }

        /// <summary>
        /// This is for gridSource replace the rmfilebutton
        /// </summary>
        public void RemoveFile()
        {
            // Only non-group items are removed. The single waypoint is recorded whenever the
            // selection is non-empty, even if every selected item was a group.
            List<DataGridItem> list = BaseList.SelectedItems;
            foreach (DataGridItem fileItem in list)
            {
                if ((fileItem != null) && (false == fileItem.IsGroup))
                {
                    BaseList.RemoveViewAndData(fileItem);
                }
            }
            if (list.Count > 0)
            {
                //WayPoint
                PCWayPoint.SetWayPoint("MAP.PointcloudCatalog", BaseList.GetCIPStateName(), "MAP.PCOperationName", "Remove File");
            }
        }

        /// <summary>
        /// This is for gridSource replace the rmfromgroupbutton
        /// </summary>
        public void RemoveFromGroup()
        {
            List<DataGridItem> list = BaseList.SelectedItems;
            // Every selected item is handed to MoveChildOutFromGroup, with no IsFileInGroup check
            // here.
            for (int n = list.Count - 1; n >= 0; n--)
            {
                DataGridItem fileItem = list[n];
                BaseList.MoveChildOutFromGroup(fileItem);
            }
            if (list.Count > 0)
            {
                //WayPoint
                PCWayPoint.SetWayPoint("MAP.PointcloudCatalog", BaseList.GetCIPStateName(), "MAP.PCOperationName", "Remove From Group");
            }
        }

        /// <summary>
        /// Unselect all Items in it
        /// </summary>
        public void UnSelectAll()
        {
            // Clears the grid's SelectedItems directly. This differs from the inherited
            // UnselectAll, which the blank-area click handler uses.
            SelectedItems.Clear();
        }

        public PCGenericControl PcControl
        {
            get
            {
                // The search starts from the logical Parent. If nothing is found, the field stays
                // null and the search is repeated on the next read.
                if (null == this._owner)
                    this._owner = Utility.FindVisualParent<PCGenericControl>(this.Parent as UIElement);
                return this._owner;
            }
        }

        public void ResetGenerateAndAddButtons()
        {
            PcControl.ResetGenerateAndAddButtons();
        }

        /// <summary>
        /// Used by the DragEventHandler
        /// </summary>
        void BaseDataGrid_Drop(object sender, DragEventArgs e)
        {
            // Defaults to None. A drop on a row stores that row's item and reports Move, and Move
            // becomes the value DoDragDrop returns in the MouseMove handler.
            e.Effects = DragDropEffects.None;
            e.Handled = true;
            DataGridRow targetItem = Utility.FindVisualParent<DataGridRow>(e.OriginalSource as UIElement);
            if (targetItem != null)
            {
                _targetItem = targetItem.DataContext as DataGridItem;
                e.Effects = DragDropEffects.Move;
            }
        }

        /// <summary>
        /// Used by the DragEventHandler
        /// </summary>
        void BaseDataGrid_CheckDropTarget(object sender, DragEventArgs e)
        {
            // Off a row the drop is refused. On a row, whatever effect was proposed is kept.
            if (null == Utility.FindVisualParent<DataGridRow>(e.OriginalSource as UIElement))
            {
                e.Effects = DragDropEffects.None;
            }
            e.Handled = true;
        }

        /// <summary>
        /// Handles the MouseMove event of the BaseDataGrid control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.Input.MouseEventArgs"/> instance containing the event data.</param>
        void BaseDataGrid_MouseMove(object sender, MouseEventArgs e)
        {
            // A drag starts only while the left button is held over a selected row that is not
            // being edited. DoDragDrop blocks until the drop finishes or is cancelled.
            if (e.LeftButton == MouseButtonState.Pressed && e.OriginalSource != null)
            {
                DataGridRow row = Utility.GetDataGridRowOnEvent(e);
                if (row != null && row.IsSelected && !row.IsEditing)
                {
                    DataGridItem draggedItem = row.Item as DataGridItem;
                    DragDropEffects effects = DragDrop.DoDragDrop(row as DependencyObject, draggedItem, DragDropEffects.Move);
                    // Continues only if the Drop handler supplied a target and reported a move.
                    if (_targetItem != null &&
                        DragDropEffects.Move == effects)
                    {
                        DataGridItem target = _targetItem;
                        // Dropping onto an item that is itself selected does nothing.
                        if (SelectedItems.Contains(target))
                            return;
                        List<DataGridItem> selectedItems = BaseList.SelectedItems;
                        // if selected item is a file in a group whose group is also selected, do not want to process it
                        selectedItems = (from item in selectedItems where !item.IsFileInGroup || !selectedItems.Contains(item.ParentItem) select item).ToList();
                        if (target.IsGroup)
                        {
                            // Target is a group. Items already in it are skipped. Other selected
                            // groups move first in reverse order, then loose files move in their
                            // original order.
                            ItemImp_Group groupImp = target._imp as ItemImp_Group;
                            // group item itself does not containse it - to fixed bug #319595
                            List<DataGridItem> noGroupedSelectedItemsExceptTargetGroup = (from item in selectedItems where false == groupImp.ContainsChild(item._imp as ItemImp_InGroup) select item).ToList();

                            List<DataGridItem> groupItems = (from item in noGroupedSelectedItemsExceptTargetGroup where item.IsGroup && item != target select item).ToList();
                            DragAndDropFromBottomToTop(groupItems, target);//add group that have files before dragging in itself

                            List<DataGridItem> notGroupedFiles = (from item in noGroupedSelectedItemsExceptTargetGroup where false == item.IsGroup select item).ToList();
                            DragAndDropFromTopToBottom(notGroupedFiles, target);

                        }
                        else if (target.IsFileInGroup)
                        {
                            // Target is a file inside a group. Selected siblings from the same
                            // group are reordered first, then other groups, then the remaining
                            // non-group items in their original order.
                            List<DataGridItem> sameGroupFiles = (from item in selectedItems where item.ParentItem == target.ParentItem select item).ToList();
                            DragAndDropFromBottomToTop(sameGroupFiles, target);//bug 362844

                            List<DataGridItem> filesSameGroupExceptThisGroup = (from item in selectedItems where item.IsGroup && item != target.ParentItem select item).ToList();
                            DragAndDropFromBottomToTop(filesSameGroupExceptThisGroup, target);//add group that have files before dragging in itself

                            List<DataGridItem> notGroupedFiles = (from item in selectedItems where false == item.IsGroup && item.ParentItem != target.ParentItem select item).ToList();
                            DragAndDropFromTopToBottom(notGroupedFiles, target);
                        }
                        else
                        {
                            // Target is a top-level file. All selected items move in reverse
                            // order; for example, A, B, C onto T calls DragAndDropTo for C, then
                            // B, then A.
                            DragAndDropFromBottomToTop(selectedItems, target);
                        }

                        // The owner's buttons are refreshed after every completed move.
                        PcControl.ResetGenerateAndAddButtons();
                        PcControl.ResetRemoveFromGroupButton();
                    }
                }
            }
        }
        /// <summary>
        /// Sends items to BaseList.DragAndDropTo from the last to the first.
        /// </summary>
        private void DragAndDropFromBottomToTop(List<DataGridItem> sourceList, DataGridItem target)
        {
            // Drop this from the bottom(all the same)
            for (int i = sourceList.Count - 1; i >= 0; i--)
                BaseList.DragAndDropTo(sourceList[i], target);
        }

        /// <summary>
        /// Sends items to BaseList.DragAndDropTo from the first to the last.
        /// </summary>
        private void DragAndDropFromTopToBottom(List<DataGridItem> sourceList, DataGridItem target)
        {
            // Drop this from the top(all the same)
            for (int i = 0; i < sourceList.Count; i++)
                BaseList.DragAndDropTo(sourceList[i], target);
        }
        /// <summary>
        /// To move the selected item up one row
        /// </summary>
        public void MoveUp_MenuItem()
        {
            //Moves selected items up
            List<DataGridItem> selectedItems = this.BaseList.SelectedItems;
            // BaseList moves its own selected items; the grid does no reordering itself.
            BaseList.MoveUpSelectedItems();
        }

        /// <summary>
        /// To move the selected item down one row
        /// </summary>
        public void MoveDown_MenuItem()
        {
            //Moves selected items down
            List<DataGridItem> selectedItems = this.BaseList.SelectedItems;
            BaseList.MoveDownSelectedItems();
        }

        /// <summary>
        /// These handlers only forward to the public methods above.
        /// </summary>
        protected void btnRemoveFile_Click(object sender, RoutedEventArgs e)
        {
            this.RemoveFile();
        }
        protected void btnRemoveFromGroup_Click(object sender, RoutedEventArgs e)
        {
            this.RemoveFromGroup();
        }


        protected void MoveUp_MenuItem_Click(object sender, RoutedEventArgs e)
        {
            this.MoveUp_MenuItem();
        }
        protected void MoveDown_MenuItem_Click(object sender, RoutedEventArgs e)
        {
            this.MoveDown_MenuItem();
        }

        protected void btnRemoveGroup_Click(object sender, RoutedEventArgs e)
        {
            this.RemoveGroup();
        }

        protected void Filter_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            // Opens the filter window for the current item only when its filter is enabled.
            // IsPointCloud picks the command document name.
            DataGridItem currentDatumView = CurrentItem as DataGridItem;
            if (currentDatumView != null && currentDatumView.IsFilterEnabled)
            {
                string commandDocumentName = currentDatumView.IsPointCloud ? "MAP.PointCloudManager" : "MAP.GridSurface";
                using (new PaletteSetRollUpOverride(this.ParentWindow))
                {
                    PointCloudFilter ndwin = new PointCloudFilter(currentDatumView, commandDocumentName);
                    // Once the filter window finishes, OnFinished refreshes the owner's generate
                    // and add buttons.
                    ndwin.OnFinished += new PointCloudFilter.OnFinishedEventHandler(OnFinished);
                    AcMgd.ShowModalWindow(ndwin);
                }
            }
        }

        protected void OnFinished()
        {
            ResetGenerateAndAddButtons();
        }

        /// <summary>
        /// Must be set before use. Only MouseEnter and AddUniqueFileList check it for null.
        /// </summary>
        public DataGridItemList BaseList { get; set; }

        /// <summary>
        /// Palette passed to every PaletteSetRollUpOverride around the dialogs.
        /// </summary>
        public Autodesk.AutoCAD.Windows.PaletteSet ParentWindow { get; set; }

        /// <summary>
        /// Always reads false, and assignments are discarded.
        /// </summary>
        public bool IsPointCloud_BaseDataGrid
        {
            get
            {
                return false;
            }
            set
            {
            }
        }
    }
}
