using System;
using System.Collections.Generic;
using System.Windows.Media;
using System.Workflow.Activities;
using System.Workflow.ComponentModel;
using System.Workflow.Runtime;
using System.Workflow.Runtime.Hosting;
using System.Workflow.Runtime.Tracking;

using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Windows;

using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Activities;
using Autodesk.Gis.Map.Workflow.HostService;
using Autodesk.Gis.Map.Workflow.Manager.PrintLayout;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.Services.Runtime;
using Autodesk.Gis.Map.Platform.Utils;
using AcMapRibbonWrapper;
using OSGeo.MapGuide;
using System.Diagnostics;
using System.Windows.Forms;
using System.Windows;
using System.IO;
using System.Runtime.InteropServices;

using Application = Autodesk.AutoCAD.ApplicationServices.Application;
using Exception = System.Exception;
using Window = System.Windows.Window;
using MessageBox = System.Windows.MessageBox;
using TaskDialog = Autodesk.Windows.TaskDialog;
using TaskDialogIcon = Autodesk.Windows.TaskDialogIcon;
using TaskDialogCommonButtons = Autodesk.Windows.TaskDialogCommonButtons;

namespace Autodesk.Gis.Map.Workflow.Manager
{
    public class WorkflowCommands : IExtensionApplication
    {
        #region Private Fields

        private const string m_MainModuleName = "AcMapLoader.arx";
        private static PaletteSet ps;


        private static WorkflowHost wfh;
        private Overlay m_overlay;
        private FileStream logStream = null;
        private TraceListener traceListener = null;

        private bool b_MainAppLoaded = false;

        private int minHeight = 400;
        private int minWidth = 665;
        private bool bFirstShowing = true;

        private string currentWorkflowTitle = string.Empty;
        private string workflowTitle = LocalizedStrings.GetString("WorkflowDesigner");
        private string workflowTitleDelimiter = LocalizedStrings.GetString("WorkflowTitleDelimiter");

        #endregion
        private List<Process> logFilePros = new List<Process>();

        #region Constructor
        public WorkflowCommands()
        {}
        #endregion



        #region IExtensionApplication Implementation

        public void Initialize()
        {
            if (!SystemObjects.DynamicLinker.IsModuleLoaded(m_MainModuleName))
            {
                SystemObjects.DynamicLinker.LoadModule(m_MainModuleName, true, true);

                b_MainAppLoaded = SystemObjects.DynamicLinker.IsModuleLoaded(m_MainModuleName);

                if (b_MainAppLoaded)
                {
                    SystemObjects.DynamicLinker.LoadModule(m_MainModuleName, true, false);
                }
            }
        }

        public void Terminate()
        {
            if (b_MainAppLoaded)
            {
                SystemObjects.DynamicLinker.UnloadModule(m_MainModuleName, false);
            }
        }

        #endregion

        #region Public Static Method

        /// <summary>
        /// Gets the palette host (PaletteSet).
        /// </summary>
        internal PaletteSet PaletteHost
        {
            get
            {
                if (null == ps)
                {
                    _initialize();
                }

                return ps;
            }
        }

        /// <summary>
        /// Gets the WorkflowHost, which hosts the customized WF designer
        /// </summary>
        internal WorkflowHost WorkflowHost
        {
            get
            {
                if (wfh == null)
                {
                    _initialize();
                }

                return wfh;
            }
        }

