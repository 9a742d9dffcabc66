/*
 * Keeps the rows of a point cloud or grid surface data grid in one flat list, with each group row
 * followed by its child rows. The constructor builds rows from datum wrappers. Sorting, move
 * up/down and drag-and-drop reorder rows while keeping a group's children behind it, and hand
 * data-side changes to the rows' ItemImp objects. The validation and enablement methods check a
 * list of rows, mark bad ones in their row headers and decide which buttons apply.
 * DatumWrapperFactory builds the datum behind each new row, and SaveToLocalData persists the order
 * after a sort.
 */
using Microsoft.Windows.Controls;
using Microsoft.Win32;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;

namespace Autodesk.Gis.Map.PointCloud.UI
{
    /// <summary>
    /// In fact, this is a listview model
    /// </summary>
    public abstract class DataGridItemList : ObservableCollection<DataGridItem>
    {
        /// <summary>
        /// Flipped on every Sorting call; true means ascending. It starts false, so the first sort
        /// is ascending.
        /// </summary>
        private bool _bSortOrder;

        public abstract string GetCIPStateName();

        /// <summary>
        /// Chooses which datum kind DatumWrapperFactory creates in CreateNewDatumView; true unless
        /// the constructor is told otherwise.
        /// </summary>
        public bool IsPointCloud
        {
            get { return _isPointCloud; }
        }
        private bool _isPointCloud = true;

        /// <summary>
        /// Rows are made by the ItemImp factory methods, which receive this list; a null list gives
        /// an empty grid.
        /// </summary>
        public DataGridItemList(List<IDatumWrapper> list, bool isPointCloudIn)
            : base()
        {
            _isPointCloud = isPointCloudIn;
            if (null != list)
            {
                // Holds the most recent group, so an INGROUP datum is attached only when it comes
                // after a group of the same name. For example, [group A, child of A, child of B]
                // keeps the first child and skips the second.
                ItemImp_Group gpImp = null;
                foreach (IDatumWrapper datum in list)
                {
                    switch (datum.ItemType)
                    {
                        case ItemType.GROUP:
                            DataGridItem group = ItemImp_Group.CreateDataGridItem_Group(datum, this);
                            gpImp = group._imp as ItemImp_Group;
                            break;
                        case ItemType.INGROUP:
                            if (null != gpImp && datum.GroupName == gpImp._datumImp.GroupName)
                            {
                                gpImp.CreateChildWhenReadData(datum, this);
                            }
                            break;
                        case ItemType.FILE:
                            ItemImp_File.CreateDataGridItem_File(datum, this);
                            break;
                    }
                }
            }
            // Locale changes must re-format the creation time cells, so the list listens to the
            // system-wide preference event.
            SystemEvents.UserPreferenceChanged += SystemEvents_UserPreferenceChanged;
        }

        void SystemEvents_UserPreferenceChanged(object sender, UserPreferenceChangedEventArgs e)
        {
            // Other preference categories are ignored; the converter culture is reset before each
            // row raises its change so that bound cells pick up the new format.
            if (null != e && e.Category == UserPreferenceCategory.Locale)
            {
                DateTimeToDisplayConverter.SetCultureInfo();
                foreach (DataGridItem item in this)
                {
                    item.NotifyCreationTimePropertyChanged();
                }
            }
        }

