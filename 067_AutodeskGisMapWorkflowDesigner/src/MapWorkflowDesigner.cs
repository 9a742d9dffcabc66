/*
 * Hosts an editable workflow diagram inside a WPF control, with a property grid and an activity
 * toolbox beside it. LoadWorkflow and CreateNewWorkflow dispose the previous design surface, build
 * a new one and hand it to the shared MapWorkflowLoader. CommonWorkflowLoading then creates a
 * MapWorkflowView, relays the view's command events to this control's public events, and installs
 * extra designer services. Component changes from the designer host mark the workflow dirty and
 * become undo units, and the selection drives the property grid. SaveWorkflow flushes the surface
 * through the same loader, and most later calls resolve services through the current view, so they
 * do nothing or return null until a load has succeeded.
 */
namespace Autodesk.Gis.Map.Workflow.Designer
{
    #region Namespaces

    using System;
    using System.Windows;
    using System.Windows.Controls;
    using System.ComponentModel.Design;
    using System.Windows.Interop;
    using WinformsControl = System.Windows.Forms.Control;
    using System.Workflow.Activities;
    using System.Workflow.ComponentModel.Design;
    using System.Workflow.ComponentModel;
    using Autodesk.Gis.Map.Workflow.ComponentModel;
    using System.IO;
    using System.Collections;
    using Autodesk.Gis.Map.Workflow.Services;
    using System.ComponentModel;
    using System.Collections.Generic;
    using System.Reflection;
    using System.Drawing;

    #endregion

    /// <summary> 
    /// Provides service of designing the workflow.
    /// </summary>
    public partial class MapWorkflowDesigner : UserControl
    {
        #region Fields

        /// <summary> 
        /// The design surface.
        /// </summary>
        private DesignSurface designSurface = null;

        /// <summary> 
        /// The workflow view.
        /// </summary>
        private MapWorkflowView workflowView = null;

        /// <summary> 
        /// The workflow loader.
        /// </summary>
        private MapWorkflowLoader workflowLoader = new MapWorkflowLoader();

        /// <summary> 
        /// The activity status list.
        /// </summary>
        private Dictionary<string, ActivityStatusInfo> activityStatusList = new Dictionary<string, ActivityStatusInfo>();

        /// <summary> 
        /// The root activity designer
        /// </summary>
        private MapSequentialWorkflowDesigner mRootDesigner = null;


        /// <summary> 
        /// The parent window handle.
        /// </summary>
        private IntPtr parentHandle = System.IntPtr.Zero;

        /// <summary> 
        /// The workflow dirty flag.
        ///  </summary>
        private bool workflowDirty = false;

        /// <summary>
        /// Undo engine.
        /// </summary>
        private MapWorkflowUndoEngine undoEngine;
        #endregion

        #region Properties

        /// <summary> 
        /// Gets the undo engine.
        /// </summary>
        public MapWorkflowUndoEngine UndoEngine
        {
            get { return this.undoEngine; }
        }

        /// <summary> 
        /// Occurs when activity selection changed.
        /// </summary>
        public event ActivitySelectionChangedEventHandler SelectionChanged;

        /// <summary> 
        /// Occurs when pan status changed.
        /// </summary>
        public event PanStatusChangedEventHandler PanStatusChanged;

        /// <summary> 
        /// Occurs when zoom has been changed by user.
        /// </summary>
        public event ZoomChangedEventHandler ZoomChanged;

        /// <summary> 
        /// Occurs when new workflow has been created.
        /// </summary>
        public event RoutedEventHandler NewWorkflow;

        /// <summary> 
        /// Occurs when compiled workflow has been loaded.
        /// </summary>
        public event RoutedEventHandler OpenWorkflow;

        /// <summary> 
        /// Occurs when the current workflow has been saved.
        /// </summary>
        public event RoutedEventHandler OnSaveWorkflow;

        /// <summary> 
        /// Occurs when the current workflow has been saved with new name.
        /// </summary>
        public event RoutedEventHandler SaveAsWorkflow;

        /// <summary> 
        /// Occurs when undo editing has been executed.
        /// </summary>
        public event RoutedEventHandler UndoEditWorkflow;

        /// <summary> 
        /// Occurs when redo editing has been executed.
        /// </summary>
        public event RoutedEventHandler RedoEditWorkflow;

        /// <summary> 
        /// Occurs when the printing has been executed.
        /// </summary>
        public event RoutedEventHandler PrintWorkflow;

        /// <summary> 
        /// Occurs when the running has been executed.
        /// </summary>
        public event RoutedEventHandler RunWorkflow;

        /// <summary> 
        /// Occurs when it is time to show the toolbox window.
        /// </summary>
        public event RoutedEventHandler OnShowToolBox;

        /// <summary> 
        /// Occurs when it is time to show the property grid.
        /// </summary>
        public event RoutedEventHandler OnShowPropertyGrid;