        /// <summary>
        /// Initialize instance of some components for this application
        /// </summary>
        private void _initialize()
        {
            // Initialize the basic services for workflow runtime running in Map
            HelpUtil.Initialize(new OnInputEditorHelp(OnInputEditorHelpImplementation),
                                null, "workflow_designer_dialog_box");

            // set the default workflow type as MapSequentialWorkflow
            WorkflowOptionsManager.Instance.Options.WorkflowType = typeof(MapSequentialWorkflow);

            // instantiate the palette host (PaletteSet) 
            ps = new PaletteSet("_MapWorkflowEdit", new Guid("B107E880-DBA5-4f1f-8820-8F3734A9DFF0"));
            ps.Style = PaletteSetStyles.ShowAutoHideButton | PaletteSetStyles.ShowPropertiesMenu |
                       PaletteSetStyles.ShowCloseButton | PaletteSetStyles.Snappable;
            ps.DockEnabled = DockSides.None;
            ps.KeepFocus = false;

            ps.MinimumSize = new System.Drawing.Size(minWidth, minHeight);
            ps.SizeChanged += new PaletteSetSizeEventHandler(ps_SizeChanged);
            ps.StateChanged += new PaletteSetStateEventHandler(ps_StateChanged);
            ps.PaletteAddContextMenu += new PaletteAddContextMenuEventHandler(On_PaletteAddContextMenu);
            ps.Help += new PaletteSetHelpEventHandler(OnHelp);

            // instantiate the workflow host
            wfh = new WorkflowHost();
            wfh.ParentHandle = ps.Handle;

            // Customize workflow storage
            wfh.LastUsedPath = WorkflowCmdStorage.LastUsedDirectory;
            wfh.OnWorkflowCreated += new WorkflowHost.WorkflowDesignEventHandler(wfh_OnWorkflowCreated);
            wfh.OnWorkflowOpened += new WorkflowHost.WorkflowDesignEventHandler(wfh_OnWorkflowOpened);
            wfh.OnWorkflowSaved += new WorkflowHost.WorkflowDesignEventHandler(wfh_OnWorkflowSaved);
            wfh.OnWorkflowSavedIntermediate += new WorkflowHost.WorkflowDesignEventHandler(wfh_OnWorkflowSavedIntermediate);

            wfh.OnLastUsedPathChanged += new WorkflowHost.LastUsedPathEventHandler(wfh_OnLastUsedPathChanged);

            wfh.OnWorkflowHelp += new WorkflowHost.WorkflowHelpEventHandler(wfh_OnWorkflowHelp);
            wfh.OnWorkflowLearnMore += new WorkflowHost.WorkflowHelpEventHandler(wfh_OnWorkflowLearnMore);
            wfh.OnWorkflowDisplayLogFile += new WorkflowHost.WorkflowDisplayLogFileEventHandler(wfh_OnWorkflowDisplayLogFile);
            

            ps.AddVisual(workflowTitle, wfh);

            MapWorkflowRuntimeService runtimeService = MapWorkflowRuntimeService.GetInstance();
            // The stray second semicolon is an empty statement and has no effect.
            runtimeService.TrackingEvent += new EventHandler<TrackingEventArgs>(runtimeService_TrackingEvent); ;

            WorkflowCmdStorage.CurrentWorkflowChanged += new OnCurrentWorkflowChanged(WorkflowCmdStorage_CurrentWorkflowChanged);

            Application.BeginQuit += new EventHandler(Application_BeginQuit);

            registerCallback();
        }

        private void runtimeService_TrackingEvent(object sender, TrackingEventArgs e)
        {
            WorkflowTrackingRecord wtr = e.TrackingRecord as WorkflowTrackingRecord;
            if (wtr != null)
            {
                // Only the last running workflow posts the prompt; while others still run (count
                // above 1), the editor is left alone.
                if (MapWorkflowRuntimeService.GetInstance().RunningWorkflowCount == 1)
                {
                    if (wtr.TrackingWorkflowEvent == TrackingWorkflowEvent.Aborted ||
                                wtr.TrackingWorkflowEvent == TrackingWorkflowEvent.Terminated ||
                                wtr.TrackingWorkflowEvent == TrackingWorkflowEvent.Completed)
                    {
                        // Post a command prompt so that the editor is refreshed.
                        acedPostCommandPrompt();
                    }
                }
            }
        }


        void On_PaletteAddContextMenu(object sender, PaletteAddContextMenuEventArgs e)
        {
            e.RemoveMenuItems.Add(PaletteSetMenuCommand.PaletteSetCommandControlVisibility);
        }

        /// <summary>
        /// Registers the callback.
        /// </summary>
        protected virtual void registerCallback()
        {
            // Each callback is added only when its slot is empty, so a second initialization never
            // adds a handler twice.
            if (null == MapWorkflowCallback.RollUpPaletteSet)
            {
                MapWorkflowCallback.RollUpPaletteSet += new MapWorkflowCallback.PaletteSetCallback(rollUpPaletteSet);
            }

            if (null == MapWorkflowCallback.UnRollPaletteSet)
            {
                MapWorkflowCallback.UnRollPaletteSet += new MapWorkflowCallback.PaletteSetCallback(unRollUpPaletteSet);
            }

            if (null == MapWorkflowCallback.OriginalPaletteSetAutoRollUp)
            {
                MapWorkflowCallback.OriginalPaletteSetAutoRollUp += new MapWorkflowCallback.PaletteSetAutoRollUpCallback(originalPaletteSetAutoRollUp);
            }

            if (null == MapWorkflowCallback.RestorePaletteSetAutoRollUp)
            {
                MapWorkflowCallback.RestorePaletteSetAutoRollUp += new MapWorkflowCallback.RestorePaletteSetAutoRollUpCallback(restorePaletteSetRollUp);
            }

            if (null == MapWorkflowCallback.ShowCustomerModalWindow)
            {
                MapWorkflowCallback.ShowCustomerModalWindow += new MapWorkflowCallback.ShowCustomerModalWindowCallback(OnShowCustomerModalDialog);
            }
        }

        /// <summary>
        /// Rolls the up palette set.
        /// </summary>
        private void rollUpPaletteSet()
        {
            if (null != ps && ps.Visible)
            {
                // Setting AutoRollUp alone does not roll the palette up; hiding and showing it
                // again makes the new setting take effect at once.
                ps.AutoRollUp = true;
                ps.Visible = false;
                ps.Visible = true;
            }
        }

        /// <summary>
        /// Unrolls the up palette set.
        /// </summary>
        private void unRollUpPaletteSet()
        {
            if (null != ps && ps.Visible)
            {
                ps.AutoRollUp = false;
            }
        }

