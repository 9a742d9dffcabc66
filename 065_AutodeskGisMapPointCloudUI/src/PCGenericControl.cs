#region Header Documentation
//-----------------------------------------------------------------------------------------------------------------------
// This is the base for PointCloudManager and GridSurface control.
//-----------------------------------------------------------------------------------------------------------------------
#endregion

using System;
using System.Collections.Generic;
using System.Linq;

using System.Windows;
using System.Windows.Controls;
using WpfToolkit = Microsoft.Windows.Controls;

namespace Autodesk.Gis.Map.PointCloud.UI
{
    using Autodesk.AutoCAD.Windows;
    using Autodesk.AutoCAD.ApplicationServices;
    using Autodesk.Gis.Map.PointCloud.UI.UserControls;
    using System.Windows.Threading;
    using System.Threading;

    /// <summary>
    /// Base for the point cloud and grid surface panels. A generate run is a queue of tasks started
    /// one at a time, and "processing" is defined as the generate timer being enabled, so the timer
    /// must run exactly as long as the queue does.
    /// </summary>
    public abstract class PCGenericControl : UserControl
    {
        #region Variables 
        /// <summary>
        /// Index into _tasks of the job now running. It stays -1 until the first generate run, and
        /// UpdateStatusMessage and CancelProcessing index _tasks with it.
        /// </summary>
        protected int _curJobIndex = -1;
        private bool _visible = true;
        private DispatcherTimer _generateTimer;

        protected DataGridItemList _datumViewList = null;
        protected List<DataGridItem> _tasks = null;

        /// <summary>
        /// ToolBar Buttons
        /// </summary>
        /// 
        protected Button btnAddFiles = null;
        protected Button btnCreateGroup = null;
        protected Button btnRemoveFromGroup = null;
        protected Button btnRemoveFile = null;
        protected Button btnRemoveGroup = null;
        protected Button btnCancel = null;
        protected Button btnRefresh = null;

        #endregion
        # region abstract or virtual methods

        // Read XML data models from the Roaming profile folder
        // This is the method to be implemented by concrete UI classes. |As a result, base class' constructor will
        // instantiate a concrete DataGridItemList object.
        protected abstract void ReadLocalData();
        // Every concrete derived class should override these properties
        // When construcing the ToolBar/Datagrid, cast the refBase ( which is generic type )  
        // to the concrete types to continue.
        protected abstract PCToolBar PcToolBar
        {
            get;
        }
        protected abstract BaseDataGrid PcDataGrid
        {
            get;
        }
        // Properties to be override
        protected abstract Button BtnGenerate
        {
            get;
        }
        protected abstract Button BtnAddToMap
        {
            get;
        }
        protected abstract TextBlock TbStatusMsg
        {
            get;
        }

        #endregion



        #region Constructors and Event Handlers
        public PCGenericControl()
        {
            // Called from the base constructor, before any derived constructor body has run, so an
            // override may only rely on its own field initializers. It must assign _datumViewList,
            // which the grid, the buttons and the save on document close all read.
            ReadLocalData();

            _generateTimer = new DispatcherTimer();
            // One tick per second. Each tick only refreshes the progress text; the queue moves on
            // through OnTaskItemFinished, not through the timer.
            _generateTimer.Interval = new TimeSpan(0, 0, 1);     
            _generateTimer.Tick += new EventHandler(OnTimedEvent);
            ////Subscribe the DocumentDestroyed event to raise the danglingPointer warning message.
            Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.DocumentDestroyed += new DocumentDestroyedEventHandler(DocumentManager_DocumentDestroyed);
        }

        private void DocumentManager_DocumentDestroyed(object sender, DocumentDestroyedEventArgs e)
        {
            // Only acts when at most one document remains, the one being destroyed. The palette
            // set is hidden and the list is saved so that the grid data survives the last document
            // closing.
            if (null != ParentWindow && 1 >= Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.Count)
            {
                //just hide the PaletteSet to avoid the vilation.
                ParentWindow.Visible = false;
                _datumViewList.SaveToLocalData();
            }
        }

