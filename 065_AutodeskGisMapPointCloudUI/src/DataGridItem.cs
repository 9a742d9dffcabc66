/*
 * Wraps one ItemImp as a bindable data-grid row: most properties read and write `_imp` and raise
 * PropertyChanged under the names declared below, so WPF bindings re-read them. The row also runs
 * the item's processing tasks one after another. StartTaskItem marks the row as processing,
 * fetches the task list and starts the first task. Each task's TaskFinished event reaches
 * OnTaskFinished, which checks the result and starts the next task; after the last task it raises
 * the finished callback, stops the stopwatch and records a way point. A failing result goes
 * through CheckProcessResult, which shows an error image with a tooltip and cancels the remaining
 * tasks; `_tasks`, `_curTaskIndex` and `_watch` carry this state between calls.
 */
using Autodesk.Gis.Map.PointCloud.Manager;
using Autodesk.Gis.Map.PointCloud.UI.Properties;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Controls;
using System;
using Autodesk.AutoCAD.Utilities.PointCloud;
using System.Diagnostics;
using System.IO;

namespace Autodesk.Gis.Map.PointCloud.UI
{
    public class DataGridItem : System.ComponentModel.INotifyPropertyChanged
    {
        /// <summary>
        /// These strings are passed as PropertyChangedEventArgs names, so a binding only refreshes
        /// when its path equals the string raised, not the constant's name.
        /// </summary>
        public const string StrGroupName = "GroupName";
        public const string StrOutputFile = "OutputFile";
        public const string StrFilter = "Filter";
        public const string StrCreationTime = "CreationTimeString";
        public const string StrIsFileInGroup = "IsFileInGroup";
        public const string StrIsFileOutGroup = "IsFileOutGroup";
        public const string StrRowHeaderImage = "RowHeaderImage";
        public const string StrIsOnProcess = "IsOnProcess";
        public const string StrIsToggleButtonEnabled = "IsToggleButtonEnabled";
        public const string StrIsExpanded = "IsExpanded";
        public const string StrIsSelected = "IsSelected";
        public const string StrVisibility = "Visibility";
        public const string StrHasChildItems = "HasChildItems";
        public const string StrDisplayName = "DisplayName";
        public const string StrIsFilterEnabled = "IsFilterEnabled";
        public const string StrMentorCode = "MentorCode";
        public const string StrIsCSEnabled = "IsCSEnabled";
        public const string StrHasCS = "HasCS";
        public const string StrGridParams = "GridParams";
        public const string StrOutputType = "OutputType";
       
        /// <summary>
        /// Set only by the constructor; it chooses the point-cloud or grid-surface branch in
        /// OnTaskFinished, CancelTask and SetCSByUserInput.
        /// </summary>
        protected bool _IsPointCloud = true;
        /// <summary>
        /// Refresh the view of the given property
        /// </summary>
        /// <param name="property"></param>
        public void FreshProperty(string property)
        {
            // The name is not checked, so an unknown name raises an event that no binding reacts
            // to.
            OnPropertyChanged(property);
        }
        /// <summary>
        /// Refresh the view of all properties
        /// </summary>
        public void Fresh()
        {
            // Raises a fixed subset of names; IsToggleButtonEnabled, IsSelected, GridParams and
            // OutputType are not refreshed here.
            OnPropertyChanged(StrDisplayName);
            OnPropertyChanged(StrGroupName);
            OnPropertyChanged(StrOutputFile);
            OnPropertyChanged(StrFilter);
            OnPropertyChanged(StrCreationTime);
            OnPropertyChanged(StrIsFileInGroup);
            OnPropertyChanged(StrIsFileOutGroup);
            OnPropertyChanged(StrRowHeaderImage);
            OnPropertyChanged(StrIsOnProcess);
            OnPropertyChanged(StrIsFilterEnabled);
            OnPropertyChanged(StrVisibility);
            OnPropertyChanged(StrHasChildItems);
            OnPropertyChanged(StrIsExpanded);
            OnPropertyChanged(StrHasCS);
            OnPropertyChanged(StrMentorCode);
            OnPropertyChanged(StrIsCSEnabled);
        }

        private bool _isToggleButtonEnabled = true;