        /// <summary>
        /// Backs up the auto roll up setting.
        /// </summary>
        private bool originalPaletteSetAutoRollUp()
        {
            // Returns false when the palette has not been created yet, so a later restore leaves
            // auto roll-up off.
            return null != ps && ps.AutoRollUp;
        }

        /// <summary>
        /// Restores the palette set roll up setting.
        /// </summary>
        /// <param name="rollUp">if set to <c>true</c> [roll up].</param>
        private void restorePaletteSetRollUp(bool rollUp)
        {
            // The restore is applied only while the palette is visible; a hidden palette keeps its
            // current AutoRollUp value.
            if (null != ps && ps.Visible)
            {
                ps.AutoRollUp = rollUp;
            }
        }

        /// <summary>
        /// Called when [show customer modal dialog].
        /// </summary>
        /// <param name="dialog">The dialog.</param>
        private bool OnShowCustomerModalDialog(Window dialog)
        {
            bool? ret = Application.ShowModalWindow(null, dialog, false);
            // A null result from the modal window, such as a dialog closed without a result,
            // counts as false.
            return (ret.HasValue && ret.Value);
        }

        /// <summary>
        /// Defines the implementation of OnInputEditorHelp Delegate.
        /// This reserved as a default handler to dispatch input editor open help event.
        /// </summary>
        /// <param name="helpFileName"></param>
        /// <param name="id"></param>
        private void OnInputEditorHelpImplementation(string helpFileName, string id)
        {
            Application.InvokeHelp(null, id);
        }

        
        /// <summary>
        /// Handle the BeginQuit event of AutoCAD to stop the remaining log file processes
        /// and to prompt for saving the workflow.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        void Application_BeginQuit(object sender, EventArgs e)
        {
            // Log viewer processes still running would outlive the host, so they are killed before
            // the workflow save prompt.
            foreach (Process pro in logFilePros)
            {
                if (!pro.HasExited)
                {
                    pro.Kill();
                }
            }
            
            logFilePros.Clear();
            // If the user has not saved in some time, prompt them to save before exiting the AutoCAD.
            WorkflowHost.SaveWorkflowDefinitionWithPrompt();
        }


        /// <summary>
        /// Clicking Help icon on the system menu will send OnHelp
        /// event, The handler here will dispatch the inner help
        /// event for detail information.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="Autodesk.AutoCAD.Windows.PaletteSetHelpEventArgs"/> instance containing the event data.</param>
        private void OnHelp(object sender, PaletteSetHelpEventArgs e)
        {
            Application.InvokeHelp(null, "workflow_designer_dialog_box");
        }

