/*
 * Hosts a workflow designer inside a WPF user control and runs the full cycle of workflow markup
 * files: creating, opening, previewing, saving, running and printing them. Toolbar and designer
 * events lead into a few shared operations (NewWorkflow, DoOpen, DoSave, RunWorkflow). These
 * operations share the loaded markup path, the last-used directory and the designer's
 * unsaved-edits flag, and they first offer to save pending edits through TryRetireCurrentWorkflow.
 * Running a workflow subscribes OnTrackingEvent to the shared runtime service, and each tracking
 * record is passed to the UI thread, where it sets activity designer statuses, updates the status
 * line, records faults per workflow instance and writes log entries through the tracking service.
 * When a run completes, property changes recorded during execution can be written back to markup,
 * and host applications follow all of this through the control's public events.
 */
using System;
using System.Drawing;
using System.Windows;
using System.Windows.Forms;
using System.Windows.Input;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media;
using System.Windows.Threading;
using System.IO;
using System.ComponentModel.Design;
using System.Collections;
using System.Collections.Generic;
using System.Reflection;
using System.Workflow.ComponentModel.Design;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Compiler;
using System.Workflow.Runtime;
using System.Workflow.Runtime.Hosting;
using System.Workflow.Runtime.Tracking;
using System.Diagnostics;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.Services.Runtime;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.Designer;

namespace Autodesk.Gis.Map.Workflow.HostService
{
    /// <summary>
    /// Interaction logic for WorkflowHost.xaml
    /// </summary>
    public partial class WorkflowHost : System.Windows.Controls.UserControl
    {
        #region Constructor

        public WorkflowHost()
        {
            // InitializeComponent builds the controls declared in the XAML half of this partial
            // class, including workflowDesigner and the toolbar buttons, so it has to run before
            // anything below touches them.
            InitializeComponent();
            initializeRuntime();
            initializeWorkflowDesigner();
            //Hook up undo button
            workflowDesigner.UndoEngine.UndoButton = this.undoButton;
            workflowDesigner.UndoEngine.RedoButton = this.redoButton;
        }

        /// <summary>
        /// GetInstance hands back a single shared service object, and StartRuntime is called only
        /// when IsStarted reports false, so creating another host does not start the runtime a
        /// second time.
        /// </summary>
        private void initializeRuntime()
        {
            _runtimeService = MapWorkflowRuntimeService.GetInstance();
            if(! _runtimeService.IsStarted)
            {
                _runtimeService.StartRuntime();
            }
        }
        #endregion

        #region Event Handlers for Host Workflow

        /// <summary>
        /// Applies tracking records from the runtime service to the UI while a run is in progress.
        /// The whole body is wrapped in a delegate and passed to Dispatcher.Invoke, so the
        /// designer, the status line and the fault dictionaries are only touched on the control's
        /// own thread. Any exception inside is shown to the user as an error message and does not
        /// travel back to the runtime service.
        /// </summary>
        private void OnTrackingEvent(object sender, Autodesk.Gis.Map.Workflow.Services.TrackingEventArgs args)
        {
            UpdateUIElements updateHandler = delegate()
            {
                try
                {
                    if ((args.TrackingRecord == null))
                    {
                        return;
                    }
                    // When two or more workflows run at once, the designer, the status line and
                    // log-file creation are left alone. Fault tracking, per-activity log entries
                    // and the check for runtime changes still happen for every record.
                    bool isUniqueRuntime = _runtimeService.RunningWorkflowCount == 1;
                    MapWorkflowTrackingService trackingService = _runtimeService.Runtime.GetService<MapWorkflowTrackingService>();
                    // The instance id from WorkflowEnvironment keys AllFaultedActivities, and the
                    // FaultedActivities property reads the same id, so both refer to the same
                    // per-instance table.
                    Guid guid = WorkflowEnvironment.WorkflowInstanceId;
                    if (args.TrackingRecord is WorkflowTrackingRecord)
                    {
                        //Workflow tracking record
                        WorkflowTrackingRecord record = args.TrackingRecord as WorkflowTrackingRecord;

                        // A fault table is created for the instance on its Started event, and an
                        // existing table is kept, so a repeated Started record does not discard
                        // faults already recorded.
                        if (record.TrackingWorkflowEvent == TrackingWorkflowEvent.Started &&
                            !this.AllFaultedActivities.ContainsKey(guid))
                        {
                            this.AllFaultedActivities[guid] = new Dictionary<string, string>();
                        }

                        if (isUniqueRuntime)
                        {
                            // The time stamp taken here is the starting point for the first
                            // activity's duration, and GetDurationString moves it forward on each
                            // Closed activity. The log path returned by the tracking service
                            // becomes LogFilePath, which a click on the status link later hands to
                            // the host.
                            if (record.TrackingWorkflowEvent == TrackingWorkflowEvent.Started)
                            {
                                //cache record time stamp
                                this.CachedTimeStamp = DateTime.Now;

                                //create log file
                                this._logFilePath = trackingService.CreateNewLog(this._loadedMarkupFileName, this.CachedTimeStamp);
                            }
                            else if (
                                (record.TrackingWorkflowEvent == TrackingWorkflowEvent.Aborted) ||
                                (record.TrackingWorkflowEvent == TrackingWorkflowEvent.Terminated) ||
                                (record.TrackingWorkflowEvent == TrackingWorkflowEvent.Completed))
                            {
                                // On Aborted, Terminated or Completed the handler unsubscribes
                                // itself before writing the final log entry, so later records of
                                // this run no longer reach the UI. RunWorkflow subscribes it again
                                // for the next run.
                                UnregisterAllHandlers();
                                //log the final status and close log file
                                trackingService.FinishLogging(LogFilePath, DateTime.Now, record.TrackingWorkflowEvent);
                                // Aborted shows a plain status. Terminated and Completed show the
                                // completion text formatted with the count of faulted activities,
                                // and highlight it, which turns the status line into the link that
                                // OnClickStatusText uses to request the log.
                                if (record.TrackingWorkflowEvent == TrackingWorkflowEvent.Aborted)
                                {
                                    UpdateStatusText(LocalizedStrings.GetString("WorkflowAborted"), false);
                                }
                                else
                                {
                                    UpdateStatusText(string.Format(LocalizedStrings.GetString("WorkflowCompleted"), this.FaultedActivities.Count), true);
                                }
                                // Stops the designer animation and repaints the view so that the
                                // final activity statuses are what remains on screen.
                                workflowDesigner.StopActivityDesignersAnimation();
                                workflowDesigner.WorkflowView.Refresh();
                            }
                        }

                        //save runtime changes to file
                        if (record.TrackingWorkflowEvent == TrackingWorkflowEvent.Completed)
                        {
                            // Completed runs are checked for runtime property changes even when
                            // several workflows are running. SaveRuntimeChanges returns early when
                            // nothing was recorded for the workflow's file.
                            SaveRuntimeChanges(guid);
                        }

                    }
                    else if (args.TrackingRecord is ActivityTrackingRecord)
                    {
                        ActivityTrackingRecord record = args.TrackingRecord as ActivityTrackingRecord;
                        //Only trace the status of MapSequence
                        if (!record.ActivityType.IsSubclassOf(typeof(MapSequence)))
                        {
                            return;
                        }
                        // Only top-level MapSequence activities are tracked. A qualified name
                        // containing a dot, such as "seq1.step", is ignored, while "seq1" passes.
                        if (record.QualifiedName.Contains("."))
                        {
                            return;
                        }

                        // Once an activity is in the fault table, its designer status is no longer
                        // updated, so a later Closed record does not replace the faulting state
                        // shown. ActivityStatusList keeps the same status keyed by qualified name.
                        if (isUniqueRuntime && !this.FaultedActivities.ContainsKey(record.QualifiedName))
                        {
                            ActivityDesigner designer = workflowDesigner.GetActivityDesigner(record.QualifiedName);
                            DefaultMapActivityDesigner mapDesigner = (designer as DefaultMapActivityDesigner);
                            mapDesigner.ActivityStatus = record.ExecutionStatus;
                            workflowDesigner.ActivityStatusList[record.QualifiedName] = new ActivityStatusInfo(record.QualifiedName, record.ExecutionStatus);
                        }
                        string statusString = string.Empty;
                        string descriptionString = string.Empty;
                        MapSequence activity = null;
                        // Only Executing, Faulting and Closed produce text. Other statuses leave
                        // both strings empty, so the UI block below only repaints the view.
                        switch (record.ExecutionStatus)
                        {
                            case ActivityExecutionStatus.Executing:
                                statusString = string.Format(LocalizedStrings.GetString("ExecutingActivity"), record.QualifiedName);
                                break;
                            case ActivityExecutionStatus.Faulting:
                                statusString = string.Format(LocalizedStrings.GetString("FaultingActivity"), record.QualifiedName);
                                // The error description is captured only on the first Faulting
                                // record for a name, so a later Faulting record for the same
                                // activity cannot replace it.
                                if (!this.FaultedActivities.ContainsKey(record.QualifiedName))
                                {
                                    activity = GetActivity(guid, record.QualifiedName) as MapSequence;
                                    this.FaultedActivities[record.QualifiedName] = activity.ErrorDescription;
                                }
                                break;
                            case ActivityExecutionStatus.Closed:
                                // Every Closed record writes one log entry holding the workflow
                                // file, the display name, the qualified name, a description, the
                                // result and the duration.
                                activity = GetActivity(guid, record.QualifiedName) as MapSequence;
                                //Log activity execution type
                                ActivityExecutionType type = new ActivityExecutionType();
                                type.WorkflowFileName = _runtimeService.CurrentWorkflowFileName;
                                type.Name = activity.DisplayName;
                                type.ID = activity.QualifiedName;

                                // A UserTrackingRecord received earlier whose key equals this
                                // activity's qualified name supplies the description. It also puts
                                // the activity into the fault table, which makes the result below
                                // the localized failed text.
                                if (this.failedActivityTrackingRecord != null &&
                                    activity.QualifiedName == this.failedActivityTrackingRecord.UserDataKey)
                                {
                                    type.Description = failedActivityTrackingRecord.UserData.ToString();
                                    this.FaultedActivities[activity.QualifiedName] = type.Description;
                                }
                                else
                                {
                                    type.Description = activity.ErrorDescription;
                                }

                                descriptionString = type.Description;
                                // The pending user record is cleared after any Closed activity,
                                // matching or not, so it only applies to the activity that closes
                                // next.
                                failedActivityTrackingRecord = null;

                                if (!this.FaultedActivities.ContainsKey(record.QualifiedName))
                                {
                                    type.Result = LocalizedStrings.GetString("Succeeded");
                                }
                                else
                                {
                                    type.Result = LocalizedStrings.GetString("Failed");
                                }
                                // Passing the cached stamp by reference makes each duration the
                                // time since the previous Closed activity, or since the run
                                // started, and resets the stamp to now for the next one.
                                type.Duration = GetDurationString(ref _cachedTimeStamp);
                                trackingService.LogStatus(this.LogFilePath, type);
                                break;
                        }
                        if (isUniqueRuntime)
                        {
                            // In the single-run case the description becomes the activity
                            // designer's status text and the status string replaces the status
                            // line. The view is only invalidated and refreshed when it exists and
                            // is visible.
                            if (!String.IsNullOrEmpty(descriptionString))
                            {
                                var mapDesigner = workflowDesigner.GetActivityDesigner(record.QualifiedName) as DefaultMapActivityDesigner;
                                mapDesigner.StatusText = descriptionString;
                            }
                            if (!String.IsNullOrEmpty(statusString))
                            {
                                UpdateStatusText(statusString, false);
                            }
                            if (workflowDesigner.WorkflowView != null && workflowDesigner.WorkflowView.Visible)
                            {
                                workflowDesigner.WorkflowView.Invalidate();
                                workflowDesigner.RefreshWorkflowView();
                            }
                        }
                    }
                    else if (args.TrackingRecord is UserTrackingRecord)
                    {
                        // The user record is only stored here. It is consumed by the next Closed
                        // activity record, as described above.
                        this.failedActivityTrackingRecord = args.TrackingRecord as UserTrackingRecord;
                    }
                }
                catch (Exception exc)
                {
                    SimpleUserInteracting.ShowError(exc.Message);
                }
            };
            // Dispatcher.Invoke is synchronous, so the thread raising the tracking event waits
            // until the UI thread has processed the record, and records are applied in the order
            // they arrive.
            this.Dispatcher.Invoke(DispatcherPriority.Normal, updateHandler);
        }