        public bool IsToggleButtonEnabled {
            get
            {
                return _isToggleButtonEnabled;
            }
            set
            {
                // Notification is raised only when the value actually changes.
                if(_isToggleButtonEnabled!=value)
                {
                    _isToggleButtonEnabled = value;
                    OnPropertyChanged(StrIsToggleButtonEnabled);
                }
                
            }
        }

        private string _displayName = string.Empty;
        /// <summary>
        /// The constructor leaves `_imp` unset, and forwarded members dereference it, so `_imp`
        /// must be assigned (by SetImp or the public field) before they are read.
        /// </summary>
        public DataGridItem(bool IsPointCloud)
        {
            _IsPointCloud = IsPointCloud;
        }
        public bool IsPointCloud
        {
            get
            {
                return _IsPointCloud;
            }
        }
        public ItemImp _imp;
        private bool _IsSelected = false;
        /// <summary>
        /// A single delegate stored by the write-only TaskItemFinished property; a later assignment
        /// replaces the earlier one rather than combining with it.
        /// </summary>
        private TaskItemFinishedEventHandler _TaskItemFinished;
        /// <summary>
        /// Replace the imp while Transforming by Clone in Drag and Drop.
        /// </summary>
        /// <param name="itemImp"></param>
        public void SetImp(ItemImp itemImp)
        {
            // No notification is raised, so bound views keep the old values until Fresh or
            // FreshProperty is called.
            _imp = itemImp;
        }

        /// <summary>
        /// The Name Property is a Forwarding Property, it just forwards the NAME Property to Datum Implement object.
        /// </summary>
        public virtual string Name
        {
            get {
                return _imp.Name;
            }
            set
            {
                if (_imp.Name != value)
                {
                    _imp.Name = value;
                    // A name change raises DisplayName, not Name, because DisplayName is the name
                    // constant declared for display.
                    OnPropertyChanged(StrDisplayName);
                }
            }
        }
        public string DisplayName
        {
            get 
            {
                return _imp.DisplayName;
            }
            set
            {
                if (_imp.DisplayName != value)
                {
                    _imp.DisplayName = value;
                    OnPropertyChanged(StrDisplayName);
                }
            }
        }
        /// <summary>
        /// Refresh the status of this item.
        /// </summary>
        public void RefreshStatus()
        {
            _imp.GenerateStatus();
        }
        /// <summary>
        /// The opposite action of Refresh Status, Reset the status and then refresh it.
        /// </summary>
        public void ResetStatus()
        {
            // The reset must come before GenerateStatus so the new status is built from the
            // cleared state.
            _imp.ResetStatus();
            RefreshStatus();
        }

        /// <summary>
        /// Setting the output file also updates the output type for grid items.
        /// </summary>
        public virtual string OutputFile
        {
            get { return _imp.OutputFile; }
            set 
            { 
                // The notification for OutputFile is raised before the type update, which raises
                // OutputType separately when the type changes.
                _imp.OutputFile = value;
                OnPropertyChanged(StrOutputFile);
                FileType outType;
                // The point-cloud test reads the datum's own flag; only non-point-cloud items
                // whose path Utility.TryGetGridFileType accepts get their OutputType updated.
                if (!_imp._datumImp.IsPointCloud && Utility.TryGetGridFileType(value, out outType))
                {
                    OutputType = outType;
                }
            }
        }
        /// <summary>
        /// Forwarding the changes to GridParams
        /// </summary>
        public FileType? OutputType
        {
            get
            { 
                // Null means the item has no grid parameters, which also makes the setter below do
                // nothing.
                if(GridParams==null)
                    return null;
                return GridParams.Type;
            }
            set
            {
                if (GridParams == null)
                    return;

                // Assigning the type already stored writes nothing and raises no OutputType
                // notification.
                if (GridParams.Type != value.Value)
                {
                    GridCreateParams newParam = new GridCreateParams();
                    newParam = GridParams; newParam.Type = value.Value;
                    _imp.GridParams = newParam;
                    OnPropertyChanged(StrOutputType);
                }
            }
        }
        