        public void Sorting(DataGridSortingEventArgs eventArgs)
        {
            // Copy of the rows in their current order, used later to find each group's children.
            List<DataGridItem> allItems = new List<DataGridItem>();
            foreach (DataGridItem item in this)
            {
                allItems.Add(item);
            }
            //only sort the parents
            List<DataGridItem> sortItems = allItems.Where(item => false == item.IsFileInGroup).ToList();
            // The direction does not depend on which column was clicked; each call just alternates
            // the header arrow.
            _bSortOrder = !_bSortOrder;

            if (_bSortOrder)
            {
                eventArgs.Column.SortDirection = System.ComponentModel.ListSortDirection.Ascending;
            }
            else
            {
                eventArgs.Column.SortDirection = System.ComponentModel.ListSortDirection.Descending;
            }

            // BubbleSorter.Sort reorders sortItems, and the loop then writes that order back into
            // this list. sortCount is the next position to fill. Trace [F2, G1, c1, F1] sorted to
            // [F1, G1, F2]: F1 moves to 0 giving [F1, F2, G1, c1]; G1 and then c1 move to 1 and 2
            // giving [F1, G1, c1, F2]; F2 is already at 3.
            BubbleSorter.Sort(sortItems, _bSortOrder);
            int sortCount = 0;
            foreach (DataGridItem item in sortItems)
            {
                if (sortCount >= this.Count) { return; }
                if (this[sortCount] != item)
                {
                    List<DataGridItem> toMove = new List<DataGridItem>();
                    toMove.Add(item);
                    if (item.IsGroup)
                    {
                        // The children come from the pre-sort snapshot, so they keep their
                        // relative order behind the group.
                        List<DataGridItem> viewToMove = allItems.Where(viewItem => viewItem.ParentItem == item).ToList();
                        toMove.AddRange(viewToMove);
                    }
                    for (int i = 0; i < toMove.Count; i++)
                    {
                        base.MoveItem(IndexOf(toMove[i]), sortCount);
                        sortCount++;
                    }
                }
                else
                {
                    // A row already in place is skipped, together with its children if it is a
                    // group, since they are expected directly behind it.
                    sortCount++;
                    if (this[sortCount - 1].IsGroup)
                    {
                        ItemImp_Group gpImp = this[sortCount - 1]._imp as ItemImp_Group;
                        sortCount += gpImp.ChildCount;
                    }
                }
            }
            // The new order is saved only after every row has been placed.
            SaveToLocalData();
        }

        public abstract bool SaveToLocalData();

        public void AddNewItem(DataGridItem item)
        {
            this.Add(item);
        }

        public void MoveChildOutFromGroup(DataGridItem item)
        {
            // Only in-group rows are moved out; any other row is ignored.
            ItemImp_InGroup chdImp = item._imp as ItemImp_InGroup;
            if (null != chdImp)
            {
                chdImp.GroupImp.MoveChildOut(chdImp, this);
            }
        }

        public void RemoveViewAndData(DataGridItem item)
        {
            item._imp.RemoveMyself(this);
        }

        public void ViewMoveBehindTo(DataGridItem fromItem, DataGridItem dstItem)
        {
            // Places fromItem directly behind dstItem. Moving down, removing the row shifts
            // dstItem up one, so dstIndex is the slot after it: [A, B, C] with A behind C gives
            // MoveItem(0, 2) and [B, C, A]. Moving up uses dstIndex + 1: C behind A gives [A, C,
            // B]. A row already directly behind, or the same row, is left alone.
            int fromIndex = IndexOf(fromItem);
            int dstIndex = IndexOf(dstItem);
            if (fromIndex < dstIndex)
            {
                base.MoveItem(fromIndex, dstIndex);
            }
            else if (fromIndex > dstIndex && fromIndex != dstIndex + 1)
            {
                base.MoveItem(fromIndex, dstIndex + 1);
            }
        }

        public void ViewMoveListBehindTo(List<DataGridItem> items, DataGridItem target)
        {
            // Each item goes behind the previous one, so the items end up after target in list
            // order.
            DataGridItem dstItem = target;
            foreach (DataGridItem item in items)
            {
                ViewMoveBehindTo(item, dstItem);
                dstItem = item;
            }
        }

        public void MoveUpSelectedItems()
        {
            // SelectedItems follows grid order, so upper rows move first; a row can't pass a
            // selected row above it, which keeps the selection's shape.
            List<DataGridItem> list = SelectedItems;
            for (int i = 0; i < list.Count; i++)
            {
                DataGridItem src = list[i];
                MoveUpOneItem(src);
            }
        }

