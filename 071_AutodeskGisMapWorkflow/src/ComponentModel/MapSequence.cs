/*
 * Defines a base workflow sequence activity for map tasks, with design-time and run-time input
 * handling. At design time, the designer verbs and AddAndBindMapActivity let a user edit
 * parameters, toggle run-time prompting and insert bound successor activities. At run time,
 * Execute shows an input dialog when prompting is enabled or a required parameter is missing, then
 * runs SubExecute. Dialog positions are shared across instances through a static dictionary keyed
 * by activity name. A built-in fault handler records any exception's message in ErrorDescription
 * and rethrows it unless a registry value says to continue.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Compiler;
using System.Reflection;
using System.ComponentModel;
using System.Windows.Forms;
using System.Windows;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.Services.Runtime;
using Autodesk.Gis.Map.Workflow.Services.Utilities;
using Autodesk.Gis.Map.Workflow.Services;
using System.Workflow.Activities;
using System.Drawing;
using System.Diagnostics;
using System.Workflow.ComponentModel.Design;
using System.ComponentModel.Design;
using Microsoft.Win32;
using Point = System.Drawing.Point;
using DependencyProperty = System.Workflow.ComponentModel.DependencyProperty;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    /// <summary>
    /// Root Map Activity class. All map activities should inherit from this class.
    /// </summary>
    [Designer(typeof(DefaultMapActivityDesigner))]
    [ActivityValidator(typeof(MapPropertyValidator))]
    [ToolboxCategory(typeof(MapToolboxCategory))]//Really should live in ActivityLibraryToolboxCategory
    public class MapSequence : SequenceActivity, IInputEditorDescriptor
    {
        /// <summary>
        /// Property-grid category names. IsADesignerDisplayProperty compares a property's first
        /// CategoryAttribute against the four input and input/output names, so properties in
        /// OutputParametersCategory never appear in DisplayParameters.
        /// </summary>
        public const string OutputParametersCategory = @"OutputParameters";
        public const string RequiredInputParametersCategory = @"Required Input Parameters";
        public const string RequiredInputOutputParametersCategory = @"Required Input/Output Parameters";
        public const string OptionalInputParametersCategory = @"Optional Input Parameters";
        public const string OptionalInputOutputParametersCategory = @"Optional Input/Output Parameters";
        public const string InformationCategory = @"Information";
        public const string ActivityCategory = @"Activity";
        public const string LocalizedDisplayName = @"DisplayName";
        public const string LocalizedEnabled = @"Enabled";
        
        /// <summary>
        /// This is a workflow dependency property, so its value lives in the activity's property
        /// store and is serialized. The PromptAtRuntime verb flips it, and Execute reads it to
        /// decide whether to show the input dialog before running.
        /// </summary>
        public static DependencyProperty PromptAtRuntimeProperty = System.Workflow.ComponentModel.DependencyProperty.Register("PromptAtRuntime", typeof(bool), typeof(MapSequence));
        /// <summary>
        /// The property is hidden from the property grid but still serialized, so it is changed
        /// only through the designer verb.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(false)]
        public bool PromptAtRuntime
        {
            get { return (bool)GetValue(PromptAtRuntimeProperty); }
            set { SetValue(PromptAtRuntimeProperty, value); }
        }

        /// <summary>
        /// A static dictionary shared by every MapSequence instance, keyed by activity Name. A
        /// later entry for the same name overwrites the earlier point.
        /// </summary>
        private static Dictionary<string, Point> activityDesignerLocations = new Dictionary<string, Point>();

        /// <summary>
        /// Execute reads this dictionary to place the run-time input dialog where the activity's
        /// designer was drawn.
        /// </summary>
        public static Dictionary<string, Point> ActivityDesignerLocations
        {
            get
            {
                return activityDesignerLocations;
            }
        }

        /// <summary>
        /// Set from outside. Most designer-dependent members skip their work when this is null.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        internal ActivityDesigner Designer
        {
            get
            {
                return designer;
            }
            set
            {
                designer = value;
            }
        }
        /// <summary>
        /// Backing field for Designer, also read directly by the verb builders and RefreshDesigner.
        /// </summary>
        protected ActivityDesigner designer;
        /// <summary>
        /// This is a display label kept apart from Activity.Name. It titles the input dialog and
        /// describes the designer insert in AddAndBindMapActivity.
        /// </summary>
        private string displayName;

        /// <summary>
        /// These three form the fault-handling chain built in InitializeComponent, with the code
        /// activity nested in the handler, which is nested in the handlers collection.
        /// </summary>
        private System.Workflow.Activities.CodeActivity mapSequenceExceptionHandlerActivity;
        private System.Workflow.ComponentModel.FaultHandlerActivity mapSequenceFaultHandlerActivity;
        private System.Workflow.ComponentModel.FaultHandlersActivity mapSequenceFaultHandlersActivity;
        
        public MapSequence()
        {
            InitializeComponent();
        }

        //So that we don't have to go through the long analysis process each time the activity is validated
        [Browsable(false)]
        protected ActivityValidationInfo validationInfo = new ActivityValidationInfo();

        /// <summary>
        /// Runs the InitializeValidation hook, which derived classes override to fill
        /// validationInfo.
        /// </summary>
        public virtual void ValidateActivity()
        {
            InitializeValidation();
        }

        protected virtual void InitializeValidation()
        {

        }

        /// <summary>
        /// The base accepts any value. Derived classes override it to reject values for specific
        /// properties.
        /// </summary>
        public virtual bool ValidatePropertyValue(PropertyInfo propInfo, object value)
        {
            return true;
        }

        [MapCategory(ActivityCategory)]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [LocalizedDisplayName(LocalizedEnabled)]
        public virtual bool Enabled
        {
            // Forwards to the base Enabled. It is redeclared so the map category and localized
            // display-name attributes apply to it.
            get
            {
                return base.Enabled;
            }
            set
            {
                base.Enabled = value;
            }
        }

        [MapCategory(ActivityCategory)]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [LocalizedDisplayName(LocalizedDisplayName)]
        public string DisplayName
        {
            get
            {
                return displayName;
            }
            set
            {
                displayName = value;
            }
        }

        [MapCategory(ActivityCategory), Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [LocalizedDisplayName(LocalizedEnabled)]
        public string ErrorDescription
        {
            // Holds the last fault message recorded by OnMapSequenceException.
            get
            {
                return _errorDescription;
            }
            set
            {
                _errorDescription = value;
            }
        }
        private string _errorDescription;

        /// <summary>
        /// Builds two Edit-group verbs: one opens the parameter dialog and one toggles
        /// PromptAtRuntime. The designer field may still be null when this is called.
        /// </summary>
        public virtual List<ActivityDesignerVerb> GetVerbs()
        {
            List<ActivityDesignerVerb> vList = new List<ActivityDesignerVerb>();
            ActivityDesignerVerb verbAdvanced = new ActivityDesignerVerb(designer,
                DesignerVerbGroup.Edit, LocalizedStrings.GetString("SetupParameters"), new EventHandler(OnSetupParameters));
            verbAdvanced.Enabled = true;
            verbAdvanced.Supported = true;
            vList.Add(verbAdvanced);

            ActivityDesignerVerb verbPromptAtRuntime = new ActivityDesignerVerb(designer,
                DesignerVerbGroup.Edit, LocalizedStrings.GetString("PromptAtRuntime"), new EventHandler(OnPromptAtRuntime));
            verbPromptAtRuntime.Enabled = true;
            verbPromptAtRuntime.Supported = true;
            vList.Add(verbPromptAtRuntime);

            return vList;
        }

        /// <summary>
        /// A null list is ignored. The resource id is passed through unchanged as the verb text,
        /// and the verb carries targetType for its handler.
        /// </summary>
        protected void AddVerbsHelper(List<ActivityDesignerVerb> baseVerbs,
            string dspResourceId, Type targetType, EventHandler handler)
        {
            if (baseVerbs == null)
                return;

            ActivityDesignerVerb verb = new MapActivityDesignerVerb(designer,
                DesignerVerbGroup.General,
                       dspResourceId,
                       handler,
                       targetType);
            verb.Enabled = true;
            verb.Supported = true;
            baseVerbs.Add(verb);
        }

        /// <summary>
        /// The category name is returned unchanged and categoryAttr is not read, so the comparisons
        /// in IsADesignerDisplayProperty are plain string equality.
        /// </summary>
        public static string GetCategory(string category, CategoryAttribute categoryAttr)
        {
            return category;
        }
        /// <summary>
        /// The default supplies no custom editor, so DisplayInputEditor falls back to
        /// MapInputEditor.
        /// </summary>
        public virtual IInputEditor GetInputEditor()
        {
            return null;
        }

        public virtual bool IsInputEditorSupported()
        {
            return false;
        }

        /// <param name="p">
        /// Point where the dialog should appear. Specify System.Drawing.Point.Empty to have
        /// the InputEditor's window startup position determined by the default logic.
        /// </param>
        public bool DisplayInputEditor(Point p)
        {
            System.Workflow.ComponentModel.Design.WorkflowView view = null;

            // Converts the designer-space point to screen space. For example, at a view zoom of
            // 150, (100,40) becomes (150,60), is mapped to screen coordinates, and then has the
            // scroll offsets subtracted. Designer must be a DefaultMapActivityDesigner for this
            // cast to yield a view.
            if (Designer != null)
            {
                view = (Designer as DefaultMapActivityDesigner).View;
                double zoom = view.Zoom / 100.0;
                p.X = (int)(p.X * zoom);
                p.Y = (int)(p.Y * zoom);
                p = view.PointToScreen(p);
                p.Y -= view.VScrollBar.Value;
                p.X -= view.HScrollBar.Value;
            }
            // A custom editor is used only when its control is a WPF Window. That window is shown
            // directly, without going through ShowInputDialog, so its result bypasses the palette
            // handling and the cancel check there.
            IInputEditor inputEditor = GetInputEditor();
            if (inputEditor != null)
            {
                FrameworkElement element = inputEditor.GetInputControl() as FrameworkElement;
                if (element != null)
                {
                    Window wnd = element as System.Windows.Window;
                    if (wnd != null)
                    {
                        ActivityHelper.SetOwner(view, wnd);
                        if (p.IsEmpty)
                        {
                            wnd.WindowStartupLocation = WindowStartupLocation.CenterScreen;
                        }
                        else
                        {
                            wnd.Left = p.X;
                            wnd.Top = p.Y;
                        }
                        bool? result = wnd.ShowDialog();
                        return (result.HasValue && result.HasValue) ? result.Value : false;
                    }
                }

            }
            // This is the fallback generic editor built from this activity's properties and titled
            // with DisplayName.
            MapInputEditor inputDialog = new MapInputEditor(this);
            inputDialog.InputTitle = DisplayName;

            // Get the root designer's parent handle to use as owner
            if (view != null)
            {
                ActivityHelper.SetOwner(view, inputDialog);
            }

            if (p.IsEmpty)
            {
                inputDialog.WindowStartupLocation = WindowStartupLocation.CenterScreen;
            }
            else
            {
                inputDialog.Top = p.Y;
                inputDialog.Left = p.X;
            }

            return ShowInputDialog(inputDialog);
        }

        /// <summary>
        /// Saves the palette set's auto-rollup state, unrolls the palette so the modal window can
        /// run, and shows the dialog through the host callback. The saved state is restored
        /// afterward.
        /// </summary>
        protected virtual bool ShowInputDialog(MapInputEditor inputDialog)
        {
            //We need to UnRoll the PaletteSet since a Modal Window will not execute properly otherwise
            bool paletteSetAutoRollup = Autodesk.Gis.Map.Workflow.Services.MapWorkflowCallback.InvokePaletteSetAutoRollUpCallback(MapWorkflowCallback.OriginalPaletteSetAutoRollUp);
            Autodesk.Gis.Map.Workflow.Services.MapWorkflowCallback.InvokePaletteSetCallback(Autodesk.Gis.Map.Workflow.Services.MapWorkflowCallback.UnRollPaletteSet);

            bool result = Autodesk.Gis.Map.Workflow.Services.MapWorkflowCallback.InvokeShowCustomerModalWindowCallback(Autodesk.Gis.Map.Workflow.Services.MapWorkflowCallback.ShowCustomerModalWindow, inputDialog);

            //Restore the PaletteSet rollup state
            Autodesk.Gis.Map.Workflow.Services.MapWorkflowCallback.InvokeRestorePaletteSetAutoRollUpCallback(Autodesk.Gis.Map.Workflow.Services.MapWorkflowCallback.RestorePaletteSetAutoRollUp, paletteSetAutoRollup);

            // A cancelled dialog aborts the running workflow
            Autodesk.Gis.Map.Workflow.Services.Runtime.MapWorkflowRuntimeService service = Autodesk.Gis.Map.Workflow.Services.Runtime.MapWorkflowRuntimeService.GetInstance();
            // A dialog returns false when it is cancelled. If any workflow is running, the cancel
            // becomes an ApplicationException, which fails this activity and reaches its fault
            // handler. At design time the count is zero, so false is simply returned.
            int count = service.RunningWorkflowCount;
            if (result == false && count > 0)
            {
                throw new ApplicationException(LocalizedStrings.GetString("UserCancelled"));
            }

            return result;
        }

        /// <summary>
        /// Finds the public property by name and returns the editor control for it, or null when no
        /// such property exists.
        /// </summary>
        protected UIElement GetUIElementForProperty(MapInputEditor inputDialog, string propertyName)
        {
            PropertyInfo propInfo = ActivityHelper.GetPropertyInfo(this.GetType().GetProperties(), propertyName);
            if (propInfo == null)
            {
                return null;
            }
            return inputDialog.PropertyControls[propInfo];
        }

        private void inputDialog_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            System.Workflow.ComponentModel.Design.WorkflowView view = null;
            if (Designer != null)
            {
                view = (Designer as DefaultMapActivityDesigner).View;
            }
            MapInputEditor inputDialog = e.OriginalSource as MapInputEditor;
            if (inputDialog == null || view == null)
            {
                return;
            }
            Point p = (Point)inputDialog.Tag;
            Screen screen = Screen.FromControl(view);
            Rectangle bounds = screen.Bounds;
            int height = ActivityHelper.ConvertDIPixelsToPixels(inputDialog.ActualHeight);
            if (bounds.Bottom < p.Y + height)
            {
                inputDialog.Top = p.Y - height;
            }
            int width = ActivityHelper.ConvertDIPixelsToPixels(inputDialog.ActualWidth);
            if (bounds.Right < p.X + width)
            {
                inputDialog.Left = p.X - width;
            }
        }

        /// <summary>
        /// Records the point under the activity's Name, replacing any earlier point recorded for
        /// that name.
        /// </summary>
        public static void AddActivityDesignerLocation(Activity activity, Point p)
        {
            activityDesignerLocations[activity.Name] = p;
        }

        /// <summary>
        /// Uses this activity as the binding source.
        /// </summary>
        public T AddAndBindMapActivity<T>(string newActivityDisplayName, string sourceBindProperty,
    DependencyProperty targetBindProperty) where T : MapSequence, new()
        {
            return AddAndBindMapActivity<T>(this.Name, newActivityDisplayName, sourceBindProperty,
                targetBindProperty);
        }

        // Adds an activity as a successor, and attempts to bind its named property to the same property in the predecessor
        public T AddAndBindMapActivity<T>(string sourceActivityName, string newActivityDisplayName, string sourceBindProperty,
            DependencyProperty targetBindProperty) where T : MapSequence, new()
        {
            // The new activity's target property is bound to sourceBindProperty on the activity
            // named sourceActivityName. Its outputs are then evaluated so its own successors can
            // bind to them.
            MapSequence mapSeq = new T();
            mapSeq.DisplayName = newActivityDisplayName;
            ActivityBind bind = new ActivityBind(sourceActivityName, sourceBindProperty);
            if (targetBindProperty != null)
            {
                mapSeq.SetBinding(targetBindProperty, bind);
            }

            mapSeq.EvaluateOutputParameters();

            // The designer insert happens only while this activity has a designer and a parent
            // designer. Otherwise the new activity is returned without being added anywhere.
            if (designer != null)
            {
                // Get the parent(non-null) designer to get its host & host view. Each
                // designer(excluding top level one) is within a composite designer(i.e. sequential)
                CompositeActivityDesigner parentDesigner = designer.ParentDesigner;
                if (parentDesigner != null)
                {
                    Activity sourceActivity = null;
                    // Searches this activity's siblings by name, and the new activity is inserted
                    // right after the match. For example, a source at index 2 puts the new
                    // activity at index 3.
                    foreach (Activity a in this.Parent.Activities)
                    {
                        if (a.Name == sourceActivityName)
                        {
                            sourceActivity = a;
                            break;
                        }
                    }

                    // The designer count is taken before insertion so the scroll runs only when a
                    // new designer was actually added.
                    int designerCount = parentDesigner.ContainedDesigners.Count;
                    CompositeActivityDesigner.InsertActivities(parentDesigner,
                                       new ConnectorHitTestInfo(parentDesigner, HitTestLocations.Designer, this.Parent.Activities.IndexOf(sourceActivity) + 1),
                                       new List<Activity>(new Activity[] { mapSeq }).AsReadOnly(),
                                       displayName);

                    // Scrolls to the contained designer of the newly inserted activity.
                    if (parentDesigner.ContainedDesigners.Count > designerCount && parentDesigner.ContainedDesigners.Count > 0)
                    {
                        foreach (ActivityDesigner containedDesigner in parentDesigner.ContainedDesigners)
                        {
                            if (containedDesigner.Activity == mapSeq)
                            {
                                containedDesigner.EnsureVisible();
                                break;
                            }
                        }
                    }
                    RefreshDesigner();
                }
            }

            // mapSeq was created as T, so this cast returns that same instance.
            return mapSeq as T;
        }

        /// <summary>
        /// Populates the output parameters for the purpose of binding to successors.
        /// </summary>
        public virtual void EvaluateOutputParameters()
        { }
        #region IMapActivity Members

        /// <summary>
        /// After SetValue, PromptAtRuntime holds the new value, so !PromptAtRuntime is the old one.
        /// The change notification therefore reports old then new, for example true then false when
        /// turning prompting off.
        /// </summary>
        private void OnPromptAtRuntime(object sender, EventArgs e)
        {
            SetValue(PromptAtRuntimeProperty, !PromptAtRuntime);
            ActivityHelper.RaiseComponentChanged(this, MapSequence.PromptAtRuntimeProperty.Name, !PromptAtRuntime, PromptAtRuntime);
        }

        /// <summary>
        /// Opens the editor at the top-left of the designer's show-input glyph. Nothing happens
        /// when the designer is not a DefaultMapActivityDesigner.
        /// </summary>
        private void OnSetupParameters(object sender, EventArgs e)
        {
            DefaultMapActivityDesigner designer = Designer as DefaultMapActivityDesigner;
            if (designer != null)
            {
                Point spawnLocation;

                Rectangle r = designer.ShowInputGlyphRect;
                spawnLocation = new Point(r.Left, designer.ShowInputGlyphRect.Top);
                DisplayInputEditor(spawnLocation);
            }
        }

        /// <summary>
        /// Runs as the fault handler's code activity: the sender is the code activity, whose parent
        /// is the FaultHandlerActivity holding the caught exception. The message is tracked under
        /// this activity's name and stored in ErrorDescription.
        /// </summary>
        private void OnMapSequenceException(object sender, EventArgs e)
        {
            FaultHandlerActivity fh = (sender as Activity).Parent as FaultHandlerActivity;

            this.TrackData(this.Name, fh.Fault.Message);
            ErrorDescription = fh.Fault.Message;

            // Rethrow the fault unless the user has elected through the registry to continue
            string path = @"HKEY_CURRENT_USER\Software\Autodesk\Map\Workflow";
            // Registry.GetValue returns null when the key is absent and "0" when only the value is
            // absent. Only the exact string "1" suppresses the rethrow.
            object notification = Registry.GetValue(path, "FaultingContinue", "0");

            if (notification == null || notification.ToString() != "1")
            {
                throw fh.Fault;
            }
        }
        #endregion

        #region IMapActivity Members
        /// <summary>
        /// The refresh happens only when the designer implements IMapActivityDesigner.
        /// </summary>
        public void RefreshDesigner()
        {
            if (designer != null)
            {
                IMapActivityDesigner iDesigner = designer as IMapActivityDesigner;
                if (iDesigner != null)
                {
                    iDesigner.RefreshDesigner();
                }
            }
        }

        #endregion

        #region IMapActivity Members
        /// <summary>
        /// Populates Display parameters to be displayed in quick view mode. Derived class should override and return suitable parameters.
        /// Non display parameters do not need to be returned.
        /// </summary>
        [Browsable(false)]
        public virtual List<ParameterDisplayInfo> DisplayParameters
        {
            // Reflects over all public properties and keeps those in an input category whose value
            // is non-null with a non-empty string form. A display name such as "__Layer" is shown
            // as "Layer". Enums go through EnumTypeConverter, bools become localized True/False,
            // and IsBindingSet marks values that are ActivityBind instances.
            get
            {
                List<ParameterDisplayInfo> paramList = new List<ParameterDisplayInfo>();
                Type type = this.GetType();
                PropertyInfo[] propInfoList = type.GetProperties();
                foreach (PropertyInfo info in propInfoList)
                {
                    if (IsADesignerDisplayProperty(info))
                    {
                        ParameterDisplayInfo paramDisplayInfo;

                        paramDisplayInfo = new ParameterDisplayInfo();

                        DisplayNameAttribute dispName = ReflectionUtils.GetAttribute<DisplayNameAttribute>(info);
                        if (dispName != null && !string.IsNullOrEmpty(dispName.DisplayName))
                        {
                            paramDisplayInfo.Name = dispName.DisplayName;

                            if (paramDisplayInfo.Name.StartsWith("_"))
                            {
                                paramDisplayInfo.Name = paramDisplayInfo.Name.TrimStart('_');
                            }
                        }
                        else
                        {
                            paramDisplayInfo.Name = info.Name;
                        }

                        object value = ReflectionUtils.GetPropertyValue(this, info);
                        if (value != null && !string.IsNullOrEmpty(value.ToString()))
                        {
                            if (info.PropertyType.IsEnum)
                            {
                                Enum enumType = value as Enum;
                                paramDisplayInfo.Value = EnumTypeConverter.ConvertToString(enumType);
                            }
                            else if (info.PropertyType.Equals(typeof(bool)))
                            {
                                paramDisplayInfo.Value = (bool)value ? LocalizedStrings.GetString("True") : LocalizedStrings.GetString("False");
                            }
                            else
                            {
                                paramDisplayInfo.Value = ReflectionUtils.GetPropertyValue(value);
                            }
                            paramDisplayInfo.IsBindingSet = (value is ActivityBind);

                            paramList.Add(paramDisplayInfo);
                        }
                    }
                }

                return paramList;
            }
        }

        /// <summary>
        /// Only the first CategoryAttribute found, including inherited ones, is checked.
        /// </summary>
        private bool IsADesignerDisplayProperty(PropertyInfo propInfo)
        {
            object[] attr = propInfo.GetCustomAttributes(typeof(CategoryAttribute), true);
            if (attr.Length <= 0)
            {
                return false;
            }
            CategoryAttribute catAttr = attr[0] as CategoryAttribute;
            if (catAttr != null)
            {
                if (catAttr.Category == MapSequence.GetCategory(MapSequence.RequiredInputParametersCategory, catAttr) ||
                    catAttr.Category == MapSequence.GetCategory(MapSequence.OptionalInputParametersCategory, catAttr) ||
                    catAttr.Category == MapSequence.GetCategory(MapSequence.OptionalInputOutputParametersCategory, catAttr) ||
                    catAttr.Category == MapSequence.GetCategory(MapSequence.RequiredInputOutputParametersCategory, catAttr)
                    )
                {
                    return true;
                }
            }
            return false;
        }
        #endregion

        [Browsable(false)]
        public virtual Image DisplayImage
        {
            get { return null; }
        }

        /// <summary>
        /// Returns a binding to the named property of this activity, which successors use as a
        /// binding source.
        /// </summary>
        public virtual object GetPropertyValue(string propDispName)
        {
            return new ActivityBind(Name, propDispName);
        }

        //Common Name property display to actual property value. For example, FilterName == filter01
        public virtual string GetPropertyDisplayName(object propValue)
        {
            // propValue must not be null, because ToString is called on it directly.
            return propValue.ToString();
        }

        /// <summary>
        /// The dialog is shown when prompting is enabled or any required parameter is missing. It
        /// opens at the recorded designer location when one exists for this Name, or centered
        /// otherwise. A cancel while workflows run throws before SubExecute runs.
        /// </summary>
        protected override ActivityExecutionStatus Execute(ActivityExecutionContext executionContext)
        {
            if (PromptAtRuntime || !AreRequiredParamsSpecified())
            {
                Point p = Point.Empty;
                if (activityDesignerLocations.ContainsKey(Name))
                {
                    p = activityDesignerLocations[Name];
                }
                DisplayInputEditor(p);
            }

            Trace.Indent();
            Trace.WriteLine(Name + ": Calling SubExecute");
            Trace.Unindent();

            SubExecute(executionContext);

            Trace.Indent();
            Trace.WriteLine(Name + ": Done with SubExecute");
            Trace.Unindent();
            // The base SequenceActivity then runs the child activities.
            return base.Execute(executionContext);
        }


        //Derived class shoul override this method to execute
        protected virtual void SubExecute(ActivityExecutionContext executionContext)
        {
        }

        /// <summary>
        /// Uses a double indent so these messages nest one level deeper than Execute's own trace
        /// lines.
        /// </summary>
        protected virtual void WriteTrace(string message)
        {
            Trace.Indent();
            Trace.Indent();
            Trace.WriteLine(Name + ": " + message);
            Trace.Unindent();
            Trace.Unindent();
        }

        /// <summary>
        /// Returns true when ActivityHelper reports no missing required parameters.
        /// </summary>
        private bool AreRequiredParamsSpecified()
        {
            var missingParams = ActivityHelper.GetMissingRequiredParamInfo(this);
            return (missingParams.Count == 0);
        }

        /// <summary>
        /// Builds the handler chain so that any System.Exception thrown in this sequence runs
        /// OnMapSequenceException. CanModifyActivities is opened only for the duration of these
        /// child additions.
        /// </summary>
        [DebuggerNonUserCode]
        private void InitializeComponent()
        {
            this.CanModifyActivities = true;
            this.mapSequenceExceptionHandlerActivity = new System.Workflow.Activities.CodeActivity();
            this.mapSequenceFaultHandlerActivity = new System.Workflow.ComponentModel.FaultHandlerActivity();
            this.mapSequenceFaultHandlersActivity = new System.Workflow.ComponentModel.FaultHandlersActivity();

            // 
            // mapSequenceExceptionHandlerActivity
            // 
            this.mapSequenceExceptionHandlerActivity.Name = "mapSequenceExceptionHandlerActivity";
            this.mapSequenceExceptionHandlerActivity.ExecuteCode += new System.EventHandler(this.OnMapSequenceException);
            // 
            // mapSequenceFaultHandlerActivity
            // 
            this.mapSequenceFaultHandlerActivity.Activities.Add(this.mapSequenceExceptionHandlerActivity);
            this.mapSequenceFaultHandlerActivity.FaultType = typeof(System.Exception);
            this.mapSequenceFaultHandlerActivity.Name = "mapSequenceFaultHandlerActivity";
            // 
            // mapSequenceFaultHandlersActivity
            // 
            this.mapSequenceFaultHandlersActivity.Activities.Add(this.mapSequenceFaultHandlerActivity);
            this.mapSequenceFaultHandlersActivity.Name = "mapSequenceFaultHandlersActivity";
            // 
            // MapSequence
            // 
            this.Activities.Add(this.mapSequenceFaultHandlersActivity);
            this.Name = "MapSequence";
            this.CanModifyActivities = false;
        }
    }

    /// <summary>
    /// A designer verb that also carries the type it targets, set by AddVerbsHelper and read back
    /// through TargetType.
    /// </summary>
    public class MapActivityDesignerVerb : ActivityDesignerVerb
    {
        private Type targetType;
        public MapActivityDesignerVerb(ActivityDesigner activityDesigner, DesignerVerbGroup verbGroup, string text,
            EventHandler invokeHandler, Type targetType)
            : base(activityDesigner, verbGroup, text, invokeHandler)
        {
            this.targetType = targetType;
        }

        public Type TargetType
        {
            get
            {
                return targetType;
            }
        }
    }
}
