/*
 * Provides two row implementations that back DataGridItem rows: a standalone source file and a
 * file inside a group. A standalone row takes its name and default output path from the wrapped
 * datum. It works out its header status from whether the source file exists and from the
 * coordinate system, and it builds the processing tasks for its file. A grouped row hands removal,
 * source-file renames and the fallback coordinate system to its ItemImp_Group. It pushes its own
 * status changes up to that group, so parent and child headers stay in step. A grouped row returns
 * no task list of its own.
 */
using System;
using System.IO;
using Autodesk.Gis.Map.PointCloud.Manager;
using Autodesk.AutoCAD.ApplicationServices;
using System.Collections.Generic;
using Autodesk.Gis.Map.Utilities;
using Autodesk.Gis.Map.PointCloud.UI.Properties;

namespace Autodesk.Gis.Map.PointCloud.UI
{
    /// <summary>
    /// Row implementation for a single file that is not part of any group. It works out its own
    /// status and its own tasks.
    /// </summary>
    public class ItemImp_File : ItemImp
    {
        public ItemImp_File(DataGridItem baseItem, IDatumWrapper datumImp)
            : base(baseItem, datumImp)
        {
            this.NameFromData = datumImp.SourceFile;
            // An output path that is already present is kept. A default is derived from the source
            // file and datum kind only when the output is null or empty.
            if (String.IsNullOrEmpty(this.OutputFile))
            {
                OutputFile = Utility.GetDefaultOutput(datumImp.SourceFile, _datumImp.IsPointCloud);
            }

            // get mentor code only for Pointcloud, because gridsurface will get it during processing
            if (datumImp.IsPointCloud)
            {
                this.MentorCode = Utility.EPSGCodeToMentorCode(this.CS);
            }

            // Status is generated last because it reads the name and the coordinate-system state
            // set above.
            GenerateStatus();
        }

        public static DataGridItem CreateDataGridItem_File(IDatumWrapper datum, DataGridItemList viewList)
        {
            DataGridItem item = new DataGridItem(datum.IsPointCloud);
            // The new ItemImp_File is not kept in a local variable. Only its construction with the
            // new item matters here, before the item is added to the list.
            new ItemImp_File(item, datum);

            viewList.Add(item);
            return item;
        }

        public override bool IsGroup { get { return false; } }
        public override bool IsFileInGroup { get { return false; } }

        public override void GenerateStatus()
        {
            // Status is recomputed only from one of these six passive states. Any other state,
            // such as one set during processing, is left as it is.
            if (RowHeaderImageStatusType.Default != this.RowHeaderImageStatus &&
                RowHeaderImageStatusType.JobCompleted != this.RowHeaderImageStatus &&
                RowHeaderImageStatusType.JobQueued != this.RowHeaderImageStatus &&
                RowHeaderImageStatusType.SourceFileNotExists != this.RowHeaderImageStatus &&
                RowHeaderImageStatusType.OutputFileNotExists != this.RowHeaderImageStatus &&
                RowHeaderImageStatusType.NoCS != this.RowHeaderImageStatus)
            {
                return;
            }

            bool isSourceFileExists = true;
            // A missing source is recorded without returning early. A missing coordinate system
            // then takes priority; otherwise GenerateStatusByOutput receives the flag. For
            // example, a missing file with no CS ends up as NoCS, not SourceFileNotExists.
            if (!File.Exists(this.Name))
            {
                ResetRowHeaderStatus(RowHeaderImageStatusType.SourceFileNotExists, Properties.Resources.SourceNotExist);
                isSourceFileExists = false;
            }

            if (this.CSInvalid_NoCS)
            {
                ResetRowHeaderStatus(RowHeaderImageStatusType.NoCS, Properties.Resources.PCE_CSInvalid_NoCS);
                return;
            }

            GenerateStatusByOutput(isSourceFileExists);
        }

        public override List<GenericTask> GetTaskList()
        {
            List<GenericTask> taskList = new List<GenericTask>();
            DataGridItem item = _dataGridItem;

            // For a point cloud, the conversion task is added first. The PointDeleteTask for a
            // non-empty filter comes after it in the list and works on the converted output file.
            // Grid surfaces use the shared grid-surface task builder instead.
            if (_datumImp.IsPointCloud)
            {
                ushort csForTask = item.CS;

                Utility.SourceFileType sourceFileType = Utility.GetSourceFileType(item.Name);
                AddTaskForSingleFile(taskList, item.Name, item.OutputFile, _datumImp.EmbeddedEPSGCode, csForTask, sourceFileType);

                if (item.Filter != null && item.Filter.Count > 0)
                {
                    PointDeleteTask deleteTask = new PointDeleteTask(item.OutputFile, item.Filter);
                    taskList.Add(deleteTask);
                }
            }
            else
            {
                AddTasksForGridSurfaceExcludeGroup(taskList, item, item.Name);
            }
            return taskList;
        }
    }