        public void MoveDownSelectedItems()
        {
            List<DataGridItem> list = SelectedItems;
            // Walks from the bottom for the same reason as moving up.
            for (int i = list.Count - 1; i >= 0; i--)
            {
                DataGridItem src = list[i];
                MoveDownOneItem(src);
            }
        }

        public bool MoveUpOneItem(DataGridItem source)
        {
            // Returns false when the row is at the top or the move is blocked; otherwise the row
            // above is moved behind the source.
            int index = IndexOf(source);
            if (0 == index)
            {
                return false;
            }
            DataGridItem target = this[index - 1];
            // For a sibling in the same group only the sibling's own selection blocks; for a child
            // of another group the block is that group's selection, because a selected group moves
            // with its children.
            if(target.IsFileInGroup)
            {
                if (source.IsFileInGroup && ReferenceEquals(source.ParentItem, target.ParentItem))
                {
                    if (target.IsSelected)
                    {
                        return false;
                    }
                }
                else if (target.ParentItem.IsSelected)
                {
                    return false;
                }
            }
            else if(target.IsSelected)
            {
                return false;
            }
            // A child directly below a group header stays in that group.
            if (target.IsGroup && source.IsFileInGroup)
            {
                return false;
            }
            // A group moving up over an ungrouped file sends the file behind the group's last
            // child. For [F, G, c1, c2], G is at 1 with 2 children, so F moves to 3 giving [G, c1,
            // c2, F].
            if (target.IsFileOutGroup && source.IsGroup)
            {
                int dst_index = index + (source._imp as ItemImp_Group).ChildCount;
                base.MoveItem(IndexOf(target), dst_index);
                return true;
            }
            if (target.IsFileInGroup && !source.IsFileInGroup)
            {
                // A top-level row jumps over another group as a whole, so the target becomes that
                // group's header.
                target = target.ParentItem;
            }
            // The arguments are swapped on purpose: the row above is dropped behind the source,
            // which swaps the two.
            DragAndDropTo(target, source);
            return true;
        }

        public bool MoveDownOneItem(DataGridItem source)
        {
            // Returns false at the bottom or when blocked; otherwise the source is dropped behind
            // the row below.
            int index = IndexOf(source);
            if (index == Count - 1)
            {
                return false;
            }
            DataGridItem target = this[index + 1];
            if (source.IsGroup)
            {
                // A group's neighbour below is the row after its last child. For [G, c1, c2, F], G
                // at 0 with 2 children gives tail 2 and target F; if the tail is the last row,
                // nothing moves.
                int child_tail_index = index + (source._imp as ItemImp_Group).ChildCount;
                if (child_tail_index == Count - 1)
                {
                    return false;
                }
                target = this[child_tail_index + 1];
            }
            if (target.IsSelected)
            {
                return false;
            }
            //if the group is selected, its children will also be moved to dest group, so if dest is group & is selected, move it will cause error
            if (!target.IsFileInGroup && source.IsFileInGroup)
            {
                return false;
            }
            // An ungrouped file moving onto a group header jumps past the whole group. For [F, G,
            // c1], dstIndex is 1 + 1 = 2, giving [G, c1, F].
            if (target.IsGroup && source.IsFileOutGroup)
            {
                int dstIndex = IndexOf(target) + (target._imp as ItemImp_Group).ChildCount;
                base.MoveItem(index, dstIndex);
                return true;
            }
            DragAndDropTo(source, target);
            return true;
        }