        /// <summary>
        /// Fit the control to the size of the given PaletteSet.
        /// </summary>
        /// <param name="ps"></param>
        public void Resize(PaletteSet ps)
        {
            if (null == ps) return;

            this.Width = ps.PaletteSize.Width;
            this.Height = ps.PaletteSize.Height;
            // When docked top or bottom, 16 units are taken off the width. For example, a 300-wide
            // palette gives a 284-wide control. Floating or side-docked palettes keep the full
            // width.
            if (ParentWindow.Dock != DockSides.None)
            {
                if (ParentWindow.Dock == DockSides.Top || ParentWindow.Dock == DockSides.Bottom)
                {
                    this.Width -= 16d;
                }
            }
        }

        /// <summary>
        /// Exceptions are swallowed so that a failed refresh of the status text cannot stop the
        /// timer loop or break the dispatcher during a long run.
        /// </summary>
        private void OnTimedEvent(object sender, EventArgs e)
        {
            try
            {
                UpdateStatusMessage();
            }
            catch (Exception)
            {
            }
        }
        #endregion

        #region Initialize Assemblies
        /// <summary>
        /// The buttons are looked up by name in the toolbar. A missing name leaves a null, and the
        /// next line throws on it. Remove Group starts collapsed and Cancel starts disabled because
        /// nothing is selected or running yet.
        /// </summary>
        protected void InitializePCToolBar()
        {
                btnAddFiles = PcToolBar.FindName("btnAddFiles") as Button;
                btnAddFiles.Click += new RoutedEventHandler(btnAddFiles_Click);

                btnCreateGroup = PcToolBar.FindName("btnCreateGroup") as Button;
                btnCreateGroup.Click += new RoutedEventHandler(btnCreateGroup_Click);

                btnRemoveFromGroup = PcToolBar.FindName("btnRemoveFromGroup") as Button;
                btnRemoveFromGroup.Click += new RoutedEventHandler(btnRemoveFromGroup_Click);

                btnRemoveFile = PcToolBar.FindName("btnRemoveFile") as Button;
                btnRemoveFile.Click += new RoutedEventHandler(btnRemoveFile_Click);

                btnRemoveGroup = PcToolBar.FindName("btnRemoveGroup") as Button;
                btnRemoveGroup.Click += new RoutedEventHandler(btnRemoveGroup_Click);

                btnRefresh = PcToolBar.FindName("btnRefresh") as Button;
                btnRefresh.Click += new RoutedEventHandler(btnRefresh_Click);

                btnCancel = PcToolBar.FindName("btnCancel") as Button;
                btnCancel.Click += new RoutedEventHandler(btnCancel_Click);

                ////Initialize the enabled value.
                btnRemoveGroup.Visibility = Visibility.Collapsed;
                btnCancel.IsEnabled = false;
        }
        protected void InitializeDataGrid()
        {
            if (null != PcDataGrid)
            {
                // ItemsSource and BaseList get the same list, so selection queries through
                // BaseList reflect exactly what the grid shows.
                PcDataGrid.ItemsSource = _datumViewList;
                PcDataGrid.BaseList = _datumViewList;
                PcDataGrid.ParentWindow = this.ParentWindow;
                PcDataGrid.SelectionChanged += new SelectionChangedEventHandler(pcDataGrid_SelectionChanged);
                PcDataGrid.UnSelectAll();
                BtnGenerate.IsEnabled = false;
                BtnAddToMap.IsEnabled = false;
            }
        }

        /// <summary>
        /// Subscribe the Client: AddFileFromDMSubscribes from the idxDBManger.
        /// Initial or refresh all idx files called by _idxDBMgr.Thread.startup.
        /// </summary>
        public void AddIndexFileFromDM()
        {
            List<string> attachedIdxFileList = new List<string>();
            // Index files already attached are merged into the grid. AddUniqueFileList is used so
            // that repeated startups or refreshes do not add duplicate rows.
            MapPCUtil.GetIndexFileNames(ref attachedIdxFileList);   
            PcDataGrid.AddUniqueFileList(attachedIdxFileList);
        }