        /// <summary> 
        /// Occurs when it is time to refresh the workflow.
        /// </summary>
        public event RoutedEventHandler RefreshWorkflow;

        /// <summary> 
        /// Occurs when it is time to close the property grid / window.
        /// </summary>
        public event EventHandler ClosePropertyGrid;

        /// <summary>
        /// Gets the markup file name.
        /// </summary>
        public string MarkupFileName
        {
            // Reads straight from the loader; the control keeps no copy of its own.
            get { return this.workflowLoader.MarkupFileName; }
            set
            {
                // The loader is updated first, then the root activity is renamed; with no design
                // surface yet, only the loader changes.
                this.workflowLoader.MarkupFileName = value;
                this.AssignWorkflowName(value);
            }
        }

        /// <summary>
        /// Assigns the workflow name depending on the markup filename.
        /// </summary>
        /// <param name="markupFileName"></param>
        private void AssignWorkflowName(string markupFileName)
        {
            // Renaming needs a loaded design surface, so before the first load or after
            // ClearWorkflow this does nothing.
            if (this.designSurface == null)
                return;

            IDesignerHost designerHost = this.designSurface.GetService(typeof(IDesignerHost)) as IDesignerHost;
            if (designerHost == null)
                return;

            Activity root = designerHost.RootComponent as Activity;
            if (root != null)
            {
                // Only a SequentialWorkflowActivity root is renamed. Its name becomes the file
                // name without folder or extension, so a path ending in "Roads.xml" gives "Roads".
                SequentialWorkflowActivity swfActivty = root as SequentialWorkflowActivity;
                if (swfActivty != null)
                    swfActivty.Name = Path.GetFileNameWithoutExtension(markupFileName);
            }
        }

        /// <summary> 
        /// Gets the workflow view.
        /// </summary>
        public WorkflowView WorkflowView
        {
            // Null until CommonWorkflowLoading succeeds and again after ClearWorkflow, so callers
            // must check it before use.
            get { return this.workflowView; }
        }

        /// <summary> 
        /// Gets and sets the activity status list.
        /// </summary>
        public Dictionary<string, ActivityStatusInfo> ActivityStatusList
        {
            get { return this.activityStatusList; }
            set
            {
                // Loading and Reset empty whatever dictionary is held here with Clear.
                // CommonWorkflowLoading hands that instance to the status glyph provider, so a
                // dictionary assigned here after a load is not the one that provider was given.
                this.activityStatusList = value;
            }
        }

        /// <summary> 
        /// Gets or sets the parent window handle.
        /// </summary>
        public IntPtr ParentHandle
        {
            get { return this.parentHandle; }
            set
            {
                // The handle is read only during CommonWorkflowLoading, where it is wrapped in a
                // ParentWindowHelper service. It must therefore be set before LoadWorkflow or
                // CreateNewWorkflow to take effect.
                this.parentHandle = value;
            }
        }

        /// <summary> 
        /// Gets the current designer of root activity.
        /// </summary>
        public MapSequentialWorkflowDesigner RootActivityDesigner
        {
            get 
            {
                // Set only when the loaded root designer is a MapSequentialWorkflowDesigner;
                // otherwise it stays null, as ClearWorkflow left it, even though a view is built.
                return this.mRootDesigner;
            }
        }

        /// <summary>
        /// Gets if the activity changed and do not be saved.
        /// </summary>
        public bool IsActivityChanged
        {
            get
            {
                // Without a root designer this reports false, even if
                // changeService_ComponentChanged has already set workflowDirty.
                if (null == this.mRootDesigner)
                    return false;

                // Either flag is enough: the root designer's own change flag, or the local flag
                // raised by component changes.
                return this.mRootDesigner.IsActivityChanged || this.workflowDirty;
            }
            private set 
            {
                // Writing both flags keeps the getter's OR consistent with the value just set;
                // with no root designer only the local flag changes.
                if (null != this.mRootDesigner)
                    this.mRootDesigner.IsActivityChanged = value;

                this.workflowDirty = value;
            }
        }

        /// <summary> 
        /// Gets or sets workflows dirty flag.
        /// </summary>
        public bool IsWorkflowDirty
        {
            // Unlike IsActivityChanged, this reads and writes only the local flag and never
            // touches the root designer.
            get { return this.workflowDirty; }
            set { this.workflowDirty = value; }
        }

        #endregion

        #region Constructors