        /// <summary>
        /// From = SmallIndex, To = LargeIndex, if From > To, use scollection move
        /// So, we first know the direction, then set a correct param for From and To.
        /// </summary>
        public void DragAndDropTo(DataGridItem source, DataGridItem target)
        {
            // Groups move through their own ItemImp so their children follow; children reorder
            // inside, change group or leave; ungrouped files join a group when dropped on its
            // header or a child; anything else goes behind the target.
            if (ReferenceEquals(source, target) || null == source || null == target)
            {
                return;
            }
            if (source.IsGroup)
            {
                ItemImp_Group imp = source._imp as ItemImp_Group;
                imp.ViewMoveBehindTo(target, this);
                return;
            }
            if (source.IsFileInGroup)
            {
                var sourceGroup = source.ParentItem;
                if (target.IsGroup)
                {
                    //drag to same group
                    if (ReferenceEquals(target, source.ParentItem))
                    {
                        return;
                    }
                    // Dropping a child on another group's header moves it out first and then into
                    // that group.
                    MoveChildOutFromGroup(source);
                    MoveItemIntoGroup(source, target);
                    return;
                }
                if (target.IsFileInGroup)
                {
                    //drag to same group
                    if (ReferenceEquals(source.ParentItem, target.ParentItem))
                    {
                        // Within one group the group's ItemImp reorders the children.
                        ItemImp_Group imp = target.ParentItemImp;
                        imp.DrapAndDropChild(source._imp as ItemImp_InGroup, target._imp as ItemImp_InGroup, this);
                        return;
                    }
                    else
                    {
                        MoveChildOutFromGroup(source);
                        MoveItemIntoGroup(source, target.ParentItem);
                        return;
                    }
                }
                //from need to move upper, to sth out, just move it to upper kindly
                MoveChildOutFromGroup(source);
                ViewMoveBehindTo(source, target);
                return;
            }
            // An ungrouped file dropped on a group header or on any child of a group joins that
            // group.
            if (target.IsGroup || target.IsFileInGroup)
            {
                DataGridItem container = target;
                if (target.IsFileInGroup)
                {
                    container = target.ParentItem;
                }
                MoveItemIntoGroup(source, container);
                return;
            }
            ViewMoveBehindTo(source, target);
        }

        private void MoveItemIntoGroup(DataGridItem source, DataGridItem group)
        {
            // The group's tail row is found before the data change, so the file ends up right
            // after what was the last child.
            int index = IndexOf(((ItemImp_Group)group._imp).TailOfTheGroup);
            ItemImp_Group gpImp = group._imp as ItemImp_Group;
            ItemImp_File fileImp = source._imp as ItemImp_File;
            if (null == gpImp || null == fileImp)
            {
                return;
            }
            // When Data_MoveFileIn returns false, the row is deselected and removed from the grid
            // instead of being placed.
            if (!gpImp.Data_MoveFileIn(fileImp))
            {
                source.IsSelected = false;
                this.Remove(source);
            }
            else
            {
                ViewMoveBehindTo(source, this[index]);
            }
            // The group is expanded in either case so the result is visible.
            group.IsExpanded = true;
        }

        protected string GetUniqueGroupName()
        {
            // Tries the base name, then the base name followed by 1, 2 and so on, until no group
            // row has that name; if groups with the base name and with 1 exist, the 2 name is
            // returned. Only group rows are compared.
            string groupName = Utility.StrMergeGroup;
            int index = 0;
            List<DataGridItem> copyItems = this.ToList();
            while (copyItems.Exists(item => (item.IsGroup && item.Name.Equals(groupName))))
            {
                groupName = Utility.StrMergeGroup + (++index);
            }
            return groupName;
        }

        /// <summary>
        /// Add a group / pc file / grid file
        /// </summary>
        public DataGridItem CreateNewDatumView(string sourceName, bool isGroup = false, DataGridItem parent = null)
        {
            // Non-group rows get an empty group name, which makes CreateWrapper pick a file
            // wrapper.
            string groupName = isGroup ? GetUniqueGroupName() : string.Empty;
            IDatumWrapper datumIn = DatumWrapperFactory.NewDatum(IsPointCloud, groupName, sourceName);
            if (isGroup)
            {
                DataGridItem item = ItemImp_Group.CreateDataGridItem_Group(datumIn, this);
                return item;
            }
            // Without a parent the row is a stand-alone file; with a parent that is not a group,
            // null is returned.
            if (null == parent)
            {
                datumIn.SourceFile = sourceName;
                DataGridItem child = ItemImp_File.CreateDataGridItem_File(datumIn, this);
                return child;
            }
            ItemImp_Group gpImp = parent._imp as ItemImp_Group;
            if (null != gpImp)
            {
                DataGridItem child = gpImp.AddChild(sourceName, this);
                return child;
            }
            return null;
        }

