/*
 * Models a group row in the point-cloud or grid-surface data grid: a group owns an ordered list of
 * in-group file items whose rows sit in the view list directly below the group row, in the same
 * order. Membership methods keep that list and the view list in step: adding inserts a row at the
 * group's tail, moving a file in or out swaps the item's wrapper over the same row, and reordering
 * moves both the data entry and the row. Every change to the list re-runs status generation and
 * notifies the row. The group derives a coordinate system from its children until one is set on
 * it, and GetTaskList turns the children into a merge or reprojection task followed by filtering
 * or grid-surface tasks.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Collections.ObjectModel;
#pragma warning disable 618

using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using Autodesk.AutoCAD.Utilities.PointCloud;
using Autodesk.Gis.Map.PointCloud.Manager;
using Autodesk.Gis.Map.PointCloud.UI.Properties;


namespace Autodesk.Gis.Map.PointCloud.UI
{
    #region Define ItemImp_Group based on ItemImp
    /// <summary>
    /// Child rows are expected to be contiguous after the group row; GetTailIndex and
    /// TailOfTheGroup rely on this layout.
    /// </summary>
    public class ItemImp_Group : ItemImp
    {
        /* internal storage of child files */
        private ObservableCollection<ItemImp_InGroup> _MergeFiles = null;

        /* indicate user has set cs or not, use to check if need to derive cs from children */
        private bool _userSetCS = false;