        public MapWorkflowDesigner()
        {
            // InitializeComponent must run first so that the property grid, panels and splitters
            // used below exist.
            this.InitializeComponent();

            // This single loader instance is reused by every load and save, so its settings carry
            // over between calls unless they are overwritten.
            this.workflowLoader.PropertyGrid = this.propertyGrid;
            this.workflowLoader.MapDesigner = this;

            // The starting layout hides the property grid and lets the view span all three rows,
            // while the toolbox is shown; ShowProperties and ShowToolbox toggle from this state.
            Grid.SetRowSpan(this.workflowViewPanel, 3);
            
            this.wfhPropertyGrid.Visibility = Visibility.Collapsed;
            this.gridSplitter1.Visibility = Visibility.Collapsed;

            this.toolboxWindow.Visibility = Visibility.Visible;
            this.toolboxWindowDockPanel.Visibility = Visibility.Visible;
            this.gridSplitter2.Visibility = Visibility.Visible;
            
            // The undo engine is created once; each load resets it and gives it the new view.
            this.undoEngine = new MapWorkflowUndoEngine(this);
        }

        #endregion

        #region Event Handlers

        /// <summary> 
        /// Applies visual styles for designer host and tool box.
        /// </summary>
        private void OnDesignerLoaded(object sender, RoutedEventArgs e)
        {
            // Enables visual styles application-wide for Windows Forms controls, including those
            // hosted here such as the property grid and the workflow view.
            System.Windows.Forms.Application.EnableVisualStyles();
        }

        /// <summary> 
        /// Refreshs workflow view.
        /// </summary>
        public void RefreshWorkflowView()
        {
            // Does nothing before a workflow is loaded.
            if (null == this.workflowView)
                return;

            this.workflowView.Refresh();
        }

        /// <summary> 
        /// Loads the workflow.
        /// </summary>
        /// <param name="markupFileName">The MarkupFile full path name.</param>
        /// <param name="fromOrigin">LoadFromOrigin if true, otherwise LoadFromSource.</param>
        /// <returns></returns>
        public bool LoadWorkflow(string markupFileName, bool fromOrigin)
        {
            // The previous workflow is removed and its surface and view disposed, and each load
            // then gets its own new DesignSurface.
            this.ClearWorkflow();

            this.designSurface = new DesignSurface();

            this.workflowLoader.MarkupFileName = markupFileName;
            // Clearing NewWorkflowType keeps a type left by an earlier CreateNewWorkflow from
            // reaching the loader for this file-based load.
            this.workflowLoader.NewWorkflowType = null;


            // fromOrigin becomes the loader's ApplyToOriginalFile flag inside
            // CommonWorkflowLoading, and that method's success result is returned.
            return this.CommonWorkflowLoading(fromOrigin);
        }

        /// <summary> 
        /// Creates a new workflow.
        /// </summary>
        /// <param name="workflowType"></param>
        /// <param name="newWorkflowName">The name of the new workflow.</param>
        /// <returns></returns>
        public bool CreateNewWorkflow(Type workflowType, string newWorkflowName)
        {
            this.ClearWorkflow();

            this.designSurface = new DesignSurface();

            // The loader gets an empty file name plus the type and name to create from. A new
            // workflow is always loaded with ApplyToOriginalFile set to true.
            this.workflowLoader.MarkupFileName = String.Empty;
            this.workflowLoader.NewWorkflowType = workflowType;
            this.workflowLoader.NewWorkflowName = newWorkflowName;

            return this.CommonWorkflowLoading(true);
        }

        /// <summary> 
        /// Saves the workflow.
        /// </summary>
        /// <param name="markupFileName"></param>
        /// <param name="toOrigin">If SaveToOrigin true, otherwise SaveToSource.</param>
        /// <param name="saveAsMavericksVersion">If SaveAsMavericksVersion is true, otherwise use latest version.</param>
        /// <returns></returns>
        public bool SaveWorkflow(string markupFileName, bool toOrigin, bool saveAsMavericksVersion)
        {
            // If save fails, revert back to previous file.
            string strNewMarkupFileName = this.workflowLoader.MarkupFileName;
            // These loader settings must be in place before Flush, because flushing the design
            // surface makes its loader write the workflow using them.
            this.workflowLoader.ApplyToOriginalFile = toOrigin;
            this.workflowLoader.MarkupFileName = markupFileName;
            this.workflowLoader.SaveAsMavericksVersion = saveAsMavericksVersion;
            if (null != this.designSurface)
            {
                try
                {
                    this.designSurface.Flush();
                    if (null != this.mRootDesigner)
                    {
                        // After a successful flush, the root designer's title shows the new file
                        // name without extension, for example "Parcels" for "Parcels.xml".
                        this.mRootDesigner.Title = Path.GetFileNameWithoutExtension(this.workflowLoader.MarkupFileName);
                    }

                    // Only a save to the origin clears the changed state; a save to source leaves
                    // the workflow marked as changed.
                    if (toOrigin)
                        this.IsActivityChanged = false;

                    return true;
                }
                catch (Exception ex)
                {
                    if (System.Diagnostics.Debugger.IsAttached)
                        System.Diagnostics.Debugger.Break();
                    System.Diagnostics.Trace.WriteLine("Designer.SaveWorkflow: " + ex.Message);

                    // Only the file name is put back. ApplyToOriginalFile and
                    // SaveAsMavericksVersion keep the values set above, and the method reports
                    // false.
                    this.workflowLoader.MarkupFileName = strNewMarkupFileName;
                }
            }

            // Also reached when no workflow is loaded; the loader settings above have still been
            // changed in that case.
            return false;
        }