        public void ValidateSourcefile(List<DataGridItem> fileList)
        {
            if (fileList.Count <= 0)
            {
                return;
            }
            // A row's Name is checked as a file path; rows marked missing earlier are reset to
            // Default once the file exists again.
            var sourceNotExists = fileList.Where(item => false == item.IsGroup && false == System.IO.File.Exists(item.Name));
            foreach (DataGridItem item in sourceNotExists)
            {
                item.SetRowHeaderImageWithToolTip(RowHeaderImageStatusType.SourceFileNotExists, Properties.Resources.SourceNotExist);
            }
            var sourceExistsNow = fileList.Where(item => (RowHeaderImageStatusType.SourceFileNotExists == item.RowHeaderImageStatus) && System.IO.File.Exists(item.Name));
            foreach (var item in sourceExistsNow)
            {
                item.RowHeaderImageStatus = RowHeaderImageStatusType.Default;
            }
            int size = sourceNotExists.Count();
        }

        public void ValidateOutputfile(List<DataGridItem> fileList)
        {
            if (fileList.Count <= 0)
            {
                return;
            }

            // Top-level rows whose output no longer exists lose their creation time text first, so
            // the last step can reload times only where an output is present.
            var outputNotExists = fileList.Where(item => false == item.IsFileInGroup && false == Utility.OutputfileExists(item.OutputFile));
            foreach (DataGridItem item in outputNotExists)
            {
                item.CreationTimeString = string.Empty;
            }

            // Directory checks cover ungrouped files and groups that have at least one child.
            var invalid = fileList.Where(item => (item.IsFileOutGroup && Utility.OutputfileDirectoryInvalid(item.OutputFile)) ||
                                                 (item.IsGroup && (item._imp as ItemImp_Group).ChildCount > 0 && Utility.OutputfileDirectoryInvalid(item.OutputFile))
                                         );
            foreach (var item in invalid)
            {
                item.SetRowHeaderImageWithToolTip(RowHeaderImageStatusType.OutputFileNotExists, Properties.Resources.OutputFileDirInvalid);
            }

            var highLighteItems = fileList.Where(item => (false == item.IsFileInGroup) && string.IsNullOrEmpty(item.CreationTimeString) && Utility.OutputfileExists(item.OutputFile));
            foreach (var item in highLighteItems)
            {
                // Reads the creation time from the output file for top-level rows that show no
                // time but have an output.
                item._imp.CreationTime = Utility.GetPCCreationTime(item.OutputFile);
            }
        }