    /// <summary>
    /// Row implementation for a file inside a group. It hands renames, removal and the fallback
    /// coordinate system to its ItemImp_Group and passes status changes up to it.
    /// </summary>
    public class ItemImp_InGroup : ItemImp
    {
        public ItemImp_Group GroupImp { get; set; }
        public DataGridItem GroupView { get { return this.GroupImp._dataGridItem; } }


        public ItemImp_InGroup(DataGridItem baseItem, ItemImp_Group group, IDatumWrapper datumImp)
            : base(baseItem, datumImp)
        {
            // The child datum takes the group's name, so both carry the same group name.
            datumImp.GroupName = group._datumImp.GroupName;
            this.GroupImp = group;
            this.NameFromData = datumImp.SourceFile;

            // get mentor code only for Pointcloud, because gridsurface will get it during processing
            if (datumImp.IsPointCloud)
            {
                this.MentorCode = Utility.EPSGCodeToMentorCode(this.CS);
            }
            this.GenerateStatus();
        }

        /// <summary>
        /// Only point cloud children let the user edit their coordinate system.
        /// </summary>
        public override bool IsCSEnabled { get { return this._dataGridItem.IsPointCloud; } }

        public override bool IsGroup { get { return false; } }
        public override bool IsFileInGroup { get { return true; } }

        public override string Name
        {
            get
            {
                return base.Name;
            }
            set
            {
                // A rename is ignored when the value is unchanged or when the group rejects it.
                // When it is accepted, the datum's source file is updated before the row name.
                if (this.Name != value && this.GroupImp.CanUpdateChildSourceFile(this, value))
                {
                    _datumImp.SourceFile = value;                    
                    base.Name = value;
                }
            }
        }


        /// <summary>
        /// Grouped rows always report filtering as disabled, but the setter still stores the value
        /// in the base.
        /// </summary>
        public override bool IsFilterEnabled
        {
            get
            {
                return false;
            }
            set
            {
                base.IsFilterEnabled = value;
            }
        }

        public override bool CSInvalid_NoCS { get { return false; } }
        /// <summary>
        /// A child CS of 0 means none is set, so the group's CS is used. For example, child 0 with
        /// group 5 gives 5, and child 7 gives 7.
        /// </summary>
        public ushort CSWithCombination
        {
            get
            {
                return (0 == CS) ? GroupImp.CS : CS;
            }
        }

        public override void RemoveMyself(DataGridItemList viewList)
        {
            GroupImp.RemoveChild(this, viewList);
        }

        /// <summary>
        /// Resetting a child also resets the group and regenerates its status, so the group header
        /// reflects the change.
        /// </summary>
        public override void ResetStatus() // Parents and Children are linked
        {
            base.ResetStatus();
            GroupImp.ResetStatus();
            GroupImp.GenerateStatus();
        }

        /// <summary>
        /// Only Default, SourceFileNotExists and NoCS are recomputed, and only from whether the
        /// file exists. Because CSInvalid_NoCS is false here, a child in NoCS becomes Default or
        /// SourceFileNotExists.
        /// </summary>
        public override void GenerateStatus()
        {
            RowHeaderImageStatusType temp1 = this.RowHeaderImageStatus;
            switch (this.RowHeaderImageStatus)
            {
                case RowHeaderImageStatusType.Default:
                case RowHeaderImageStatusType.SourceFileNotExists:
                case RowHeaderImageStatusType.NoCS:
                    if (!File.Exists(this.Name))
                    {
                        ResetRowHeaderStatus(RowHeaderImageStatusType.SourceFileNotExists, Properties.Resources.SourceNotExist);
                    }
                    else
                    {
                        ResetRowHeaderStatus(RowHeaderImageStatusType.Default, String.Empty);
                    }
                    break;
            }

            RowHeaderImageStatusType temp2 = this.RowHeaderImageStatus;
            // The group is touched only when the child's status actually changed. A missing source
            // marks the group as missing unless it already is. A child returning to Default makes
            // a group in ProcessingError or SourceFileNotExists regenerate its status.
            if (temp1 != temp2)
            {
                switch (temp2)
                {
                    case RowHeaderImageStatusType.SourceFileNotExists:
                        switch (GroupImp.RowHeaderImageStatus)
                        {
                            case RowHeaderImageStatusType.SourceFileNotExists:
                                break;
                            default:
                                GroupImp.ResetRowHeaderStatus(RowHeaderImageStatusType.SourceFileNotExists, Properties.Resources.SourceNotExist);
                                break;
                        }
                        break;

                    case RowHeaderImageStatusType.Default:
                        switch (GroupImp.RowHeaderImageStatus)
                        {
                            case RowHeaderImageStatusType.ProcessingError:
                            case RowHeaderImageStatusType.SourceFileNotExists:
                                GroupImp.GenerateStatus();
                                break;
                        }
                        break;
                }
            }


        }

        /// <summary>
        /// A grouped row returns null instead of a list of tasks.
        /// </summary>
        public override List<GenericTask> GetTaskList()
        {
            return null;
        }
    }
}