        /// <summary> 
        /// Common processing for workflow loading.
        /// </summary>
        /// <param name="applyToOriginalFile"></param>
        /// <returns></returns>
        private bool CommonWorkflowLoading(bool applyToOriginalFile)
        {
            // Undo history from the previous workflow must not apply to the new one, so it is
            // reset before anything is loaded.
            this.undoEngine.Reset();

            // Zeroes the layout separator before the designer for the new workflow is created.
            RemovePadding();
            // Statuses from an earlier run are dropped; this same dictionary instance is handed to
            // the glyph provider further down.
            this.activityStatusList.Clear();

            this.workflowLoader.ApplyToOriginalFile = applyToOriginalFile;
            this.designSurface.BeginLoad(this.workflowLoader);

            // Get the services
            IDesignerHost host = this.designSurface.GetService(typeof(IDesignerHost)) as IDesignerHost;
            // After BeginLoad the host must hold a root component. If it does not, loading counts
            // as failed and false is returned with no view created.
            if (null == host || null == host.RootComponent)
                return false;

            // Handle component change
            IComponentChangeService changeService = host.GetService(typeof(IComponentChangeService)) as IComponentChangeService;
            // From here on, every component change marks the workflow dirty and adds an undo unit
            // through changeService_ComponentChanged.
            if (null != changeService)
                changeService.ComponentChanged += new ComponentChangedEventHandler(changeService_ComponentChanged);

            // Initializing the view
            IRootDesigner rootDesigner = host.GetDesigner(host.RootComponent) as IRootDesigner;
            if (null != rootDesigner)
            {
                // A root designer of another type still gets a view, but mRootDesigner stays null,
                // so IsActivityChanged then always reports false.
                if (rootDesigner is MapSequentialWorkflowDesigner)
                {
                    this.mRootDesigner = rootDesigner as MapSequentialWorkflowDesigner;
                }

                // The view is built from the root component's site. GetService, Expand and
                // selectActivities all resolve services through this view afterwards.
                this.workflowView = new MapWorkflowView(host.RootComponent.Site);

                // The undo engine needs the current view, so it is reassigned on every load.
                this.undoEngine.View = this.workflowView;
                // Each command raised by the new view is relayed by a handler below to this
                // control's matching public event. Every new view needs these subscriptions,
                // because the old view was disposed in ClearWorkflow.
                this.workflowView.PanStatusChanged += new PanStatusChangedEventHandler(this.MapWorkflowDesigner_PanStatusChanged);
                this.workflowView.ZoomChanged += new EventHandler(this.workflowView_ZoomChanged);
                this.workflowView.CreateNewWorkflow += new RoutedEventHandler(this.MapWorkflowDesigner_CreateNewWorkflow);
                this.workflowView.OpenWorkflow += new RoutedEventHandler(this.MapWorkflowDesigner_OpenWorkflow);
                this.workflowView.SaveWorkflow += new RoutedEventHandler(this.MapWorkflowDesigner_SaveWorkflow);
                this.workflowView.SaveAsWorkflow += new RoutedEventHandler(this.MapWorkflowDesigner_SaveAsWorkflow);
                this.workflowView.UndoEditWorkflow += new RoutedEventHandler(this.MapWorkflowDesigner_UndoEditWorkflow);
                this.workflowView.RedoEditWorkflow += new RoutedEventHandler(this.MapWorkflowDesigner_RedoEditWorkflow);
                this.workflowView.PrintWorkflow += new RoutedEventHandler(this.MapWorkflowDesigner_PrintWorkflow);
                this.workflowView.RunWorkflow += new RoutedEventHandler(this.MapWorkflowDesigner_RunWorkflow);
                this.workflowView.ShowToolBox += new RoutedEventHandler(this.MapWorkflowDesigner_OnShowToolBox);
                this.workflowView.ShowPropertyGrid += new RoutedEventHandler(this.MapWorkflowDesigner_OnShowPropertyGrid);
                this.workflowView.RefreshWorkflow += new RoutedEventHandler(this.MapWorkflowDesigner_RefreshWorkflow);

                // In order to monitor the runtime status, add a diagram glyph to show the status.
                IDesignerGlyphProviderService provider = this.designSurface.GetService(typeof(IDesignerGlyphProviderService)) as IDesignerGlyphProviderService;
                // The provider receives the status dictionary so the diagram can show each
                // activity's runtime status. Reset and later loads empty that same dictionary.
                provider.AddGlyphProvider(new WorkflowMonitorDesignerGlyphProvider(this.ActivityStatusList));

                // Handle selection change
                ISelectionService selSvc = this.GetService(typeof(ISelectionService)) as ISelectionService;
                // The selection service is looked up through the view assigned above;
                // ClearWorkflow detaches this handler from the old view before disposing it.
                if (null != selSvc)
                    selSvc.SelectionChanged += new EventHandler(this.selectionService_SelectionChanged);

                // Disable Mavericks TypeDescriptorFilterService because it would cause PropertyGrid incorrect when
                // adding Activity to the WorkflowElement such as QuadatorDocument.
                ITypeDescriptorFilterService terDes = (ITypeDescriptorFilterService)host.GetService(typeof(ITypeDescriptorFilterService));
                if (null != terDes)
                {
                    // The existing filter service is removed first because a service container
                    // does not accept two services of the same type. The old one is then wrapped
                    // by MapTypeDescriptorFilterService, possibly as null.
                    host.RemoveService(typeof(ITypeDescriptorFilterService));
                }

                host.AddService(typeof(ITypeDescriptorFilterService), new MapTypeDescriptorFilterService(terDes));

                // Added for IWin32Window 
                host.AddService(typeof(IWin32Window), new ParentWindowHelper(this.parentHandle));

                // Show graphics
                this.wfhWorkflowView.Child = this.workflowView;
                // The view is placed in its host and focused before the top-level activities are
                // collapsed.
                this.workflowView.Focus();

                // Collapse all activities
                this.Expand(false);

                // Giving the property grid the root component's site lets it reach the designer
                // host's services for the objects it shows.
                this.propertyGrid.Site = host.RootComponent.Site;

                // Resets both change flags so that a freshly loaded workflow starts out as
                // unchanged.
                this.IsActivityChanged = false;

                return true;
            }

            // Reached when the root component has no IRootDesigner; no view is created and false
            // is returned.
            System.Diagnostics.Debugger.Break();
            return false;
        }