        /// <summary>
        /// Looks the activity up by name in the definition of the running instance, so values such
        /// as ErrorDescription and DisplayName come from the executing workflow and not from the
        /// designer's copy.
        /// </summary>
        private Activity GetActivity(Guid workflowInstanceId, string name)
        {
            return _runtimeService.Runtime.GetWorkflow(workflowInstanceId).GetWorkflowDefinition().GetActivityByName(name);
        }
        private void UnregisterAllHandlers()
        {
            // Removing a handler through a new delegate removes an existing subscription of the
            // same method and target, and does nothing when there is none.
            _runtimeService.TrackingEvent -= new EventHandler<TrackingEventArgs>(OnTrackingEvent);
        }

        private void RegisterAllHandlers()
        {
            // RunWorkflow calls UnregisterAllHandlers just before this, so the handler is attached
            // only once per run even if an earlier run never reached a final event.
            _runtimeService.TrackingEvent += new EventHandler<TrackingEventArgs>(OnTrackingEvent);
        }
        #endregion

        #region Event Handlers for Workflow Designer

        /// <summary>
        /// Connects every designer event to this control's handlers. It is called once from the
        /// constructor, after InitializeComponent has created the designer.
        /// </summary>
        private void initializeWorkflowDesigner()
        {
            workflowDesigner.SelectionChanged += new ActivitySelectionChangedEventHandler(workflowDesigner_activitySelectionChanged);
            workflowDesigner.PanStatusChanged += new PanStatusChangedEventHandler(workflowDesigner_PanStatusChanged);
            workflowDesigner.NewWorkflow += new System.Windows.RoutedEventHandler(this.OnNewWorkflow);
            workflowDesigner.OpenWorkflow += new System.Windows.RoutedEventHandler(this.OnOpenWorkflow);
            workflowDesigner.OnSaveWorkflow += new System.Windows.RoutedEventHandler(this.OnSaveWorkflow);
            workflowDesigner.SaveAsWorkflow += new System.Windows.RoutedEventHandler(this.OnSaveAsWorkflow);
            workflowDesigner.UndoEditWorkflow += new System.Windows.RoutedEventHandler(this.OnUndo);
            workflowDesigner.RedoEditWorkflow += new System.Windows.RoutedEventHandler(this.OnRedo);
            workflowDesigner.PrintWorkflow += new System.Windows.RoutedEventHandler(this.OnPrintWorkflow);
            workflowDesigner.RunWorkflow += new System.Windows.RoutedEventHandler(this.OnRunWorkflow);
            workflowDesigner.OnShowToolBox += new System.Windows.RoutedEventHandler(OnShowToolBox);
            workflowDesigner.OnShowPropertyGrid += new System.Windows.RoutedEventHandler(OnShowPropertyGrid);
            workflowDesigner.RefreshWorkflow += new System.Windows.RoutedEventHandler(OnRefreshSurface);
            workflowDesigner.ZoomChanged += new ZoomChangedEventHandler(workflowDesigner_ZoomChanged);
            workflowDesigner.ClosePropertyGrid += new EventHandler(OnCloseDesignerPropertyGrid);
        }