        #endregion

        #region Event Handlers

        /// <summary>
        /// "AddFile"button click event handler
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnAddFiles_Click(object sender, EventArgs e)
        {
            string filter = string.Empty;
            if (PcDataGrid is PointCloudDataGrid)
            {
                filter = Properties.Resources.PointCloudSourceFilter;
            }
            else if (PcDataGrid is GridSurfaceDataGrid)
            {
                filter = Properties.Resources.GridSurfaceSourceFilter;
            }

            PcDataGrid.OpenDlgAndAddFiles(filter);
            ValifySeletedItems();
        }

        private void btnCreateGroup_Click(object sender, EventArgs e)
        {
            PcDataGrid.CreateGroup();
        }
        private void btnRemoveGroup_Click(object sender, EventArgs e)
        {

            PcDataGrid.RemoveGroup();
        }
        private void btnRemoveFile_Click(object sender, EventArgs e)
        {
            PcDataGrid.RemoveFile();
        }
        private void btnRemoveFromGroup_Click(object sender, EventArgs e)
        {
            PcDataGrid.RemoveFromGroup();
        }
        private void btnCancel_Click(object sender, EventArgs e)
        {
            ShowCancelConvertionDlg();
        }


        /// <summary>
        /// Event handler for datagrid selection changed event
        /// Logic for:
        /// Dynamically set the visibility of RemoveGroup button based on whether there is any group selected or not,
        /// and also do Generate and AddToMap button states management
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void pcDataGrid_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // While a run is in progress the button states belong to UpdateControlsStatus, so
            // selection changes must not re-enable anything.
            if (IsOnProcessing) return;

            if (_datumViewList.IsRemoveGroupBtnVisible(PcDataGrid.BaseList.SelectedItems))
            {
                btnRemoveGroup.Visibility = Visibility.Visible;
                btnRemoveFile.Visibility = Visibility.Collapsed;
            }
            else
            {
                btnRemoveGroup.Visibility = Visibility.Collapsed;
                btnRemoveFile.Visibility = Visibility.Visible;
            }

            //// Reset state/status for special buttons
            ResetRemoveFromGroupButton();
            ResetGenerateAndAddButtons();
        }
        #endregion

        #region Functionalities for Generic PC Control in runtime

        /// <summary>
        /// Called only by GenerateButtonEventHandler of derived classes like PC and SG managers.
        /// </summary>
        protected void btnGenerate_Click(object sender, RoutedEventArgs e)
        {
            ////Should check whether there is any group of Item contains child level items and they are all selected.
            if (_datumViewList.ContainsInvalidateItem(_datumViewList.SelectedItems)) return;
            //// Do not accept invalid (Partially) selected items or empty groups, and/or PCFiles already exist in current
            //// collections. For those cases, Generate button should be in disable state anyway, so code below is some
            //// sort safe guarding
            if (false == _datumViewList.IsGenerateEnabled(_datumViewList.SelectedItems)) return;

            //// Copy the get PCFiles into tasks to avoid the removing will influence on current processing tasks.
            //// Only non-child level items will take into account
            IEnumerable<DataGridItem> tasks = _datumViewList.SelectedItems.Where(item => false == item.IsFileInGroup);

            // Snapshot of the selection, so that later edits or removals in the grid do not change
            // the running queue.
            _tasks = tasks.ToList<DataGridItem>();

            // overwrite checking for all ISDs that already exist //
            bool hasCategory1 = false;
            bool bCanOverwrite = true;
            // A task that already has a CreationTime has output from before. One overwrite prompt
            // covers the whole queue, and declining it cancels the whole run.
            hasCategory1 = _tasks.Exists(item => item._imp.CreationTime.HasValue); // whether has Category 1 source files
            if (hasCategory1)
            {
                bCanOverwrite = CanOverwrite();
            }
            if (!bCanOverwrite) return;

            //// Unselect all the children items under the current group items.
            UnSelectItemsInGroup(_tasks);

            // The controls are locked before the first task starts, so that users cannot change
            // the list while it is being processed.
            UpdateControlsStatus(false);

            _curJobIndex = 0;
            StartTaskItem(_curJobIndex);
        }