        private void workflowView_ZoomChanged(object sender, EventArgs e)
        {
            // This handler and the ones below pass a view event unchanged, with the view's sender
            // and arguments, to the matching public event. With no subscriber the event is
            // dropped.
            if (null != this.ZoomChanged)
                this.ZoomChanged(sender, e);
        }

        private void MapWorkflowDesigner_PanStatusChanged(object sender, PanEventArgs e)
        {
            if (null != this.PanStatusChanged)
                this.PanStatusChanged(sender, e);
        }

        private void MapWorkflowDesigner_CreateNewWorkflow(object sender, RoutedEventArgs e)
        {
            if (null != this.NewWorkflow)
                this.NewWorkflow(sender, e);
        }

        private void MapWorkflowDesigner_OpenWorkflow(object sender, RoutedEventArgs e)
        {
            if (null != this.OpenWorkflow)
                this.OpenWorkflow(sender, e);
        }

        private void MapWorkflowDesigner_SaveWorkflow(object sender, RoutedEventArgs e)
        {
            if (null != this.OnSaveWorkflow)
                this.OnSaveWorkflow(sender, e);
        }

        private void MapWorkflowDesigner_UndoEditWorkflow(object sender, RoutedEventArgs e)
        {
            if (null != this.UndoEditWorkflow)
                this.UndoEditWorkflow(sender, e);
        }

        private void MapWorkflowDesigner_RedoEditWorkflow(object sender, RoutedEventArgs e)
        {
            if (null != this.RedoEditWorkflow)
                this.RedoEditWorkflow(sender, e);
        }

        private void MapWorkflowDesigner_SaveAsWorkflow(object sender, RoutedEventArgs e)
        {
            if (null != this.SaveAsWorkflow)
                this.SaveAsWorkflow(sender, e);
        }

        private void MapWorkflowDesigner_PrintWorkflow(object sender, RoutedEventArgs e)
        {
            if (null != this.PrintWorkflow)
                this.PrintWorkflow(sender, e);
        }

        private void MapWorkflowDesigner_RunWorkflow(object sender, RoutedEventArgs e)
        {
            if (null != this.RunWorkflow)
                this.RunWorkflow(sender, e);
        }

        private void MapWorkflowDesigner_OnShowToolBox(object sender, RoutedEventArgs e)
        {
            if (null != this.OnShowToolBox)
                this.OnShowToolBox(sender, e);

        }

        private void MapWorkflowDesigner_OnShowPropertyGrid(object sender, RoutedEventArgs e)
        {
            if (null != this.OnShowPropertyGrid)
                this.OnShowPropertyGrid(sender, e);
        }

        private void MapWorkflowDesigner_RefreshWorkflow(object sender, RoutedEventArgs e)
        {
            if (null != this.RefreshWorkflow)
                this.RefreshWorkflow(sender, e);
        }

        private void changeService_ComponentChanged(object sender, ComponentChangedEventArgs e)
        {
            // Any change sets the local dirty flag, even one that recordChangeUnit does not turn
            // into an undo unit.
            this.workflowDirty = true;
            this.recordChangeUnit(e);
        }