        public List<SelectionDef> Filter
        {
            get
            { 
                return _imp.Filter;
            }
            set
            {
                // Always raises Filter, even when the same list is assigned again.
                _imp.Filter = value;
                OnPropertyChanged(StrFilter);
            }
        }
        /// <summary>
        /// Just a displaying only property member.
        /// </summary>
        public string CreationTimeString
        {
            get 
            { 
                return _imp.CreationTimeString; 
            }
            set
            {
                // The assigned value is discarded; assigning anything only tells bindings to
                // re-read the getter. HasCSColumn, HasGridParamsColumn, CS, GridParams and
                // IsCSEnabled behave the same way.
                OnPropertyChanged(StrCreationTime);
            }
        }

        #region Group > Operaion / Status Controlling
        /// <summary>
        /// Whether this item is a group item, which can have child items.
        /// </summary>
        public bool IsGroup
        {
            get 
            {
                return _imp.IsGroup;
            }
        }
        public bool IsFileInGroup
        {
            get 
            {
                return _imp.IsFileInGroup;
            }
        }
        public bool IsFileOutGroup
        {
            get
            {
                return _imp.IsFileOutGroup;
            }
        }
        public DataGridItem ParentItem
        {
                get
                {
                    // Only rows whose imp is an ItemImp_InGroup have a parent; top-level rows and
                    // groups return null.
                    ItemImp_InGroup child = _imp as ItemImp_InGroup;
                    if (child != null)
                        return child.GroupView;
                    return null;
                }
        }
        public ItemImp_Group ParentItemImp
        {
                get
                {
                    ItemImp_InGroup child = _imp as ItemImp_InGroup;
                    if (child != null)
                        return child.GroupImp;
                    return null;
                }
        }
        public RowHeaderImageStatusType RowHeaderImageStatus
        {
            get
            {
                return _imp.RowHeaderImageStatus;
            }
            set
            {
                _imp.RowHeaderImageStatus = value;
                // The image is derived from the status, and its setter raises both RowHeaderImage
                // and IsOnProcess; no separate notification is raised for the status itself.
                RowHeaderImage = Utility.GetRowHeaderImage(value);
            }
        }
        /// <summary>
        /// The Main Display View entry of Indicator, it's pure image only item at current stage.
        /// </summary>
        public Image RowHeaderImage
        {
            get
            {
                return _imp.RowHeaderImage;
            }
            set 
            {
                _imp.RowHeaderImage = value;
                OnPropertyChanged(StrRowHeaderImage);
                // IsOnProcess is computed from the status, so it is raised together with the image
                // that follows each status change.
                OnPropertyChanged(StrIsOnProcess);
            }
        }
        public bool IsFilterEnabled
        {
            get 
            {
                return _imp.IsFilterEnabled;
            }
            set 
            {
                _imp.IsFilterEnabled = value;
                OnPropertyChanged(StrIsFilterEnabled);
            }
        }
        public bool IsOnProcess
        {
            get
            {
                // True only for ProcessingJob; completed or error states read as false.
                if (RowHeaderImageStatusType.ProcessingJob == RowHeaderImageStatus)
                    return true;
                return false;
            }
        }