        /// <summary>
        /// Cut and Copy are enabled when at least one selected component is neither an instance of
        /// the configured root workflow type nor a HitTestInfo. Selecting only the root workflow,
        /// or an empty hit area, leaves both buttons disabled.
        /// </summary>
        private void workflowDesigner_activitySelectionChanged(object sender, EventArgs e)
        {
            bool enableCutAndCopy = false;
            ISelectionService selectionService = sender as ISelectionService;
            if (selectionService != null && selectionService.SelectionCount > 0)
            {
                WorkflowOptionsManager optionsProvider = WorkflowOptionsManager.Instance;
                IWorkflowOptions workflowOptions = optionsProvider.Options;
                Type workflowType = workflowOptions.WorkflowType;

                // The selected components are copied into an object array first, and the loop
                // stops at the first component that qualifies.
                Object[] selectedComponenets = new System.Collections.ArrayList(selectionService.GetSelectedComponents()).ToArray(typeof(object)) as Object[];
                foreach (object selection in selectedComponenets)
                {
                    if (selection.GetType() != workflowType
                    && !(selection is HitTestInfo))
                    {
                        enableCutAndCopy = true;
                        break;
                    }
                }
            }
            copyButton.IsEnabled = enableCutAndCopy;
            cutButton.IsEnabled = enableCutAndCopy;
        }

        /// <summary>
        /// Keeps the zoom slider in step with zoom changes made inside the designer itself.
        /// </summary>
        private void workflowDesigner_ZoomChanged(object sender, EventArgs e)
        {
            ((RangeBase)zoomSlider).Value = (double)workflowDesigner.WorkflowView.Zoom;
        }

        private void workflowDesigner_PanStatusChanged(object sender, Autodesk.Gis.Map.Workflow.Designer.PanEventArgs e)
        {
            panButton.IsChecked = e.InPan;
        }

        private void OnNewWorkflow(object sender, RoutedEventArgs args)
        {
            NewWorkflow();
            // The pan toggle is cleared whether or not the user went ahead with the new design.
            this.panButton.IsChecked = false;
        }

        private void OnOpenWorkflow(object sender, RoutedEventArgs args)
        {
            OpenWorkflow();
            // As with a new design, the pan toggle is cleared whether the open succeeded, failed
            // or was cancelled.
            this.panButton.IsChecked = false;
        }

        private void OnSaveWorkflow(object sender, RoutedEventArgs args)
        {
            SaveWorkflowDefinition();
        }

        private void OnSaveAsWorkflow(object sender, RoutedEventArgs args)
        {
            SaveAsWorkflowDefinition();
        }

        /// <summary>
        /// Prints the current diagram through the view's PrintDocument. Nothing happens without a
        /// view, printing to a file is disabled, and any exception from the dialog or from printing
        /// is shown in a message box.
        /// </summary>
        void OnPrintWorkflow(object sender, System.Windows.RoutedEventArgs e)
        {
            WorkflowView view = workflowDesigner.WorkflowView;
            if (view != null)
            {
                System.Windows.Forms.PrintDialog dialog = new System.Windows.Forms.PrintDialog();
                dialog.AllowPrintToFile = false;
                dialog.Document = view.PrintDocument;
                dialog.UseEXDialog = true;
                try
                {
                    if (DialogResult.OK == dialog.ShowDialog())
                    {
                        dialog.Document.Print();
                    }
                }
                catch (Exception ex)
                {
                    System.Windows.MessageBox.Show(ex.Message);
                }
            }
        }

        private void OnUndo(object sender, RoutedEventArgs e)
        {
            workflowDesigner.UndoEngine.DoUndo();
        }

        private void OnRedo(object sender, RoutedEventArgs e)
        {
            workflowDesigner.UndoEngine.DoRedo();
        }

        private void OnCut(object sender, RoutedEventArgs e)
        {
            // Call into the Workflow Designer to perform "Cut "
            workflowDesigner.InvokeStandardCommand(StandardCommands.Cut);
        }

        private void OnCopy(object sender, RoutedEventArgs e)
        {
            // Call into the Workflow Designer to perform "Copy"
            workflowDesigner.InvokeStandardCommand(StandardCommands.Copy);
        }

        private void OnPaste(object sender, RoutedEventArgs e)
        {
            // Call into the Workflow Designer to perform "Paste"
            workflowDesigner.InvokeStandardCommand(StandardCommands.Paste);
        }

        private void OnRunWorkflow(object sender, RoutedEventArgs args)
        {
            RunWorkflow();
        }

        private void OnPan(object sender, RoutedEventArgs e)
        {
            workflowDesigner.InvokeStandardCommand(WorkflowMenuCommands.Pan);
        }

        /// <summary>
        /// Returns when the designer or its view is absent. The slider value is truncated to a
        /// whole percentage and ignored outside 10 to 400: for example, 99.7 sets a zoom of 99,
        /// while 405 leaves the zoom unchanged.
        /// </summary>
        void OnZoomValueChanged(object sender, RoutedPropertyChangedEventArgs<double> e)
        {
            if ((workflowDesigner == null) || (workflowDesigner.WorkflowView == null))
                return;
            int zoom = (int)e.NewValue;
            if (zoom < 10 || zoom > 400)
                return;
            workflowDesigner.WorkflowView.Zoom = zoom;
        }

        private void OnZoomExtent(object sender, RoutedEventArgs e)
        {
            //A known issue of designer framework, which takes the maximum value 
            //of vscroll bar. This makes zoom extent a little bit less than optimal.
            //Here, we workaround this issue by setting the maximum value of vscroll
            //bar a little bigger so that the whole diagram can completely show 
            //inside the visible area of the designer.
            workflowDesigner.WorkflowView.VScrollBar.Maximum =
                workflowDesigner.WorkflowView.ViewPortSize.Height + 1;
            // After fitting the diagram, the slider is updated to whatever zoom the view chose.
            workflowDesigner.WorkflowView.FitToScreenSize();
            ((RangeBase)zoomSlider).Value = (double)workflowDesigner.WorkflowView.Zoom;
        }

        private void OnShowToolBox(object sender, RoutedEventArgs e)
        {
            workflowDesigner.ShowToolbox();
        }

        private void OnShowPropertyGrid(object sender, RoutedEventArgs e)
        {
            workflowDesigner.ShowProperties();
        }

        private void OnClickStatusText(object sender, RoutedEventArgs e)
        {
            // The log is requested only while the status text is highlighted, which
            // UpdateStatusText sets when a run ends with the completion message. LogFilePath is
            // passed as it stands.
            if (this.OnWorkflowDisplayLogFile != null && IsStatusTextHighlighed)
            {
                this.OnWorkflowDisplayLogFile.Invoke(this, new DisplayLogFileEventArgs(this.LogFilePath));
            }
        }

        private void OnHelp(object sender, RoutedEventArgs e)
        {
            if (this.OnWorkflowHelp != null)
            {
                this.OnWorkflowHelp.Invoke(this, new System.EventArgs());
            }
        }

        private void LearnMore_Click(object sender, RoutedEventArgs e)
        {
            if (this.OnWorkflowLearnMore != null)
            {
                this.OnWorkflowLearnMore.Invoke(this, new System.EventArgs());
            }
        }
        /// <summary>
        /// This event handler is responsible to refresh the view of the 
        /// workflow designer.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnRefreshSurface(object sender, RoutedEventArgs e)
        {
            RefreshDesigner();
        }