        private void OnClosePropertyGrid(object sender, EventArgs e)
        {
            // ShowProperties toggles, so a visible property grid is hidden here before
            // ClosePropertyGrid is raised; a hidden one would be shown instead.
            this.ShowProperties();

            if (null != this.ClosePropertyGrid)
                this.ClosePropertyGrid(sender, e);
        }

        #endregion

        #region record undo activity change unit.
        /// <summary>
        /// Record activity change unit.
        /// ADD , REMOVE, MODIFY.
        /// </summary>
        /// <param name="e"></param>
        private void recordChangeUnit(ComponentChangedEventArgs e)
        {
            // Three cases are recorded: a property change when Member is set, and an add or a
            // remove when OldValue carries ActivityCollectionChangeEventArgs. Any other change
            // produces no undo unit.
            ActivityChangedUnit changedUnit = null;
            if (null != e.Member)
            {   // Changing the properties, record old activity.
                // The unit stores the component, the changed member and both values. The component
                // is cast with as, so a non-activity component is stored as null.
                changedUnit = new ActivityChangedUnit(e.Component as Activity,
                    e.Member, e.OldValue, e.NewValue);

                ICollection activties = new Activity[] { e.Component as Activity };
                // Selecting the changed activity updates the property grid and expands its parent
                // when that parent is a top-level activity.
                this.selectActivities(activties);
            }
            else
            {   // Adding/Removing a activity.
                ActivityCollectionChangeEventArgs member = e.OldValue as ActivityCollectionChangeEventArgs;
                if (null != member)
                {
                    if (ActivityCollectionChangeAction.Add == member.Action)
                    {   // Added unit.
                        // Only the first added item is recorded, together with its index and
                        // owning collection.
                        changedUnit = new ActivityChangedUnit(member.Index, member.AddedItems[0],
                            member.Owner, member.Action);

                        ICollection coll = new Activity[] { member.AddedItems[0] };
                        // The new activity is selected so it becomes visible and editable.
                        // Removals select nothing.
                        this.selectActivities(coll);
                    }
                    else if (ActivityCollectionChangeAction.Remove == member.Action)
                    {   // Removed unit. 
                        changedUnit = new ActivityChangedUnit(member.Index, member.RemovedItems[0],
                            member.Owner, member.Action);
                    }
                }
            }

            // Nothing is pushed for other collection actions or when OldValue holds no collection
            // change data.
            if (null != changedUnit)
                this.undoEngine.AddUndoUnit(changedUnit);
        }

        /// <summary>
        /// select and expand newly added activity.
        /// </summary>
        private void selectActivities(ICollection activities)
        {
            // Parent activity.
            Activity parent = null;
            // After the loop, parent is the parent of the last non-null activity. recordChangeUnit
            // always passes a single activity, so that is simply its parent.
            foreach (Activity act in activities)
            {
                if (null != act)
                    parent = act.Parent;
            }

            // An activity without a parent, such as the root, leaves nothing to expand, and the
            // selection is not changed either.
            if (null == parent) return;

            // Expand parent activity designer.
            IDesignerHost designerHost = this.GetService(typeof(IDesignerHost)) as IDesignerHost;
            // GetService goes through the view, so before a load this returns here.
            if (designerHost == null) return;

            CompositeActivity root = designerHost.RootComponent as CompositeActivity;
            // Only direct children of the root are compared with the parent, so a parent nested
            // deeper, or the root itself, is not expanded.
            foreach (Activity activity in root.Activities)
            {
                CompositeActivityDesigner mavDesigner = designerHost.GetDesigner(activity)
                        as CompositeActivityDesigner;

                if (null != mavDesigner && parent == activity)
                    mavDesigner.Expanded = true;
            }
            // Expand parents and select new added activities.
            ISelectionService selectionService = GetService(typeof(ISelectionService))
                                             as ISelectionService;

            // The activities are selected even when no parent designer was expanded. A changed
            // selection raises selectionService_SelectionChanged, which updates the property grid.
            selectionService.SetSelectedComponents(activities);
        }
        #endregion

        #region RemovePadding
        /// <summary>
        /// Uses reflection to set the static Separator field of the framework's
        /// DefaultWorkflowLayout type to a zero size, which affects every workflow layout in the
        /// process. Any failure, such as the type or field not being found, is swallowed and the
        /// default spacing remains.
        /// </summary>
        internal static void RemovePadding()
        {
            try
            {
                // Remove a small padding.
                Type t = typeof(SequentialWorkflowRootDesigner).Assembly.
                                GetType("System.Workflow.ComponentModel.Design.DefaultWorkflowLayout");
                FieldInfo info = t.GetField("Separator");
                info.SetValue(null, new System.Drawing.Size(0, 0));
                System.Drawing.Size g = (System.Drawing.Size)info.GetValue(null);
            }
            catch (Exception)
            { // ignore
            }
        }
        #endregion