        public bool InvalidSourcefile(List<DataGridItem> fileList)
        {
            if (fileList.Count <= 0)
            {
                return false;
            }
            // Stops at the first missing source, so only that row is marked before true is
            // returned.
            var sourceNotExists = fileList.Where(item => false == item.IsGroup);
            foreach (DataGridItem item in sourceNotExists)
            {
                if (false == System.IO.File.Exists(item.Name))
                {
                    item.SetRowHeaderImageWithToolTip(RowHeaderImageStatusType.SourceFileNotExists, Properties.Resources.SourceNotExist);
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// group's checking is in the generate btn and addtomap btn logic
        /// </summary>
        public bool InvalidOutputfileDirectory(List<DataGridItem> fileList)
        {
            // Only top-level rows are checked, so children's output directories are not examined.
            if (fileList.Count <= 0)
            {
                return false;
            }
            var existsInvalidOutputfileDirectory = fileList.Where(item =>
                                                   false == item.IsFileInGroup);
            foreach (DataGridItem item in existsInvalidOutputfileDirectory)
            {
                if (Utility.OutputfileDirectoryInvalid(item.OutputFile))
                {
                    return true;
                }
            }
            return false;
        }

        public bool ContainsInvalidateItem(List<DataGridItem> items)
        {
            // The directory check runs first; source rows are marked only when every top-level
            // output directory is valid.
            if (InvalidOutputfileDirectory(items))
            {
                return true;
            }
            return InvalidSourcefile(items);
        }

        public bool IsGenerateEnabled(List<DataGridItem> fileList)
        {
            // Null or empty lists, rows with an error status, a child selected without its group,
            // and an empty group all disable generation.
            if (null == fileList || fileList.Count == 0)
            {
                return false;
            }
            if (DataGridItem.ExistsErrorStatusItems(fileList))
            {
                return false;
            }
            return false == (fileList.Exists(item => (item.IsFileInGroup && false == fileList.Contains((item._imp as ItemImp_InGroup).GroupView)) ||
                                                     (item.IsGroup && ((item._imp as ItemImp_Group).ChildCount == 0))
                                             ));
        }

         public bool IsAddToMapEnabled(List<DataGridItem> fileList)
        {
            if (null == fileList || fileList.Count == 0)
            {
                return false;
            }
            // Every top-level row needs a creation time, and every child must come with its
            // parent.
            return false == (fileList.Exists(item => (false == item._imp.CreationTime.HasValue && false == item.IsFileInGroup) ||
                                                     (item.IsFileInGroup && (false == fileList.Contains(item.ParentItem)))
                                             ));
        }
 
        public bool IsRemoveGroupBtnVisible(List<DataGridItem> fileList)
        {
            if (null == fileList || fileList.Count == 0)
            {
                return false;
            }
            // Visible only when the list holds groups and children whose group is also listed,
            // with no ungrouped files.
            return false == (fileList.Exists(item => (false == item.IsGroup && false == item.IsFileInGroup) ||
                                                     (item.IsFileInGroup && (false == fileList.Contains(item.ParentItem)))
                                             ));
        }

        public bool IsRemoveFromGroupBtnEnable(List<DataGridItem> fileList)
        {
            if (null == fileList || fileList.Count == 0)
            {
                return false;
            }
            // Enabled only when every listed row is a child of a group.
            return false == fileList.Exists(item => false == item.IsFileInGroup);
        }

        /// <summary>
        /// Gets the selected items.
        /// </summary>
        /// <value>The selected items.</value>
        public List<DataGridItem> SelectedItems
        {
            get
            {
                // Builds a new list on each read, in grid order, so the move loops can reorder the
                // grid while walking it.
                return this.Cast<DataGridItem>().Where(item => item.IsSelected).ToList();
            }
        }
    }

    public class DatumWrapperFactory
    {
        /// <summary>
        /// Picks a PointCloud_Datum or a GridSurface_Datum by the flag and adds the source file
        /// only when one is given. CreateWrapper then picks the row kind: a group name with no
        /// source gives a group, a group name with a source gives a child, and an empty group name
        /// gives a file.
        /// </summary>
        public static IDatumWrapper NewDatum(bool IsPointCloud, string groupName, string sourceFileName)
        {
            IDatumWrapper datum = null;
            bool bSourceFileSpecified = !string.IsNullOrEmpty(sourceFileName);
            if (IsPointCloud)
            {
                Manager.PointCloud_Datum pcDatum = new Manager.PointCloud_Datum();
                pcDatum.GroupName = groupName;
                if (bSourceFileSpecified)
                {
                    pcDatum.AppendSourceFile(sourceFileName);
                }
                datum = DatumWrapper_PointCloud.CreateWrapper(pcDatum);
            }
            else
            {
                Manager.GridSurface_Datum gridDatum = new Manager.GridSurface_Datum();
                gridDatum.GroupName = groupName;
                if (bSourceFileSpecified)
                {
                    gridDatum.AppendSourceFile(sourceFileName);
                }
                datum = DatumWrapper_GridSurface.CreateWrapper(gridDatum);
            }
            return datum;
        }
    }
}