        /// <summary>
        /// Triggered by Windows Property Grid
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnCloseDesignerPropertyGrid(object sender, EventArgs e)
        {
            // Flips the property-grid toggle when the grid is closed from the designer. IsChecked
            // is a nullable bool, so a null state stays null.
            this.propertyGridButton.IsChecked = (!this.propertyGridButton.IsChecked);
        }

        #endregion

        #region IWorkflowHost members

        /// <summary>
        /// Create a new workflow design
        /// </summary>
        public void NewWorkflow()
        {
            try
            {
                // Nothing happens when the user chose to save the current design and that save
                // failed or was cancelled.
                if (TryRetireCurrentWorkflow())
                {
                    RefreshDesigner();
                    // The title counter moves forward before the title is read, so each new design
                    // gets a fresh generated title.
                    newWorkflowTitleUtil.Next();
                    workflowDesigner.CreateNewWorkflow(WorkflowOptionsManager.Instance.Options.WorkflowType, newWorkflowTitleUtil.GetTitle());
                    // Emptying the loaded path marks the design as never saved. This makes
                    // getWorkflowFileName and getWorkflowTitle fall back to the title utility, and
                    // makes the next save ask for a path.
                    _loadedMarkupFileName = string.Empty;

                    if (this.OnWorkflowCreated != null)
                    {
                        this.OnWorkflowCreated(this, new WorkflowDesignEventArgs(getWorkflowFileName(), getWorkflowTitle()));
                    }
                    _isWorkflowLoaded = true;
                }
            }
            catch (Exception ex)
            {
                System.Windows.MessageBox.Show(
                    string.Format(Autodesk.Gis.Map.Workflow.Resource.LocalizedStrings.GetString("ExceptionLoadingWorkflow"), ex.Message),
                    Autodesk.Gis.Map.Workflow.Resource.LocalizedStrings.GetString("ExceptionLoadingWorkflow"));
            }
        }

        /// <summary>
        /// Open a workflow design from an exisiting markup file.
        /// </summary>
        public bool OpenWorkflow()
        {
            // After the current design is retired, the file dialog starts in the last used
            // directory and accepts only existing files. Cancelling the dialog, or declining
            // retirement, returns false.
            if (TryRetireCurrentWorkflow())
            {
                System.Windows.Forms.OpenFileDialog dialog = new System.Windows.Forms.OpenFileDialog();
                dialog.Filter = LocalizedStrings.GetString("WorkflowFileFilter");
                dialog.Title = LocalizedStrings.GetString("Open");
                dialog.InitialDirectory = lastUsedPath;
                dialog.CheckFileExists = true;
                if (DialogResult.OK == dialog.ShowDialog())
                {
                    return DoOpen(dialog.FileName, UserOperation.Open);
                }
            }
            return false;
        }

        /// <summary>
        /// Open a workflow design from a specified markup file.
        /// </summary>
        /// <param name="fileName">Specified markup file name</param>
        /// <returns>Returns true only when the specified markup file has been opened successfully.</returns>
        public bool OpenWorkflow(string fileName)
        {
            // Short-circuit evaluation means DoOpen runs only after the current design has been
            // retired.
            return TryRetireCurrentWorkflow() && DoOpen(fileName, UserOperation.Open);
        }

        /// <summary>
        /// Preview a workflow markup file without command edit.
        /// </summary>
        /// <param name="fileName">Specified markup file name</param>
        /// <returns>Returns true only when the workflow is loaded for preview.</returns>
        public bool OpenWorkflowForPreview(string fileName)
        {
            // Opening for preview is compared against the loaded path without regard to case, so
            // previewing the file that is already loaded returns true without reloading. A preview
            // does not change the loaded path or LastUsedPath and raises no event.
            if (string.Compare(this._loadedMarkupFileName, fileName, true) == 0 )
            {
                return true;
            }
            if (File.Exists(fileName))
            {
                try
                {
                    RefreshDesigner();
                    workflowDesigner.LoadWorkflow(fileName, true);
                    ((RangeBase)this.zoomSlider).Value = (double)this.workflowDesigner.WorkflowView.Zoom;
                    return true;
                }
                catch (Exception ex)
                {
                    System.Windows.MessageBox.Show(string.Format("{0}: {1}", LocalizedStrings.GetString("ExceptionLoadingWorkflow"), ex.Message), LocalizedStrings.GetString("ExceptionLoadingWorkflow"));
                }
            }
            return false;
        }

        /// <summary>
        /// Serves both the open commands and RunWorkflow. The second LoadWorkflow argument is true
        /// for every trigger except Run. A missing file or a false result from LoadWorkflow returns
        /// false with no message, and an exception shows a message and also returns false.
        /// </summary>
        private bool DoOpen(string fileName, UserOperation trigger)
        {
            if (!File.Exists(fileName))
            {
                return false;
            }
            try
            {
                // The designer is reset before loading, so the previous run's statuses, fault
                // tables and log path are cleared even when loading then fails.
                RefreshDesigner();
                if (workflowDesigner.LoadWorkflow(fileName,
                    trigger != UserOperation.Run ? true : false))
                {
                    //Make this sync with the designer
                    LastUsedPath = Path.GetDirectoryName(fileName);
                    // On success the file's directory becomes LastUsedPath and the path becomes
                    // the loaded design. After that OnWorkflowOpened fires, the loaded flag is set
                    // and the zoom slider is synced to the view.
                    _loadedMarkupFileName = fileName;

                    //Fire WorkflowOpened event
                    if (this.OnWorkflowOpened != null)
                    {
                        this.OnWorkflowOpened(this, new WorkflowDesignEventArgs(getWorkflowFileName(), getWorkflowTitle()));
                    }
                    _isWorkflowLoaded = true;
                    ((RangeBase)zoomSlider).Value = (double)workflowDesigner.WorkflowView.Zoom;
                    return true;
                }
            }
            catch (Exception ex)
            {
                System.Windows.MessageBox.Show(
                    string.Format(Autodesk.Gis.Map.Workflow.Resource.LocalizedStrings.GetString("ExceptionLoadingWorkflow"), ex.Message),
                    Autodesk.Gis.Map.Workflow.Resource.LocalizedStrings.GetString("ExceptionLoadingWorkflow"));
            }
            return false;
        }

        /// <summary>
        /// Run the current workflow design.
        /// </summary>
        public void RunWorkflow()
        {
            // A design that has never been saved needs a file before it can run. Only a Yes answer
            // continues, and DoSave then opens the save dialog because no path is known.
            if (string.IsNullOrEmpty(_loadedMarkupFileName))
            {
                string message = LocalizedStrings.GetString("SaveWorkflowPromptText2");
                string caption = LocalizedStrings.GetString("SaveWorkflowPromptHeader");
                var button = SimpleUserInteracting.ShowTaskDialog(caption, message,
                    Autodesk.Windows.TaskDialogIcon.Information,
                    Autodesk.Windows.TaskDialogCommonButtons.YesNo);
                if (button != (int)System.Windows.MessageBoxResult.Yes)
                {
                    return;
                }
            }
            // For a design that is already saved, DoSave with the Run trigger returns true at once
            // when nothing changed. When something changed, it saves in place without the
            // read-only check and without reloading.
            if (!DoSave(UserOperation.Run))
            {
                return;
            }
            RunWorkflow(this._loadedMarkupFileName, null);
        }

        /// <summary>
        /// Asks for saving changes if any and saves the current markup design.
        /// </summary>
        public void SaveWorkflowDefinitionWithPrompt()
        {
            // Prompts only when the designer reports unsaved edits. A No answer leaves the file
            // untouched, and the result of DoSave is not passed back to the caller.
            if (workflowDesigner.IsActivityChanged)
            {
                string message = LocalizedStrings.GetString("SaveWorkflowBeforeExiting");
                string caption = LocalizedStrings.GetString("SaveWorkflowPromptHeader");
                var button = SimpleUserInteracting.ShowTaskDialog(caption, message,
                    Autodesk.Windows.TaskDialogIcon.Information,
                    Autodesk.Windows.TaskDialogCommonButtons.YesNo);
                if (button == (int)System.Windows.MessageBoxResult.Yes)
                {
                    DoSave(UserOperation.Exit);
                }
            }
        }