        /// <summary>
        /// Unselect the children items of all group items in the given tasks.
        /// </summary>
        /// <param name="tasks"></param>
        private void UnSelectItemsInGroup(List<DataGridItem> tasks)
        {
            if (null == tasks) return;
            foreach (DataGridItem task in tasks)
            {
                //// only for the Group item
                if (task.IsGroup)
                {
                    //// set IsSelected to false for all child items
                    ItemImp_Group groupImp = task._imp as ItemImp_Group;
                    if (null != groupImp)
                    {
                        groupImp.UnSelectChildren();
                    }
                }
            }
        }

        /// <summary>
        /// Swith task item. Start to Generate the current task item's mapping files.
        /// </summary>
        /// <param name="curJobIndex"></param>
        protected void StartTaskItem(int curJobIndex)
        {
            if (_tasks == null || _tasks.Count == 0) return;

            // Starting the timer also sets IsOnProcessing to true. Calling Start again for each
            // later task leaves it running.
            GenerateTimer.Start();

            if (curJobIndex == 0)
            {
                //// Must kick off the rendering to update the tree
                SetStatusForAllJobsInQueue();
            }

            DataGridItem task = _tasks[curJobIndex];
            // The callback moves the queue along. Each task gets it just before it starts, so only
            // the task that is running can move to the next one.
            task.TaskItemFinished = new DataGridItem.TaskItemFinishedEventHandler(OnTaskItemFinished);
            task.StartTaskItem();
            UpdateStatusMessage();
        }

        /// <summary>
        /// Iterate all items in _tasks queue and set the ImageStatus to be "Queued" state.
        /// </summary>
        private void SetStatusForAllJobsInQueue()
        {
            foreach (DataGridItem item in _tasks)
            {
                item.RowHeaderImageStatus = RowHeaderImageStatusType.JobQueued;
            }
        }

        /// <summary>
        /// Start next task
        /// </summary>
        protected void OnTaskItemFinished()
        {
            // The last task stops the timer, unlocks the controls and refreshes every row.
            // ValifyWholeFrame is dispatched through a cast to the concrete class, so any other
            // subclass would get a null reference in the else branch.
            if (_curJobIndex < _tasks.Count - 1)
            {
                _curJobIndex++;
                StartTaskItem(_curJobIndex);
            }
            else
            {
                GenerateTimer.Stop();
                UpdateControlsStatus(true);
                if (this is PointCloudManager)
                {
                    PointCloudManager pcm = this as PointCloudManager;
                    pcm.ValifyWholeFrame();
                }
                else
                {
                    GridSurfaceProcessor sg = this as GridSurfaceProcessor;
                    sg.ValifyWholeFrame();
                }
            }
        }
        protected bool CanOverwrite()
        {
            bool result = false;//No, obviously.

            Autodesk.Windows.TaskDialog dialog = null;
            string configFile = @"/Autodesk.Map.PointCloud.UI;component/PointCloudTaskDialogs.xaml";
            Uri uri = new Uri(configFile, UriKind.RelativeOrAbsolute);
            // Button ids come from the dialog resource. 1002 means overwrite, 1001 means don't,
            // and any other result is treated as no.
            dialog = Autodesk.Windows.TaskDialog.CreateFromFile(uri, "PointCloud.OverwriteISD", null);

            int navigation = dialog.Show();
            switch (navigation)
            {
                case 1001:
                    result = false;
                    break;
                case 1002:
                    result = true;
                    break;
            }
            return result;
        }