#region Membership methods

        /// <summary>
        /// Builds a datum and an in-group wrapper for the source file, then appends it; returns
        /// null when the group already holds that source file.
        /// </summary>
        public DataGridItem AddChild(string sourceFile, DataGridItemList viewList)
        {
            var inGroupItem = new DataGridItem(viewList.IsPointCloud);
            var datumInGroup = DatumWrapperFactory.NewDatum(_dataGridItem.IsPointCloud, _datumImp.GroupName, sourceFile);
            var inGroupImp = new ItemImp_InGroup(inGroupItem, this, datumInGroup);

            // When the group is empty, the first child's source decides the default output path.
            if (ChildCount == 0)
            {
                OutputFile = Utility.GetDefaultOutput(datumInGroup.SourceFile, _datumImp.IsPointCloud);
            }

            if (AppendChildItem_DataAndView(inGroupImp, viewList))
            {
                return inGroupItem;
            }
            return null;
        }

        public DataGridItem CreateChildWhenReadData(IDatumWrapper datumWrapper, DataGridItemList viewList)
        {
            var inGroupItem = new DataGridItem(viewList.IsPointCloud);
            var inGroupImp = new ItemImp_InGroup(inGroupItem, this, datumWrapper);

            if (AppendChildItem_DataAndView(inGroupImp, viewList))
            {
                return inGroupItem;
            }
            return null;
        }
        /// <summary>
        /// The new group wrapper is built over the row and its reference is not kept here; only the
        /// row is added to the view list.
        /// </summary>
        public static DataGridItem CreateDataGridItem_Group(IDatumWrapper datum, DataGridItemList viewList)
        {
            var groupItem = new DataGridItem(datum.IsPointCloud);
            new ItemImp_Group(groupItem, datum);
            viewList.Add(groupItem);
            return groupItem;
        }
        #endregion

        public ItemImp_Group(DataGridItem baseItem, IDatumWrapper datumImp)
            : base(baseItem, datumImp)
        {
            // Point-cloud groups also carry a code converted from the CS value, which for a group
            // may come from its children.
            if (datumImp.IsPointCloud)
            {
                this.MentorCode = Utility.EPSGCodeToMentorCode(CS);
            }
            GenerateStatus();
        }

        #region Implement ItemImp defined abstract methods

        public override bool IsFileInGroup
        {
            get { return false; }
        }

        public override bool HasChildItems 
        {
            get
            {
                return this._MergeFiles.Count > 0;
            }
            set
            {
                base.HasChildItems = value;
            }
        }

        /// <summary>
        /// The collection is created on first access so the change handler is attached exactly
        /// once; add, remove and reorder all raise it.
        /// </summary>
        public ObservableCollection<ItemImp_InGroup> MergeFiles
        {
            get
            {
                if (this._MergeFiles == null)
                {
                    this._MergeFiles = new ObservableCollection<ItemImp_InGroup>();
                    this._MergeFiles.CollectionChanged += new NotifyCollectionChangedEventHandler(MergeFiles_CollectionChanged); 
                }
                return this._MergeFiles;
            }
        }

        /// <summary>
        /// Any membership change invalidates the group's grid parameters and status: the status is
        /// cleared, regenerated from the new children, and the row is told to refresh.
        /// </summary>
        private void MergeFiles_CollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            // call _dataGridItem.NotifyGroupStatusChanged
            if (this._dataGridItem != null)
            {
                this.ResetGridParamsStatus();
                this.ResetStatus();
                this.GenerateStatus();
                this._dataGridItem.NotifyGroupStatusChanged();
            }
        }

        /// <summary>
        /// Recompute same task output file parameters
        /// </summary>
        public void ResetGridParamsStatus()
        {
            // Only grid-surface groups keep grid parameters; clearing the flag makes them be
            // computed again for the new set of children.
            if (!this._datumImp.IsPointCloud)
            {
                DatumWrapper_GridSurface group = this._datumImp as DatumWrapper_GridSurface;
                group.HasGridParamsInitialized = false;
            }
        }

        /// <summary>
        /// Obtain ranges for contour/gridsurface task.
        /// </summary>
        public Utility.Range GetMergeGroupRange(SelType st)
        {
            // The range starts inverted (MaxValue, MinValue) so the first child's bounds replace
            // it. An empty group, an unknown selection type, or any child whose range has min
            // equal to max stops the loop and yields (0, 0).
            Boolean bRet = false;
            Utility.Range groupRange = new Utility.Range(Double.MaxValue, Double.MinValue);
            foreach (ItemImp_InGroup child in this._MergeFiles)
            {
                if (SelType.SELELEVATION == st)
                {
                    bRet = MergeRange(groupRange, child._datumImp.ElevationRange);
                }
                else if (SelType.SELINTENSITY == st)
                {
                    bRet = MergeRange(groupRange, child._datumImp.IntensityRange);
                }
                else
                {
                    bRet = false;
                }

                if (!bRet)
                {
                    break;
                }
            }

            if (!bRet)
            {
                groupRange = new Utility.Range(0.0, 0.0);
            }

            return groupRange;
        }

        private Boolean MergeRange(Utility.Range groupRange, Utility.Range childRange)
        {
            // A flat range, such as (3, 3), counts as missing data and makes the whole group range
            // fall back to (0, 0).
            if (childRange.min == childRange.max)
            {
                return false;
            }

            if (childRange.min < groupRange.min)
            {
                groupRange.min = childRange.min;
            }
            if (childRange.max > groupRange.max)
            {
                groupRange.max = childRange.max;
            }
            return true;
        }

        public int ChildCount
        {
            get
            {
                return MergeFiles.Count;
            }
        }
        /// <summary>
        /// The item being renamed is skipped by reference, so keeping its own current source file
        /// is allowed.
        /// </summary>
        public bool CanUpdateChildSourceFile(ItemImp_InGroup inGroup, string sourceFile)
        {
            foreach (ItemImp_InGroup child in MergeFiles)
            {
                if (!object.ReferenceEquals(inGroup, child) && (child._datumImp.SourceFile == sourceFile))
                {
                    return false;
                }
            }
            return true;
        }

        public bool ContainsChild(ItemImp_InGroup inGroup)
        {
            return MergeFiles.Contains(inGroup);
        }


        /// <summary>
        /// With the group row at index 3 and two children, the last child row is at 5.
        /// </summary>
        public int GetTailIndex(DataGridItemList viewList)
        {
            int head = viewList.IndexOf(_dataGridItem);
            return head + MergeFiles.Count;
        }

        /// <summary>
        /// must be called after child data has been updated
        /// </summary>
        private void AppendChildItem_View(ItemImp_InGroup inGroupImp, DataGridItemList viewList)
        {
            // The insert must come before the Add: GetTailIndex counts MergeFiles, so adding first
            // would place the row one slot too far. For a group at 3 with two children the new row
            // goes to 6.
            viewList.Insert(GetTailIndex(viewList) + 1, inGroupImp._dataGridItem);
            MergeFiles.Add(inGroupImp);
            // A new child follows the group's visibility and expand state, so it stays hidden when
            // the group is collapsed.
            inGroupImp._dataGridItem.Visibility = IsExpanded ? _dataGridItem.Visibility : Visibility.Collapsed;
        }

        /// <summary>
        /// A source file already present in the group is rejected, so each source appears at most
        /// once.
        /// </summary>
        private bool AppendChildItem_DataAndView(ItemImp_InGroup inGroupImp, DataGridItemList viewList)
        {
            if (CanAddChild(inGroupImp._datumImp.SourceFile))
            {
                AppendChildItem_View(inGroupImp, viewList);
                return true;
            }
            return false;
        }

        public bool CanAddChild(string sourceFile)
        {
            foreach (ItemImp_InGroup inGroup in MergeFiles)
            {
                if (inGroup._datumImp.SourceFile == sourceFile)
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// The row object is reused: a standalone file wrapper with an empty group name and the
        /// child's name as source is built over the same DataGridItem, and the row is refreshed.
        /// </summary>
        private void MoveChildOut_Data(ItemImp_InGroup inGroupImp, bool isPointCloud)
        {
            this.MergeFiles.Remove(inGroupImp);

            var datumInNormal = DatumWrapperFactory.NewDatum(isPointCloud, string.Empty, inGroupImp.Name);
            var normalItem = new ItemImp_File(inGroupImp._dataGridItem, datumInNormal);
            inGroupImp._dataGridItem.Fresh();
        }

        /// <summary>
        /// The data change comes first so the group's tail already excludes this child; the row
        /// then moves to just after the remaining tail, which places it outside the group.
        /// </summary>
        public bool MoveChildOut(ItemImp_InGroup inGroupImp, DataGridItemList viewList)
        {
            if (this.MergeFiles.Contains(inGroupImp))
            {
                this.MoveChildOut_Data(inGroupImp, viewList.IsPointCloud);
                viewList.ViewMoveBehindTo(inGroupImp._dataGridItem, this.TailOfTheGroup);
                return true;
            }
            return false;
        } //end of MoveChildOut

        public DataGridItem TailOfTheGroup
        {
            get
            {
                // An empty group is its own tail, so items moved behind it land right after the
                // group row.
                return MergeFiles.Count == 0 ? _dataGridItem : MergeFiles[MergeFiles.Count - 1]._dataGridItem;
            }
        }

        /// <summary>
        /// Expand or collapse items in group.
        /// </summary>
        public override bool IsExpanded
        {
            get
            {
                return base.IsExpanded;
            }
            set
            {
                // Child rows follow the expand state; the base value is stored last, after the
                // visibilities are set.
                if (value)
                {
                    if (this._MergeFiles.Count > 0)
                    {
                        foreach (ItemImp_InGroup child in this._MergeFiles)
                        {
                            child._dataGridItem.Visibility = Visibility.Visible;
                        }
                    }
                }
                else
                {
                    if (this._MergeFiles.Count > 0)
                    {
                        foreach (ItemImp_InGroup child in this._MergeFiles)
                        {
                            child._dataGridItem.Visibility = Visibility.Collapsed;
                        }
                    } 
                }
                base.IsExpanded = value;
            }
        }

        public override string Name
        {
            get
            {
                return _datumImp.GroupName;
            }

            // The group name lives in the datum and is copied to the row so the grid shows the new
            // name.
            set
            {
                if (_datumImp.GroupName != value)
                {
                    _datumImp.GroupName = value;
                    _dataGridItem.Name = value;
                }
            }
        }

        public override string DisplayName
        {
            get
            {
                return this.Name;
            }
            // A name that fails the validity check is silently ignored and the old name stays.
            set
            {
                if (this.Name != value)
                {
                    if (Utility.CheckForValidName(value))
                    {
                        this.Name = value;
                    }
                }
            }
        }

        public override bool IsGroup
        {
            get { return true; }
        }

        /// <summary>
        /// Only children of this group are removed; the removed row is deleted from the view rather
        /// than turned into a standalone file.
        /// </summary>
        public void RemoveChild(ItemImp_InGroup inGroup, DataGridItemList viewList)
        {
            int pos = MergeFiles.IndexOf(inGroup);
            if(pos >= 0)
            {
                MergeFiles.Remove(inGroup);
                viewList.Remove(inGroup._dataGridItem);
            }
        }

        /// <summary>
        /// Children are turned back into standalone files and keep their rows in the view; only the
        /// group row itself is removed. The loop ends because MoveChildOut_Data removes each child
        /// from MergeFiles.
        /// </summary>
        public override void RemoveMyself(DataGridItemList viewList)
        {
            while (MergeFiles.Count > 0)
            {
                MoveChildOut_Data(MergeFiles[0], viewList.IsPointCloud);
            }
            viewList.Remove(this._dataGridItem);
        }

        /// <summary>
        /// Only the data side changes here: the file's existing row is wrapped as an in-group item
        /// and takes the group row's visibility, but its position in the view list is not changed.
        /// </summary>
        public bool Data_MoveFileIn(ItemImp_File fileImp)
        {
            if (CanAddChild(fileImp._datumImp.SourceFile))
            {
                if (ChildCount == 0)
                {
                    OutputFile = Utility.GetDefaultOutput(fileImp.Name, _datumImp.IsPointCloud);
                }

                // no need to update source file name here
                var datumInGroup = DatumWrapperFactory.NewDatum(_dataGridItem.IsPointCloud, string.Empty, fileImp.Name);
                var fileInGroup = new ItemImp_InGroup(fileImp._dataGridItem, this, datumInGroup);
                MergeFiles.Add(fileInGroup);
                fileInGroup._dataGridItem.Visibility = _dataGridItem.Visibility;
                fileInGroup._dataGridItem.Fresh();
                return true;
            }
            return false;
        }

        /// <summary>
        /// A group is moved as a block: its row and all child rows go after the target's last row.
        /// A target that is a group or an in-group file is resolved to that group's tail, and a
        /// target inside this group is ignored.
        /// </summary>
        public void ViewMoveBehindTo(DataGridItem target, DataGridItemList viewList)
        {
            if (object.ReferenceEquals(target.ParentItemImp, this))
            {
                return;
            }

            DataGridItem tailInTarget = target;
            // Move to the tail of the group when target is a group
            if (target.IsGroup)
            {
                tailInTarget = ((ItemImp_Group)target._imp).TailOfTheGroup;
            }
            else if (target.IsFileInGroup)
            {
                tailInTarget = ((ItemImp_InGroup)target._imp).GroupImp.TailOfTheGroup;
            }

            // already directly behind the target
            if (viewList.IndexOf(_dataGridItem) == viewList.IndexOf(tailInTarget) + 1)
            {
                return;
            }

            var itemList = new List<DataGridItem>();
            itemList.Add(_dataGridItem);
            foreach (ItemImp_InGroup childItem in MergeFiles)
            {
                itemList.Add(childItem._dataGridItem);
            }
            viewList.ViewMoveListBehindTo(itemList, tailInTarget);
        }

        /// <summary>
        /// Both view and data place childFrom right after childTo; when childFrom already sits
        /// directly after childTo, or the two are the same, nothing happens.
        /// </summary>
        public void DrapAndDropChild(ItemImp_InGroup childFrom, ItemImp_InGroup childTo, DataGridItemList viewList)
        {
            if (object.ReferenceEquals(childFrom, childTo))
            {
                return;
            }

            int indexFrom = MergeFiles.IndexOf(childFrom);
            int indexTo = MergeFiles.IndexOf(childTo);
            if (indexFrom == indexTo || indexFrom == indexTo + 1)
            {
                return;
            }

            DragAndDropChildTo((uint)indexFrom, (uint)indexTo);
            viewList.ViewMoveBehindTo(childFrom._dataGridItem, childTo._dataGridItem);
        }

        /// <summary>
        /// The data step mirrors ViewMoveBehindTo. With four children, moving 0 behind 2 removes
        /// index 0, so the old index 2 shifts to 1 and inserting at 2 lands right after it. Moving
        /// 3 behind 0 inserts at 1. A child not found gives -1, which as uint is too large for the
        /// count checks, so nothing moves.
        /// </summary>
        private void DragAndDropChildTo(uint indexFrom, uint indexTo)
        {
            if (ChildCount > indexFrom && ChildCount > indexTo && indexFrom != indexTo && indexFrom != indexTo + 1)
            {
                var childFrom = MergeFiles[(Int32)indexFrom];
                MergeFiles.RemoveAt((Int32)indexFrom);
                if (indexFrom < indexTo)
                {
                    MergeFiles.Insert((Int32)indexTo, childFrom);
                }
                else
                {
                    MergeFiles.Insert((Int32)indexTo + 1, childFrom);
                }
            }
        }


        // this function is used to unselect the child rows, but not itself
        public void UnSelectChildren()
        {
            if (HasChildItems)
            {
                foreach (ItemImp_InGroup childImp in MergeFiles)
                {
                    childImp._dataGridItem.IsSelected = false;
                }
            }
        }

        public override void ResetStatus()
        {
            //reset parent
            base.ResetStatus();

            foreach (ItemImp_InGroup child in MergeFiles)
            {
                child.ResetRowHeaderStatus(RowHeaderImageStatusType.Default, string.Empty);
            }
        }

        public override void GenerateStatus()
        {
            // Processing, selection and missing-CS states are left as they are; the other states
            // are rebuilt from the children and the output file.
            switch (RowHeaderImageStatus)
            {
                case RowHeaderImageStatusType.ProcessingError:
                case RowHeaderImageStatusType.ProcessingJob:
                case RowHeaderImageStatusType.SelectIndicator:
                case RowHeaderImageStatusType.NoCS:
                    break;
                case RowHeaderImageStatusType.Default:
                case RowHeaderImageStatusType.JobCompleted:
                case RowHeaderImageStatusType.JobQueued:
                case RowHeaderImageStatusType.OutputFileNotExists:
                case RowHeaderImageStatusType.SourceFileNotExists: 
                    // The flag turns false as soon as any child reports a missing source; the
                    // group is then marked SourceFileNotExists, and the flag is passed on to the
                    // output check.
                    bool isAllFileNotExist = true;
                    foreach (ItemImp_InGroup child in MergeFiles)
                    {
                        child.GenerateStatus();


                        if (isAllFileNotExist && RowHeaderImageStatusType.SourceFileNotExists == child.RowHeaderImageStatus)
                        {
                            isAllFileNotExist = false;
                        }
                    }

                    if (!isAllFileNotExist)
                    {
                        ResetRowHeaderStatus(RowHeaderImageStatusType.SourceFileNotExists, Resources.SourceNotExist);
                    }
                    GenerateStatusByOutput(isAllFileNotExist);
                    break; 
            }
        }

        /// <summary>
        /// get status to show according to OutputFile
        /// </summary>
        protected override void GenerateStatusByOutput(bool bSourceExist)
        {
            // An empty group with no output path shows the default status rather than an
            // output-based one.
            if (!this.HasChildItems && string.IsNullOrEmpty(this.OutputFile))
            {
                this.ResetRowHeaderStatus(RowHeaderImageStatusType.Default, string.Empty);
                return;
            }
            base.GenerateStatusByOutput(bSourceExist);
        }

        public override ushort CS
        {
            get
            {
                // A CS set on the group wins, even when it is 0; otherwise the first child with a
                // positive code is used. Children with codes 0, 4326 and 3857 give 4326, and 0 is
                // returned when no child has one.
                if (this._userSetCS || base.CS > 0)
                {
                    return base.CS;
                }
                else
                {
                    ushort csCode = 0;
                    foreach (ItemImp_InGroup childImp in this.MergeFiles)
                    {
                        if (childImp.CS > 0)
                        {
                            csCode = childImp.CS;
                            break;
                        }
                    }
                    return csCode;
                }
            }

            set
            {
                base.CS = value;
                this._userSetCS = true;
            }
        }
        #endregion

        #region getTasks and add it in the list
        /// <summary>
        /// For point clouds, each child first gets its own per-file tasks; their distinct outputs
        /// are merged into the group output when there are several, or only reprojected when there
        /// is one. A filter then adds a point-delete task on the group output. For grid surfaces,
        /// children are merged or reprojected into a temporary file that feeds the grid-surface
        /// tasks.
        /// </summary>
        public override List<GenericTask> GetTaskList()
        {
            var tasks = new List<GenericTask>();
            if (_datumImp.IsPointCloud)
            {
                foreach (ItemImp_InGroup child in MergeFiles)
                {
                    var ftCode = child._datumImp.EmbeddedEPSGCode;
                    ItemImp.AddTaskForSingleFile(tasks, child.Name, null, ftCode, child.CSWithCombination, Utility.GetSourceFileType(child.Name));
                }

                // Parepare sourceFiles list.
                var sourceFiles = new List<string>();
                // Outputs are deduplicated so the merge or reprojection takes each intermediate
                // file once; with no children no merge or reprojection task is added.
                foreach (var t in tasks)
                {
                    if (!sourceFiles.Contains(t.Output))
                    {
                        sourceFiles.Add(t.Output);
                    }
                }

                if (sourceFiles.Count > 1)  
                {
                     var gt1 = new MergeTask(sourceFiles, this.OutputFile, this.CS, true);
                     tasks.Add(gt1);  
                }
                else if (1 == sourceFiles.Count)  
                {
                    //if group has only one file, it's also considered as a group, but no need of merge operation
                    var ct = new CoorSysReprojectorTask(sourceFiles[0], this.OutputFile, this.CS);
                    tasks.Add(ct);
                }

                if (Filter != null && Filter.Count > 0)
                {
                    PointDeleteTask deleteTask = new PointDeleteTask(OutputFile, Filter);
                    tasks.Add(deleteTask);
                }
            }
            else
            {
                var sourceFileName = this.Name;
                if (this.IsGroup)
                {
                    var childNames = (
                        from child in MergeFiles
                        select child.Name).ToList();
                    sourceFileName = Utility.GetTempISDFileName();
                    if (1 < ChildCount)
                    {
                        var gt2 = new MergeTask(childNames, sourceFileName, CS, false);  
                        tasks.Add(gt2);  
                    }
                    else if (1 == ChildCount)
                    {
                        // if group has only one 
                        var ct = new CoorSysReprojectorTask(childNames[0], sourceFileName, CS);
                        tasks.Add(ct);
                    }
                }
                ItemImp.AddTasksForGridSurfaceExcludeGroup(tasks, _dataGridItem, sourceFileName);

            }

            return tasks;
        }

        #endregion

    } //end of class ItemImp_Group
    #endregion
}