        /// <summary>
        /// Saves the current markup design.
        /// </summary>
        public bool SaveWorkflowDefinition()
        {
            return DoSave(UserOperation.Save);
        }

        /// <summary>
        /// Save the current markup design to a different markup file.
        /// </summary>
        public bool SaveAsWorkflowDefinition()
        {
            return DoSave(UserOperation.SaveAs);
        }

        /// <summary>
        /// Run a specified markup design.
        /// </summary>
        /// <param name="markupFileName">Specified markup file name</param>
        /// <param name="parameters">Specified parameters</param>
        public void RunWorkflow(string markupFileName, Dictionary<string, object> parameters)
        {
            // An empty markup name is ignored without any message.
            if (string.IsNullOrEmpty(markupFileName))
            {
                return;
            }

            bool loadSucceed = true;
            //Preload the markup file if it is not already loaded in the designer.
            if (string.Compare(markupFileName, workflowDesigner.MarkupFileName, true) != 0)
            {
                loadSucceed = DoOpen(markupFileName, UserOperation.Run);
            }

            if (loadSucceed)
            {
                //Refresh designer to erase executing history
                RefreshDesigner();
                disableToolbar();
                // Unsubscribing before subscribing leaves exactly one subscription of
                // OnTrackingEvent for this run.
                UnregisterAllHandlers();
                RegisterAllHandlers();
                _runtimeService.RunWorkflow(markupFileName, parameters, false);
                // The toolbar stays disabled only until the runtime service's RunWorkflow call
                // returns.
                enableToolbar();
            }

        }
        #endregion

        #region Save Operations
        /// <summary>
        /// Decides whether to prompt for a path and whether the designer reloads after saving. With
        /// no loaded file it prompts. An unchanged design returns true without writing, unless the
        /// trigger is SaveAs, which prompts. Run saves in place without reloading. Other triggers
        /// save in place after checking for read-only files. After a write, a new path resets the
        /// designer and becomes the loaded path, and either OnWorkflowSavedIntermediate
        /// (RetireCurrent) or OnWorkflowSaved fires.
        /// </summary>
        private bool DoSave(UserOperation trigger)
        {
            //Need to ask for new path for saving?
            bool askForPath = false;

            //Need to load the saved markup file for designing?
            bool needRefresh = true;

            if (string.IsNullOrEmpty(_loadedMarkupFileName))
            {
                askForPath = true;
            }
            else
            {
                if (!workflowDesigner.IsActivityChanged && trigger != UserOperation.SaveAs)
                {
                    return true;
                }
                
                if (trigger == UserOperation.SaveAs)
                {
                    askForPath = true;
                }
                else if (trigger == UserOperation.Run)
                {
                    //run directly without saving, there is no need to read again.
                    needRefresh = false;
                }
            }

            if (!askForPath)
            {
                if (needRefresh)
                {
                    FileInfo workflowFileInfo = new FileInfo(_loadedMarkupFileName);
                    FileInfo ruleFileInfo = new FileInfo(FilerUtil.GetRulesFileName(_loadedMarkupFileName));
                    // The dialog appears when either the markup file or its rules file, whose name
                    // comes from FilerUtil, exists and is read-only. The markup file's name is
                    // prefixed to the dialog's title and content.
                    if ((workflowFileInfo.Exists && workflowFileInfo.IsReadOnly) ||
                        (ruleFileInfo.Exists && ruleFileInfo.IsReadOnly))
                    {
                        Autodesk.Windows.TaskDialog dialog = null;
                        // The dialog definition is loaded by key from a XAML resource, with one
                        // variant for the Run trigger and another for saving.
                        if (trigger == UserOperation.Run)
                        {
                            dialog = Autodesk.Windows.TaskDialog.CreateFromFile(new Uri("/Autodesk.Map.TaskDialogs;component/TaskDialogs.xaml", UriKind.RelativeOrAbsolute), "Workflow.OverWriteReadOnlyFileRun", null);
                        }
                        else
                        {
                            dialog = Autodesk.Windows.TaskDialog.CreateFromFile(new Uri("/Autodesk.Map.TaskDialogs;component/TaskDialogs.xaml", UriKind.RelativeOrAbsolute), "Workflow.OverWriteReadOnlyFileSave", null);
                        }
                        dialog.WindowTitle = workflowFileInfo.Name + dialog.WindowTitle;
                        dialog.ContentText = workflowFileInfo.Name + dialog.ContentText;
                        int code = dialog.Show();
                        // Result 1001 clears the read-only flag on the markup file only and
                        // continues with the in-place save. Result 1002 switches to choosing a new
                        // path, and any other result abandons the save with false.
                        if (1001 == code)
                        {
                            workflowFileInfo.IsReadOnly = false;
                        }
                        else if (1002 == code)
                        {
                            askForPath = true;
                        }
                        else
                        {
                            return false;
                        }
                    }
                }
            }

            string markupFileName = _loadedMarkupFileName;
            string version = String.Empty;
            if (askForPath)
            {
                // A cancelled dialog returns an empty string, which leaves markupFileName empty,
                // so the save below is skipped and DoSave returns false.
                string filePath = AskForWorkflowFilePath(_loadedMarkupFileName, trigger);
                markupFileName = GetFilePathVersion(filePath, out version);
            }

            // The third SaveWorkflow argument is true only when the dialog suffix was ".v10". When
            // no dialog was shown, the version stays empty and the argument is false.
            if (!String.IsNullOrEmpty(markupFileName) 
                && workflowDesigner.SaveWorkflow(markupFileName, needRefresh, (version == ".v10")))
            {
                LastUsedPath = Path.GetDirectoryName(markupFileName);
                // The designer is reset and the loaded path replaced only when the saved path
                // differs from the loaded one, ignoring case.
                if (string.Compare(_loadedMarkupFileName, markupFileName, true) != 0)
                {
                    RefreshDesigner();
                    _loadedMarkupFileName = markupFileName;
                }
                if (trigger == UserOperation.RetireCurrent)
                {
                    if (this.OnWorkflowSavedIntermediate != null)
                    {
                        this.OnWorkflowSavedIntermediate(this, new WorkflowDesignEventArgs(getWorkflowFileName(), getWorkflowTitle()));
                    }
                }
                else if (this.OnWorkflowSaved != null)
                {
                    this.OnWorkflowSaved(this, new WorkflowDesignEventArgs(getWorkflowFileName(), getWorkflowTitle()));
                }
                return true;
            }

            return false;
        }

        /// <summary>
        /// For a design that was never saved, the default offered is the generated file name under
        /// the last used directory. Save As uses its own filter and title. The result carries a
        /// version suffix added by OpenSaveFileDialog, or is empty when cancelled.
        /// </summary>
        private string AskForWorkflowFilePath(string filePath, UserOperation trigger)
        {
            //For a newly created, not saved before, workflow, the file path
            //cached in the designer will be empty. Query fo the title mapped
            //file path.
            if (String.IsNullOrEmpty(filePath))
            {
                filePath = getWorkflowFileName();
            }

            string filter = LocalizedStrings.GetString("WorkflowFileFilter");
            string title = LocalizedStrings.GetString("Save");
            if (trigger == UserOperation.SaveAs)
            {
                filter = LocalizedStrings.GetString("WorkflowSaveAsFileFilter");
                title = LocalizedStrings.GetString("SaveAs");
            }
            return OpenSaveFileDialog(filePath, title, filter);
        }