        /// <summary>
        /// Handles the OnWorkflowLearnMore event of the wfh control.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void wfh_OnWorkflowLearnMore(object sender, EventArgs e)
        {
            #region Build the path of "quadator_NFW.chm"
            // "quadator_NFW.chm" is expected beside the context help file
            string helpFilePath = AcMapUtil.GetContextHelpFile();
            // If the path has no backslash, LastIndexOf returns -1 and Remove(-1) throws.
            int sIndex = helpFilePath.LastIndexOf(@"\");
            helpFilePath = helpFilePath.Remove(sIndex);
            helpFilePath = helpFilePath + @"\quadator_NFW.chm";
            #endregion
            // The first argument is the computed .chm path, and the topic string names the page
            // inside it.
            Application.InvokeHelp(helpFilePath, @"quadator_nfw.chm::/go.html#mID=WORKFLOWDESIGNER");
        }

        void wfh_OnWorkflowHelp(object sender, EventArgs e)
        {
            Application.InvokeHelp(null, "workflow_designer_dialog_box");
        }

        void wfh_OnLastUsedPathChanged(object sender, LastUsedPathEventArgs e)
        {
            WorkflowCmdStorage.LastUsedDirectory = e.LastUsedPath;
        }

        void WorkflowCmdStorage_CurrentWorkflowChanged(object sender, WorkflowChangedEventArgs args)
        {
            if (args.ChangedType == WorkflowChangedType.External)
            {
                // Suppressing the change event stops the OpenWorkflow below, which raises
                // OnWorkflowOpened and so UpdateCurrent, from raising another External change and
                // opening the file again.
                WorkflowCmdStorage.SuppressedCurrentWorkflowChanged = true;
                WorkflowHost.OpenWorkflow(WorkflowCmdStorage.CurrentWorkflow);
                WorkflowCmdStorage.SuppressedCurrentWorkflowChanged = false;
            }
        }

        void wfh_OnWorkflowCreated(object sender, WorkflowDesignEventArgs e)
        {
            refreshTitle(e.Title);

            WorkflowCmdStorage.UpdateCurrent(e.Title, WorkflowChangedType.Created);

            // UpdateCurrent records the new title first; CurrentWorkflow is then cleared because a
            // new workflow has no file yet, so MapWorkflowEdit and RunWorkflow treat it as
            // unsaved.
            WorkflowCmdStorage.CurrentWorkflow = string.Empty;
        }

        void wfh_OnWorkflowOpened(object sender, WorkflowDesignEventArgs e)
        {
            refreshTitle(e.Title);

            WorkflowCmdStorage.UpdateCurrent(e.FileName, WorkflowChangedType.Open);
        }

        void wfh_OnWorkflowSaved(object sender, WorkflowDesignEventArgs e)
        {
            refreshTitle(e.Title);

            WorkflowCmdStorage.UpdateCurrent(e.FileName, WorkflowChangedType.Saved);
        }

        /// <summary>
        /// Handles the OnWorkflowSavedIntermediate event of the wfh control.
        /// 
        /// If the workflow is newly created, the filename will not be passed with internal save.
        /// But it doesn't matter to close the loop here because file name will be returned along wtih Saved Event.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="Autodesk.Gis.Map.Workflow.HostService.WorkflowDesignEventArgs"/> instance containing the event data.</param>
        void wfh_OnWorkflowSavedIntermediate(object sender, WorkflowDesignEventArgs e)
        {
            // The flag is saved and restored around the update, so an intermediate save inside a
            // suppressed open still reports the change without ending the outer suppression.
            bool suppressed = WorkflowCmdStorage.SuppressedCurrentWorkflowChanged;
            // Should enable currentworkflowchanged event for the auto saving mechanism.
            WorkflowCmdStorage.SuppressedCurrentWorkflowChanged = false;
            WorkflowCmdStorage.UpdateCurrent(e.FileName, WorkflowChangedType.IntermediateSaved);
            WorkflowCmdStorage.SuppressedCurrentWorkflowChanged = suppressed;
        }

        void wfh_OnWorkflowDisplayLogFile(object sender, DisplayLogFileEventArgs e)
        {
            openLogFile(e.LogFilePath);
        }

        /// <summary>
        /// Traces the new state of the palette set.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="Autodesk.AutoCAD.Windows.PaletteSetStateEventArgs"/> instance containing the event data.</param>
        private void ps_StateChanged(object sender, PaletteSetStateEventArgs e)
        {
            Trace.WriteLine(e.NewState.ToString());
        }

        /// <summary>
        /// Pss the size changed.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="Autodesk.AutoCAD.Windows.PaletteSetSizeEventArgs"/> instance containing the event data.</param>
        private void ps_SizeChanged(object sender, PaletteSetSizeEventArgs e)
        {
            if (wfh != null)
            {
                // The designer never shrinks below the minimums, even if the palette is smaller;
                // for a 300 by 500 palette the host stays at 400 high and 665 wide.
                wfh.Height = Math.Max(ps.PaletteSize.Height, minHeight);
                wfh.Width = Math.Max(ps.PaletteSize.Width, minWidth);
            }
        }

        /// <summary>
        /// Refreshes the title of the palette (PaletteSet)
        /// </summary>
        /// <param name="title">The workflow title</param>
        private void refreshTitle(string title)
        {
            currentWorkflowTitle = title;

            if (null != ps)
            {
                // For example, a title "Roads" gives the designer title, then the delimiter, a
                // space and "Roads".
                ps.Name = workflowTitle + workflowTitleDelimiter + " " + title;
                // Renaming can move focus to the palette, so KeepFocus is turned off again to give
                // focus back to the drawing.
                ps.KeepFocus = false;
            }
        }
        #endregion

        #region Public Property
        #endregion
        #region Public Static Method

        /// <summary>
        /// Shows the palette (PaletteSet)
        /// </summary>
        private void showPalette()
        {
            // showPalette reads ps directly, so callers must first touch PaletteHost or
            // WorkflowHost to create it.
            if (!ps.Visible)
            {
                ps.Visible = true;
            }

            ps.KeepFocus = false;

            if (ps.RolledUp)
            {
                ps.RolledUp = false;
            }

            // The first showing only is forced out of any docked state and resized.
            if (bFirstShowing)
            {
                // just to trigger the CacheNeuteredCommands, 
                if (ps.Dock != DockSides.None)
                {
                    ps.Dock = DockSides.None; // this will trigger palette set's DockChanged event
                }

                // These lines are just a visual fix to ensure the window 
                // appears at the proper size the first time
                System.Drawing.Size size = ps.Size;
                // Growing and then shrinking by one pixel forces a layout pass before the size is
                // fixed at 650 by 700.
                ps.Size = new System.Drawing.Size(size.Width + 1, size.Height + 1);
                ps.Size = new System.Drawing.Size(size.Width - 1, size.Height - 1);
                ps.Size = new System.Drawing.Size(650, 700);

                bFirstShowing = false;
            }
        }
        #endregion

        #region Public API
        /// <summary>
        /// Workflow Opening - Opens a workflow .xoml file
        /// </summary>
        [CommandMethod("MapWorkflowOpen")]
        public void MapWorkflowOpen()
        {
            try
            {
                WorkflowHost.OpenWorkflow();
            }
            catch (Exception e)
            {
                SimpleUserInteracting.ShowError(e.Message);
            }
        }

        /// <summary>
        /// Workflow Creation - Creates a new workflow .xoml file
        /// </summary>
        [CommandMethod("MapWorkflowCreate")]
        public void MapWorkflowCreate()
        {
            try
            {
                WorkflowHost.NewWorkflow();
                showPalette();
            }
            catch (Exception e)
            {
                SimpleUserInteracting.ShowError(e.Message);
            }
        }

        /// <summary>
        /// Workflow Editing - Opens the associated workflow .xoml file for modifying
        /// </summary>
        [CommandMethod("MapWorkflowEdit")]
        public void MapWorkflowEdit()
        {
            try
            {
                // Only when nothing is loaded does the last workflow reopen; a missing or empty
                // path starts a new workflow instead.
                if (!WorkflowHost.IsWorkflowLoaded)
                {
                    if (File.Exists(WorkflowCmdStorage.CurrentWorkflow))
                    {
                        WorkflowHost.OpenWorkflow(WorkflowCmdStorage.CurrentWorkflow);
                    }
                    else
                    {
                        WorkflowHost.NewWorkflow();
                    }
                }
                showPalette();
            }
            catch (Exception e)
            {
                SimpleUserInteracting.ShowError(e.Message);
            }
        }

        /// <summary>
        /// Workflow Batch Running - Runs a workflow .xoml file dynamically without any UI support
        /// </summary>
        [CommandMethod("MapWorkflowBatchRun")]
        public void MapWorkflowBatchRun()
        {
            try
            {
                // When LISP is active the run stays in the command context; otherwise it moves to
                // the application context so a modal session is not blocked.
                if (IsCalledFromWithinScriptingEnvironment())
                {
                    RunWorkflow(true);
                }
                else
                {
                    // If called in console session, we will need to prevent it from, not only
                    // getting disabled, but deadlocked.
                    Application.DocumentManager.ExecuteInApplicationContext(this._runWorkflow, true);
                }
            }
            catch (Exception e)
            {
                SimpleUserInteracting.ShowError(e.Message);
            }
        }

        /// <summary>
        /// Workflow Running - Runs a workflow .xoml file dynamically
        /// </summary>
        [CommandMethod("MapWorkflowRun")]
        public void MapWorkflowRun()
        {
            try
            {
                if (IsCalledFromWithinScriptingEnvironment())
                {
                    RunWorkflow(false);
                }
                else
                {
                    // If called in console session, we will need to prevent it from, not only
                    // getting disabled, but deadlocked.
                    Application.DocumentManager.ExecuteInApplicationContext(this._runWorkflow, false);
                }
            }
            catch (Exception e)
            {
                SimpleUserInteracting.ShowError(e.Message);
            }
        }


        /// <summary>
        /// Determines whether `running in scripting environment`.
        /// </summary>
        /// <returns>
        /// 	<c>true</c> if is called from within scripting environment; otherwise, <c>false</c>.
        /// </returns>
        private bool IsCalledFromWithinScriptingEnvironment()
        {
            // CMDACTIVE bits: SCR (2), LISP\VLISP (4), DCL (8), SDS MapBasic (16), SAVEASPGM (32); only LISP is checked
            short temp = (short)Application.GetSystemVariable("CMDACTIVE");
            int cmdactive = 4;
            // Only bit 4 counts; for example, CMDACTIVE 5 (command plus LISP) returns true and 3
            // (command plus script) returns false.
            return ((temp & cmdactive) == cmdactive);
        }


        /// <summary>
        /// Signature matches the application-context callback, which passes the batch flag boxed as
        /// object; a non-bool parameter throws on unboxing.
        /// </summary>
        private void _runWorkflow(object parm)
        {
            RunWorkflow((bool)parm);
        }

        /// <summary>
        /// Workflow Saving - Saves the workflow file
        /// </summary>
        [CommandMethod("MapWorkflowSave")]
        public void MapWorkflowSave()
        {
            try
            {
                WorkflowHost.SaveWorkflowDefinition();
            }
            catch (Exception e)
            {
                SimpleUserInteracting.ShowError(e.Message);
            }
        }

        /// <summary>
        /// Workflow Save As - Saves the workflow file as another file
        /// </summary>
        [CommandMethod("MapWorkflowSaveAs")]
        public void MapWorkflowSaveAs()
        {
            try
            {
                WorkflowHost.SaveAsWorkflowDefinition();
            }
            catch (Exception e)
            {
                SimpleUserInteracting.ShowError(e.Message);
            }
        }

        /// <summary>
        /// Maps the GIS overlay.
        /// </summary>
        [CommandMethod("MapGisOverlay")]
        public void MapGisOverlay()
        {
            try
            {
                // build a new Workflow just for its visibility        
                MapSequentialWorkflow workflow = new MapSequentialWorkflow();
                workflow.Name = "OverlayWorkflow";
                workflow.DisplayName = "Internal Overlay Workflow";

                // You can see this pattern of creation activity in input editor in 
                // many existed Workflows in base folder of FDO Workflow
                if (null == m_overlay)
                {
                    m_overlay = new Overlay();
                    m_overlay.Name = "MapOverlay_for_WizardUI";
                }

                // Comparing with true is the same as testing the result directly; a cancelled
                // editor skips the whole run.
                if (true == m_overlay.ShowInputEditor())
                {
                    // Detach the overlay activity from a previous workflow
                    if (null != m_overlay.Parent)
                    {
                        // An activity may have only one parent, so the previous temporary workflow
                        // is emptied before the overlay joins the new one.
                        m_overlay.Parent.Activities.Clear();
                    }
                    workflow.Activities.Add(m_overlay);

                    // Add the activity that loads the overlay result as a layer
                    m_overlay.AddOverlayLayerActivity(workflow);

                    // GetTempFileName creates an empty .tmp file, which is deleted again; adding
                    // ".xoml" makes a second name.
                    string tempFile = Path.GetTempFileName();
                    File.Delete(tempFile);
                    string workflowFile = tempFile + ".xoml";
                    // Remove empty file created by GetTempFileName
                    if (File.Exists(workflowFile))
                    {
                        File.Delete(workflowFile);
                    }
                    FilerUtil.SerializeToMarkup(workflow, workflowFile, true);

                    bool processResult = false;
                    using (Cursors.WaitCursor)
                    {
                        processResult = MapWorkflowRuntimeService.GetInstance().RunWorkflow(workflowFile, null);
                    }

                    // Warn if the resulting feature classes are empty
                    if (processResult && !string.IsNullOrEmpty(m_overlay.OutputFile))
                    {
                        FileInfo fi = new FileInfo(m_overlay.OutputFile);
                        if (fi.Exists)
                        {
                            string resourceId = Util.ToResourceId(fi);
                            MgResourceIdentifier featSourceId = new MgResourceIdentifier(resourceId);
                            MgStringCollection schemaNames = Util.FeatureService.GetSchemas(featSourceId);
                            for (int i = 0; i < schemaNames.GetCount(); i++)
                            {
                                string schemaName = schemaNames.GetItem(i);
                                MgStringCollection classNames = Util.FeatureService.GetClasses(featSourceId, schemaName);
                                for (int j = 0; j < classNames.GetCount(); j++)
                                {
                                    string className = classNames.GetItem(j);
                                    MgFeatureQueryOptions options = new MgFeatureQueryOptions();
                                    MgFeatureReader featureReader = Util.FeatureService.SelectFeatures(featSourceId, className, options);
                                    // A class whose reader yields no first row counts as empty,
                                    // and one warning is shown per empty class.
                                    if (!featureReader.ReadNext())
                                    {
                                        TaskDialog taskDialog = new TaskDialog();
                                        taskDialog.WindowTitle = LocalizedStrings.GetString("EmptyResultWindowTitle");
                                        taskDialog.MainIcon = TaskDialogIcon.Warning;
                                        taskDialog.MainInstruction = LocalizedStrings.GetString("EmptyResultWindowMainInstruction");
                                        taskDialog.ContentText = LocalizedStrings.GetString("EmptyResultWindowContentText");
                                        taskDialog.CommonButtons = TaskDialogCommonButtons.Ok;
                                        taskDialog.AllowDialogCancellation = true;
                                        taskDialog.Show();
                                    }
                                    featureReader.Close();
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                SimpleUserInteracting.ShowError(e.Message);
            }
        }

        [DllImport("quadator.exe", CallingConvention = CallingConvention.Cdecl, EntryPoint = "acedPostCommandPrompt")]
        public static extern void acedPostCommandPrompt();

        /// <summary>
        /// Runs the workflow.
        /// </summary>
        private void RunWorkflow(bool useCommandLine)
        {
            try
            {
                if (!useCommandLine)
                {
                    using (Cursors.WaitCursor)
                    {
                        if (!string.IsNullOrEmpty(WorkflowCmdStorage.CurrentWorkflow))
                        {
                            if (!WorkflowHost.IsWorkflowLoaded)
                            {
                                WorkflowHost.OpenWorkflow(WorkflowCmdStorage.CurrentWorkflow);
                            }
                            RunLoadedWorkflow();
                        }
                    }
                }
                else
                {
                    // The batch path prompts on the command line because PreferCommandLine is set,
                    // which lets scripts supply the file name.
                    Document doc = Application.DocumentManager.MdiActiveDocument;
                    Editor ed = doc.Editor;

                    PromptOpenFileOptions optFile = new PromptOpenFileOptions(LocalizedStrings.GetString("Open"));
                    optFile.Filter =
                        LocalizedStrings.GetString("WorkflowFileFilter");
                    optFile.InitialDirectory = WorkflowHost.LastUsedPath;
                    optFile.PreferCommandLine = true;
                    PromptFileNameResult fileResult = ed.GetFileNameForOpen(optFile);

                    if (PromptStatus.OK == fileResult.Status)
                    {
                        // Environment variables in the entered path, such as %TEMP%, are expanded
                        // before the file check.
                        string workflowFile = Environment.ExpandEnvironmentVariables(fileResult.StringResult);
                        if (false == File.Exists(workflowFile))
                        {
                            throw new ApplicationException(LocalizedStrings.GetString("FileDoesntExistCaption"));
                        }
                        using (Cursors.WaitCursor)
                        {
                            WorkflowHost.OpenWorkflow(workflowFile);

                            string fileNameOnly = Path.GetFileNameWithoutExtension(workflowFile);
                            // For "C:\wf\roads.xoml" the log is "C:\wf\roads.RunResult.log",
                            // overwritten on each run by FileMode.Create.
                            string testName = fileNameOnly + ".RunResult.log";
                            string testPath = Path.GetDirectoryName(workflowFile) + "\\" + testName;

                            if (logStream != null)
                            {
                                FlushLogAndUnregisterHandlers();
                            }
                            logStream = new FileStream(testPath, FileMode.Create);
                            traceListener = new TextWriterTraceListener(logStream, "WorkflowListener");
                            traceListener.TraceOutputOptions = TraceOptions.Callstack;
                            // The listener is global, so any Trace output from other code also
                            // goes into this log until it is removed.
                            Trace.Listeners.Add(traceListener);

                            Trace.WriteLine("Beginning execution of " + Path.GetFileName(workflowFile), "Info");

                            
                            MapWorkflowRuntimeService runtimeService = MapWorkflowRuntimeService.GetInstance();
                            // These logging handlers are added on each batch run and removed when
                            // the running count reaches zero or a new batch log starts, so the log
                            // closes after the last workflow ends.
                            runtimeService.WorkflowCompleted += new EventHandler<WorkflowCompletedEventArgs>(WorkflowCompletedHandlerForLogging);
                            runtimeService.WorkflowTerminated += new EventHandler<WorkflowTerminatedEventArgs>(WorkflowTerminatedHandlerForlogging);
                            runtimeService.WorkflowAborted += new EventHandler<WorkflowEventArgs>(WorkflowAbortedHandlerForLogging);

                            try
                            {
                                RunLoadedWorkflow();
                            }
                            catch
                            {
                                FlushLogAndUnregisterHandlers();
                                throw;
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                SimpleUserInteracting.ShowError(e.Message);
            }
        }

        void WorkflowAbortedHandlerForLogging(object sender, WorkflowEventArgs e)
        {
            MapWorkflowRuntimeService runtimeService = MapWorkflowRuntimeService.GetInstance();
            
            if (runtimeService != null)
            {
                // The count is checked after the event; if other workflows are still running, no
                // result line is written and the log stays open.
                if (runtimeService.RunningWorkflowCount == 0)
                {
                    string wfName = Path.GetFileName(WorkflowCmdStorage.CurrentWorkflow);
                    Trace.WriteLine("FAIL: Workflow " + wfName + " was aborted!", "Result");
                    FlushLogAndUnregisterHandlers();
                }
            }
        }

        void WorkflowCompletedHandlerForLogging(object sender, WorkflowCompletedEventArgs e)
        {
            MapWorkflowRuntimeService runtimeService = MapWorkflowRuntimeService.GetInstance();

            if (runtimeService != null)
            {
                if (runtimeService.RunningWorkflowCount == 0)
                {
                    string wfName = Path.GetFileName(WorkflowCmdStorage.CurrentWorkflow);
                    Trace.WriteLine("PASS: Workflow " + wfName + " was successful!", "Result");
                    FlushLogAndUnregisterHandlers();
                }
            }
        }

        void WorkflowTerminatedHandlerForlogging(object sender, WorkflowTerminatedEventArgs e)
        {
            MapWorkflowRuntimeService runtimeService = MapWorkflowRuntimeService.GetInstance();

            if (runtimeService != null)
            {
                if (runtimeService.RunningWorkflowCount == 0)
                {
                    string wfName = Path.GetFileName(WorkflowCmdStorage.CurrentWorkflow);
                    Trace.WriteLine("FAIL: Workflow " + wfName + " was terminated!", "Result");
                    Trace.Indent();
                    // Only the terminated case records the exception, indented under its FAIL
                    // line.
                    Trace.WriteLine(e.Exception.ToString(), "Result");
                    Trace.Unindent();
                    FlushLogAndUnregisterHandlers();
                }
            }
        }

        private void FlushLogAndUnregisterHandlers()
        {
            MapWorkflowRuntimeService runtimeService = MapWorkflowRuntimeService.GetInstance();
            // Unsubscribing first stops a later workflow's events from writing into a closed log.
            runtimeService.WorkflowCompleted -= new EventHandler<WorkflowCompletedEventArgs>(WorkflowCompletedHandlerForLogging);
            runtimeService.WorkflowTerminated -= new EventHandler<WorkflowTerminatedEventArgs>(WorkflowTerminatedHandlerForlogging);
            runtimeService.WorkflowAborted -= new EventHandler<WorkflowEventArgs>(WorkflowAbortedHandlerForLogging);

            try
            {
                Trace.Flush();
                if (logStream != null)
                {
                    logStream.Close();
                }
                logStream = null;
                // Errors from closing or flushing are ignored so that a broken log never fails the
                // workflow's completion handler.
                Trace.Listeners.Remove(traceListener);
            }
            catch (Exception)
            {
                //swallow
            }
        }

        /// <summary>
        /// Runs the loaded workflow.
        /// </summary>
        private void RunLoadedWorkflow()
        {
            MapWorkflowRuntimeService runtimeService = MapWorkflowRuntimeService.GetInstance();
            // Monitor workflow to process UI action
            //
            // We need to ensure this workflow behaves like a command, in other words:
            // We already cancel all command in Map_ReadInput/Map_SelectInput/Map_CollectInput,
            // so Workflow will be halted to get user's input by program. But once Workflow is finished,
            // we need to unhalt these commands in Map.
            runtimeService.WorkflowCompleted += new EventHandler<WorkflowCompletedEventArgs>(WorkflowCommands_WorkflowCompleted);
            runtimeService.WorkflowAborted += new EventHandler<WorkflowEventArgs>(WorkflowCommands_WorkflowAborted);
            runtimeService.WorkflowTerminated += new EventHandler<WorkflowTerminatedEventArgs>(WorkflowCommands_WorkflowTerminated);

            WorkflowHost.RunWorkflow();
        }

        private void PostWorkflowExecution(bool failed)
        {
            MapWorkflowRuntimeService runtimeService = MapWorkflowRuntimeService.GetInstance();
            
            // check if the last running Workflow has finished.
            if (runtimeService != null &&
                runtimeService.RunningWorkflowCount == 0)
            {
                runtimeService.WorkflowCompleted -= new EventHandler<WorkflowCompletedEventArgs>(WorkflowCommands_WorkflowCompleted);
                runtimeService.WorkflowAborted -= new EventHandler<WorkflowEventArgs>(WorkflowCommands_WorkflowAborted);
                runtimeService.WorkflowTerminated -= new EventHandler<WorkflowTerminatedEventArgs>(WorkflowCommands_WorkflowTerminated);

                // MdiActiveDocument must be non-null here; with no open drawing this line throws
                // inside the runtime event.
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("\n" + WorkflowHost.StatusText + "\n");

                // The log appears on failure only when the palette is hidden, since a visible
                // designer already shows the status.
                if (failed &&
                    !PaletteHost.Visible)
                {
                    openLogFile(WorkflowHost.LogFilePath);
                }
            }
        }

        void WorkflowCommands_WorkflowAborted(object sender, WorkflowEventArgs e)
        {
            PostWorkflowExecution(true);
        }

        void WorkflowCommands_WorkflowTerminated(object sender, WorkflowEventArgs e)
        {
            PostWorkflowExecution(true);
        }

        void WorkflowCommands_WorkflowCompleted(object sender, WorkflowEventArgs e)
        {
            PostWorkflowExecution(false);
        }

        /// <summary>
        /// Zooms to activity.
        /// </summary>
        /// <param name="sender">The sender</param>
        /// <param name="qualifiedName">The qualified name.</param>
        private void zoomToActivity(object sender, string qualifiedName)
        {
            if (!PaletteHost.Visible)
            {
                // The status window is hidden and shown modally again so that it comes back on top
                // of the newly shown palette.
                this.showPalette();
                Window window = sender as Window;
                window.Hide();
                Application.ShowModalWindow(window);
            }
        }

        /// <summary>
        /// Opens the log file whose path is specified in parameter.
        /// </summary>
        /// <param name="logFilePath">The log file path.</param>
        private void openLogFile(string logFilePath)
        {
            if (string.IsNullOrEmpty(logFilePath))
            {
                // there is not a log file exist
                return;
            }

            try
            {
                StatusLogForm statusLog = new StatusLogForm(logFilePath, 
                                                            zoomToActivity);
                Application.ShowModalWindow(statusLog);
            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message);
            }
        }

        #endregion
        #region Command Wrappers for PrintLayout
        [CommandMethod("managemapsinvps")]
        public static void ManageMapsInVPs()
        {
            try
            {
                PrintLayoutCommands.ManageMapsInVPs();
            }
            catch (Exception e)
            {
                SimpleUserInteracting.ShowError(e.Message);
            }
        }

        [CommandMethod("creategrids")]
        public static void CreateGridsAndGraticules()
        {
            try
            {
                PrintLayoutCommands.CreateGridsAndGraticules();
            }
            catch (Exception e)
            {
                SimpleUserInteracting.ShowError(e.Message);
            }
        }

        [CommandMethod("createlegend")]
        public static void CreateLegend()
        {
            try
            {
                PrintLayoutCommands.CreateLegend();
            }
            catch (Exception e)
            {
                SimpleUserInteracting.ShowError(e.Message);
            }
        }
        [CommandMethod("workflowtestmanager")]
        public static void DisplayTestManager()
        {
            try
            {
                WorkflowTestManager.TestManagerWindow testmanager = new WorkflowTestManager.TestManagerWindow();
                Application.ShowModalWindow(testmanager);
                // The base logs are generated only after the modal test manager has closed.
                if (testmanager.NeedToGenerateBaseLog == true)
                {
                    testmanager.RunWorkflowToGenerateBaseLogFiles();
                }
            }
            catch (Exception e)
            {
                SimpleUserInteracting.ShowError(e.Message);
            }
        }
        #endregion
    }
}