        #region Expand activity when it is added
        /// <summary>
        /// Sets Expanded on each direct child of the root whose designer is a
        /// CompositeActivityDesigner, leaving deeper levels untouched. Loading calls it with false
        /// to collapse them. It does nothing without a view, because GetService then returns null.
        /// </summary>
        public void Expand( bool expand )
        {
            IDesignerHost designerHost = this.GetService( typeof( IDesignerHost ) ) as IDesignerHost;
            if( designerHost == null )
                return;

            CompositeActivity root = designerHost.RootComponent as CompositeActivity;
            foreach( Activity activity in root.Activities )
            {
                CompositeActivityDesigner mavDesigner = designerHost.GetDesigner( activity )
                        as CompositeActivityDesigner;

                if( null != mavDesigner )
                    mavDesigner.Expanded = expand;
            }
        }
        #endregion

        #region ParentWindowHelper

        // Wraps the parent window handle as IWin32Window.
        internal class ParentWindowHelper : IWin32Window
        {
            /// <summary>
            /// Captured once in the constructor, so a later change to ParentHandle does not alter a
            /// helper that is already registered with a host.
            /// </summary>
            private IntPtr handle;

            public IntPtr Handle
            {
                get { return handle; }
            }

            public ParentWindowHelper(IntPtr handle)
            {
                this.handle = handle;
            }
        }
        #endregion ParentWindowHelper

        #region Clear the workflow

        /// <summary>
        /// Dispose resources.
        /// </summary>
        private void ClearWorkflow()
        {
            // Remove the workflow from the designer first.
            if (null != this.designSurface)
            {
                IDesignerHost designHost = this.designSurface.GetService(typeof(IDesignerHost)) as IDesignerHost;
                if (null != designHost && designHost.Container.Components.Count > 0)
                {
                    // Components are removed through the loader while the host is still alive, and
                    // only when the container holds any, before the surface is disposed.
                    this.workflowLoader.RemoveFromDesigner(designHost, designHost.RootComponent as Activity);
                }
            }

            if (null != this.designSurface)
            {
                this.designSurface.Dispose();
                this.designSurface = null;
            }

            // The root designer belonged to the disposed surface, so the reference is dropped and
            // IsActivityChanged reads false until the next load.
            this.mRootDesigner = null;

            if (null != this.workflowView)
            {
                ISelectionService selectionService = ((IServiceProvider)this.workflowView).GetService(typeof(ISelectionService))
                                                  as ISelectionService;
                if (null != selectionService)
                {
                    // Removing the handler with a newly created delegate works because delegates
                    // for the same method and target compare equal.
                    selectionService.SelectionChanged -= new EventHandler(selectionService_SelectionChanged);
                }

                // The view is detached from its host before disposal so the host does not keep
                // showing a disposed control.
                this.wfhWorkflowView.Child = null;
                this.workflowView.Dispose();
                this.workflowView = null;
            }
        }

        #endregion Clear the Workflow

        #region Event Handlers

        /// <summary>
        /// Catch selection change event.
        /// </summary>
        private void selectionService_SelectionChanged(object sender, EventArgs e)
        {
            ISelectionService selection = ((IServiceProvider)this.workflowView).GetService(typeof(ISelectionService)) as ISelectionService;

            // Update PropertyGrid
            if (null != selection)
            {
                // Only the first selected component is shown in the property grid; an empty
                // selection leaves the grid showing its previous object.
                object[] objColl = new System.Collections.ArrayList(selection.GetSelectedComponents()).ToArray();
                if (null != objColl && objColl.Length > 0)
                {
                    object obj = objColl[0];

                    if (null != obj)
                        this.propertyGrid.SelectedObject = obj;
                }
            }

            // The public SelectionChanged event is raised even when no selection service is found.
            if (null != this.SelectionChanged)
                this.SelectionChanged(sender, e);
        }

        #endregion Event Handling

        #region Toolbar commands

        /// <summary>
        /// Invokes a standard command.
        /// </summary>
        /// <param name="cmd">An instance of CommandID.</param>
        public void InvokeStandardCommand(CommandID cmd)
        {
            // Commands are ignored while no workflow view exists.
            if (null != this.workflowView)
                this.workflowView.InvokeStandardCommand(cmd);
        }

        /// <summary>
        /// Gets the service of workflow designer host regardless of record change mode or execution mode.
        /// </summary>
        /// <param name="serviceType"></param>
        /// <returns></returns>
        public object GetService(Type serviceType)
        {
            // All services come from the current view, so this returns null before a successful
            // load and after ClearWorkflow. Expand and selectActivities depend on this.
            if (null == this.workflowView)
                return null;

            return ((IServiceProvider)this.workflowView).GetService(serviceType);
        }

        #endregion

        #region Access activities