        /// <summary>
        /// Splits the four-character suffix from a dialog result. "C:\w\roads.xoml.v11" gives
        /// "C:\w\roads.xoml" with version ".v11", and a ".v10" suffix gives the same path with
        /// ".v10". An empty input gives an empty path with ".v10". The last four characters are
        /// removed whatever they are, so the input has to come from OpenSaveFileDialog.
        /// </summary>
        private string GetFilePathVersion(string filePathWithVersion, out string version)
        {
            //The save dialog appends a version suffix to the chosen path;
            //strip it and report which version was chosen.
            version = ".v10";
            if (String.IsNullOrEmpty(filePathWithVersion))
            {
                return String.Empty;
            }

            if (filePathWithVersion.EndsWith(".v11"))
            {
                version = ".v11";
            }
            return filePathWithVersion.Substring(0, filePathWithVersion.Length - 4);
        }

        /// <summary>
        /// The built-in overwrite prompt is off because OnSaveFileDialogFileOk asks its own
        /// question, which also covers the rules file. The chosen filter becomes a suffix on the
        /// returned name: filter 2 adds ".v10" and any other adds ".v11". A cancelled dialog
        /// returns an empty string.
        /// </summary>
        private string OpenSaveFileDialog(string filePath, string title, string filter)
        {
            System.Windows.Forms.SaveFileDialog dialog = new System.Windows.Forms.SaveFileDialog();
            dialog.Title = title;
            dialog.Filter = filter;
            dialog.FilterIndex = 1;
            dialog.DefaultExt = ".xoml";
            dialog.FileName = filePath;
            dialog.OverwritePrompt = false;

            dialog.FileOk += new System.ComponentModel.CancelEventHandler(OnSaveFileDialogFileOk);
            if (DialogResult.OK == dialog.ShowDialog())
            {
                if (dialog.FilterIndex == 2)
                {
                    return dialog.FileName + ".v10";
                }
                return dialog.FileName + ".v11";
            }
            return String.Empty;
        }


        /// <summary>
        /// Runs when the user confirms a name, and setting e.Cancel keeps the dialog open. A
        /// read-only markup file is refused with a message, and the message also names the rules
        /// file when that is read-only too. For an existing writable markup file, the user is asked
        /// whether to replace it, with the rules file named when it exists, and any answer but Yes
        /// keeps the dialog open.
        /// </summary>
        private void OnSaveFileDialogFileOk(object sender, System.ComponentModel.CancelEventArgs e)
        {
            System.Windows.Forms.SaveFileDialog dialog = sender as System.Windows.Forms.SaveFileDialog;
            FileInfo workflowFileInfo = new FileInfo(dialog.FileName);
            FileInfo ruleFileInfo = new FileInfo(FilerUtil.GetRulesFileName(dialog.FileName));
            if (workflowFileInfo.Exists && workflowFileInfo.IsReadOnly)
            {
                string message = null;
                if (ruleFileInfo.Exists && ruleFileInfo.IsReadOnly)
                {
                    message = string.Format(LocalizedStrings.GetString("SaveToReadOnlyRulesFile"), ruleFileInfo.FullName, workflowFileInfo.FullName);
                }
                else
                {
                    message = string.Format(LocalizedStrings.GetString("SaveToReadOnlyFile"), workflowFileInfo.FullName);
                }
                System.Windows.Forms.MessageBox.Show(message, dialog.Title, MessageBoxButtons.OK);
                e.Cancel = true;
                return;
            }

            if (workflowFileInfo.Exists)
            {
                string message = null;
                if (ruleFileInfo.Exists)
                {
                    message = string.Format(LocalizedStrings.GetString("ReplaceExistingRulesFile"), ruleFileInfo.FullName, workflowFileInfo.FullName);
                }
                else
                {
                    message = string.Format(LocalizedStrings.GetString("ReplaceExistingFile"), workflowFileInfo.FullName);
                }
                if (System.Windows.Forms.MessageBox.Show(
                    message,
                    dialog.Title, MessageBoxButtons.YesNo) != DialogResult.Yes)
                {
                    e.Cancel = true;
                }
            }
        }
        #endregion

        #region Save Dirty Markup

        /// <summary>
        /// Asks for saving changes if any and frees the memory allocated for the workflow designer.
        /// </summary>
        public bool TryRetireCurrentWorkflow()
        {
            //Ignore when the designer is not initialized.
            if (workflowDesigner.GetWorkflowView() == null)
            {
                return true;
            }

            // Returns true, so the caller goes ahead, when there are no unsaved edits or the user
            // answers No. On Yes the caller goes ahead only if DoSave with RetireCurrent succeeds,
            // so cancelling the save dialog stops the new or open operation.
            if (workflowDesigner.IsActivityChanged)
            {
                string message = LocalizedStrings.GetString("SaveWorkflowPromptText1");
                string caption = LocalizedStrings.GetString("SaveWorkflowPromptHeader");
                var button = SimpleUserInteracting.ShowTaskDialog(caption, message, 
                    Autodesk.Windows.TaskDialogIcon.Warning,
                    Autodesk.Windows.TaskDialogCommonButtons.YesNo);
                if (button == (int)System.Windows.MessageBoxResult.Yes)
                {
                    return DoSave(UserOperation.RetireCurrent);
                }
            }
            return true;
        }

        #endregion

        #region Toolbox

        /// <summary>
        /// Updates Activity items in the Toolbox if any activity item has been changed while 
        /// the workflow host service has been running.
        /// </summary>
        public void UpdateToolbox()
        {
            // The activities are reloaded only when the toolbox window exists.
            ActivitiesToolboxWindow window = workflowDesigner.GetToolBoxWindow();
            if (window != null)
            {
                window.LoadActivities();
            }
        }

        #endregion

        #region Zoom

        /// <summary>
        /// Zooms to a MapActivity in the workflow designer
        /// </summary>
        /// <param name="qualifiedName"></param>
        public void ZoomToActivity(string qualifiedName)
        {
            // Does nothing while the designer is hidden. The view is scrolled so the activity's
            // top-left corner sits 12 units inside the visible area: an activity at (200, 340)
            // gives a scroll position of (188, 328).
            if ((workflowDesigner == null) || !((UIElement)workflowDesigner).IsVisible)
            {
                return;
            }
            System.Workflow.ComponentModel.Design.ActivityDesigner designer =
                workflowDesigner.GetActivityDesigner(qualifiedName);

            designer.EnsureVisible();
            workflowDesigner.WorkflowView.ScrollPosition =
                new System.Drawing.Point(designer.Location.X - 12, designer.Location.Y - 12);

            ISelectionService selectionService = workflowDesigner.GetService(typeof(ISelectionService)) as ISelectionService;
            // The activity is selected only when it is not already selected, which avoids
            // resetting the selection to the same component.
            if ((selectionService != null) && (!selectionService.GetComponentSelected(designer.Activity)))
            {
                selectionService.SetSelectedComponents(new object[] { designer.Activity });
            }
        }
        #endregion

        #region UI Helper

        /// <summary>
        /// Enables or disables the new, open, save, save-as and run buttons together.
        /// </summary>
        internal void EnableToolBoxButtons(bool bEnable)
        {
            this.newButton.IsEnabled = bEnable;
            this.openButton.IsEnabled = bEnable;
            this.saveAsButton.IsEnabled = bEnable;
            this.saveButton.IsEnabled = bEnable;
            this.runButton.IsEnabled = bEnable;
        }

        private string getWorkflowTitle()
        {
            // A design that was never saved uses the generated title, and a saved one uses its
            // file name without extension, so "C:\w\roads.xoml" gives "roads".
            return string.IsNullOrEmpty(_loadedMarkupFileName) ?
                newWorkflowTitleUtil.GetTitle() : Path.GetFileNameWithoutExtension(_loadedMarkupFileName);
        }