        public void ShowCancelConvertionDlg()
        {
            if (!IsOnProcessing)
                return;

            Autodesk.Windows.TaskDialog dialog = null;
            string configFile = @"/Autodesk.Map.PointCloud.UI;component/PointCloudTaskDialogs.xaml";
            Uri uri = new Uri(configFile, UriKind.RelativeOrAbsolute);
            dialog = Autodesk.Windows.TaskDialog.CreateFromFile(uri, "PointCloud.CancelConversion", null);

            // 1001 cancels the run. 1003 only rolls the palette up and lets processing go on.
            int navigation = dialog.Show();
            switch (navigation)
            {
                case 1001:
                    CancelProcessing();
                    break;
                case 1003:
                    ParentWindow.AutoRollUp = true;
                    ParentWindow.RolledUp = true;
                    break;
            }
        }

        /// <summary>
        /// Returns true at once when nothing is running. Otherwise the user must choose: 1002
        /// (Exit) allows quitting, and closing the dialog any other way keeps the map open.
        /// </summary>
        public bool ShouldQuitMapDialog(string sMainInstruction)
        {
            if (!IsOnProcessing)
            {
                return true;
            }

            Autodesk.Windows.TaskDialog dialog = null;
            string configFile = @"/Autodesk.Map.PointCloud.UI;component/PointCloudTaskDialogs.xaml";
            Uri uri = new Uri(configFile, UriKind.RelativeOrAbsolute);

            dialog = Autodesk.Windows.TaskDialog.CreateFromFile(uri, "PointCloud.QuitMap", null);

            if (!string.IsNullOrEmpty(sMainInstruction))
            {
                dialog.MainInstruction = sMainInstruction;
            }

            Autodesk.Windows.TaskDialogButton buttonNo = new Autodesk.Windows.TaskDialogButton();
            buttonNo.ButtonId = 1001;
            buttonNo.ButtonText = Properties.Resources.QuitMapDialogItem_NotExit;
            dialog.Buttons.Add(buttonNo);

            Autodesk.Windows.TaskDialogButton buttonYes = new Autodesk.Windows.TaskDialogButton();
            buttonYes.ButtonId = 1002;
            buttonYes.ButtonText = Properties.Resources.QuitMapDialogItem_Exit;
            dialog.Buttons.Add(buttonYes);

            int result = dialog.Show();
            switch (result)
            {
                case 1002:
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>
        /// dynamically change datagrid status by chooseing Yes/OK in "Cancel Convertion dlg".
        /// </summary>
        protected void HighLightUnfinishedItems()
        {
            // After a cancel, the jobs that never started are selected again so that Generate can
            // be pressed once more to resume them. Nothing is done if the cancelled job was the
            // last one.
            if (_tasks != null && _curJobIndex < _tasks.Count - 1)
            {
                for (int i = 0; i < _tasks.Count; ++i)
                {
                    if (i > _curJobIndex)
                        _tasks[i].IsSelected = true;
                    else
                        _tasks[i].IsSelected = false;
                    _tasks[i].RefreshStatus();
                }
            }
        }

        /// <summary>
        /// Cancel all activities
        /// operation like Generate Native, Generate VCScene, Generate Walk-Through... 
        /// Watch out for the fact that it's hard to cancel the activities almost done.
        /// </summary>
        public void CancelProcessing()
        {
            if (!IsOnProcessing)
                return;
            // Only the current task is cancelled, because the later ones were never started. Its
            // CreationTime is cleared so that it no longer counts as already generated.
            DataGridItem task = _tasks[_curJobIndex];
            task.CancelTask();

            GenerateTimer.Stop();
            UpdateControlsStatus(true);

            BtnAddToMap.IsEnabled = false;
            task._imp.RowHeaderImageStatus = RowHeaderImageStatusType.Default;
            //// Reset the creation time for DataGridItem as the default status.
            task._imp.CreationTime = null;

            ////After cancel processing,update ToplevelItem's are SelectedBool properties.
            Thread.Sleep(1000);
            ResetGenerateAndAddButtons();
            HighLightUnfinishedItems();
        }

        #endregion

        #region Helper Methods
        public void ResetGenerateAndAddButtons()
        {
            BtnGenerate.IsEnabled = _datumViewList.IsGenerateEnabled(PcDataGrid.BaseList.SelectedItems);
            BtnAddToMap.IsEnabled = _datumViewList.IsAddToMapEnabled(PcDataGrid.BaseList.SelectedItems);
        }

        public void ResetRemoveFromGroupButton()
        {
            btnRemoveFromGroup.IsEnabled = _datumViewList.IsRemoveFromGroupBtnEnable(PcDataGrid.BaseList.SelectedItems);
        }

        public void ValifyWholeFrame()
        {
            foreach (DataGridItem item in _datumViewList)
            {
                item.RefreshStatus();
            }
            ResetGenerateAndAddButtons();
        }

        public void ValifySeletedItems()
        {
            foreach (DataGridItem item in _datumViewList.SelectedItems)
            {
                item.RefreshStatus();
            }

            ResetGenerateAndAddButtons();
        }

        protected void btnRefresh_Click(object sender, EventArgs e)
        {
            ValifyWholeFrame();
            return;
        }

        /// <summary>
        /// Update status message text every second to update on progress if any runnable tasks started
        /// </summary>
        protected void UpdateStatusMessage()
        {
            // Reads _tasks at _curJobIndex without a check, so this must only run after a run has
            // started. The tick handler catches the error from an early call.
            DataGridItem item = _tasks[_curJobIndex];
            TbStatusMsg.Text = string.Format(Properties.Resources.Status) + item.GetStatusMessage();
        }

        protected void UpdateControlsStatus(bool isEnabled)
        {
            this.BtnAddToMap.IsEnabled = isEnabled;
            this.BtnGenerate.IsEnabled = isEnabled;

            btnAddFiles.IsEnabled = isEnabled;
            btnCreateGroup.IsEnabled = isEnabled;
            btnRemoveGroup.IsEnabled = isEnabled;
            btnRemoveFromGroup.IsEnabled = isEnabled;
            btnRemoveFile.IsEnabled = isEnabled;
            // Cancel is always in the opposite state from every other control: it is enabled only
            // while a run is in progress.
            btnCancel.IsEnabled = !isEnabled;
            btnRefresh.IsEnabled = isEnabled;

            PcDataGrid.IsEnabled = isEnabled;

            if (!isEnabled)
            {
                // The text is cleared when a run starts, so the previous run's message does not
                // flash up before the first tick.
                TbStatusMsg.Text = string.Empty;
                TbStatusMsg.Visibility = System.Windows.Visibility.Visible;
            }
            else
            {
                TbStatusMsg.Visibility = System.Windows.Visibility.Hidden;
            }
        }
        #endregion

        #region Properties and Prior instances
        public PaletteSet ParentWindow { get; set; }


        /// <summary>
        /// Gets or sets a value indicating whether generating can be interrupted
        /// The logic to check here should be general for all other WPF based parent items, such as PC
        /// </summary>
        public bool IsOnProcessing
        {
            get
            {
                // True only while the generate timer runs, which is between the start of the first
                // task and the finish or cancel of the last.
                bool isOnProcessing = _generateTimer != null && _generateTimer.IsEnabled;
                return isOnProcessing;
            }
        }

        public DispatcherTimer GenerateTimer
        {
            get { return _generateTimer; }
        }
        #endregion

        #region Properties
        /// <summary>
        /// Determines if the containing paletteset is visible or not
        /// </summary>
        public bool Visible
        {
            get { return _visible; }
            set
            {
                // Pushed to the palette set only when the value changes, which avoids redundant
                // visibility changes.
                if (value != _visible)
                {
                    _visible = value;
                    ParentWindow.Visible = value;
                }
            }
        }
        #endregion
    }
}