        /// <summary>
        /// Returns true at the first item whose status is ProcessingError, SourceFileNotExists,
        /// OutputFileNotExists or NoCS, and false for an empty sequence. RaiseTaskItemFinishedEvent
        /// uses it with a one-item list to test this row alone.
        /// </summary>
        public static bool ExistsErrorStatusItems(IEnumerable<DataGridItem> datumViewList)
        {
            foreach (DataGridItem itemCheck in datumViewList)
            {
                if (itemCheck.RowHeaderImageStatus == RowHeaderImageStatusType.ProcessingError || 
                    itemCheck.RowHeaderImageStatus == RowHeaderImageStatusType.SourceFileNotExists ||
                    itemCheck.RowHeaderImageStatus == RowHeaderImageStatusType.OutputFileNotExists ||
                    itemCheck.RowHeaderImageStatus == RowHeaderImageStatusType.NoCS)
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Raise PropertyChanged Event for specified property
        /// </summary>
        /// <param name="propertyName"></param>
        public virtual void OnPropertyChanged(string propertyName)
        {
            // With no subscribers the event is null and nothing is raised.
            if (PropertyChanged != null)
                PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
        }

        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        #endregion

        #region UI Binding for special UI

        #region IsExpanded
        
        public bool IsExpanded
        {
            get
            {
                return _imp.IsExpanded;
            }
            set
            {
                // Stored in `_imp` and raised on every assignment, even when unchanged.
                _imp.IsExpanded = value;                
                OnPropertyChanged(StrIsExpanded);                
            }
        }
        #endregion
        public bool IsSelected
        {
            get { return _IsSelected; }
            set
            {                
                // Kept on this object rather than in `_imp`, so SetImp leaves the selection
                // unchanged.
                _IsSelected = value;
                OnPropertyChanged(StrIsSelected);
            }
        }                
        
        private System.Windows.Visibility _visibility=System.Windows.Visibility.Visible;
        /// <summary>
        /// This Visibility Property is a SINGLE-WAY binding, the UI just reading the value from item view/datum object.
        /// If the value changes, notify will be raised.
        /// </summary>
        public System.Windows.Visibility Visibility
        {
            get
            {
                return _visibility;
            }
            set
            {
                // Stored on this object like IsSelected, and raised only on an actual change.
                if(_visibility!=value)
                {
                    _visibility = value;
                    OnPropertyChanged(StrVisibility);
                }
            }
        }
        public bool HasChildItems
        {
            get { return _imp.HasChildItems; }
            set
            {
                _imp.HasChildItems = value;                
                OnPropertyChanged(StrHasChildItems);
            }
        }
        #region Status and Row Header
        public void SetRowHeaderToolTip(string strToolTip)
        {
            // Does nothing when there is no image or no text; otherwise a new ToolTip replaces any
            // earlier one on the image.
            if (RowHeaderImage != null && !string.IsNullOrEmpty(strToolTip))
            {
                ToolTip tt = new System.Windows.Controls.ToolTip(); tt.Content = strToolTip;
                RowHeaderImage.ToolTip = tt;
            }
        }
        public void SetRowHeaderImageWithToolTip(RowHeaderImageStatusType type, string strToolTip)
        {
            // The status is set first so RowHeaderImage is already the new image when the tooltip
            // is attached to it.
            RowHeaderImageStatus = type;
            if (!string.IsNullOrEmpty(strToolTip))
            {
                ToolTip tt = new System.Windows.Controls.ToolTip(); tt.Content = strToolTip;
                RowHeaderImage.ToolTip = tt;
            }
        }

        /// <summary>
        /// Returns true for NoError and false otherwise; callers continue the task chain only on
        /// true. A failure shows the ProcessingError image with the matching message and cancels
        /// all tasks.
        /// </summary>
        public bool CheckProcessResult(ErrCode errCode)
        {
            if (errCode == ErrCode.NoError)
                return true;
            
            string strErrInfo = GetErrorToolTip(errCode);

            SetRowHeaderImageWithToolTip(RowHeaderImageStatusType.ProcessingError, strErrInfo);
            CancelTask();
            return false;
        }

        private string GetErrorToolTip(ErrCode errCode)
        {
            string strErrInfo=string.Empty; 
            // Each listed code maps to its own localized resource string; Unknown and any code not
            // listed fall to PCE_Unknown.
            switch (errCode)
            {
                case ErrCode.LargeData:
                    strErrInfo = Resources.PCE_LargeData;
                    break;
                case ErrCode.UnknownFileType:
                    strErrInfo = Resources.PCE_UnknownFileType;
                    break;
                case ErrCode.CoordSysReprojectFail:
                    strErrInfo = Resources.PCE_CoordSysReprojectFail;
                    break;                
                case ErrCode.CoordSysAssignFail:
                    strErrInfo = Resources.PCE_CoordSysAssignFail;
                    break;
                case ErrCode.DiskSpaceTooSmall:
                    strErrInfo = Resources.PCE_DiskSpaceTooSmall;
                    break;
                case ErrCode.FileDataSelectorInvalid:
                    strErrInfo = Resources.PCE_FileDataSelectorInvalid;
                    break;
                case ErrCode.FileNotClosed:
                    strErrInfo = Resources.PCE_FileNotClosed;
                    break;
                case ErrCode.FileNotCreated:
                    strErrInfo = Resources.PCE_FileNotCreated;
                    break;
                case ErrCode.FileNotFound:
                    strErrInfo = Resources.PCE_FileNotFound;
                    break;
                case ErrCode.FileNotOpened:
                    strErrInfo = Resources.PCE_FileNotOpened;
                    break;
                case ErrCode.FileNotWritten:
                    strErrInfo = Resources.PCE_FileNotWritten;
                    break;
                case ErrCode.FileWrongFormat:
                    strErrInfo = Resources.PCE_FileWrongFormat;
                    break;

                case ErrCode.ThreadTerminated:
                    strErrInfo = Resources.PCE_ThreadTerminated;
                    break;
                case ErrCode.TIFFSizeLimitExceeded:
                    strErrInfo = Resources.PCE_TIFFSizeLimitExceeded;
                    break;

                case ErrCode.Unknown:
                default:
                    strErrInfo = Resources.PCE_Unknown;
                    break;
            }
            return strErrInfo;
        }

        public TaskItemFinishedEventHandler TaskItemFinished
        {
            set
            {
                _TaskItemFinished = value;
            }
        }

        public void RaiseTaskItemFinishedEvent()
        {
            // A row still marked ProcessingJob with no error status becomes JobCompleted. The
            // callback below is invoked whether or not an error occurred.
            if (!ExistsErrorStatusItems(new List<DataGridItem>() { this } ) )
            {
                if (RowHeaderImageStatus == RowHeaderImageStatusType.ProcessingJob)
                {
                    // Written directly on `_imp`, bypassing the RowHeaderImageStatus setter, so
                    // this line sets no new image and raises no notification.
                    _imp.RowHeaderImageStatus = RowHeaderImageStatusType.JobCompleted;
                    RefreshStatus();
                }
            }
            if (_TaskItemFinished != null)
                _TaskItemFinished();
        }

        /// <summary>
        /// The ProcessingJob status is set before the CS check, so a NoCS failure replaces it with
        /// the NoCS image. The stopwatch starts only when the first task's Do returns NoError. A
        /// null or empty task list starts nothing here; GetStatusMessage handles those cases.
        /// </summary>
        public void StartTaskItem()
        {
            _imp.RowHeaderImageStatus = RowHeaderImageStatusType.ProcessingJob;
            RefreshStatus();

            //check cs validation
            if (_imp.CSInvalid_NoCS)
            {
                SetRowHeaderImageWithToolTip(RowHeaderImageStatusType.NoCS, Resources.PCE_CSInvalid_NoCS);
                CancelTask();
                return;
            }
            _tasks = _imp.GetTaskList();
            if (_tasks != null && _tasks.Count > 0)
            {
                _curTaskIndex = 0;
                if (CheckProcessResult(DoCurrentTask()))
                {
                    StartCIPWatch();
                }
            }
        }
        /// <summary>
        /// Set to null by CancelTask, which GetStatusMessage then treats as finished.
        /// </summary>
        private List<GenericTask> _tasks;
        private int _curTaskIndex;
        /// <summary>
        /// Returns the current task's message while tasks remain. A null list raises the finished
        /// event and returns empty. An empty list refreshes the status and completes the row before
        /// returning empty. These events are raised again on every call in those states.
        /// </summary>
        public string GetStatusMessage()
        {
            // 2012.04.09, add the logic for checking when there is nothing to do.
            if (_tasks == null)
            {
                RaiseTaskItemFinishedEvent();
            }
            else if (_tasks.Count == 0)
            {
                RefreshStatus();
                CheckProcessResult(ErrCode.NoError);
                RaiseTaskItemFinishedEvent();
            }
            else if (_curTaskIndex < _tasks.Count)
                return _tasks[_curTaskIndex].GetStatusMessage();
            return string.Empty;
        }
        /// <summary>
        /// Runs when the current task raises TaskFinished. For example, with three tasks, the
        /// finish at index 0 starts index 1, the finish at 1 starts 2, and the finish at 2 takes
        /// the last-task path; with one task that path is taken at once. A failed result at any
        /// step stops the chain through CheckProcessResult.
        /// </summary>
        private void OnTaskFinished()
        {
            if (_curTaskIndex < _tasks.Count - 1)
            {
                if (CheckProcessResult(_tasks[_curTaskIndex].GetResultCode()))
                {
                    _curTaskIndex++;
                    CheckProcessResult(DoCurrentTask());
                }
                return;
            }
            //Last task finished
            RefreshStatus();
            // A failed last result sets the error status and cancels before the finished event, so
            // RaiseTaskItemFinishedEvent leaves the error status in place.
            CheckProcessResult(_tasks[_curTaskIndex].GetResultCode());
            RaiseTaskItemFinishedEvent();
            if (_watch != null && _watch.IsRunning)
            {
                _watch.Stop();
            }
            // The way point is recorded after the watch is stopped, so the elapsed time covers the
            // whole task chain.
            if (IsPointCloud)
            {
                TaskFinishedSetWayPoint("Generate Index", "MAP.PointCloudManager");
            }
            else
            {
                TaskFinishedSetWayPoint("Generate Surface", "MAP.GridSurface");
            }
        }
        public ErrCode DoCurrentTask()
        {
            GenericTask task = _tasks[_curTaskIndex];
            // The handler is attached before Do runs, so a task that finishes during Do still
            // reaches OnTaskFinished.
            task.TaskFinished += new GenericTask.TaskFinishedEventHandler(OnTaskFinished);
            ErrCode errcode = ErrCode.Unknown;
            try
            {
                // An exception from Do leaves errcode as Unknown, which CheckProcessResult shows
                // as the unknown-error message.
                errcode = task.Do();
            }
            catch (Exception)
            {
            }
            return errcode;
        }
        /// <summary>
        /// Cancels every task. For group items it also deletes each existing output file of an
        /// ImportTask through IndexFileDeleter, then drops the task list. If `_tasks` is already
        /// null, the loop throws and the catch skips to stopping the watch, so a repeated cancel
        /// still stops the watch and records the way point.
        /// </summary>
        public void CancelTask()
        {
            try
            {
                foreach (GenericTask item in _tasks)
                {
                    item.Cancel();
                }
                if (IsGroup)
                {
                    foreach (GenericTask item in _tasks)
                    {
                        if ((item is ImportTask) && File.Exists(item.Output))
                        {
                            IndexFileDeleter deleter = new IndexFileDeleter(item.Output);
                            deleter.Delete();
                        }
                    }
                }
                _tasks = null;
            }
            catch (Exception)
            {
            }
            if (_watch != null && _watch.IsRunning)
            {
                _watch.Stop();
            }
            if (IsPointCloud)
            {
                PCWayPoint.SetWayPoint("MAP.PointcloudCatalog", "MAP.PointCloudManager",
                    "MAP.PCOperationName", "Cancel Processing");
            }
            else
            {
                PCWayPoint.SetWayPoint("MAP.PointcloudCatalog", "MAP.GridSurface",
                    "MAP.PCOperationName", "Cancel Processing");
            }
        }
        private Stopwatch _watch;
        public void StartCIPWatch()
        {
            // Reset clears any earlier elapsed time, so a rerun of the same item is timed from
            // zero.
            if (_watch != null)
            {
                // Reset clears the earlier elapsed time, so a rerun of the same item is timed from
                // zero.
                _watch.Reset();
            }
            else
            {
                _watch = new Stopwatch();
            }
            _watch.Start();
        }
        public void TaskFinishedSetWayPoint(string opName, string stateName)
        {
            // An item whose watch was never started records nothing, since there is no elapsed
            // time to report.
            if (string.IsNullOrEmpty(opName) || string.IsNullOrEmpty(stateName) || _watch == null)
            {
                return;
            }

            FilterToDisplayConverter conv = new FilterToDisplayConverter();
            // The filter's display text comes from the same converter the view uses; a null or
            // empty result is stored as an empty string.
            string strFilter = conv.Convert(Filter, null, null, null) as string;
            if (string.IsNullOrEmpty(strFilter))
            {
                strFilter = string.Empty;
            }
            Hashtable ht = new Hashtable();
            ht.Add("MAP.PCOperationName", opName);
            // The extension is lowercased, so an output path ending in "scan.XYZ" is recorded as
            // ".xyz".
            ht.Add("MAP.PCOperationOutputFileType", System.IO.Path.GetExtension(OutputFile).ToLowerInvariant());
            ht.Add("MAP.PCOperationFilterType", strFilter);
            ht.Add("MAP.PCOperationTime", _watch.ElapsedMilliseconds.ToString());
            PCWayPoint.SetWayPoint("MAP.PointcloudCatalog", stateName, ht);
        }

        #endregion

        #region Other #Region
        /// <summary>
        /// Raises both names because expanding and child membership are both stored in `_imp` and
        /// change together for a group.
        /// </summary>
        public void NotifyGroupStatusChanged()
        {
            OnPropertyChanged(StrIsExpanded);
            OnPropertyChanged(StrHasChildItems);
        }
        public void NotifyCreationTimePropertyChanged()
        {
            OnPropertyChanged(StrCreationTime);
        }

        /// <summary>
        /// The Display Property of the "CS" column.
        /// </summary>
        public bool HasCSColumn {
            get
            {
                return _imp.HasCSColumn;
            }
            set
            {
                OnPropertyChanged(StrHasCS);
            }
         }
        public bool HasGridParamsColumn
        {
            get
            {
                return _imp.HasGridParamsColumn;
            }
            set
            {
                OnPropertyChanged(StrGridParams);
            }
        }
        public ushort CS
        {
            get
            {
                return _imp.CS;
            }
            set
            {
                OnPropertyChanged(StrMentorCode);
            }
        }

        /// <summary>
        /// Read-only; changes are announced through the CS setter, which raises the MentorCode
        /// name.
        /// </summary>
        public string MentorCode
        {
            get
            {
                return _imp.MentorCode;
            }
        }
        public GridCreateParams GridParams
        {
            get { return _imp.GridParams;}
            set
            {
                OnPropertyChanged(StrGridParams);
                OnPropertyChanged(StrOutputType);
            }
        }
        public bool IsCSEnabled
        {
            get
            {
                return _imp.IsCSEnabled;
            }
            set
            {
                OnPropertyChanged(StrIsCSEnabled);
            }
        }
        /// <summary>
        /// Only point-cloud items accept a CS. Empty input or the NoCSToShow text means no CS (0).
        /// Otherwise Utility.MentorCodeToEPSGCode converts the input, and a result of 0 is also
        /// treated as no CS. Assigning CS only refreshes the MentorCode binding. The status is
        /// reset only when the stored value differs: a change from 0 to a nonzero result resets it,
        /// while entering the current code again does not.
        /// </summary>
        public void SetCSByUserInput(string strMentorCode)
        {
            if (IsPointCloud)
            {
                //  STEP 1: Get current CS in datum    
                ushort oldCS = _imp.CS;

                //	STEP 2: get new CS from user input
                if (string.IsNullOrEmpty(strMentorCode) || strMentorCode == Resources.NoCSToShow)
                {
                    //	STEP 3a: no CS
                    _imp.CS = 0;
                    //	STEP 4: set CS into grid
                    CS = _imp.CS;
                }
                else
                {
                    //	STEP 3b: EPSG > CS
                    ushort uVal = Utility.MentorCodeToEPSGCode(strMentorCode);

                    if (uVal != 0)
                    {
                        // STEP 4: set CS into datum
                        _imp.CS = uVal;
                        //	STEP 5: set CS into grid
                        CS = _imp.CS;
                    }
                    else
                    {
                        _imp.CS = 0;
                        CS = _imp.CS;
                    }
                }
                //	Check if CS has changed
                if (oldCS != _imp.CS)
                {
                    //	STEP 6: reset datum status if CS has changed
                    ResetStatus();
                }
            }
        }
        #endregion        
        #region Delegate Event #Region

        /// <summary>
        /// Parameterless callback, stored in `_TaskItemFinished` and invoked by
        /// RaiseTaskItemFinishedEvent.
        /// </summary>
        public delegate void TaskItemFinishedEventHandler();
        
        
        #endregion

        #endregion
    }
}