        private string getWorkflowFileName()
        {
            // A design that was never saved gets a generated file name under the last used
            // directory; otherwise the loaded path is returned unchanged.
            return string.IsNullOrEmpty(_loadedMarkupFileName) ?
                    newWorkflowTitleUtil.GetFileName(lastUsedPath) : _loadedMarkupFileName;
        }

        /// <summary>
        /// Returns the time since stampRecord and moves the stamp to now. Under 0.5 ms it returns
        /// the localized zero-duration text, and between 0.5 and 1 ms the span is raised to 1 ms.
        /// Dropping the last four characters trims the seven-digit fraction to milliseconds:
        /// 1.2345678 seconds prints "00:00:01.2345678" and returns "00:00:01.234", and 0.7 ms
        /// returns "00:00:00.001".
        /// </summary>
        string GetDurationString(ref DateTime stampRecord)
        {
            DateTime nowRecord = System.DateTime.Now;
            TimeSpan duration = nowRecord - stampRecord;
            stampRecord = nowRecord;
            if (duration.TotalMilliseconds < 0.5)
            {
                return LocalizedStrings.GetString("ZeroDuration");
            }
            else if (duration.TotalMilliseconds < 1)
            {
                duration = new System.TimeSpan(0, 0, 0, 0, 1);
            }

            string rawString = duration.ToString();
            return rawString.Substring(0, rawString.Length - 4);
        }

        /// <summary>
        /// Highlighting gives the status link an underline, blue text and a hand cursor. The same
        /// flag feeds IsStatusTextHighlighed, which gates OnClickStatusText.
        /// </summary>
        void UpdateStatusText(string text, bool highlight)
        {
            this.workflowStatusText.Text = text;
            if (highlight)
            {
                this._statusTextHighlighed = true;
                this.workflowStatusLink.TextDecorations = TextDecorations.Underline;
                this.workflowStatusLink.Foreground = System.Windows.Media.Brushes.Blue;
                this.workflowStatusLink.Cursor = System.Windows.Input.Cursors.Hand;
            }
            else
            {
                this._statusTextHighlighed = false;
                this.workflowStatusLink.TextDecorations = null;
                this.workflowStatusLink.Foreground = System.Windows.Media.Brushes.Black;
                this.workflowStatusLink.Cursor = System.Windows.Input.Cursors.Arrow;
            }
        }

        /// <summary>
        /// Resets the designer and clears the fault tables of every instance, the status line and
        /// the log path. Afterwards LogFilePath is null until a new single-workflow run starts. It
        /// is called before new, open, preview and run, and when a save changes the path.
        /// </summary>
        void RefreshDesigner()
        {
            workflowDesigner.Reset();
            workflowDesigner.RefreshWorkflowView();
            this.AllFaultedActivities.Clear();
            UpdateStatusText(Autodesk.Gis.Map.Workflow.Resource.LocalizedStrings.GetString("Ready"), false);
            this._logFilePath = null;
        }

        private void disableToolbar()
        {
            mainToolbar.IsEnabled = false;
        }

        private void enableToolbar()
        {
            mainToolbar.IsEnabled = true;
        }

        /// <summary>
        /// Builds a command-link dialog with custom buttons 100 (save) and 101 (discard), with
        /// discard as the default. Any result other than 101 counts as a request to save.
        /// </summary>
        bool WhetherSaveRuntimeChanges()
        {
            var dialog = new Autodesk.Windows.TaskDialog();
            dialog.WindowTitle = LocalizedStrings.GetString("WorkflowChangesWindowTitle");
            dialog.MainInstruction = LocalizedStrings.GetString("WorkflowChangesMainInstruction");
            dialog.ContentText = LocalizedStrings.GetString("WorkflowChangesContentText");
            dialog.MainIcon = Autodesk.Windows.TaskDialogIcon.Warning;
            dialog.UseCommandLinks = true;
            dialog.AllowDialogCancellation = true;

            int saveButton = 100;
            string saveString = LocalizedStrings.GetString("WorkflowChangesSaveButtonText");
            Autodesk.Windows.TaskDialogButton save = new Autodesk.Windows.TaskDialogButton(saveButton, saveString);

            int discardButton = 101;
            string discardString = LocalizedStrings.GetString("WorkflowChangesDiscardButtonText");
            Autodesk.Windows.TaskDialogButton discard = new Autodesk.Windows.TaskDialogButton(discardButton, discardString);

            dialog.Buttons.Add(save);
            dialog.Buttons.Add(discard);
            dialog.DefaultButton = discardButton;

            return (dialog.Show() != discardButton);
        }

        void SaveRuntimeChanges(Guid instanceId)
        {
            string markupFileName = _runtimeService.FindWorkflowFileName(instanceId);
            WorkflowChangeRecorder changeRecorder = WorkflowChangeRecorder.GetInstance();
            // Nothing is asked when the change recorder has no entry for the workflow's file or
            // its change table is empty.
            if (!changeRecorder.DoesEntryExistForWorkflow(markupFileName)
                || (changeRecorder[markupFileName] as ChangeTable).Count == 0)
            {
                return;
            }

            if (!WhetherSaveRuntimeChanges())
            {
                return;
            }

            bool isUniqueRuntime = (_runtimeService.RunningWorkflowCount == 1);
            string outputFilePath = markupFileName;
            // With a single run, the user picks the target through the save dialog and the version
            // suffix is discarded, and cancelling gives an empty path. With several runs, the
            // original file is overwritten, after an offer to clear its read-only and hidden
            // attributes, and declining empties the path.
            if (isUniqueRuntime)
            {
                string filePath = AskForWorkflowFilePath(markupFileName, UserOperation.Save );
                string version = String.Empty;
                outputFilePath = GetFilePathVersion(filePath, out version);
            }
            else
            {
                FileAttributes attributes = File.GetAttributes(outputFilePath);
                if ((attributes & FileAttributes.ReadOnly) == FileAttributes.ReadOnly
                    || (attributes & FileAttributes.Hidden) == FileAttributes.Hidden)
                {
                    int overwrite = SimpleUserInteracting.ShowInformation(LocalizedStrings.GetString("SaveRuntimeChanges"),
                        string.Format(LocalizedStrings.GetString("ReadonlyHiddenFile"), markupFileName), 
                        Autodesk.Windows.TaskDialogCommonButtons.YesNo);
                    if (overwrite == (int)MessageBoxResult.Yes)
                    {
                        // Both flags are removed with bit masks, so the file's other attributes
                        // are written back unchanged.
                        attributes = attributes & ~FileAttributes.ReadOnly;
                        attributes = attributes & ~FileAttributes.Hidden;
                        File.SetAttributes(outputFilePath, attributes);
                    }
                    else
                    {
                        outputFilePath = string.Empty;
                    }
                }
            }
            
            if (String.IsNullOrEmpty(outputFilePath))
            {
                return;
            }

            // Changes are keyed first by activity name and then by PropertyInfo. Each value is
            // applied to the property with the same name on the activity's runtime type in the
            // instance's definition, and activities or properties that cannot be found are
            // skipped.
            ChangeTable rawTable = changeRecorder[markupFileName] as ChangeTable;
            Activity workflow = _runtimeService.Runtime.GetWorkflow(instanceId).GetWorkflowDefinition();
            foreach (string activityName in rawTable.Keys)
            {
                PropertyChanges changes = rawTable[activityName] as PropertyChanges;
                foreach (PropertyInfo prop in changes.Keys)
                {
                    Activity activity = workflow.GetActivityByName(activityName);
                    if (activity == null)
                    {
                        continue;
                    }
                    PropertyInfo propInfo = ActivityHelper.GetPropertyInfo(activity.GetType().GetProperties(), prop.Name);
                    if (propInfo != null)
                    {
                        propInfo.SetValue(activity, changes[prop], null);
                    }
                }
            }

            // Both branches serialize the updated definition to the chosen path. Only a single run
            // reloads the written file into the designer through DoOpen.
            if (isUniqueRuntime)
            {
                FilerUtil.SerializeToMarkup(workflow, outputFilePath, true);
                DoOpen(outputFilePath, UserOperation.Open);
            }
            else
            {
                FilerUtil.SerializeToMarkup(workflow, outputFilePath, true);
            }

        }
        #endregion