        /// <summary>
        /// Gets the activity designer by given activity name.
        /// </summary>
        /// <param name="activityName"></param>
        /// <returns></returns>
        public ActivityDesigner GetActivityDesigner(string activityName)
        {
            if (null == this.designSurface)
                return null;

            IDesignerHost designerHost = this.designSurface.GetService(typeof(IDesignerHost)) as IDesignerHost;
            if (null == designerHost || null == designerHost.RootComponent)
                return null;

            Activity root = designerHost.RootComponent as Activity;
            if (null == root)
                return null;

            // The name is resolved by the root activity; a name that is not found gives null, as
            // does each missing step before it.
            Activity activity = root.GetActivityByName(activityName);
            if (null == activity)
                return null;

            return designerHost.GetDesigner(activity) as ActivityDesigner;
        }

        /// <summary>
        /// Stop the animation created by glyph provider or other.
        /// </summary>
        public void StopActivityDesignersAnimation()
        {
            IDesignerHost designerHost = this.designSurface.GetService(typeof(IDesignerHost)) as IDesignerHost;
            if (null == designerHost || null == designerHost.RootComponent)
                return;

            Activity root = designerHost.RootComponent as Activity;
            if (null == root)
                return;

            // Only a sequential workflow root triggers a redraw of the view; with any other root
            // nothing happens.
            SequentialWorkflowActivity swfActivty = root as SequentialWorkflowActivity;
            if (null != swfActivty)
            {
                workflowView.Refresh();
            }
        }

        #endregion

        /// <summary>
        /// Returns each top-level activity's designer to the Initialized status with empty status
        /// text, then empties the status list given to the glyph provider. Only
        /// DefaultMapActivityDesigner instances are reset, and nested activities are not visited.
        /// With no loaded workflow it returns early, and the list is not cleared.
        /// </summary>
        public void Reset()
        {
            if (null == this.designSurface)
                return;

            IDesignerHost designerHost = this.designSurface.GetService(typeof(IDesignerHost)) as IDesignerHost;
            if (null == designerHost || null == designerHost.RootComponent)
                return;

            Activity root = designerHost.RootComponent as Activity;
            if (null == root)
                return;

            SequentialWorkflowActivity swfActivty = root as SequentialWorkflowActivity;
            if ( null != swfActivty )
            {
                foreach (Activity activity in swfActivty.Activities)
                {
                    // Each designer is looked up by QualifiedName through GetActivityDesigner,
                    // which starts again from the root on every call.
                    DefaultMapActivityDesigner mavDesigner = this.GetActivityDesigner(activity.QualifiedName) as DefaultMapActivityDesigner;
                    if (null == mavDesigner)
                        continue;

                    mavDesigner.ActivityStatus = ActivityExecutionStatus.Initialized;
                    mavDesigner.StatusText = String.Empty;
                }
            }

            this.ActivityStatusList.Clear();
        }

        #region Show/hide propertygrid
        public void ShowProperties()
        {
            // A hidden grid is shown by shrinking the view to one row and showing the grid and its
            // splitter. A visible one is hidden, and the view spans all three rows again.
            if (this.wfhPropertyGrid.Visibility != Visibility.Visible)
            {
                Grid.SetRowSpan(this.workflowViewPanel, 1);
                this.wfhPropertyGrid.Visibility = Visibility.Visible;
                this.gridSplitter1.Visibility = Visibility.Visible;
            }
            else
            {
                Grid.SetRowSpan(this.workflowViewPanel, 3);
                this.wfhPropertyGrid.Visibility = Visibility.Collapsed;
                this.gridSplitter1.Visibility = Visibility.Collapsed;
            }
        }
        #endregion

        #region Show/hide toolbox
        public void ShowToolbox()
        {
            // A hidden toolbox is shown by narrowing the view-and-grid area to one column. A
            // visible one is collapsed, and that area spans all three columns again.
            if (this.toolboxWindow.Visibility != Visibility.Visible)
            {
                Grid.SetColumnSpan(this.GridForWorkflowViewAndPropertyGrid, 1);
                this.toolboxWindowDockPanel.Visibility = Visibility.Visible;
                this.toolboxWindow.Visibility = Visibility.Visible;
                this.gridSplitter2.Visibility = Visibility.Visible;
            }
            else
            {
                Grid.SetColumnSpan(this.GridForWorkflowViewAndPropertyGrid, 3);
                this.toolboxWindowDockPanel.Visibility = Visibility.Collapsed;
                this.toolboxWindow.Visibility = Visibility.Collapsed;
                this.gridSplitter2.Visibility = Visibility.Collapsed;
            }
        }
        #endregion

        #region access
        public ActivitiesToolboxWindow GetToolBoxWindow()
        {
            // The toolbox exists from construction onward, unlike the view returned by
            // GetWorkflowView, which is null until a load.
            return this.toolboxWindow;
        }

        public WorkflowView GetWorkflowView()
        {
            // Returns the same instance as the WorkflowView property, or null when no workflow is
            // loaded.
            return this.workflowView;
        }
        #endregion
    }
}