        #region Members for Workflow file operations

        /// <summary>
        /// Tells DoOpen and DoSave which command started them. They use it to choose the
        /// LoadWorkflow flag, which prompts to show, whether to reload after saving, and which
        /// saved event to raise.
        /// </summary>
        internal enum UserOperation
        {
            New, Open, Save, SaveAs, Run, RetireCurrent, Exit,
        }

        private Dictionary<Guid, Dictionary<string, string>> AllFaultedActivities
        {
            get
            {
                return this.allFaultedActivities;
            }
        }
        /// <summary>
        /// Returns the fault table for the current WorkflowEnvironment instance id, or null when no
        /// table was created for it. Keys are qualified activity names and values are their error
        /// descriptions.
        /// </summary>
        private Dictionary<string, string> FaultedActivities
        {
            get
            {
                Guid key = WorkflowEnvironment.WorkflowInstanceId;
                if (allFaultedActivities.Count >= 0 && allFaultedActivities.ContainsKey( key))
                {
                    return allFaultedActivities[key];
                }
                else
                {
                    return null;
                }
            }
        }

        /// <summary>
        /// Holds one fault table per workflow instance id. Entries are added on a Started record,
        /// and RefreshDesigner clears them all.
        /// </summary>
        private Dictionary<Guid, Dictionary<string, string>> allFaultedActivities = new Dictionary<Guid, Dictionary<string, string>>();

        /// <summary>
        /// Empty means the design has never been saved or opened. Running, saving and the title and
        /// file-name helpers all branch on this value.
        /// </summary>
        private string _loadedMarkupFileName = string.Empty;
        public string LastUsedPath
        {
            get
            {
                return lastUsedPath;
            }
            set
            {
                // Turns the value into a directory path ending in one backslash: "C:\Data" becomes
                // "C:\Data\". Only a result that differs from the stored one, ignoring case, is
                // stored and reported through OnLastUsedPathChanged.
                string computedPath = Path.GetDirectoryName(value + "\\") + "\\";
                if (string.Compare(computedPath, lastUsedPath, true) != 0)
                {
                    lastUsedPath = computedPath;
                    if (this.OnLastUsedPathChanged != null)
                    {
                        this.OnLastUsedPathChanged(this, new LastUsedPathEventArgs(lastUsedPath));
                    }
                }
            }
        }
        private string lastUsedPath = string.Empty;
        /// <summary>
        /// Generates titles and default file names for designs that were never saved, and
        /// NewWorkflow advances it for each new design.
        /// </summary>
        private NewWorkflowTitleUtil newWorkflowTitleUtil = new NewWorkflowTitleUtil();
        #endregion

        #region Public Properties

        /// <summary>
        /// Status text of the embedded Map Workflow engine.
        /// </summary>
        public string StatusText
        {
            get
            {
                return this.workflowStatusText.Text;
            }
        }

        /// <summary>
        /// True while the status line is shown as a link after a completed or terminated run.
        /// </summary>
        public bool IsStatusTextHighlighed
        {
            get
            {
                return this._statusTextHighlighed;
            }
        }

        /// <summary>
        /// Set after a successful new or open operation, and nothing in this control sets it back
        /// to false.
        /// </summary>
        public bool IsWorkflowLoaded
        {
            get
            {
                return this._isWorkflowLoaded;
            }
        }
        /// <summary>
        /// Parent window handle of the customer server for Modal dialog.
        /// </summary>
        public IntPtr ParentHandle
        {
            // Passes straight through to the designer, which uses the handle as the owner of its
            // modal dialogs.
            get
            {
                return this.workflowDesigner.ParentHandle;
            }
            set
            {
                this.workflowDesigner.ParentHandle = value;
            }
        }
        #endregion

        #region Designer Events

        public delegate void LastUsedPathEventHandler(object sender, LastUsedPathEventArgs e);
        public delegate void WorkflowDesignEventHandler(object sender, WorkflowDesignEventArgs e);
        /// <summary>
        /// WorkflowCreated event is raised when a new workflow design has been created successfully.
        /// </summary>
        public event WorkflowDesignEventHandler OnWorkflowCreated;

        /// <summary>
        /// WorkflowOpened event is raised when a existing workflow design has been opened successfully.
        /// </summary>
        public event WorkflowDesignEventHandler OnWorkflowOpened;

        /// <summary>
        /// WorkflowSaved event is raised when the workflow design has been saved successfully.
        /// </summary>
        public event WorkflowDesignEventHandler OnWorkflowSaved;

        /// <summary>
        /// WorkflowSavedIntermediate event is raised when the workflow design has been saved before it is retired.
        /// </summary>
        public event WorkflowDesignEventHandler OnWorkflowSavedIntermediate;

        /// <summary>
        /// Raised by the LastUsedPath setter only when the directory path actually changes.
        /// </summary>
        public event LastUsedPathEventHandler OnLastUsedPathChanged;

        public delegate void WorkflowHelpEventHandler(object sender, EventArgs e);
        /// <summary>
        /// WorfklowHelp event is raised when clicking the Workflow Help button
        /// </summary>
        public event WorkflowHelpEventHandler OnWorkflowHelp;

        /// <summary>
        /// WorfklowLearnMore event is raised when clicking the Workflow learn more link
        /// </summary>
        public event WorkflowHelpEventHandler OnWorkflowLearnMore;


        public delegate void WorkflowDisplayLogFileEventHandler(object sender, DisplayLogFileEventArgs e);
        /// <summary>
        /// WorkflowDisplayLogFile event is raised when a user clicks the status text after a workflow run.
        /// </summary>
        public event WorkflowDisplayLogFileEventHandler OnWorkflowDisplayLogFile;

        #endregion

        #region Private Fields

        /// <summary>
        /// Holds the latest UserTrackingRecord until the next Closed activity record consumes or
        /// clears it.
        /// </summary>
        private System.Workflow.Runtime.Tracking.UserTrackingRecord failedActivityTrackingRecord;
        private MapWorkflowRuntimeService _runtimeService;
        private bool _isWorkflowLoaded;
        private bool _statusTextHighlighed;
        private string _logFilePath;
        /// <summary>
        /// The reference time for activity durations. It is set when a single run starts and
        /// advanced by GetDurationString on each Closed activity.
        /// </summary>
        private System.DateTime _cachedTimeStamp;

        #endregion

        #region Public Fields for Logging
        public Autodesk.Gis.Map.Workflow.Designer.MapWorkflowDesigner Designer
        {
            get
            {
                return this.workflowDesigner;
            }
        }
        /// <summary>
        /// Null until a single-workflow run creates a log, and cleared again by RefreshDesigner.
        /// </summary>
        public string LogFilePath
        {
            get
            {
                return this._logFilePath;
            }
        }
        private System.DateTime CachedTimeStamp
        {
            get
            {
                return this._cachedTimeStamp;
            }
            set
            {
                this._cachedTimeStamp = value;
            }
        }
        #endregion

        /// <summary>
        /// The delegate type that lets the body of the tracking handler be passed to
        /// Dispatcher.Invoke.
        /// </summary>
        private delegate void UpdateUIElements();
    }

}
