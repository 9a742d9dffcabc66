/*
 * Presents one symbol instance of a styling rule to the editor as bindable properties, covering
 * placement, scale, size, rotation, text formatting, colours and label flags. The public
 * constructor wraps the instance's parameter overrides and builds child view models, either one
 * per compatible simple symbol or one per graphic element. Most parameter view models are created
 * lazily on first read and cached. Scale and unit changes are pushed into the cached ones through
 * the Notify methods, and the scale changes also recurse into the children. Edits that touch
 * several values run inside a keyed update suppression, which holds back the redraw event and also
 * suspends the owning rule's regeneration until the outermost caller releases it. Displayed sizes
 * combine preview extents, the scale strings and a metres-to-unit conversion with a factor of
 * 1000.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using Autodesk.Gis.ObjectModels.LayerDefinition;
using Autodesk.Gis.ObjectModels.SymbolDefinition;
using Autodesk.Gis.StylePreview;
using Autodesk.Gis.UI.EnhancedStyleEditor.Converters;
using Autodesk.Gis.UI.StyleEditor;
using Autodesk.Gis.Utility;
using DoubleUnitConverter = Autodesk.Gis.UI.EnhancedStyleEditor.Converters.DoubleUnitConverter;
using SimpleSymbolDefinition = Autodesk.Gis.ObjectModels.SymbolDefinition.SimpleSymbolDefinition;
using Image = Autodesk.Gis.ObjectModels.SymbolDefinition.Image;
using RectangleF = System.Drawing.RectangleF;
using PointF = System.Drawing.PointF;
using System.Drawing.Drawing2D;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel
{
    /// <summary>
    /// Shared by SubSymbolInstanceViewModel and SymbolGraphicsViewModel. Many members test the
    /// runtime type, so the same property can behave differently in those subclasses than in this
    /// base class.
    /// </summary>
    public class SymbolInstanceViewModel : ViewModelBase
    {
        /// <summary>
        /// Used with double.ToString, this keeps up to four decimals and drops trailing zeros, so
        /// 2.50000 becomes "2.5" and 1.234567 becomes "1.2346".
        /// </summary>
        private const string DoubleValueFormat = "0.####";
        /// <summary>
        /// These constants keep their single quotes because symbol values store string literals in
        /// quoted form. Every comparison against them in this class ignores case.
        /// </summary>
        private const string PathLabelsString = "'PathLabels'";
        private const string EightSurroundingString = "'EightSurrounding'";
        private const string DefaultString = "'Default'";
        private const string FromAngle = "'FromAngle'";
        private const string FromGeometry = "'FromGeometry'";
        /// <summary>
        /// symbol instance object
        /// </summary>
        SymbolInstance _instance;
        /// <summary>
        /// context of the style editor
        /// </summary>
        IStyleEditorContext _context;
        /// <summary>
        /// parameter override view models
        /// </summary>
        private ObservableCollection<ParameterOverrideViewModel> _parameterOverrides = new ObservableCollection<ParameterOverrideViewModel>();
        /// <summary>
        /// sub symbol definitions
        /// </summary>
        private ObservableCollection<SymbolInstanceViewModel> _subSymbolDefinitions = new ObservableCollection<SymbolInstanceViewModel>();
        /// <summary>
        /// Stays null when the internal constructor is used. Members that depend on the rule check
        /// CompositeRuleViewModel for null first, and otherwise fall back to millimetres or skip
        /// propagation.
        /// </summary>
        CompositeRuleViewModel _rule;
        /// <summary>
        /// Each of these is created by its property getter on first read and then reused. The
        /// Notify methods update only the ones already created, so a parameter built later reads
        /// the current scale string at construction instead.
        /// </summary>
        SymbolParameterViewModel _angleControlParameter;
        SymbolParameterViewModel _angleForAdvancedPanelParameter;
        SymbolParameterViewModel _angleParameter;
        SymbolParameterViewModel _repeatParameter;
        SymbolParameterViewModel _startOffsetForLineParameter;
        SymbolParameterViewModel _endOffsetForLineParameter;
        SymbolParameterViewModel _originControlParameter;
        SymbolParameterViewModel _repeatXParameter;
        SymbolParameterViewModel _repeatYParameter;
        SymbolParameterViewModel _vertexControlParameter;
        SymbolParameterViewModel _insertionOffsetYParameter;
        SymbolParameterViewModel _insertionOffsetXParameter;
        SymbolParameterViewModel _lineJoinParameter;
        SymbolParameterViewModel _lineCapParameter;
        SymbolParameterViewModel _positioningAlgorithmParameter;
        SymbolParameterViewModel _unitsControlParameter;

        /// <summary>
        /// Read by the aspect-lock code in SetGeometryWidth and SetGeometryHeight, which skips the
        /// paired update once the view model is flagged as disposed.
        /// </summary>
        bool _bDisposed = false;
        /// <summary>
        /// if the symbol instance is lock the aspect ratio between width and height
        /// </summary>
        internal static bool _lockAspect = true;

        /// <summary>
        /// Exposes the wrapped model object that every getter and setter here reads or writes.
        /// </summary>
        public SymbolInstance SymbolInstance { get { return _instance; } }

        #region UpdateView
        /// <summary>
        /// this event is used to update image when features change, so make a event for instance view model
        /// </summary>
        public event EventHandler UpdateViewEvent;
        /// <summary>
        /// This function is used to notify that need to update the image show
        /// </summary>
        private void RaiseUpdateViewEvent()
        {
            // The event is raised with null event arguments, not EventArgs.Empty, so handlers must
            // not read from the second argument.
            if (UpdateViewEvent != null)
            {
                UpdateViewEvent(this, null);
            }
        }
        /// <summary>
        /// Static, so all view models draw keys from one counter.
        /// </summary>
        private static int _SuppressUpdateViewKeyNum = 0;
        /// <summary>
        /// This function is used to generate a new key to suppress update view when a lot of symbol occur
        /// such cases is type by type, this will generate a lot of new symbol, we need to suppress this
        /// update untill all of it finished
        /// </summary>
        /// <returns></returns>
        public static int SuppressUpdateViewKeyNum
        {
            // Post-increment, so the first read returns 0, the next returns 1, and so on. Every
            // read yields a different number.
            get { return _SuppressUpdateViewKeyNum++; }
        }
        /// <summary>
        /// This instance's own key counter. It starts at 0 and is incremented before being
        /// returned, so any key that SuppressUpdateView issues is at least 1.
        /// </summary>
        int _suppressUpdateKey = 0;
        /// <summary>
        /// This function is used to suppress the update image in following change
        /// The necessary is that in most of the change in Symbol status
        /// the number of symbol is not changed, such as change the angle, or change the line width
        /// when the symbol className  changed, this will add or decrease the number of symbols.
        /// And this will lead to refresh the image again.
        /// 
        /// As a result, we can not suppress the image from change when changed class.
        /// </summary>
        public int SuppressUpdateView()
        {
            // Nested call: returns 0. Because every issued key is at least 1, a later
            // ActivateUpdateView(0) from the inner caller matches nothing. Only the outermost
            // caller's key can lift the suppression.
            if (IsSuppressUpdateView)
            {
                return 0;
            }
            // Setting the flag first means the rule's regeneration is suspended, through the
            // property setter, before the key is handed out.
            IsSuppressUpdateView = true;
            _suppressUpdateKey++;
            return _suppressUpdateKey;
        }
        /// <summary>
        /// Releases only when given the key issued by the most recent outermost SuppressUpdateView.
        /// Any other value, including the 0 returned to nested callers, leaves the suppression in
        /// place.
        /// </summary>
        public void ActivateUpdateView(int key)
        {
            if (_suppressUpdateKey == key)
            {
                IsSuppressUpdateView = false;
            }
        }
        /// <summary>
        /// Public read-only access to the private flag, so other objects can tell whether a batch
        /// of changes is in progress.
        /// </summary>
        public bool GetIsSuppressUpdateView()
        {
            return IsSuppressUpdateView;
        }
        bool _isSuppressUpdateView = false;
        /// <summary>
        /// Setter changes nothing when the value is unchanged. On a real change it does two things:
        /// it raises UpdateViewEvent when suppression ends, and it pairs with the rule's own regen
        /// suppression, storing the rule's key on entry and returning it on exit.
        /// </summary>
        private bool IsSuppressUpdateView
        {
            get
            {
                return _isSuppressUpdateView;
            }
            set
            {
                if (_isSuppressUpdateView != value)
                {
                    _isSuppressUpdateView = value;
                    if (!_isSuppressUpdateView)
                    {
                        // The redraw event is raised before the rule's regeneration is reactivated
                        // below.
                        RaiseUpdateViewEvent();
                    }
                    if (CompositeRuleViewModel != null)
                    {
                        if (_isSuppressUpdateView)
                        {
                            // The rule returns its own key. The key is kept in keyToUpdateRegen so
                            // the matching ActivateUpdateRegen call below can release exactly this
                            // suppression.
                            keyToUpdateRegen = CompositeRuleViewModel.SuppressUpdateRegen();
                        }
                        else
                        {
                            CompositeRuleViewModel.ActivateUpdateRegen(keyToUpdateRegen);
                        }
                    }
                }
            }
        }
        #endregion

        #region SuppressUpdateViewWhenChainChange
        /// <summary>
        /// add key to suppressupdateregen, when the symbol is not point symbol or label
        /// the chainParameterViewmodel will affact the stylerule or symbol instance,
        /// which lead to call update view, so need to suppress the update view
        /// </summary>
        int keyToUpdateRegen = 0;
        #endregion
        /// <summary>
        /// get the composite rule
        /// </summary>
        public CompositeRuleViewModel CompositeRuleViewModel
        {
            get { return _rule; }
        }
        /// <summary>
        /// get children symbol instance
        /// </summary>
        public ObservableCollection<SymbolInstanceViewModel> SubSymbolDefinitions
        {
            get { return _subSymbolDefinitions; }
        }

        #region overrides
        /// <summary>
        /// Enabled only on an instance of exactly this class, not a subclass, and only when the
        /// image width parameter reports itself editable.
        /// </summary>
        public bool IsImageWidthEnabled
        {
            get
            {
                return NotPathOrSubSymbols && ImageWidthParameter.IsEditable;
            }
        }

        public bool IsImageHeightEnabled
        {
            get
            {
                return NotPathOrSubSymbols && ImageHeightParameter.IsEditable;
            }
        }

        /// <summary>
        /// True only when the runtime type is exactly SymbolInstanceViewModel. Every subclass,
        /// including sub-symbol and graphics view models, returns false.
        /// </summary>
        public bool NotPathOrSubSymbols
        {
            get
            { 
                return GetType() == typeof(SymbolInstanceViewModel);
            }
        }

        #region Symbol instance data (editable)
        /// <summary>
        /// Reads and writes the model's value directly. PositioningAlgorithmParameter is a separate
        /// cached view model over the same value, created from the value it held when first read.
        /// </summary>
        public string PositioningAlgorithm
        {
            get { return _instance.PositioningAlgorithm; }
            set
            {
                if (_instance.PositioningAlgorithm != value)
                {
                    _instance.PositioningAlgorithm = value;
                    OnPropertyChanged("PositioningAlgorithm");
                }
            }
        }
        #endregion
        /// <summary>
        /// check if it is point symbol, not the SubSymbolInstanceViewModel and SymbolGraphicsViewModel
        /// </summary>
        public bool IsNotSubAndlGraphicsSymbolInstanceViewModel
        {
            // Also true for any other subclass that is neither of these two types.
            get { return !(this is SubSymbolInstanceViewModel) && !(this is SymbolGraphicsViewModel); }
        }

        /// <summary>
        /// The chain of checks runs as follows. A non-editable definition gives false. When the
        /// instance has a compound definition, only sub-symbol view models qualify. Without one,
        /// graphics view models are excluded and everything else qualifies.
        /// </summary>
        public bool IsSimpleSymbolDefinitionLevel
        {
            get
            {
                // Each read of SymbolDefinitionViewModel asks the factory for a view model, so
                // this check and the one below may each build one.
                if (!SymbolDefinitionViewModel.IsEditable)
                {
                    return false;
                }
                if (this.SymbolInstance.CompoundSymbolDefinition!= null)
                {
                    return this is SubSymbolInstanceViewModel;
                }
                else if (this is SymbolGraphicsViewModel)
                {
                    return false;
                }
                else
                    return true;
            }
        }
        
        /// <summary>
        /// Combines editability of the definition with the type test above, so sub-symbol and
        /// graphics view models never enable the point-label advanced panel.
        /// </summary>
        public bool IsPointLabelEditorAdvancedPanelEnabled
        {
            get { return SymbolDefinitionViewModel.IsEditable && IsNotSubAndlGraphicsSymbolInstanceViewModel; }
        }
        /// <summary>
        /// Unlike the point-label variant, sub-symbol view models do enable this panel. Only
        /// graphics view models are excluded.
        /// </summary>
        public bool IsEditorAdvancedPanelEnabled
        {
            get { return SymbolDefinitionViewModel.IsEditable && !(this is SymbolGraphicsViewModel); }
        }

        #endregion

        /// <summary>
        /// Plain flag with no cleanup attached. Setting it only changes how the aspect-locked size
        /// setters behave.
        /// </summary>
        internal bool IsDisposed
        {
            get { return _bDisposed; }
            set { _bDisposed = value; }
        }

        /// <summary>
        /// Subclass constructor. It shares the parent's model, context and rule, but builds neither
        /// parameter overrides nor children, so both collections start empty here.
        /// </summary>
        protected SymbolInstanceViewModel(SymbolInstanceViewModel instance)
        {
            this._instance = instance.Instance;
            // Assigned through the property, which raises PropertyChanged for StyleEditorContext
            // during construction.
            this.StyleEditorContext = instance.StyleEditorContext;
            this._rule = instance.Rule;
        }

        /// <summary>
        /// refine the part for symboldefinition
        /// </summary>
        /// <param name="instance"></param>
        /// <param name="context"></param>
        /// <param name="rule"></param>
        public SymbolInstanceViewModel(
            SymbolInstance instance,
            IStyleEditorContext context,
            CompositeRuleViewModel rule)
        {
            // The model and context must be in place before the loop below, because each
            // ParameterOverrideViewModel receives both the context and this view model.
            _instance = instance;
            StyleEditorContext = context;
            ParameterOverrideViewModel parameterOverride;
            // Overrides for which the view model cannot resolve a Parameter are not added, so
            // ParameterOverrides can hold fewer entries than the model.
            foreach (Override overrideParameter in instance.ParameterOverrides.Overrides)
            {
                parameterOverride = new ParameterOverrideViewModel(overrideParameter, context, this);
                if (parameterOverride.Parameter != null)
                {
                    _parameterOverrides.Add(parameterOverride);
                }
            }
            // The rule is assigned before children are built, because those children copy it from
            // this view model through the protected constructor.
            this._rule = rule;
            // No inline simple definition means the instance points to a compound or referenced
            // definition. In that case the simple symbols it uses are looked up and wrapped as
            // sub-symbol view models.
            if (_instance.SimpleSymbolDefinition == null)
            {
                IEnumerable<SimpleSymbolDefinition>
                    symbolDefinitionList = SymbolizationHelper.GetSymbolsUsedByInstance(
                    StyleEditorContext.UtilityContext,
                    instance);
                foreach (SimpleSymbolDefinition symbolDefinition in symbolDefinitionList)
                {
                    // Skips symbols that cannot draw on this geometry. A point geometry needs
                    // PointUsage and a line geometry needs LineUsage. A polygon accepts AreaUsage
                    // or LineUsage, the latter for border strokes. Any other geometry context
                    // keeps every symbol.
                    if ((this.GeometryContext == GeometryContextType.Point && symbolDefinition.PointUsage == null)
                        || (this.GeometryContext == GeometryContextType.LineString && symbolDefinition.LineUsage == null)
                        || (this.GeometryContext == GeometryContextType.Polygon && (symbolDefinition.AreaUsage == null && symbolDefinition.LineUsage == null)))
                    {
                        continue;
                    }
                    // Inserting at index 0 reverses the helper's order. Symbols A, B, C become
                    // children C, B, A, so the first child is the last symbol the helper returned.
                    _subSymbolDefinitions.Insert(0, new SubSymbolInstanceViewModel(
                        this,
                        symbolDefinition));
                }
                //this is a simple symbol with only one sub symbol instance
                if (_subSymbolDefinitions.Count == 1)
                {
                    // Exactly one compatible symbol: the sub-symbol level is dropped, and that
                    // symbol's graphic elements are listed instead, provided it has more than one.
                    SubSymbolInstanceViewModel subSIVM = _subSymbolDefinitions[0]  as SubSymbolInstanceViewModel;
                    _subSymbolDefinitions.Clear();
                    // The cast yields null only if the element is not a
                    // SubSymbolInstanceViewModel. In that case the list simply stays empty.
                    if (subSIVM != null)
                    {
                        InsertPaths(subSIVM.SimpleSymbolDefinition);
                    }
                }
            }
            else
            {
                // With an inline simple definition, its graphic elements become the children
                // directly.
                InsertPaths(_instance.SimpleSymbolDefinition);
            }
        }
        /// <summary>
        /// this function is used to insert paths in simple symboldefinition, for example
        /// when the compoundsymbol has only one simple symbol, this simple symbol shuold have 
        /// mutiple path in graphics, or the simple symbol will have muti images,
        /// of course a lot of other combination.
        /// but most of the time, the simple symbol will only have one path
        /// </summary>
        /// <param name="symbolDef"></param>
        private void InsertPaths(SimpleSymbolDefinition symbolDef)
        {
            // A symbol with zero or one graphic gets no children, so single-path symbols are
            // edited at this level.
            if (symbolDef != null 
                && symbolDef.Graphics != null 
                && symbolDef.Graphics.GraphicBases.Count > 1)
            {
                for (int i = 0; i < symbolDef.Graphics.GraphicBases.Count; i++)
                {
                    // Inserted at index 0 on every pass, so a symbol with graphics 0, 1, 2 ends up
                    // with children ordered by index 2, 1, 0.
                    SubSymbolDefinitions.Insert(0, new SymbolGraphicsViewModel(
                        this,
                        symbolDef,
                        i));
                }
            }
        }

        /// <summary>
        /// defines how the symbol aspect ratio is treated when scaled.
        /// </summary>
        public bool LockAspect
        {
            // Backed by a static field, so this value is shared by every view model of this class.
            // Toggling it on one affects all of them.
            get { return _lockAspect; }
            set 
            {
                if (_lockAspect != value)
                {
                    _lockAspect = value;
                    OnPropertyChanged("LockAspect");
                }
            }
        }

        /// <summary>
        /// Cleared whenever a scale string is an expression, and by the image size getters when
        /// their field is disabled.
        /// </summary>
        internal bool _isLockAspectEnabled = true;
        public bool IsLockAspectEnabled
        {
            get { return _isLockAspectEnabled; }
            set
            {
                if (_isLockAspectEnabled != value)
                {
                    _isLockAspectEnabled = value;
                    // Disabling the option also clears the shared LockAspect, so size edits are no
                    // longer paired on any view model until it is switched back on.
                    if (!_isLockAspectEnabled)
                    {
                        LockAspect = false;
                    }
                    OnPropertyChanged("IsLockAspectEnabled");
                }
            }
        }
        #region  symboldef
        /// <summary>
        /// Getter order of precedence: compound definition first, then simple definition, then the
        /// resource reference. A new factory result is returned on each read, so callers should not
        /// rely on getting the same object twice.
        /// </summary>
        public SymbolDefinitionBaseViewModel SymbolDefinitionViewModel
        {
            get
            {
                if (_instance.CompoundSymbolDefinition != null)
                {
                    return SymbolDefinitionViewModelFactory.CreateViewModel(
                        _instance.CompoundSymbolDefinition,
                        _context
                        );
                }
                else if (_instance.SimpleSymbolDefinition != null)
                {
                    return SymbolDefinitionViewModelFactory.CreateViewModel(
                        _instance.SimpleSymbolDefinition,
                        _context
                        );
                }
                return SymbolDefinitionViewModelFactory.CreateViewModel(
                    _instance.ResourceId,
                    _context);
            }
            // Setter: the model ends up with exactly one source set. A reference clears both
            // inline definitions. An inline simple or compound definition clears the other one and
            // empties ResourceId. Any other value leaves the model as it was, and no change
            // notification is raised.
            set
            {
                if (value is ReferencedSymbolDefinitionViewModel)
                {
                    _instance.SimpleSymbolDefinition = null;
                    _instance.CompoundSymbolDefinition = null;
                    _instance.ResourceId = value.SymbolDefinitionReference;
                }
                else if (value.SymbolDefinitionBase is SimpleSymbolDefinition)
                {
                    _instance.SimpleSymbolDefinition = value.SymbolDefinitionBase as SimpleSymbolDefinition;
                    _instance.CompoundSymbolDefinition = null;
                    _instance.ResourceId = string.Empty;
                }
                else if (value.SymbolDefinitionBase is CompoundSymbolDefinition)
                {
                    _instance.SimpleSymbolDefinition = null;
                    _instance.CompoundSymbolDefinition = value.SymbolDefinitionBase as CompoundSymbolDefinition;
                    _instance.ResourceId = string.Empty;
                }
            }
        }
        #endregion
        /// <summary>
        /// Builds only the override view models. There is no rule, so Unit falls back to
        /// millimetres and the SizeContext setter does not propagate, and no children are created.
        /// </summary>
        internal SymbolInstanceViewModel(
            SymbolInstance instance,
            IStyleEditorContext context
           )
        {
            _instance = instance;
            StyleEditorContext = context;
            ParameterOverrideViewModel parameterOverride;
            foreach (Override overrideParameter in instance.ParameterOverrides.Overrides)
            {
                parameterOverride = new ParameterOverrideViewModel(overrideParameter, context, this);
                if (parameterOverride.Parameter != null)
                {
                    _parameterOverrides.Add(parameterOverride);
                }
            }
        }
        /// <summary>
        /// get the composite rule view model
        /// </summary>
        internal CompositeRuleViewModel Rule
        {
            // Same object as CompositeRuleViewModel, offered under an internal name for the
            // subclasses' copy constructor.
            get { return _rule; }
        }

        /// <summary>
        /// get or change the style editor context
        /// </summary>
        public IStyleEditorContext StyleEditorContext
        {
            // The setter always raises the notification, even when the same context is assigned
            // again.
            get { return _context; }
            set { _context = value;
                OnPropertyChanged("StyleEditorContext");
            }
        }
        /// <summary>
        /// get the style preview context
        /// </summary>
        internal IStylePreviewContext StylePreviewContext
        {
            // Read from the current context on every access, so it follows any later replacement
            // of StyleEditorContext.
            get { return _context.StylePreviewContext; }
        }
        /// <summary>
        /// get the symbol instance object
        /// </summary>
        internal SymbolInstance Instance
        {
            get { return _instance; }
        }
        /// <summary>
        /// get the geometry context
        /// </summary>
        public GeometryContextType GeometryContext
        {
            get
            {
                // Passes the model's geometry context straight through. The constructor's usage
                // filter and IsPolygonBorderLine both key on it.
                return _instance.GeometryContext;
            }
        }
        /// <summary>
        /// get the simple symbol definition
        /// </summary>
        public virtual SimpleSymbolDefinition SimpleSymbolDefinition
        {
            // Getter: prefers the inline definition, and otherwise takes the first simple
            // definition from a freshly created definition view model. Enumerable.First throws
            // InvalidOperationException when that list is empty.
            get
            {   
                if (_instance.SimpleSymbolDefinition != null)
                {
                    return _instance.SimpleSymbolDefinition;
                }
                else
                {
                    return SymbolDefinitionViewModel.SimpleSymbolDefinitions.First();
                }
            }
        }
        /// <summary>
        /// get or change the usage context
        /// </summary>
        public UsageContextType UsageContext
        {
            // The setter writes and notifies without comparing with the current value.
            get { return _instance.UsageContext; }
            set
            {
                _instance.UsageContext = value;
                OnPropertyChanged("UsageContext");
            }
        }

        /// <summary>
        /// Keeps the rule's unit inside the set allowed for the current size context. Device units
        /// reject metres and kilometres (Kiolmeter). Other contexts reject centimetres, feet,
        /// inches, miles and Kiolmeter. Any rejected unit is replaced by millimetres.
        /// </summary>
        private void VerifyTheUnitWhenGettingSizeContext()
        {
            if (_instance.SizeContext == SizeContext.DeviceUnits)
            {
                if (Unit == LengthUnit.Meter || Unit == LengthUnit.Kiolmeter)
                {
                    // Assigning Unit goes through its setter, which stores the unit on the rule
                    // and calls NotifyUnitChange. Reading SizeContext can therefore raise unit
                    // notifications.
                    Unit = LengthUnit.Millimeter;
                }
            }
            else
            {
                if (Unit == LengthUnit.Centimeter
                   || Unit == LengthUnit.Foot
                   || Unit == LengthUnit.Inch
                   || Unit == LengthUnit.Mile
                   || Unit == LengthUnit.Kiolmeter)
                {
                    Unit = LengthUnit.Millimeter;
                }
            }
        }
        public SizeContext SizeContext
        {
            get
            {
                // Validation runs on every read, so simply binding to SizeContext can change the
                // rule's unit.
                VerifyTheUnitWhenGettingSizeContext();
                return _instance.SizeContext;
            }
            // The setter does not write this instance directly. It hands the new context to every
            // view model the rule lists through SetSizeContext. Without a rule nothing changes,
            // not even this instance.
            set
            {
                if (_instance.SizeContext != value)
                {
                    if (CompositeRuleViewModel != null)
                    {
                        IEnumerable<SymbolInstanceViewModel> allSymbolInstanceViewModel = CompositeRuleViewModel.SymbolInstances;
                        foreach (SymbolInstanceViewModel symbolInstanceViewModel in allSymbolInstanceViewModel)
                        {
                            if (symbolInstanceViewModel == null)
                            {
                                continue;
                            }
                            symbolInstanceViewModel.SetSizeContext(value);
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Stops as soon as the model already holds the value, so repeated or overlapping calls do
        /// not notify twice. Children are updated recursively.
        /// </summary>
        public void SetSizeContext(SizeContext value)
        {
            if (_instance.SizeContext != value)
            {
                _instance.SizeContext = value;
                OnPropertyChanged("SizeContext");
                foreach (SymbolInstanceViewModel item in SubSymbolDefinitions)
                {
                    if (item == null)
                    {
                        continue;
                    }
                    item.SetSizeContext(value);
                }
            }
        }

        /// <summary>
        /// change the x direction width
        /// </summary>
        /// <param name="sScaleX"></param>
        public void NotifyScaleXChange(string sScaleX)
        {
            // Raises the X-scale and size notifications, then pushes the new X scale string into
            // every cached parameter measured along X. Children receive the same call, so the
            // whole subtree follows.
            OnPropertyChanged("ScaleXForSymbolInstance");

            NotifyMetricRelatedPropertiesChanged();

            // Parameters not yet created are skipped. They read ScaleXForSymbolInstance when their
            // getter first builds them.
            if (_startOffsetForLineParameter != null)
            {
                StartOffsetForLineParameter.ScaleStringValue = sScaleX;
            }
            if (_endOffsetForLineParameter != null)
            {
                EndOffsetForLineParameter.ScaleStringValue = sScaleX;
            }
            if (_repeatParameter != null)
            {
                RepeatParameter.ScaleStringValue = sScaleX;
            }
            if (_repeatXParameter != null)
            {
                RepeatXParameter.ScaleStringValue = sScaleX;
            }
            if (_lineWeight != null)
            {
                LineWeight.ScaleStringValue = sScaleX;
            }

            if (_imageWidthParameter != null)
            {
                _imageWidthParameter.ScaleStringValue = sScaleX;
            }
            foreach (SymbolInstanceViewModel subInstance in SubSymbolDefinitions)
            {
                subInstance.NotifyScaleXChange(sScaleX);
            }
        }

        /// <summary>
        /// These are the displayed sizes that depend on scale or unit. They are re-announced after
        /// either kind of change so bound fields re-read them.
        /// </summary>
        private void NotifyMetricRelatedPropertiesChanged()
        {
            OnPropertyChanged("LineWeight");
            OnPropertyChanged("LineSpacing");
            OnPropertyChanged("GeometryWidth");
            OnPropertyChanged("GeometryHeight");
            OnPropertyChanged("FontHeight");
            OnPropertyChanged("ImageHeight");
            OnPropertyChanged("ImageWidth");
        }
        /// <summary>
        /// change the y direction width
        /// </summary>
        /// <param name="sScaleY"></param>
        public void NotifyScaleYChange(string sScaleY)
        {
            // Counterpart for Y. The Y-scaled set is repeat Y, line spacing, font height and image
            // height. Start and end offsets, repeat and line weight follow X instead.
            OnPropertyChanged("ScaleYForSymbolInstance");

            NotifyMetricRelatedPropertiesChanged();

            if (_repeatYParameter != null)
            {
                RepeatYParameter.ScaleStringValue = sScaleY;
            }
            if (_lineSpacing != null)
            {
                LineSpacing.ScaleStringValue = sScaleY;
            }
            if (_fontHeight != null)
            {
                FontHeight.ScaleStringValue = sScaleY;
            }
            
            if (_imageHeightParameter != null)
            {
                _imageHeightParameter.ScaleStringValue = sScaleY;
            }
            foreach (SymbolInstanceViewModel subInstance in SubSymbolDefinitions)
            {
                subInstance.NotifyScaleYChange(sScaleY);
            }
        }
        /// <summary>
        /// change the unit
        /// </summary>
        /// <param name="value"></param>
        public void NotifyUnitChange(LengthUnit value)
        {
            // Sets the new unit on every cached length parameter of this instance. Unlike the
            // scale notifications, this does not recurse into SubSymbolDefinitions.
            OnPropertyChanged("Unit");
            NotifyMetricRelatedPropertiesChanged();
           
            if (_insertionOffsetXParameter != null)
            {
                InsertionOffsetXParameter.LengthUnit = value;
            }
            if (_insertionOffsetYParameter != null)
            {
                InsertionOffsetYParameter.LengthUnit = value;
            }
            if (_startOffsetForLineParameter != null)
            {
                StartOffsetForLineParameter.LengthUnit = value;
            }
            if (_endOffsetForLineParameter != null)
            {
                EndOffsetForLineParameter.LengthUnit = value;
            }
            if (_repeatParameter != null)
            {
                RepeatParameter.LengthUnit = value;
            }
            if (_repeatXParameter != null)
            {
                RepeatXParameter.LengthUnit = value;
            }
            if (_repeatYParameter != null)
            {
                RepeatYParameter.LengthUnit = value;
            }
            if (_lineWeight != null)
            {
                LineWeight.LengthUnit = value;
            }
            if (_lineSpacing != null)
            {
                LineSpacing.LengthUnit = value;
            }
            if (_fontHeight != null)
            {
                FontHeight.LengthUnit = value;
            }
            
            if (_imageWidthParameter != null)
            {
                _imageWidthParameter.LengthUnit = value;
            }
            
            if (_imageHeightParameter != null)
            {
                _imageHeightParameter.LengthUnit = value;
            }
        }
        /// <summary>
        /// get the symbol unit from rule
        /// </summary>
        public LengthUnit Unit
        {
            // The unit lives on the rule, so all symbol instances of one rule share it. Without a
            // rule the getter reports millimetres.
            get
            {
                if (CompositeRuleViewModel != null)
                {
                    return CompositeRuleViewModel.RuleUnit;
                }
                else
                {
                    return LengthUnit.Millimeter;
                }
            }
            set
            {
                // Comparing through the getter means an instance without a rule treats a
                // millimetre assignment as a no-op.
                if (Unit == value)
                {
                    return;
                }
                if (CompositeRuleViewModel != null)
                {
                    // Without a rule the value is not stored anywhere. The getter keeps returning
                    // millimetres, but the notifications below still run with the requested unit.
                    CompositeRuleViewModel.RuleUnit = value;
                }
                // Writes the model's RenderingPass back through its own setter with the same
                // value. Whatever effect this has comes from the model's setter.
                Instance.RenderingPass = Instance.RenderingPass;
                NotifyUnitChange(value);
            }
        }
        /// <summary>
        /// get or change the rendering pass
        /// </summary>
        public string RenderingPass
        {
            // No equality check. The setter writes and notifies on every assignment.
            get { return _instance.RenderingPass; }
            set
            {
                _instance.RenderingPass = value;
                OnPropertyChanged("RenderingPass");
            }
        }
        /// <summary>
        /// used to show the advanced panel or not
        /// </summary>
        static bool _IsAdvancedPanelExpanded = false;
        /// <summary>
        /// The backing field is static, so the expanded state is shared by every view model. Only
        /// the instance whose setter runs raises the change notification.
        /// </summary>
        public bool IsAdvancedPanelExpanded
        {
            get {
                return _IsAdvancedPanelExpanded; }
            set { if (_IsAdvancedPanelExpanded != value)
                {
                    _IsAdvancedPanelExpanded = value;
                    OnPropertyChanged("IsAdvancedPanelExpanded");
                }
             }
        }


        /// <summary>
        /// Whether fixedLocation is selected
        /// </summary>
        public bool IsPositioningFixedlocationChecked
        {
            get
            {
                // Any value other than 'PathLabels' (ignoring case) counts as fixed location,
                // including 'Default', 'EightSurrounding' and an empty string.
                return !PositioningAlgorithmParameter.ValueParameter.Equals(PathLabelsString, StringComparison.OrdinalIgnoreCase);
            }

            set
            {
                // Setter sequence: suppress redraws, mark the instance as a label by setting
                // DrawLast and both exclusion flags to true, switch the algorithm, notify
                // dependent properties, cascade to children, then release the suppression.
                if (IsPositioningFixedlocationChecked != value)
                {
                    int key = this.SuppressUpdateView();
                    // After this, IsLabel reads true, because it compares DrawLast with the true
                    // string.
                    IsDrawLast = this.GetTrueString();
                    IsAddToExclusionRegion= this.GetTrueString();
                    IsCheckExclusionRegion= this.GetTrueString();
                    if (value)
                    {
                        // Fixed location uses 'Default', which
                        // IsPositioningAlgorithmEightSurrounding treats as not eight-surrounding.
                        // Clearing the option selects 'PathLabels'.
                        PositioningAlgorithmParameter.ValueParameter = DefaultString;
                    }
                    else
                    {
                        PositioningAlgorithmParameter.ValueParameter = PathLabelsString;
                    }
                    OnPropertyChanged("IsPositioningFixedlocationChecked");

                    // These two properties depend on the positioning mode through IsTextLabel and
                    // IsPositioningFixedlocationChecked, so bindings must re-read them.
                    OnPropertyChanged("IsAngleForTextConfigurable");
                    OnPropertyChanged("IsHorizontalAlignmentEditable");
                    // Each child runs this same setter. Children whose value already matches do
                    // nothing.
                    foreach (SymbolInstanceViewModel inst in SubSymbolDefinitions)
                    {
                        inst.IsPositioningFixedlocationChecked = this.IsPositioningFixedlocationChecked;
                    }
                    // Releases only with this call's key. If a caller had already suppressed
                    // updates, the key is 0 and the caller's outer release does the redraw.
                    ActivateUpdateView(key);
                }
            }
        }
        /// <summary>
        /// get offset for symbol along feature's path
        /// </summary>
        public SymbolParameterViewModel StartOffsetForLineParameter
        {
            // With a simple definition and LineUsage, this is a force-override view bound to
            // "LineUsage.StartOffset" as a Real, scaled by X. Otherwise it is a plain parameter
            // with no original value and an empty default.
            get
            {
                if (_startOffsetForLineParameter == null)
                {
                    if (SimpleSymbolDefinition != null && LineUsage != null)
                    {
                        _startOffsetForLineParameter = new SymbolParameterForceOverrideViewModel(
                            this,
                            SimpleSymbolDefinition,
                            LineUsage.StartOffset,
                            string.Empty,
                            "LineUsage.StartOffset",
                            DataType.Real,
                            ScaleXForSymbolInstance);
                    }
                    // Also covers a null SimpleSymbolDefinition, so the getter never returns null.
                    if (_startOffsetForLineParameter == null)
                    {
                        _startOffsetForLineParameter = new SymbolParameterViewModel(
                        this,
                            SimpleSymbolDefinition,
                            null,//default
                            string.Empty,
                            ScaleXForSymbolInstance);
                    }
                }
                return _startOffsetForLineParameter;
            }
        }
        /// <summary>
        /// get the offset of the end along the line
        /// </summary>
        public SymbolParameterViewModel EndOffsetForLineParameter
        {
            // Same construction as the start offset, bound to "LineUsage.EndOffset" and likewise
            // scaled by X.
            get
            {
                if (_endOffsetForLineParameter == null)
                {
                    if (SimpleSymbolDefinition != null && LineUsage != null)
                    {
                        _endOffsetForLineParameter = new SymbolParameterForceOverrideViewModel(
                        this,
                        SimpleSymbolDefinition,
                        LineUsage.EndOffset,
                        string.Empty,
                        "LineUsage.EndOffset",
                        DataType.Real,
                        ScaleXForSymbolInstance);
                    }
                    if (_endOffsetForLineParameter == null)
                    {
                        _endOffsetForLineParameter = new SymbolParameterViewModel(
                            this,
                            SimpleSymbolDefinition,
                            null,//default
                            string.Empty,
                            ScaleXForSymbolInstance);
                    }
                }
                return _endOffsetForLineParameter;
            }
        }
        /// <summary>
        /// get the unit control
        /// </summary>
        SymbolParameterViewModel UnitsControlParameter
        {
            // Private. Bound to "LineUsage.UnitsControl" when a line usage exists, with the quoted
            // default 'Absolute' and an empty scale string, so symbol scaling does not apply.
            get
            {
                if (_unitsControlParameter == null)
                {
                    if (SimpleSymbolDefinition != null && LineUsage != null )
                    {
                        _unitsControlParameter = new SymbolParameterForceOverrideViewModel(
                        this, SimpleSymbolDefinition, LineUsage.UnitsControl, "'Absolute'",
                        "LineUsage.UnitsControl", DataType.String, string.Empty);
                    }
                    else
                    {
                        _unitsControlParameter = new SymbolParameterViewModel(
                            this, SimpleSymbolDefinition, null, "'Absolute'", string.Empty);

                    }
                }
                return _unitsControlParameter;
            }
        }
        /// <summary>
        /// get the repeat
        /// </summary>
        public SymbolParameterViewModel RepeatParameter
        {
            // Uses the repeat-specific view model types, with zero as default and X scaling. Both
            // branches then receive the localized display name from Resource.
            get
            {
                if (_repeatParameter == null)
                {
                    if (SimpleSymbolDefinition != null && LineUsage != null)
                    {
                        _repeatParameter = new RepeatParameterForceOverrideViewModel(
                        this,
                        SimpleSymbolDefinition,
                        LineUsage.Repeat,
                        this.GetZeroString(),
                        "LineUsage.Repeat",
                        DataType.Real,
                        ScaleXForSymbolInstance);
                    }
                    else
                    {

                        _repeatParameter = new RepeatParameterViewModel(
                            this,
                            SimpleSymbolDefinition,
                            null,//default
                            this.GetZeroString(),
                            ScaleXForSymbolInstance);
                    }
                    _repeatParameter.ParameterName = Resource.RepeatParameterName;
                }
                return _repeatParameter;
            }
        }

        /// <summary>
        /// call this function when the repeat value changed
        /// </summary>
        public void NotityRepeatValueChanged()
        {
            // Raised when the repeat value changes, so bindings for the repeat text and both
            // geometry sizes re-read their values.
            OnPropertyChanged("RepeatValue");
            OnPropertyChanged("GeometryWidth");
            OnPropertyChanged("GeometryHeight");
        }
        /// <summary>
        /// get or set the repeat value..get calculate according to symbolinstance and rule
        /// </summary>
        public string RepeatValue
        {
            get { return RepeatParameter.ValueParameter; }
            set
            {
                // The comparison is on strings, so "5" replacing "5.0" still counts as a change
                // and notifies.
                if (RepeatParameter.ValueParameter != value)
                {
                    RepeatParameter.ValueParameter = value;
                    NotityRepeatValueChanged();
                }
            }
        }

        /// <summary>
        /// get the repeatx
        /// </summary>
        public SymbolParameterViewModel RepeatXParameter
        {
            // Bound to "AreaUsage.RepeatX" as a Real scaled by X when the definition has an area
            // usage. Otherwise a plain parameter defaults to zero.
            get
            {
                if (_repeatXParameter == null)
                {
                    if (SimpleSymbolDefinition != null && AreaUsage != null)
                    {
                        _repeatXParameter = new SymbolParameterForceOverrideViewModel(
                        this, SimpleSymbolDefinition, AreaUsage.RepeatX, this.GetZeroString(),
                        "AreaUsage.RepeatX", DataType.Real, ScaleXForSymbolInstance);
                    }
                    else
                    {
                        _repeatXParameter = new SymbolParameterViewModel(
                            this, SimpleSymbolDefinition, null, this.GetZeroString(), ScaleXForSymbolInstance);
                    }
                }
                return _repeatXParameter;
            }
        }

        /// <summary>
        /// get the repeaty
        /// </summary>
        public SymbolParameterViewModel RepeatYParameter
        {
            // Same construction for "AreaUsage.RepeatY", scaled by Y instead of X.
            get
            {
                if (_repeatYParameter == null)
                {
                    if (SimpleSymbolDefinition != null && AreaUsage != null)
                    {
                        _repeatYParameter = new SymbolParameterForceOverrideViewModel(
                        this, SimpleSymbolDefinition, AreaUsage.RepeatY, this.GetZeroString(),
                        "AreaUsage.RepeatY", DataType.Real, ScaleYForSymbolInstance);
                    }
                    else
                    {
                        _repeatYParameter = new SymbolParameterViewModel(
                            this, SimpleSymbolDefinition, null, this.GetZeroString(), ScaleYForSymbolInstance);
                    }

                }
                return _repeatYParameter;
            }
        }

        /// <summary>
        /// GetOrigianlAngleData
        /// </summary>
        /// <param name="sUsageName"></param>
        /// <param name="sOrigianlAngleValue"></param>
        /// <param name="sOriginalAngleControlValue"></param>
        private void GetOrigianlAngleData(ref string sUsageName, ref string sOrigianlAngleValue, ref string sOriginalAngleControlValue)
        {
            // Picks which usage supplies the angle and angle control. The explicit UsageContext
            // decides, or the geometry when the usage is Unspecified. At most one branch matches.
            // If the chosen usage is missing, the ref arguments keep the caller's values and
            // sUsageName stays empty.
            if (SimpleSymbolDefinition != null)
            {
                if (_instance.UsageContext == UsageContextType.Point
                    || (_instance.UsageContext == UsageContextType.Unspecified
                    && _instance.GeometryContext == GeometryContextType.Point))
                {
                    if (SimpleSymbolDefinition.PointUsage != null)
                    {
                        sUsageName = "PointUsage";
                        sOrigianlAngleValue = SimpleSymbolDefinition.PointUsage.Angle;
                        sOriginalAngleControlValue = SimpleSymbolDefinition.PointUsage.AngleControl;

                    }
                }
                if (_instance.UsageContext == UsageContextType.Line
                    || (_instance.UsageContext == UsageContextType.Unspecified
                    && _instance.GeometryContext == GeometryContextType.LineString))
                {
                    if (SimpleSymbolDefinition.LineUsage != null)
                    {
                        sUsageName = "LineUsage";
                        sOrigianlAngleValue = SimpleSymbolDefinition.LineUsage.Angle;
                        sOriginalAngleControlValue = SimpleSymbolDefinition.LineUsage.AngleControl;
                    }
                }
                if (_instance.UsageContext == UsageContextType.Area
                    || (_instance.UsageContext == UsageContextType.Unspecified
                    && _instance.GeometryContext == GeometryContextType.Polygon))
                {
                    // A polygon with Unspecified usage whose symbols carry a line usage is treated
                    // as a border line, so it reads LineUsage. An explicit Area usage reads
                    // AreaUsage.
                    if (_instance.UsageContext == UsageContextType.Unspecified
                        && IsPolygonBorderLine)
                    {
                        if (SimpleSymbolDefinition.LineUsage != null)
                        {
                            sUsageName = "LineUsage";
                            sOrigianlAngleValue = SimpleSymbolDefinition.LineUsage.Angle;
                            sOriginalAngleControlValue = SimpleSymbolDefinition.LineUsage.AngleControl;
                        }
                    }
                    else if (SimpleSymbolDefinition.AreaUsage != null)
                    {
                        sUsageName = "AreaUsage";
                        sOrigianlAngleValue = SimpleSymbolDefinition.AreaUsage.Angle;
                        sOriginalAngleControlValue = SimpleSymbolDefinition.AreaUsage.AngleControl;
                    }
                }
            }
        }
        /// <summary>
        /// get or set angle for advanced panel
        /// </summary>
        public SymbolParameterViewModel AngleForAdvancedPanelParameter
        {
            // Getter: when a usage was found, this is a force-override view bound to that usage's
            // Angle, such as "PointUsage.Angle". Otherwise it is a plain parameter over whatever
            // original value came back, possibly empty.
            get
            {
                if (_angleForAdvancedPanelParameter == null && SimpleSymbolDefinition != null)
                {
                    string sOrigianlAngleValue = string.Empty;
                    string sOriginalAngleControlValue = string.Empty;
                    string sUsageName=string.Empty;
                    GetOrigianlAngleData(ref sUsageName, ref sOrigianlAngleValue, ref sOriginalAngleControlValue);
                    if (string.IsNullOrEmpty(sUsageName))
                    {
                        _angleForAdvancedPanelParameter = new SymbolParameterViewModel(
                            this,
                            SimpleSymbolDefinition,
                            sOrigianlAngleValue,
                            this.GetZeroString());
                    }
                    else
                    {
                        _angleForAdvancedPanelParameter
                        = new SymbolParameterForceOverrideViewModel(
                            this,
                            this.SimpleSymbolDefinition,
                            sOrigianlAngleValue,
                            this.GetZeroString(),
                            sUsageName+ ".Angle"
                            );
                    }
                }
                // Reached when there is no simple definition. It creates a definition-less String
                // parameter holding zero, so bindings always get an object.
                if (_angleForAdvancedPanelParameter == null)
                {
                    //create default angle parameter
                    _angleForAdvancedPanelParameter
                    = new SymbolParameterViewModel(
                        this,
                        null,
                        this.GetZeroString(),
                        this.GetZeroString(),
                        DataType.String
                        );
                }
                return _angleForAdvancedPanelParameter;
            }
        }
        /// <summary>
        /// get or set angle for basic panel
        /// </summary>
        public SymbolParameterViewModel AngleParameter
        {
            // Unlike the advanced-panel angle, both branches create a plain parameter, even when a
            // usage name is found, so this one never force-overrides the definition.
            get
            {
                if (_angleParameter == null && SimpleSymbolDefinition != null)
                {
                    string sOrigianlAngleValue = string.Empty;
                    string sOriginalAngleControlValue = string.Empty;
                    string sUsageName = string.Empty;
                    GetOrigianlAngleData(ref sUsageName, ref sOrigianlAngleValue, ref sOriginalAngleControlValue);
                    _angleParameter = new SymbolParameterViewModel(
                        this, SimpleSymbolDefinition, sOrigianlAngleValue, this.GetZeroString());
                }
                if (_angleParameter == null)
                {
                    //create default angle parameter
                    _angleParameter
                    = new SymbolParameterViewModel(
                        this,
                        null,
                        this.GetZeroString(),
                        this.GetZeroString(),
                        DataType.String
                        );
                }
                return _angleParameter;
            }
        }
        /// <summary>
        /// get the clippingcontrol original value
        /// </summary>
        string ClippingControlOriginalValue
        {
            // Returns the clipping control of the current area usage, or null without one.
            get
            {
                if (AreaUsage != null)
                {
                    return AreaUsage.ClippingControl;
                }
                return null;
            }
        }
        /// <summary>
        /// get the origin control parameter
        /// </summary>
        public SymbolParameterViewModel OriginControlParameter
        {
            get
            {
                // Bound to "AreaUsage.OriginControl" as a String with the quoted default 'Global'
                // and no scale. Without an area usage, it is a plain parameter with the same
                // default.
                if (_originControlParameter == null)
                {
                    if (SimpleSymbolDefinition != null && AreaUsage != null)
                    {
                        _originControlParameter = new SymbolParameterForceOverrideViewModel(
                        this, SimpleSymbolDefinition, OriginControlOriginalValue, "'Global'",
                        "AreaUsage.OriginControl", DataType.String, null);
                    }
                    else
                    {
                        _originControlParameter = new SymbolParameterViewModel(
                            this, SimpleSymbolDefinition, null, "'Global'", null);
                    }
                }
                return _originControlParameter;
            }
        }
        string OriginControlOriginalValue
        {
            get
            {
                if (AreaUsage != null)
                {
                    return AreaUsage.OriginControl;
                }
                return null;
            }
        }

        /// <summary>
        /// get the insertionoffsetx
        /// </summary>
        public SymbolParameterViewModel InsertionOffsetXParameter
        {
            // Belongs to the instance itself rather than to a simple definition, so it is built
            // with a null definition, the identifier "InsertionOffsetX", type Real, default "0"
            // and no scale. Only NotifyUnitChange updates it afterwards.
            get
            {
                if (_insertionOffsetXParameter == null)
                {
                    //since this value will try to override all the symboldefinition
                    //this may not want to see happen
                    _insertionOffsetXParameter = new SymbolParameterViewModel(
                        this,
                        null,
                        _instance.InsertionOffsetX,
                        "0",
                        DataType.Real,
                        "InsertionOffsetX",
                        null);
                    _insertionOffsetXParameter.ParameterName = Resource.InsertionOffsetXParameterName;
                }
                return _insertionOffsetXParameter;
            }
        }
        /// <summary>
        /// get the insertiony offset
        /// </summary>
        public SymbolParameterViewModel InsertionOffsetYParameter
        {
            get
            {
                // Same construction as the X offset, for the instance's InsertionOffsetY.
                if (_insertionOffsetYParameter == null)
                {
                    //since this value will try to override all the symboldefinition
                    //this may not want to see happen
                    _insertionOffsetYParameter = new SymbolParameterViewModel(
                        this,
                        null,
                        _instance.InsertionOffsetY,
                        "0",
                        DataType.Real,
                        "InsertionOffsetY",
                        null);

                    _insertionOffsetYParameter.ParameterName = Resource.InsertionOffsetYParameterName;
                }
                return _insertionOffsetYParameter;
            }
        }
        /// <summary>
        /// get the position algorithem
        /// </summary>
        public SymbolParameterViewModel PositioningAlgorithmParameter
        {
            get
            {
                // Instance-level String parameter with an empty default. It is read by both
                // positioning switches and written with the quoted algorithm names.
                if (_positioningAlgorithmParameter == null)
                {
                    _positioningAlgorithmParameter = new SymbolParameterViewModel(
                        this, null, _instance.PositioningAlgorithm, string.Empty, DataType.String, "PositioningAlgorithm", null);
                }
                return _positioningAlgorithmParameter;
            }
        }

        public SymbolParameterViewModel PointOriginOffsetXParameter
        {
            get
            {
                // Built over the point usage's OriginOffsetX, or zero without a point usage. It
                // takes no scale, and the placement calculation reads its raw value as the
                // symbol's centre.
                if (_pointOriginOffsetXParameter == null)
                {
                    _pointOriginOffsetXParameter = new SymbolParameterViewModel(
                        this, SimpleSymbolDefinition,
                        PointOriginOffsetXValue, 
                        this.GetZeroString(),
                        null);
                }
                return _pointOriginOffsetXParameter;
            }
        }
        /// <summary>
        /// Falls back to the zero string rather than null, so the IsDouble check in the placement
        /// code sees a number.
        /// </summary>
        string PointOriginOffsetXValue
        {
            get
            {
                if (PointUsage != null)
                {
                    return PointUsage.OriginOffsetX;
                }
                return this.GetZeroString();
            }
        }
        public SymbolParameterViewModel _pointOriginOffsetXParameter;
        public SymbolParameterViewModel _pointOriginOffsetYParameter;
        public SymbolParameterViewModel PointOriginOffsetYParameter
        {
            get
            {
                // Y counterpart, built from PointUsage.OriginOffsetY the same way.
                if (_pointOriginOffsetYParameter == null)
                {
                    _pointOriginOffsetYParameter = new SymbolParameterViewModel(
                        this, SimpleSymbolDefinition,
                        PointOriginOffsetYValue,
                        this.GetZeroString(),
                        null);
                }
                return _pointOriginOffsetYParameter;
            }
        }
        string PointOriginOffsetYValue
        {
            get
            {
                if (PointUsage != null)
                {
                    return PointUsage.OriginOffsetY;
                }
                return this.GetZeroString();
            }
        }

        public bool IsPositioningAlgorithmEightSurrounding
        {
            get
            {
                // Getter: only an explicit 'Default' (ignoring case) reads false. Empty,
                // expression, 'EightSurrounding' and any other text, such as 'PathLabels', all
                // read true.
                if (string.IsNullOrEmpty(PositioningAlgorithmParameter.ValueParameter))
                {
                    return true;
                }
                //in case the user filled expression
                if(PositioningAlgorithmParameter.IsExpression)
                {
                    return true;
                }
                if (PositioningAlgorithmParameter.ValueParameter.Equals(EightSurroundingString, StringComparison.OrdinalIgnoreCase))
                {
                    return true;
                }
                if (PositioningAlgorithmParameter.ValueParameter.Equals(DefaultString, StringComparison.OrdinalIgnoreCase))
                {
                    return false;
                }
                return true;
            }
            // The setter has no equality check. Every assignment forces the label flags and
            // recomputes the insertion offsets.
            set
            {

                //pathlabels parameter for "PositioningAlgorithm" will be ignored when the geometry is not line string
                int key = this.SuppressUpdateView();
                IsDrawLast = this.GetTrueString();
                IsAddToExclusionRegion = this.GetTrueString();
                IsCheckExclusionRegion = this.GetTrueString();
                if (value)
                {
                    // Eight-surrounding placement starts from the anchor, so both insertion
                    // offsets are reset to zero.
                    PositioningAlgorithmParameter.ValueParameter = EightSurroundingString;
                    InsertionOffsetXParameter.ValueWithScaleAndUnit = this.GetZeroString();
                    InsertionOffsetYParameter.ValueWithScaleAndUnit = this.GetZeroString();
                }
                else
                {
                    // With 'Default', this symbol is moved below the combined footprint of the
                    // rule's other symbols. The footprint is the union of their rectangles, each
                    // centred at its point origin offset, scaled, then shifted by its insertion
                    // offset.
                    PositioningAlgorithmParameter.ValueParameter = DefaultString;
                    if (CompositeRuleViewModel != null)
                    {
                        // Starting the union from a zero-size rectangle at the origin makes the
                        // result always include the point (0,0).
                        RectangleF originRect = new RectangleF(0, 0, 0, 0);


                        foreach (SymbolInstanceViewModel symbolIns in CompositeRuleViewModel.Symbols)
                        {
                            // This symbol is excluded, so its own old offset does not push it
                            // further away.
                            if (symbolIns == this)
                            {
                                continue;
                            }
                            double widthIns;
                            double heightIns;
                            // Size here includes font height, line weight and rotation. See
                            // GetInstanceSizeEx.
                            symbolIns.GetInstanceSizeEx(out widthIns, out heightIns);

                            double originOffsetX = 0;
                            double originOffsetY = 0;
                            if (symbolIns.PointOriginOffsetXParameter.ValueParameter.IsDouble())
                            {
                                originOffsetX = symbolIns.PointOriginOffsetXParameter.ValueParameter.ToDouble();
                            }
                            if (symbolIns.PointOriginOffsetYParameter.ValueParameter.IsDouble())
                            {
                                originOffsetY = symbolIns.PointOriginOffsetYParameter.ValueParameter.ToDouble();
                            }
                          // newRectangleF treats the origin offset as the rectangle's centre. For
                          // example, an offset of (0,0) with size 10 by 4 gives (-5,-2,10,4).
                          RectangleF  rectIns=newRectangleF( originOffsetX, originOffsetY, widthIns,heightIns);

                            
                            double scaleX = 1;
                            double scaleY = 1;
                              if(symbolIns.ScaleXForSymbolInstance.IsDouble())
                              {
                                  scaleX = symbolIns.ScaleXForSymbolInstance.ToDouble();
                              }
                              if (symbolIns.ScaleYForSymbolInstance.IsDouble())
                              {
                                  scaleY = symbolIns.ScaleYForSymbolInstance.ToDouble();
                              }
                              // RectScale scales the position as well as the size, so an
                              // off-centre symbol moves outward as it grows.
                              rectIns = RectScale(rectIns, scaleX, scaleY);

                            double insoffsetX = 0;
                            if(symbolIns.InsertionOffsetXParameter.ValueParameter.IsDouble())
                            {
                                insoffsetX = symbolIns.InsertionOffsetXParameter.ValueParameter.ToDouble();
                            }

                            double insoffsetY = 0;
                            if(symbolIns.InsertionOffsetYParameter.ValueParameter.IsDouble())
                            {
                                insoffsetY = symbolIns.InsertionOffsetYParameter.ValueParameter.ToDouble();
                            }
                            // Offsets that are expressions or otherwise not numbers count as zero
                            // here.
                            rectIns=RectOffset(rectIns, (float)insoffsetX,(float)insoffsetY);

                             originRect=RectangleF.Union(originRect,rectIns);
                            
                        }
                        {
                            double scaleX = 1;
                            double scaleY = 1;
                            if (ScaleXForSymbolInstance.IsDouble())
                            {
                                scaleX = ScaleXForSymbolInstance.ToDouble();
                            }
                            if (ScaleYForSymbolInstance.IsDouble())
                            {
                                scaleY = ScaleYForSymbolInstance.ToDouble();
                            }
                            {
                                double width;
                                double height;
                                GetInstanceSizeEx(out width, out height);
                                // Non-text symbols move by half their own scaled size plus one
                                // unit. Text labels move by their full size plus one unit.
                                double ratio=0.5;
                                if(IsTextLabel)
                                {
                                    ratio=1;
                                }

                                // Example: this symbol is 10 by 4 at scale 1 and is not a text
                                // label, so the union shifts by (6, 3), that is 10*0.5+1 and
                                // 4*0.5+1.
                                originRect = RectOffset(originRect, (float)( width *scaleX * ratio+1), (float)( height * scaleY*ratio+1));

                                //display unit to inner unit
                               double scale= Autodesk.Gis.Utility.LengthConversion.MetersToUnit(
                                 Unit,0.001
                                  );     
                                  // MetersToUnit converts 0.001 metres into the rule's unit,
                                  // giving 1 for millimetres and 0.1 for centimetres. The whole
                                  // rectangle is multiplied by that factor.
                                  originRect = RectScale(originRect, (float)scale,(float)scale);


                                // The symbol stays horizontally on the anchor. Vertically it is
                                // placed at minus the rectangle's Bottom. For example, Y=-2 with
                                // height 10 gives Bottom 8 and an offset of "-8".
                                InsertionOffsetXParameter.ValueWithScaleAndUnit
                                    = this.GetZeroString();
                                InsertionOffsetYParameter.ValueWithScaleAndUnit 
                                    = (0-originRect.Bottom ).ToString(DoubleValueFormat);
                            }
                        }
                    }
                }
                // Alignment editability depends on the algorithm for labels, so both alignment
                // flags are re-announced with the algorithm.
                OnPropertyChanged("IsPositioningAlgorithmEightSurrounding");

                
                OnPropertyChanged("IsVerticalAlignmentEditable");
                OnPropertyChanged("IsHorizontalAlignmentEditable");
                // Matches the SuppressUpdateView call at the top of the setter. For a nested
                // caller the key is 0 and nothing is released here.
                ActivateUpdateView(key);
            }
        }

        /// <summary>
        /// Starts from preview extents and adjusts for the symbol kind. Text symbols and labels are
        /// scaled by font height over 4, so a font height of 8 doubles both sides. Image symbols
        /// use the image angle. Other symbols add positive line weight and use the point angle.
        /// Finally the rotated bounding box is applied.
        /// </summary>
        void GetInstanceSizeEx(out double width,out double height )
        {
            GetInstanceSize(out width,out height);
            if(IsTextSymbol ||IsTextLabel)
            {
                if(FontHeight.ValueParameter.IsDouble())
                {
                    // 4 is also the default value this class gives FontHeight, so a default-height
                    // text keeps its preview size.
                    double scale=FontHeight.ValueParameter.ToDouble()/4;//font height=4;
                    width =width*scale;
                    height =height *scale;
                }
            }

            //consider line weight ,rotation

            float angle=0;
            if(IsTextSymbol || IsTextLabel)
            {
                if(AngleForText.IsDouble())
                {
                    angle+=( float)AngleForText.ToDouble();
                }
            }
            else if(IsImageSymbol)
            {
                if(AngleForImage.IsDouble())
                {
                     angle=( float)AngleForImage.ToDouble();
                }
            }
            else
            {
                if(LineWeight.ValueParameter.IsDouble())
                {
                    double lineWeight=LineWeight.ValueParameter.ToDouble();
                    // A zero, negative or non-numeric weight leaves the size unchanged. A positive
                    // weight is added once to each side.
                    if(lineWeight>0)
                    {
                        width =width+lineWeight;
                        height =height+lineWeight;
                    }
                }
                if(PointAngle.IsDouble())
                {
                    angle=( float)PointAngle.ToDouble();
                }
            }

            //rotate 
            RotateExtend(ref width ,ref height,angle);

           
        }
        /// <summary>
        /// Rotates three corners of the rectangle from (0,0) to (width,height) about the origin and
        /// takes the axis-aligned box around them and the origin. For example, 10 by 4 at 90
        /// degrees becomes about 4 by 10, and 10 by 10 at 45 degrees becomes about 14.14 square.
        /// </summary>
        private void RotateExtend(ref double width, ref double height, double rotation)
        {
            PointF p3 = RotatePointF(new PointF(0, 0), new PointF((float)width, (float)height), rotation);
            PointF p2 = RotatePointF(new PointF(0, 0), new PointF((float)width, 0), rotation);
            PointF p4 = RotatePointF(new PointF(0, 0), new PointF(0, (float)height), rotation);
            float xMin = Math.Min(Math.Min(p3.X, p2.X), Math.Min(p4.X, 0));
            float xMax = Math.Max(Math.Max(p3.X, p2.X), Math.Max(p4.X, 0));
            width = xMax - xMin;
            float yMin = Math.Min(Math.Min(p3.Y, p2.Y), Math.Min(p4.Y, 0));
            float yMax = Math.Max(Math.Max(p3.Y, p2.Y), Math.Max(p4.Y, 0));
            height = yMax - yMin;        
        }

        /// <summary>
        /// rotate
        /// </summary>
        /// <param name="center"></param>
        /// <param name="point"></param>
        /// <param name="angle"></param>
        /// <returns></returns>
        private PointF RotatePointF(PointF center, PointF point, double angle)
        {
            // A fresh Matrix is created for each call and disposed when the call ends.
            using (Matrix matrix = new Matrix())
            {
                // Matrix.Rotate takes degrees, so the angle strings handled here are treated as
                // degrees.
                matrix.Rotate((float)angle);
                PointF[] points = new PointF[] {new PointF(point.X-center.X,point.Y-center.Y)};
                matrix.TransformPoints(points);
                return new PointF(center.X + points[0].X, center.Y + points[0].Y);            
            }
        }


        /// <summary>
        /// Returns the input unchanged when EqualsZero reports both offsets as zero. Otherwise it
        /// moves the position and keeps the size.
        /// </summary>
        private RectangleF RectOffset(RectangleF rect, double offsetX, double offsetY)
        {
            if(offsetX.EqualsZero() && offsetY.EqualsZero())
            {
                return rect;
            }
            return new RectangleF(rect.X + (float)offsetX, rect.Y + (float)offsetY, rect.Width, rect.Height);
        }
        /// <summary>
        /// Returns the input unchanged at scale 1 on both axes. Otherwise position and size are
        /// multiplied, so (2,3,4,5) scaled by 2 becomes (4,6,8,10).
        /// </summary>
        private RectangleF RectScale(RectangleF rect, double scaleX, double scaleY)
        {
            if (scaleX.EqualsEx(1) && scaleY.EqualsEx(1))
            {
                return rect;
            }
            return new RectangleF(rect.X * (float)scaleX, rect.Y * (float)scaleY, rect.Width * (float)scaleX, rect.Height * (float)scaleY);
        }
        /// <summary>
        /// Builds a rectangle from a centre point rather than a corner, converting each value to
        /// float.
        /// </summary>
        private RectangleF newRectangleF(double centerX,double centerY,double width,double height)
        {
            return new RectangleF((float)( centerX-width/2), (float)(centerY-height/2), (float)width, (float)height);
        }

        /// <summary>
        ///lin join setting
        /// </summary>
        public SymbolParameterViewModel LineJoinParameter
        {
            get
            {
                // Original value comes from the first Path graphic, with a quoted 'Round' default.
                // Later paths in the same definition are not consulted.
                if (_lineJoinParameter == null)
                {
                    _lineJoinParameter = new SymbolParameterViewModel(this,
                        SimpleSymbolDefinition,
                        LineJoinOriginalValue, 
                        "'Round'");
                }
                return _lineJoinParameter;
            }
        }
        private string LineJoinOriginalValue
        {
            get
            {
                
                if (SimpleSymbolDefinition != null && SimpleSymbolDefinition.Graphics != null)
                {
                    // The loop returns at the first Path, so the join or cap of any later path is
                    // ignored.
                    foreach (GraphicBase g in SimpleSymbolDefinition.Graphics.GraphicBases)
                    {
                        if (g is Path)
                        {
                            Path path = g as Path;
                            return path.LineJoin;
                        }
                    }
                }
                return string.Empty;
            }
        }
        /// <summary>
        ///Line cap setting
        /// </summary>
        public SymbolParameterViewModel LineCapParameter
        {
            get
            {
                // Same approach as the line join: first Path's LineCap, with a quoted 'Round'
                // default.
                if (_lineCapParameter == null)
                {
                    _lineCapParameter = new SymbolParameterViewModel(this,
                        SimpleSymbolDefinition,
                        LineCapOriginalValue,
                        "'Round'");
                }
                return _lineCapParameter;
            }
        }

        string LineCapOriginalValue
        {
            get
            {

                if (SimpleSymbolDefinition != null && SimpleSymbolDefinition.Graphics != null)
                {
                    foreach (GraphicBase g in SimpleSymbolDefinition.Graphics.GraphicBases)
                    {
                        if (g is Path)
                        {
                            Path path = g as Path;
                            return path.LineCap;
                        }
                    }

                }
                return string.Empty;
            }
        }

        /// <summary>
        /// vertex control setting
        /// when the geometry is not line string, the vertex control setting will very be ignored
        /// </summary>
        public SymbolParameterViewModel VertexControlParameter
        {
            get
            {
                // Force-override on "LineUsage.VertexControl" when the definition has a line
                // usage. Otherwise it is a plain parameter. Both use the quoted 'OverlapWrap'
                // default and the same original value.
                if (_vertexControlParameter == null)
                {
                    if (SimpleSymbolDefinition != null && LineUsage != null)
                    {
                        _vertexControlParameter = new SymbolParameterForceOverrideViewModel(
                            this, SimpleSymbolDefinition, VertexControlOriginalValue, "'OverlapWrap'",
                            "LineUsage.VertexControl", DataType.String, null);
                    }
                    else
                    {
                        _vertexControlParameter = new SymbolParameterViewModel(
                            this, SimpleSymbolDefinition, VertexControlOriginalValue, "'OverlapWrap'");
                    }
                }
                return _vertexControlParameter;
            }
        }
        private string VertexControlOriginalValue
        {
            get
            {
                if (LineUsage != null)
                {
                    return LineUsage.VertexControl;
                }
                return string.Empty;
            }
        }

        /// <summary>
        /// first select from angle for the angle control parameter of rotation
        /// </summary>
        public bool IsFromAngleForAngleControlParameter
        {
            // Getter: an expression or an empty value reads false. Otherwise the stored value is
            // compared with 'FromAngle', ignoring case.
            get
            {
                //if this is expression, then return false

                if (AngleControlParameter.IsExpression)
                {
                    return false;
                }
                string angleControl = AngleControlParameter.ValueParameter;
                if (string.IsNullOrEmpty(angleControl))
                {
                    return false;
                }

                return string.Compare(angleControl, FromAngle, true) == 0;
            }
            set
            {
                // Assigning false does nothing. Only selecting an option changes the stored value,
                // and both flags are re-announced so the pair stays consistent.
                if (value)
                {
                    AngleControlParameter.ValueParameter = FromAngle;
                    //here do not need to set the other one, since IsFromAngleForAngleControlParameter is bound to another radiobutton
                    OnPropertyChanged("IsFromAngleForAngleControlParameter");
                    OnPropertyChanged("IsFromGeometryForAngleControlParameter");
                }
            }
        }

        /// <summary>
        /// second select from geometry for the angle control parameter of rotation
        /// </summary>
        public bool IsFromGeometryForAngleControlParameter
        {
            // An empty value counts as 'FromGeometry', so with nothing set this reads true while
            // the angle option reads false. The two flags are never true together.
            get
            {
                //if this is expression, then return false

                if (AngleControlParameter.IsExpression)
                {
                    //as the default
                    return false;
                }

                string angleControl = AngleControlParameter.ValueParameter;
                if (string.IsNullOrEmpty(angleControl))
                {
                    //default case
                    return true;
                }

                return string.Compare(angleControl, FromGeometry, true) == 0;

            }
            set
            {
                if (value)
                {
                    // Writes the quoted 'FromGeometry' literal, which is also the default used
                    // when building AngleControlParameter.
                    AngleControlParameter.ValueParameter = FromGeometry;
                    OnPropertyChanged("IsFromAngleForAngleControlParameter");
                    OnPropertyChanged("IsFromGeometryForAngleControlParameter");
                }
            }
        }
        /// <summary>
        /// the angle control, the option will only take effect in the conditional case:
        /// he point usage angle control wll alwyas take effect
        /// and the same to vertex control.
        /// </summary>
        public SymbolParameterViewModel AngleControlParameter
        {
            get
            {
                // Uses the same usage lookup as the angles. With a usage name, the view is bound
                // to "<usage>.AngleControl", for example "LineUsage.AngleControl". Otherwise it is
                // a plain parameter. Both default to 'FromGeometry'.
                if (_angleControlParameter == null && SimpleSymbolDefinition != null)
                {
                    string sOrigianlAngleValue = string.Empty;
                    string sOriginalAngleControlValue = string.Empty;
                    string sUsageName = string.Empty;
                    GetOrigianlAngleData(ref sUsageName, ref sOrigianlAngleValue, ref sOriginalAngleControlValue);
                    if (string.IsNullOrEmpty(sUsageName))
                    {

                        _angleControlParameter = new SymbolParameterViewModel(
                            this,//this
                            SimpleSymbolDefinition,//simple symbol definition
                            sOriginalAngleControlValue,//symbol or default value
                            FromGeometry);//custom value, will not influence with default value
                    }
                    else
                    {
                        //current only able to override the override value, force override the simple symboldefinition
                        //here still have problem to force override because
                        //simple symbol maight not have these property
                        _angleControlParameter
                        = new SymbolParameterForceOverrideViewModel(
                            this,
                            this.SimpleSymbolDefinition,
                            sOriginalAngleControlValue,
                            FromGeometry,
                            sUsageName+".AngleControl"
                            );
                    }
                }
                // Without a simple definition, both the original value and the default are
                // 'FromGeometry'.
                if (_angleControlParameter == null)
                {
                    _angleControlParameter
                        = new SymbolParameterViewModel(
                        this,//this
                        null,//simple symbol definition
                         FromGeometry,//symbol or default value
                        FromGeometry//custom value, will not influence with default value
                        );
                }
                return _angleControlParameter;
            }
        }
        /// <summary>
        /// Returns the ParameterOverrideViewModel which maps to sSimpleSymbolDefinitionName and sParameterIdentifier
        /// </summary>
        /// <param name="sSimpleSymbolDefinitionName">The name of the simple symbol definition.</param>
        /// <param name="sParameterIdentifier">The identifier of the parameter override.</param>
        /// <returns>The matching ParameterOverrideViewModel or null.</returns>
        public ParameterOverrideViewModel GetOverridedParameter(string sSimpleSymbolDefinitionName, string sParameterIdentifier)
        {
            // Linear search that returns the first override matching both names exactly, with
            // case-sensitive Equals. An empty or null identifier returns null at once.
            if (string.IsNullOrEmpty(sParameterIdentifier))
            {
                return null;
            }
            foreach (ParameterOverrideViewModel para in ParameterOverrides)
            {
                if (para.SymbolName.Equals(sSimpleSymbolDefinitionName) && para.ParameterIdentifier.Equals(sParameterIdentifier))
                {
                    return para;
                }
            }
            return null;
        }

        /// <summary>
        /// Get the default value for a defined parameter from the parameter definition.
        /// </summary>
        /// <param name="sParameterIdentifier">The identifier of the parameter.</param>
        /// <returns>The default parameter definition value.</returns>
        public string GetDefalutValueFromParameterDefinition(string sParameterIdentifier)
        {
            // Convenience overload that discards the display name.
            string displayName = string.Empty;
            return GetDefalutValueFromParameterDefinition(sParameterIdentifier, ref displayName);
        }

        /// <summary>
        /// Get the default value for a defined parameter from the parameter definition.
        /// </summary>
        /// <param name="sParameterIdentifier">The identifier of the parameter.</param>
        /// <param name="parameterDisplayName">
        /// Out: The display name of the parameter.
        /// </param>
        /// <returns>
        /// The default parameter definition value.
        /// </returns>
        public string GetDefalutValueFromParameterDefinition(string sParameterIdentifier, ref string parameterDisplayName)
        {
            // Searches the parameter definitions of the current simple definition by exact
            // identifier. The display name is written only when it is non-empty, so the caller's
            // value otherwise survives. The result is null when there is no definition or no
            // match.
            SimpleSymbolDefinition simpleDef = SimpleSymbolDefinition;
            if (simpleDef != null)
            {
                foreach (Parameter para in simpleDef.ParameterDefinition.Parameters)
                {
                    if (para.Identifier == sParameterIdentifier)
                    {
                        if (!string.IsNullOrEmpty(para.DisplayName))
                        {
                            parameterDisplayName = para.DisplayName;
                        }

                        return para.DefaultValue;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// get the collection of override
        /// </summary>
        public ObservableCollection<ParameterOverrideViewModel> ParameterOverrides
        {
            get { return _parameterOverrides; }
        }

        /// <summary>
        /// check the overlap rule 
        /// </summary>
        public string IsCheckExclusionRegion
        {
            get 
            {

                // An unset value reads as the false string, so callers never see null or empty.
                if (string.IsNullOrEmpty(Instance.CheckExclusionRegion))
                {
                    return this.GetFalseString();
                }
                return Instance.CheckExclusionRegion.Trim(); 
            }
            // The setter compares trimmed values ignoring case, so "True" replacing "true" is not
            // a change. The trimmed text is what gets stored. This applies equally to the two
            // flags below.
            set
            {
                string strExist = IsCheckExclusionRegion;
                if (!strExist.Equals(value.Trim(), StringComparison.OrdinalIgnoreCase))
                {
                    Instance.CheckExclusionRegion = value.Trim();
                    OnPropertyChanged("IsCheckExclusionRegion");
                }
            }
        }
        /// <summary>
        ///when checked, this prevent the symbol from overlapping with symbols that draw earlier
        /// but have unchecked this value.
        /// </summary>
        public string IsAddToExclusionRegion
        {
            get 
            {
                // Same pattern as the check flag: unset reads as false, and the stored text is
                // trimmed.
                if (string.IsNullOrEmpty(Instance.AddToExclusionRegion))
                {
                    return this.GetFalseString();
                }
                return Instance.AddToExclusionRegion.Trim();
            }
            set
            {
                string strExist = IsAddToExclusionRegion;
                if (!strExist.Equals(value.Trim(), StringComparison.OrdinalIgnoreCase))
                {
                    Instance.AddToExclusionRegion = value.Trim();
                    OnPropertyChanged("IsAddToExclusionRegion");
                }
            }
        }
        /// <summary>
        ///itf this is checked , it means that this symbol need to be drawn last. or it can not be
        /// </summary>
        public string IsDrawLast
        {
            get
            {
                // DrawLast also drives IsLabel. Setting it to the true string turns this symbol
                // into a label for every kind test below.
                if (string.IsNullOrEmpty(Instance.DrawLast))
                {
                    return this.GetFalseString();
                }
                return Instance.DrawLast.Trim();
            }
            set
            {
                string strExist = IsDrawLast;
                if (!strExist.Equals(value.Trim(), StringComparison.OrdinalIgnoreCase))
                {
                    Instance.DrawLast = value.Trim();

                    OnPropertyChanged("IsDrawLast");
                }
            }
        }
        /// <summary>
        /// check if this symbol is label or not
        /// </summary>
        public bool IsLabel
        {
            get
            {
                // An instance counts as a label exactly when DrawLast holds true, ignoring case. A
                // null DrawLast is not a label.
                return string.Equals(Instance.DrawLast, this.GetTrueString(), StringComparison.OrdinalIgnoreCase);
            }
        }
        /// <summary>
        /// chek if this symbol is text label or not
        /// </summary>
        public bool IsTextLabel
        {
            // A text label is a label whose definition has exactly one graphic, and that graphic
            // is a Text. A label with text plus a frame path is not one.
            get
            {
                if(!IsLabel)
                {
                    return false;
                }
                if(SimpleSymbolDefinition==null)
                {
                    return false;
                }
                if(SimpleSymbolDefinition.Graphics != null && SimpleSymbolDefinition.Graphics.GraphicBases.Count > 0)
                {
                    if(SimpleSymbolDefinition.Graphics.GraphicBases.Count !=1)
                    {
                        return false;
                    }
                    Text text = SimpleSymbolDefinition.Graphics.GraphicBases[0] as Text;
                    if (text == null)
                    {
                        return false; 
                    }
                    return true;
                }
                return false;
            }
        }
        /// <summary>
        /// check if this is point symbol only
        /// </summary>
        public bool IsNonTextPointSymbol
        {
            get
            {
                // Labels never count. Without a simple definition, the answer follows the rule's
                // geometry being Point. With one, only the first graphic matters: anything other
                // than Text qualifies. No graphics reads false.
                if (IsLabel)
                {
                    return false;
                }
                if (SimpleSymbolDefinition == null)
                {
                    if(CompositeRuleViewModel!=null)
                    {
                        if(CompositeRuleViewModel.GeometryContextType==GeometryContextType.Point)
                        {
                            return true;
                        }
                    }
                    return false;
                }
                if (SimpleSymbolDefinition.Graphics != null && SimpleSymbolDefinition.Graphics.GraphicBases.Count > 0)
                {
                    Text text = SimpleSymbolDefinition.Graphics.GraphicBases[0] as Text;
                    if (text != null)
                    {
                        return false;
                    }
                    return true;
                }
                return false;
            }
        }
        /// <summary>
        /// check the symbol is of annotation type
        /// </summary>
        public bool IsAnnotationSymbol
        {
            // A non-label with exactly one Text graphic whose trimmed Content and Markup both
            // start with "%", meaning both are parameter references rather than literal text.
            get
            {
                if (IsLabel)
                {
                    return false;
                }

                if (SimpleSymbolDefinition == null)
                {
                    return false;
                }

                if (SimpleSymbolDefinition.Graphics != null && SimpleSymbolDefinition.Graphics.GraphicBases.Count > 0)
                {
                    if (SimpleSymbolDefinition.Graphics.GraphicBases.Count != 1)
                    {
                        return false;
                    }
                    Text text = SimpleSymbolDefinition.Graphics.GraphicBases[0] as Text;
                    if (text == null)
                    {
                        return false; 
                    }
                    return text.Content.Trim().StartsWith("%") && text.Markup.Trim().StartsWith("%");
                }
                return false;
            }
        }
        /// <summary>
        /// check if this is text symbol
        /// </summary>
        public bool IsTextSymbol
        {
            // Unlike IsTextLabel, the number of graphics is not checked. A first graphic of Text
            // is enough.
            get
            {
                if (IsLabel)
                {
                    return false;
                }

                if (SimpleSymbolDefinition == null)
                {
                    return false;
                }

                if (SimpleSymbolDefinition.Graphics != null && SimpleSymbolDefinition.Graphics.GraphicBases.Count > 0)
                {
                    Text text = SimpleSymbolDefinition.Graphics.GraphicBases[0] as Text;
                    if (text == null)
                    {
                        return false;
                    }
                    return true;
                }
                return false;
            }
        }

        /// <summary>
        /// check it is image symbol or not
        /// </summary>
        public bool IsImageSymbol
        {
            // No label check here, so a label made of a single image also reads true.
            get
            {
                if (SimpleSymbolDefinition == null)
                {
                    return false;
                }

                if (SimpleSymbolDefinition.Graphics != null && SimpleSymbolDefinition.Graphics.GraphicBases.Count > 0)
                {
                    if (SimpleSymbolDefinition.Graphics.GraphicBases.Count != 1)
                    {
                        return false;
                    }
                    if (!(SimpleSymbolDefinition.Graphics.GraphicBases[0] is Image))
                    {
                        return false;
                    }
                    return true;
                }
                return false;
            }
        }
        /// <summary>
        /// check if it is symbol label or not
        /// </summary>
        public bool IsSymbolLabel
        {
            get
            {
                // A label that is not a text label, such as one drawn from paths or images.
                return IsLabel && !IsTextLabel;
            }
        }
        /// <summary>
        ///  check if it is point symbol or not
        /// </summary>
        public bool IsPointSymbol
        {
            get
            {
                // Symbol labels count as point symbols. Otherwise an explicit usage decides, and
                // an Unspecified usage falls back to whether a PointUsage exists.
                if (IsSymbolLabel)
                {
                    return true;
                }
                if (_instance.UsageContext == UsageContextType.Unspecified)
                {
                    return (PointUsage != null);
                }
                else
                {
                    return _instance.UsageContext == UsageContextType.Point;
                }
            }
        }
        /// <summary>
        /// check it is line symbol or not
        /// </summary>
        public bool IsLineSymbol
        {
            get
            {
                // Symbol labels are never line symbols, even when the definition carries a
                // LineUsage.
                if (IsSymbolLabel)
                {
                    return false;
                }
                if (_instance.UsageContext == UsageContextType.Unspecified)
                {
                    return (LineUsage != null);
                }
                else
                {
                    return _instance.UsageContext == UsageContextType.Line;
                }
            }
        }
        /// <summary>
        /// check it is area symbol or not
        /// </summary>
        public bool IsAreaSymbol
        {
            get
            {
                // Same rule as the line test, with AreaUsage.
                if (IsSymbolLabel)
                {
                    return false;
                }
                if (_instance.UsageContext == UsageContextType.Unspecified)
                {
                    return (AreaUsage != null);
                }
                else
                {
                    return _instance.UsageContext == UsageContextType.Area;
                }
            }
        }

        /// <summary>
        /// get the line usage
        /// </summary>
        public virtual LineUsage LineUsage
        {
            // Getter: prefers the inline definition's usage. Otherwise it takes the first child's,
            // and because children were inserted at the front, that is the last symbol or graphic
            // added. Returns null with neither. The point and area usages below follow the same
            // lookup.
            get
            {
                if (_instance != null)
                {
                    SimpleSymbolDefinition simpleSymbolDefinition = _instance.SimpleSymbolDefinition;
                    if (simpleSymbolDefinition != null)
                    {
                        return simpleSymbolDefinition.LineUsage;
                    }
                    else if (SubSymbolDefinitions.Count > 0)
                    {
                        return SubSymbolDefinitions[0].LineUsage;
                    }
                }
                return null;
            }
        }
        /// <summary>
        /// get the point usage
        /// </summary>
        public virtual PointUsage PointUsage
        {
            get
            {
                if (_instance != null)
                {
                    SimpleSymbolDefinition simpleSymbolDefinition = _instance.SimpleSymbolDefinition;
                    if (simpleSymbolDefinition != null)
                    {
                        return simpleSymbolDefinition.PointUsage;
                    }
                    else if (SubSymbolDefinitions.Count > 0)
                    {
                        return SubSymbolDefinitions[0].PointUsage;
                    }
                }
                return null;
            }
        }
        /// <summary>
        /// get the area usage
        /// </summary>
        public virtual AreaUsage AreaUsage
        {
            get
            {
                if (_instance != null)
                {
                    SimpleSymbolDefinition simpleSymbolDefinition = _instance.SimpleSymbolDefinition;
                    if (simpleSymbolDefinition != null)
                    {
                        return simpleSymbolDefinition.AreaUsage;
                    }
                    else if (SubSymbolDefinitions.Count > 0)
                    {
                        return SubSymbolDefinitions[0].AreaUsage;
                    }
                }
                return null;
            }
        }
        /// <summary>
        /// check if this symbol is the line border part of a polygon
        /// </summary>
        public bool IsPolygonBorderLine
        {
            get
            {
                // Only polygon geometries qualify. An explicit Line usage reads true, and any
                // other explicit usage reads false. With Unspecified usage, the definition
                // decides: any compound member with a LineUsage, or an inline simple definition
                // with one. A referenced-only definition reads false.
                if (GeometryContext == GeometryContextType.Polygon)
                {
                    if (_instance.UsageContext == UsageContextType.Line)
                    {
                        return true;
                    }
                    else if (_instance.UsageContext != UsageContextType.Unspecified)
                    {
                        return false;
                    }
                    else if (_instance.CompoundSymbolDefinition != null && _instance.CompoundSymbolDefinition.SimpleSymbols != null)
                    {
                        // Members whose SimpleSymbolDefinition is null are skipped rather than
                        // counted.
                        IEnumerable<SimpleSymbol> lineUsageDef = from simpleDef in _instance.CompoundSymbolDefinition.SimpleSymbols
                                                                 where simpleDef.SimpleSymbolDefinition != null
                                                                 && null != simpleDef.SimpleSymbolDefinition.LineUsage
                                                                 select simpleDef;
                        return (lineUsageDef.Count() > 0);
                    }
                    else if (_instance.SimpleSymbolDefinition != null)
                    {
                        return (null != _instance.SimpleSymbolDefinition.LineUsage); 
                    }
                }
                return false;
            }
        }

        SpecificParameterViewModel _FillColor;
        public SpecificParameterViewModel FillColor
        {
            get
            {
                if (_FillColor == null)
                {
                    // Resolved by data type rather than by a fixed parameter name. The third
                    // argument is the default colour string used when nothing supplies one.
                    _FillColor = new SpecificParameterViewModel(this, DataType.FillColor, "0x00FFFFFF");
                }
                return _FillColor;
            }
        }

        /// <summary>
        /// the alpha value of fill color.
        /// </summary>
        public byte FillColorAlphaValue
        {
            get
            {
                // Getter: reads the alpha byte of the first FillColor override once
                // IsFillColorNotExpression has confirmed it parses. It reads 0 when there is no
                // such override or the value is an expression.
                if (IsFillColorNotExpression)
                {
                    IEnumerable<ParameterOverrideViewModel> fillColors = from p
                                                                      in this.ParameterOverrides
                                                                      where p.DataType == DataType.FillColor
                                                                      select p;
                    StringToColorConverter convert = new StringToColorConverter();
                    System.Drawing.Color color
                        = DataConversion.StringToColor(fillColors.First<ParameterOverrideViewModel>().Value);
                    return color.A;
                }


                return 0;
            }
            set
            {
                // Setter: rewrites every FillColor override that parses to a non-empty colour,
                // replacing only its alpha. For example, alpha 128 keeps the red, green and blue
                // of each colour. Overrides that do not parse are left as they are.
                if (IsFillColorNotExpression)
                {
                    IEnumerable<ParameterOverrideViewModel> fillColors = from p
                                                                      in this.ParameterOverrides
                                                                      where p.DataType == DataType.FillColor
                                                                      select p;
                    StringToColorConverter convert = new StringToColorConverter();
                    foreach (ParameterOverrideViewModel item in fillColors)
                    {
                        System.Drawing.Color color = DataConversion.StringToColor(item.Value);
                        if (color == System.Drawing.Color.Empty)
                        {
                            continue;
                        }
                        System.Drawing.Color colorNew = System.Drawing.Color.FromArgb(value, color.R, color.G, color.B);
                        string colorString= DataConversion.ColorToString(colorNew);
                        item.Value = colorString;
                    }
                }
            }
        }

        public bool IsFillColorNotExpression
        {
            // True only when at least one FillColor override exists and the first one converts to
            // a non-empty colour. A conversion that throws or yields Color.Empty reads false.
            get
            {
                IEnumerable<ParameterOverrideViewModel> fillColors = from p
                                                                  in this.ParameterOverrides
                                                                  where p.DataType == DataType.FillColor
                                                                  select p;

                if (fillColors.Count() == 0)
                {
                    return false;
                }
                StringToColorConverter convert = new StringToColorConverter();
                try
                {
                    System.Drawing.Color color
                       = DataConversion.StringToColor(fillColors.First<ParameterOverrideViewModel>().Value);
                    return !(color == System.Drawing.Color.Empty);
                }
                catch
                {
                    return false;
                }
            }
        }
        SpecificParameterViewModel _LineColor;
        public SpecificParameterViewModel LineColor
        {
            get
            {
                if (_LineColor == null)
                {
                    // Line colour resolved by data type, with its own default colour string.
                    _LineColor = new SpecificParameterViewModel(this, DataType.LineColor, "0xFF000000");
                }
                return _LineColor;
            }
        }
        /// <summary>
        ///  the weight of the symbol in linestring
        /// </summary>
        SymbolParameterViewModel _lineWeight;
        public SymbolParameterViewModel LineWeight
        {
            get
            {
                // Whether X scaling applies is decided once, at creation, from LineWeightScalable.
                // The cached parameter keeps that choice.
                if (_lineWeight == null)
                {
                    if (LineWeightScalable)
                    {
                        _lineWeight = new SymbolParameterViewModel(this, DataType.LineWeight, this.GetZeroString(), ScaleXForSymbolInstance);
                    }
                    else
                    {
                        _lineWeight = new SymbolParameterViewModel(this, DataType.LineWeight, this.GetZeroString(), null);
                    }
                }
                return _lineWeight;
            }
        }

        /// <summary>
        /// Scalable unless stated otherwise. Missing definition, missing path or an empty flag all
        /// read true. A set flag is evaluated through a temporary Boolean parameter view model, and
        /// only its value equal to the false string, ignoring case, disables scaling.
        /// </summary>
        bool LineWeightScalable
        {
            get
            {
                if (SimpleSymbolDefinition != null && PathSymbol != null)
                {
                    if (string.IsNullOrEmpty(PathSymbol.LineWeightScalable))
                    {
                        //default value
                        return true;
                    }
                    string pathLineWeightScalable = PathSymbol.LineWeightScalable.Trim();
                    SymbolParameterViewModel lineWeightScalableParameter = new SymbolParameterViewModel(this,
                           SimpleSymbolDefinition,
                           pathLineWeightScalable,
                           this.GetTrueString(), 
                           DataType.Boolean,
                           null);
                    if (lineWeightScalableParameter.ValueParameter.Equals(this.GetFalseString(), StringComparison.OrdinalIgnoreCase))
                    {
                        return false;
                    }
                    return true;
                }
                return true;
            }
        }

        /// <summary>
        /// Created on the first size query with empty strings and reused for every later extent
        /// lookup.
        /// </summary>
        Autodesk.Gis.StylePreview.StylePreview _stylePreview;

        /// <summary>
        /// With no children, the extents of this definition are used. Otherwise the extents of
        /// every child's definition are combined into one box. Children whose extents cannot be
        /// read are skipped.
        /// </summary>
        private void GetInstanceSize(out double width, out double height)
        {
            double minX = Double.MaxValue;
            double maxX = Double.MinValue;
            double minY = Double.MaxValue;
            double maxY = Double.MinValue;
            if (_stylePreview == null)
            {
                _stylePreview = new Autodesk.Gis.StylePreview.StylePreview(StyleEditorContext.StylePreviewContext, "", "");
            }

            RectangleF rect;
            rect = new RectangleF();
            if (SubSymbolDefinitions.Count == 0)
            {
                if (_stylePreview.GetSymbolExtents(
                     SimpleSymbolDefinition, ref rect))
                {
                    if (rect.Left < minX)
                        minX = rect.Left;
                    if (rect.Right > maxX)
                        maxX = rect.Right;
                    if (rect.Bottom < minY)
                        minY = rect.Bottom;
                    if (rect.Top > maxY)
                        maxY = rect.Top;
                }
            }
            else
            {
                
                foreach (SymbolInstanceViewModel subSymbol in SubSymbolDefinitions)
                {
                    rect = new RectangleF();
                    if (_stylePreview.GetSymbolExtents(
                        subSymbol.SimpleSymbolDefinition, ref rect))
                    {
                        if (rect.Left < minX)
                            minX = rect.Left;
                        if (rect.Right > maxX)
                            maxX = rect.Right;
                        if (rect.Bottom < minY)
                            minY = rect.Bottom;
                        if (rect.Top > maxY)
                            maxY = rect.Top;
                    }
                }
            }
            // No extents were found at all, so a unit square is used. Callers divide by this size
            // and need a non-zero value.
            if (minX == Double.MaxValue)
            {
                width = 1;
                height = 1;
                return;
            }
            width = maxX - minX;
            height = maxY - minY;
            // A flat result borrows its other side. A 20 by 0 line becomes 20 by 20, and 0 by 0
            // becomes 1 by 1.
            if (width.EqualsZero())
            {
                if (height.EqualsZero())
                {
                    width = 1; height = 1;
                }
                else
                {
                    width = height;
                }
            }
            else
            {
                if (height.EqualsZero())
                {
                    height = width;
                }
            }
         
        }
        /// <summary>
        /// Takes the editable repeat value when possible, otherwise the definition's
        /// LineUsage.Repeat, then treats the number as millimetres and converts to the rule's unit.
        /// A failed TryParse leaves 0, unlike RepeatX and RepeatY, which fall back to 1.
        /// </summary>
        private double Repeat
        {
            get
            {
                double repeat = 1;
                if (RepeatParameter.IsEditable)
                {
                    double.TryParse(RepeatValue, out repeat);
                }
                else if (SimpleSymbolDefinition != null && SimpleSymbolDefinition.LineUsage != null)
                {
                    double.TryParse(SimpleSymbolDefinition.LineUsage.Repeat, out repeat);
                }
                repeat = LengthConversion.MetersToUnit(Unit, repeat / 1000);
                return repeat;
            }
        }
        public string ScaleXForSymbolInstance
        {
            // Getter: an unset scale reads as the one string. Each read also re-evaluates
            // IsLockAspectEnabled, so an expression in either scale disables aspect locking and
            // clears the shared LockAspect.
            get 
            {
                string scaleX;
                if (_instance != null && !string.IsNullOrEmpty(_instance.ScaleX))
                {
                    scaleX = _instance.ScaleX;
                }
                else
                {
                    scaleX = this.GetOneDoubleString();
                }
                IsLockAspectEnabled = !this.IsValueExpression(DataType.Real, _instance.ScaleY)
                    && !this.IsValueExpression(DataType.Real, scaleX);
                return scaleX;
            }
            set 
            {
                // Setter: empty input means a scale of one. The value is trimmed before any
                // comparison.
                if (string.IsNullOrEmpty(value))
                {
                    value = this.GetOneDoubleString();
                }
                value = value.Trim();
                double scale;
                if (double.TryParse(value, out scale))
                {
                    // A numeric input is compared numerically through EqualsValue, so "2"
                    // replacing "2.0" is not a change and sends no notifications.
                    if (_instance != null
                    && !this._instance.ScaleX.EqualsValue(scale))
                    {
                        _instance.ScaleX = value;
                        NotifyScaleXChange(value);
                    }
                }
                else
                {
                    //value can be expression
                    if (_instance != null
                   && !this._instance.ScaleX.Equals(value))
                    {
                        _instance.ScaleX = value;
                        NotifyScaleXChange(value);
                    }
                }
            }
        }
        public string ScaleYForSymbolInstance
        {
            // Y twin of the X scale getter. It applies the same default and re-evaluates aspect
            // locking from both scales.
            get 
            {
                string scaleY;
                if (_instance!=null && !string.IsNullOrEmpty(_instance.ScaleY))
                {
                    scaleY = _instance.ScaleY;
                }
                else
                {
                    scaleY = this.GetOneDoubleString();
                }
                IsLockAspectEnabled = !this.IsValueExpression(DataType.Real, _instance.ScaleX)
                    && !this.IsValueExpression(DataType.Real, scaleY);
                return scaleY;

            }
            set 
            {
                // Y twin of the X scale setter, with the same empty, numeric and expression
                // handling.
                if (string.IsNullOrEmpty(value))
                {
                    value = this.GetOneDoubleString();
                }
                value = value.Trim();
                double scale;
                if (double.TryParse(value, out scale))
                {
                    if (_instance != null
                    && !this._instance.ScaleY.EqualsValue(scale))
                    {

                        _instance.ScaleY = value;
                        NotifyScaleYChange(value);
                    }
                }
                else
                {
                    //value can be expression
                    if (_instance != null
                   && !this._instance.ScaleY.Equals(value))
                    {

                        _instance.ScaleY = value;
                        NotifyScaleYChange(value);
                    }
                }
            }
        }
        public string GeometryWidth
        {
            // Getter and setter both go through the private helpers below, which convert between
            // displayed size and the stored scale string.
            get { return GetGeometryWidth(); }
            set 
            {
                SetGeometryWidth(value);
            }
        }
        public string GeometryHeight
        {
            get { return GetGeometryHeight(); }
            set 
            {
                SetGeometryHeight(value);
            }
        }

        /// <summary>
        /// set the x direction width
        /// </summary>
        /// <param name="value"></param>
        private void SetGeometryWidth(string value)
        {
            // Returns early when the formatted display string already equals the input. For
            // example, "10" against a current "10" does nothing, and no suppression is taken.
            string existingValue = GetGeometryWidth();
            if (existingValue == value)
            {
                return;
            }
            int key = SuppressUpdateView();
            double width;
            double height;
            GetInstanceSize(out width, out height);
            // A zero or negative base width is replaced by 1 so the division below stays finite.
            if (width.EqualsZero() || width < 0)
            {
                width = 1;
            }
            double newWidth;
            if (double.TryParse(value, out newWidth))
            {
                double geomWidthValue;
                double itemHeight = 0;
                bool heightConvert = double.TryParse(existingValue, out geomWidthValue);
                if (heightConvert)
                {
                    // heightConvert ends up true only when both the current width and the current
                    // height displays parse as numbers, which aspect locking needs.
                    heightConvert = double.TryParse(GeometryHeight, out itemHeight);
                }
                // The new scale is the requested size over the base size, converted from the unit
                // back to millimetres. In millimetres, a base of 5 with a request of 10 gives a
                // scale of 2.
                ScaleXForSymbolInstance = (LengthConversion.UnitToMeters(Unit, newWidth / width) * 1000).ToString();
                if (LockAspect && heightConvert && !IsDisposed)
                {
                    // The width is re-read after the scale change, so the height follows the width
                    // as displayed, after rounding to four decimals.
                    existingValue = GetGeometryWidth();
                    double updatedWidth;
                    if (double.TryParse(existingValue, out updatedWidth))
                    {
                        double supdatHeight;
                        // Old width displayed as zero: the unscaled base ratio is used instead.
                        // Otherwise the old display ratio is kept, so 5 by 3 resized to width 10
                        // gives height 6.
                        if (geomWidthValue.EqualsZero())
                        {
                            supdatHeight = (height / width * updatedWidth);
                        }
                        else
                        {
                            supdatHeight = (itemHeight / geomWidthValue * updatedWidth);
                        }
                        ScaleYForSymbolInstance = (LengthConversion.UnitToMeters(Unit, supdatHeight / height) * 1000).ToString();
                    }
                }
            }
            else
            {
                // Expressions cannot be divided numerically, so the value is rewritten into the
                // internal format with the factor unit-to-millimetres over the base width.
                double scale = LengthConversion.UnitToMeters(Unit, 1) * 1000;
                //convert the value to internal format.
                ScaleXForSymbolInstance = ExpressionWithInternalFormat.ToInternalFormat(value, (scale / width));
            }
            OnPropertyChanged("GeometryHeight");
            OnPropertyChanged("GeometryWidth");
            // Matches the SuppressUpdateView above, so the preview redraws once after both scales
            // have changed.
            ActivateUpdateView(key);
        }

        /// <summary>
        /// set the y direction width
        /// </summary>
        /// <param name="value"></param>
        private void SetGeometryHeight(string value)
        {
            // Mirror of SetGeometryWidth with the axes swapped. Height drives ScaleY, and with
            // aspect locking the width follows the old display ratio.
            string existingValue = GetGeometryHeight();
            if (existingValue == value)
            {
                return;
            }
            int key = SuppressUpdateView();
            double width;
            double height;
            GetInstanceSize(out width, out height);
            if (height.EqualsZero() || height < 0)
            {
                height = 1;
            }
            double newHeight;
            if (double.TryParse(value, out newHeight))
            {
                double geomHeightValue;
                double itemWidth = 0;
                bool widthConvert = double.TryParse(existingValue, out geomHeightValue);
                if (widthConvert)
                {
                    widthConvert = double.TryParse(GeometryWidth, out itemWidth);
                }
                ScaleYForSymbolInstance = (LengthConversion.UnitToMeters(Unit, newHeight / height) * 1000).ToString();

                if (LockAspect && widthConvert && !IsDisposed)
                {
                    existingValue = GetGeometryHeight();
                    double updatedHeight;
                    if (double.TryParse(existingValue, out updatedHeight))
                    {
                        double supdatWidth;
                        if (geomHeightValue.EqualsZero())
                        {
                            // Old height displayed as zero: the base width-to-height ratio is
                            // used. Otherwise the old display ratio is used, so 6 by 3 resized to
                            // height 6 gives width 12.
                            supdatWidth = (width / height * updatedHeight);
                        }
                        else
                        {
                            supdatWidth = (itemWidth / geomHeightValue * updatedHeight);
                        }
                        ScaleXForSymbolInstance = (LengthConversion.UnitToMeters(Unit, supdatWidth / width) * 1000).ToString();
                    }
                }
            }
            else
            {
                double scale = LengthConversion.UnitToMeters(Unit, 1) * 1000;

                //convert the value to internal format.
                ScaleYForSymbolInstance = ExpressionWithInternalFormat.ToInternalFormat(value, (scale / height));
            }
            OnPropertyChanged("GeometryWidth");
            OnPropertyChanged("GeometryHeight");
            ActivateUpdateView(key);
        }
        /// <summary>
        /// get the x direction width
        /// </summary>
        /// <returns></returns>
        private string GetGeometryWidth()
        {
            // Base width times the numeric X scale, taken as millimetres and shown in the rule's
            // unit. In millimetres, a base of 5 at scale 2 shows "10".
            double scale;
            double geomWidthValue;
            double height;
            GetInstanceSize(out geomWidthValue, out height);
            if (double.TryParse(ScaleXForSymbolInstance, out scale))
            {
                return LengthConversion.MetersToUnit(Unit,
                  (geomWidthValue * scale / 1000)).ToString(DoubleValueFormat);
            }
            else
            {
                // For an expression scale, the expression is multiplied by the converted base
                // width through the helper instead of being evaluated.
                double innerProduct = LengthConversion.MetersToUnit(Unit,
                  (geomWidthValue / 1000));
                return ExpressionWithInternalFormat.ExpressionMultiplyDoubleVauleToUI(ScaleXForSymbolInstance, innerProduct);
            }
        }
        /// <summary>
        /// get the y direction height
        /// </summary>
        /// <returns></returns>
        private string GetGeometryHeight()
        {
            // The second output of GetInstanceSize is the height, which is why the variable named
            // height is used below. geomHeightValue actually holds the width.
            double scale;
            double height;
            double geomHeightValue;
            GetInstanceSize(out geomHeightValue, out height);
            if (double.TryParse(ScaleYForSymbolInstance, out scale))
            {
                return LengthConversion.MetersToUnit(Unit,
                    (height * scale / 1000)).ToString(DoubleValueFormat);
            }
            else
            {
                double innerProduct = LengthConversion.MetersToUnit(Unit,
                    (height / 1000));
                return ExpressionWithInternalFormat.ExpressionMultiplyDoubleVauleToUI(ScaleYForSymbolInstance, innerProduct);
            }
        }

        /// <summary>
        /// Prefers the editable value, then the definition's AreaUsage.RepeatX, and otherwise 1.
        /// Unparsable text also becomes 1. The result is treated as millimetres and converted to
        /// the rule's unit.
        /// </summary>
        private double RepeatX
        {
            get
            {
                double repeat = 0;
                if (RepeatXParameter.IsEditable)
                {
                    if (!double.TryParse(RepeatXParameter.ValueParameter, out repeat))
                    {
                        repeat = 1;
                    }
                }
                else if (SimpleSymbolDefinition != null && SimpleSymbolDefinition.AreaUsage != null)
                {
                    if (!double.TryParse(SimpleSymbolDefinition.AreaUsage.RepeatX, out repeat))
                    {
                        repeat = 1;
                    }
                }
                else
                {
                    repeat = 1;
                }
                repeat = LengthConversion.MetersToUnit(Unit, repeat / 1000);
                return repeat;
            }
        }
        /// <summary>
        /// Y counterpart of RepeatX, using RepeatYParameter and AreaUsage.RepeatY with the same
        /// fallbacks.
        /// </summary>
        private double RepeatY
        {
            get
            {
                double repeat = 0;
                if (RepeatYParameter.IsEditable)
                {
                    if (!double.TryParse(RepeatYParameter.ValueParameter, out repeat))
                    {
                        repeat = 1;
                    }
                }
                else if (SimpleSymbolDefinition != null && SimpleSymbolDefinition.AreaUsage != null)
                {
                    if (!double.TryParse(SimpleSymbolDefinition.AreaUsage.RepeatY, out repeat))
                    {
                        repeat = 1;
                    }
                }
                else
                {
                    repeat = 1;
                }
                repeat = LengthConversion.MetersToUnit(Unit, repeat / 1000);
                return repeat;
            }
        }
        public string PointAngle
        {
            // Getter: when editable, numbers are normalized through double.ToString, so "45.0"
            // becomes "45", and expressions pass through unchanged. Otherwise the point usage's
            // angle is parsed, with 0 when absent or unparsable.
            get
            {
                double angle = 0;
                if (AngleParameter.IsEditable)
                {
                    if (double.TryParse(AngleParameter.ValueParameter, out angle))
                    {
                        return angle.ToString();
                    }
                    else
                    {
                        return AngleParameter.ValueParameter;
                    }
                }
                else if (SimpleSymbolDefinition != null && SimpleSymbolDefinition.PointUsage != null)
                {
                    double.TryParse(SimpleSymbolDefinition.PointUsage.Angle, out angle);
                }
                return angle.ToString();
            }
            set
            {
                // Writes only while the angle parameter is editable. Otherwise the assignment is
                // ignored silently.
                if (AngleParameter.IsEditable)
                {
                    AngleParameter.ValueParameter = value;
                    // The notification names PointAngle.
                    OnPropertyChanged("PointAngle");
                }
            }
        }
        public string ImageHeight
        {
            // Getter side effect: a disabled height field also turns off aspect locking. Without
            // an image parameter, the displayed height is zero.
            get { 
                if (ImageHeightParameter != null) 
                {
                    if (!IsImageHeightEnabled)
                    {
                        IsLockAspectEnabled = false;
                    }
                    return ImageHeightParameter.ValueWithScaleAndUnit; 
                } 
                else 
                { 
                    return this.GetZeroString(); 
                } 
            }
            set 
            {
                if (ImageHeightParameter != null)
                {
                    // Setter: an identical value is ignored. A non-numeric height or width
                    // disables aspect locking.
                    if (ImageHeightParameter.ValueWithScaleAndUnit == value)
                    {
                        return;
                    }
                    string existingValue = ImageHeightParameter.ValueWithScaleAndUnit;
                    
                    ImageHeightParameter.ValueWithScaleAndUnit = value;
                    if (!ImageHeightParameter.ValueWithScaleAndUnit.IsDouble() || !ImageWidthParameter.ValueWithScaleAndUnit.IsDouble())
                    {
                        IsLockAspectEnabled = false;
                    }
                    double geomHeightValue;
                    double geomWidthValue = 0;
                    bool widthConvert = double.TryParse(existingValue, out geomHeightValue);
                    if (widthConvert)
                    {
                        widthConvert = double.TryParse(ImageWidthParameter.ValueWithScaleAndUnit, out geomWidthValue);
                    }
                    double height;
                    // With the lock on and old height, width and new height all numeric, the width
                    // keeps the old ratio. An image 20 by 10 resized to height 5 becomes 10 wide.
                    // An old height of zero sets the width equal to the new height.
                    if(LockAspect && widthConvert && !IsDisposed &&double.TryParse(value, out height))
                    {
                        double supdatWidth;
                        if (geomHeightValue.EqualsZero())
                        {
                            supdatWidth = height;
                        }
                        else
                        {
                            supdatWidth = geomWidthValue / geomHeightValue * height;
                        }
                        ImageWidthParameter.ValueWithScaleAndUnit = supdatWidth.ToString(DoubleValueFormat);
                        OnPropertyChanged("ImageWidth");
                    }
                    
                    OnPropertyChanged("ImageHeight");
                }
            }
        }
        public string ImageWidth
        {
            // Getter side effect: a disabled width field also turns off aspect locking.
            get { 
                if (ImageWidthParameter != null)
                { 
                    if (!IsImageWidthEnabled)
                    {
                        IsLockAspectEnabled = false;
                    }
                    return ImageWidthParameter.ValueWithScaleAndUnit; 
                } 
                else 
                { 
                    return this.GetZeroString(); 
                } 
            }
            set
            {
                if (ImageWidthParameter != null)
                {
                    if (ImageWidthParameter.ValueWithScaleAndUnit == value)
                    {
                        return;
                    }
                    string existingValue = ImageWidthParameter.ValueWithScaleAndUnit;
                    
                    ImageWidthParameter.ValueWithScaleAndUnit = value;
                    if (!ImageWidthParameter.ValueWithScaleAndUnit.IsDouble() || !ImageHeightParameter.ValueWithScaleAndUnit.IsDouble())
                    {
                        IsLockAspectEnabled = false;
                    }
                    double geomWidthValue;
                    double geomHeightValue = 0;
                    bool widthConvert = double.TryParse(existingValue, out geomWidthValue);
                    if (widthConvert)
                    {
                        widthConvert = double.TryParse(ImageHeightParameter.ValueWithScaleAndUnit, out geomHeightValue);
                    }
                    double height;
                    // Despite the names, height holds the new width and supdatWidth holds the
                    // resulting height. An image 20 by 10 resized to width 40 becomes 20 high.
                    if (LockAspect && widthConvert && !IsDisposed && double.TryParse(value, out height))
                    {
                        double supdatWidth;
                        if (geomWidthValue.EqualsZero())
                        {
                            supdatWidth = height;
                        }
                        else
                        {
                            supdatWidth = (geomHeightValue / geomWidthValue * height);
                        }
                        ImageHeightParameter.ValueWithScaleAndUnit
                            = supdatWidth.ToString(DoubleValueFormat);
                        OnPropertyChanged("ImageHeight");
                    }
                    OnPropertyChanged("ImageWidth");
                }
            }
        }
        SymbolParameterViewModel _imageWidthParameter;

        public SymbolParameterViewModel ImageWidthParameter
        {
            get
            {
                // Created only when a simple definition and an image graphic exist. Otherwise it
                // stays null and is retried on every read, which is why callers test it for null.
                if (_imageWidthParameter == null)
                {
                    if (SimpleSymbolDefinition != null && ImageSymbol != null)
                    {
                        if (ImageSizeScalable)
                        {
                            _imageWidthParameter = new SymbolParameterViewModel(this, SimpleSymbolDefinition, ImageSymbol.SizeX, this.GetZeroString(), ScaleXForSymbolInstance);
                        }
                        else
                        {
                            _imageWidthParameter = new SymbolParameterViewModel(this, SimpleSymbolDefinition, ImageSymbol.SizeX, this.GetZeroString(), null);
                        }
                    }
                }
                return _imageWidthParameter;
            }
        }

        SymbolParameterViewModel _imageHeightParameter;
        public SymbolParameterViewModel ImageHeightParameter
        {
            get
            {
                // Image SizeY scaled by Y when ImageSizeScalable allows it, otherwise unscaled.
                if (_imageHeightParameter == null)
                {
                    if (SimpleSymbolDefinition != null && ImageSymbol != null)
                    {
                        if (ImageSizeScalable)
                        {
                            _imageHeightParameter = new SymbolParameterViewModel(this, SimpleSymbolDefinition, ImageSymbol.SizeY, this.GetZeroString(), ScaleYForSymbolInstance);
                        }
                        else
                        {
                            _imageHeightParameter = new SymbolParameterViewModel(this, SimpleSymbolDefinition, ImageSymbol.SizeY, this.GetZeroString(), null);
                        }
                    }
                }
                return _imageHeightParameter;
            }
        }

        /// <summary>
        /// Same rule as LineWeightScalable, applied to the image's SizeScalable flag.
        /// </summary>
        bool ImageSizeScalable
        {
            get
            {
                if (SimpleSymbolDefinition != null && ImageSymbol != null)
                {
                    if (string.IsNullOrEmpty(ImageSymbol.SizeScalable))
                    {
                        //default value
                        return true;
                    }
                    string imageSizeScalable = ImageSymbol.SizeScalable.Trim();
                    SymbolParameterViewModel imageSizeScalableParameter = new SymbolParameterViewModel(this,
                           SimpleSymbolDefinition,
                           imageSizeScalable,
                           this.GetTrueString(), 
                           DataType.Boolean,
                           null);
                    if (imageSizeScalableParameter.ValueParameter.Equals(this.GetFalseString(), StringComparison.OrdinalIgnoreCase))
                    {
                        return false;
                    }
                    return true;
                }
                return true;
            }
        }

        /// <summary>
        /// Not cached. Each read asks the helper for the symbols again and returns the first Image
        /// found, searching symbols and then graphics in list order.
        /// </summary>
        internal virtual Image ImageSymbol
        {
            get
            {
                List<SimpleSymbolDefinition> symbolList =
        SymbolizationHelper.GetSymbolsUsedByInstance(
            StyleEditorContext.UtilityContext,
            this.Instance);

                foreach (SimpleSymbolDefinition simpleSymbol in symbolList)
                {
                    foreach (GraphicBase g in simpleSymbol.Graphics.GraphicBases)
                    {
                        if (g is Image)
                        {
                            return g as Image;
                        }
                    }
                }
                return null;
            }
        }


        /// <summary>
        /// Same lookup as ImageSymbol, returning the first Path graphic. LineWeightScalable reads
        /// this.
        /// </summary>
        internal virtual Path PathSymbol
        {
            get
            {
                List<SimpleSymbolDefinition> symbolList =
        SymbolizationHelper.GetSymbolsUsedByInstance(
            StyleEditorContext.UtilityContext,
            this.Instance);

                foreach (SimpleSymbolDefinition simpleSymbol in symbolList)
                {
                    foreach (GraphicBase g in simpleSymbol.Graphics.GraphicBases)
                    {
                        if (g is Path)
                        {
                            return g as Path;
                        }
                    }
                }
                return null;
            }
        }

        /// <summary>
        /// get text symbol
        /// bigger than text label
        /// </summary>
        internal virtual Text TextSymbol
        {
            // Same lookup again for the first Text graphic. The style flags below fall back to it
            // when there is no override.
            get
            {
                List<SimpleSymbolDefinition> symbolList =
        SymbolizationHelper.GetSymbolsUsedByInstance(
            StyleEditorContext.UtilityContext,
            this.Instance);

                foreach (SimpleSymbolDefinition simpleSymbol in symbolList)
                {
                    foreach (GraphicBase g in simpleSymbol.Graphics.GraphicBases)
                    {
                        if (g is Text)
                        {
                            return g as Text;
                        }
                    }
                }
                return null;
            }
        }

        public bool IsBold
        {
            // Getter: an override with data type Bold decides, by comparing its value with the
            // true string and ignoring case. Without one, the text graphic's Bold value is
            // stripped of single quotes and parsed, so "'true'" reads true and anything unparsable
            // reads false.
            get
            {
                /* get the override value for parameter*/
                IEnumerable<ParameterOverrideViewModel> para = from p in ParameterOverrides
                                                               where p.DataType == DataType.Bold
                                                               select p;
                if (para.Count() == 0)
                {
                    Text textSymbol = TextSymbol;
                    if (textSymbol == null)
                    {
                        return false;
                    }
                    bool retValue = false;
                    Boolean.TryParse(textSymbol.Bold.Trim(new char[] { '\'' }), out retValue);
                    return retValue;
                }
                else
                {
                    return para.First<ParameterOverrideViewModel>().Value.ToString().Equals(this.GetTrueString(),StringComparison.OrdinalIgnoreCase);
                }
            }
            set
            {
                // Setter: only the first Bold override is updated, with "True" or "False". When
                // none exists, nothing is written and no notification is raised.
                int key = SuppressUpdateView();
                foreach (ParameterOverrideViewModel parameter in ParameterOverrides)
                {
                    if (parameter.DataType == DataType.Bold)
                    {
                        parameter.Value = value.ToString();

                        OnPropertyChanged("IsBold");
                        break;
                    }
                }
                ActivateUpdateView(key);
            }
        }
        public bool IsBoldConfigrable
        {
            get
            {
                // The Bold checkbox is offered only when the instance carries a Bold override,
                // which is the only place the setter writes.
                IEnumerable<ParameterOverrideViewModel> para = from p
                                                               in this.ParameterOverrides
                                                               where p.DataType == DataType.Bold
                                                               select p;
                return (para.Count() > 0);
            }
        }
        /// <summary>
        /// Extracts the name from a parameter reference of the form %NAME%. "%ANGLE%" gives "ANGLE"
        /// and "%A%+1" gives "A". "%%", "%A" and plain text return false with an empty name.
        /// </summary>
        private bool IsValueParameterrided(string sValue, out string sParameter)
        {
            sParameter = string.Empty;
            if (string.IsNullOrEmpty(sValue))
            {
                return false;
            }
            sValue = sValue.Trim();
            ///override always start with the char %
            if (sValue.StartsWith("%") && sValue.Length > 2)
            {
                int endIndex = sValue.IndexOf("%", 1);
                if (endIndex > 1)
                {
                    sParameter = sValue.Substring(1, endIndex - 1);
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// First graphic of the current definition as Text, or null. A definition whose first
        /// graphic is not text also yields null.
        /// </summary>
        private Text TextDefinition
        {
            get
            {
                if (this.SimpleSymbolDefinition == null 
                    || SimpleSymbolDefinition.Graphics == null
                    || SimpleSymbolDefinition.Graphics.GraphicBases == null
                    || SimpleSymbolDefinition.Graphics.GraphicBases.Count==0)
                {
                    return null;
                }
                Text textNode = SimpleSymbolDefinition.Graphics.GraphicBases[0] as Text;
                return textNode;
            }
        }


        /// <summary>
        /// Caches the override bound to a parameterised text angle, matched by identifier and
        /// definition name. When the angle is literal or no override matches, nothing is cached and
        /// the lookup repeats on the next call.
        /// </summary>
        void GetAngleForTextPara()
        {
            if (_angleForTextPara == null)
            {
                if (TextDefinition == null)
                {
                    return ;
                }
                string angleValue = TextDefinition.Angle;
                string parameterId;
                if (IsValueParameterrided(angleValue, out parameterId))
                {
                    if (_angleForTextPara == null)
                    {
                        IEnumerable<ParameterOverrideViewModel> angleParas = from para in ParameterOverrides
                                                                             where para.ParameterIdentifier == parameterId
                                                                             && para.SymbolName==SimpleSymbolDefinition.Name
                                                                             select para;
                        if (angleParas.Count() > 0)
                        {
                            _angleForTextPara = angleParas.First();
                        }
                    }
                }
            }
        }




        ParameterOverrideViewModel _angleForTextPara;
        public string AngleForText
        {
            // Getter: graphics view models read the angle override, then the literal text angle,
            // then zero. Other view models share PointAngle.
            get
            {
                if (this is SymbolGraphicsViewModel)
                {
                    GetAngleForTextPara();
                    if (_angleForTextPara != null)
                    {
                        return _angleForTextPara.Value;
                    }
                    else if (TextDefinition != null)
                    {
                        return TextDefinition.Angle;
                    }
                    else
                    {
                        return this.GetZeroString();
                    }
                }
                else
                {
                    return PointAngle;
                }
            }
            // The setter uses the cached override without looking it up, so a read of AngleForText
            // or IsAngleForTextConfigurable must have run first. Otherwise the definition's
            // literal angle is written directly.
            set
            {
                if (this is SymbolGraphicsViewModel)
                {
                    if (_angleForTextPara != null)
                    {
                        _angleForTextPara.Value = value;
                        OnPropertyChanged("AngleForText");
                    }
                    else if(TextDefinition != null && TextDefinition.Angle!=value)
                    {
                        TextDefinition.Angle = value;
                        OnPropertyChanged("AngleForText");
                    }
                }
                else
                {
                    if (PointAngle != value)
                    {
                        PointAngle = value;
                        OnPropertyChanged("AngleForText");
                    }
                }
            }
        }
        /// <summary>
        /// the rotation of a text label placed by path labels is always taken from angle,
        /// so it is not configurable then; the advanced panel shows the rotation control.
        /// the 8 surrounding algorithm needs the text to be set to from angle.
        /// </summary>
        public bool IsAngleForTextConfigurable
        {
            // Reading this has a side effect. For a text label placed by path labels, it writes
            // zero into AngleForText before reporting false.
            get
            {
                if (IsTextLabel && !IsPositioningFixedlocationChecked)
                {
                    AngleForText = this.GetZeroString();
                    return false;
                }
                if (this is SymbolGraphicsViewModel)
                {
                    GetAngleForTextPara();
                    return !(_angleForTextPara == null);
                }
                else
                {
                    return AngleParameter.IsEditable;
                }
            }
        }

        /// <summary>
        /// First graphic as Image, or null, mirroring TextDefinition.
        /// </summary>
        private Image ImageDefinition
        {
            get
            {
                if (this.SimpleSymbolDefinition == null 
                    || SimpleSymbolDefinition.Graphics == null
                    || SimpleSymbolDefinition.Graphics.GraphicBases == null
                    || SimpleSymbolDefinition.Graphics.GraphicBases.Count==0)
                {
                    return null;
                }
                Image imageNode = SimpleSymbolDefinition.Graphics.GraphicBases[0] as Image;
                return imageNode;
            }
        }
        /// <summary>
        /// Image counterpart of GetAngleForTextPara, using the same %NAME% parsing and name
        /// matching.
        /// </summary>
        void GetAngleForImagePara()
        {
            if (_angleForImagePara == null)
            {
                if (ImageDefinition == null)
                {
                    return;
                }
                string angleValue = ImageDefinition.Angle;
                string parameterId;
                if (IsValueParameterrided(angleValue, out parameterId))
                {
                    if (_angleForImagePara == null)
                    {
                        IEnumerable<ParameterOverrideViewModel> angleParas = from para in ParameterOverrides
                                                                             where para.ParameterIdentifier == parameterId
                                                                             && para.SymbolName==SimpleSymbolDefinition.Name
                                                                             select para;
                        if (angleParas.Count() > 0)
                        {
                            _angleForImagePara = angleParas.First();
                        }
                    }
                }
            }
        }

        ParameterOverrideViewModel _angleForImagePara;

        public string AngleForImage
        {
            // Same fallback order as AngleForText: override value, then literal image angle, then
            // zero. Non-graphics view models share PointAngle.
            get
            {
                if (this is SymbolGraphicsViewModel)
                {
                    GetAngleForImagePara();
                    if (_angleForImagePara != null)
                    {
                        return _angleForImagePara.Value;
                    }
                    else if (ImageDefinition!=null)
                    {
                        return ImageDefinition.Angle;
                    }
                    else
                    {
                        return this.GetZeroString();
                    }
                }
                else
                {
                    return PointAngle;
                }
            }
            set
            {
                // As with the text angle, the override branch relies on a prior lookup. The
                // literal branch writes the definition's angle without comparing first.
                if (this is SymbolGraphicsViewModel)
                {
                    if (_angleForImagePara != null)
                    {
                        _angleForImagePara.Value = value;
                        OnPropertyChanged("AngleForImage");
                    }
                    else if(ImageDefinition!=null)
                    {
                        ImageDefinition.Angle=value;
                        OnPropertyChanged("AngleForImage");
                    }
                }
                else
                {
                    if (PointAngle != value)
                    {
                        PointAngle = value;
                        OnPropertyChanged("AngleForImage");
                    }
                }
            }
        }
        public bool IsAngleForImageConfigurable
        {
            // Graphics view models are configurable only through a parameterised angle. Others
            // follow the point angle's editability.
            get
            {
                if (this is SymbolGraphicsViewModel)
                {
                    GetAngleForImagePara();
                    return !(_angleForImagePara == null);
                }
                else
                {
                    return AngleParameter.IsEditable;
                }
            }
        }

        public bool IsItalic
        {
            // Same resolution as IsBold, using the Italic override or the text graphic's Italic
            // value.
            get
            {
                /* get the override value for parameter*/
                IEnumerable<ParameterOverrideViewModel> para = from p
                                                               in this.ParameterOverrides
                                                               where p.DataType == DataType.Italic
                                                               select p;
                if (para.Count() == 0)
                {
                    Text textSymbol = TextSymbol;
                    if (textSymbol == null)
                    {
                        return false;
                    }
                    bool retValue = false;
                    Boolean.TryParse(textSymbol.Italic.Trim(new char[] { '\'' }), out retValue);
                    return retValue;
                }
                else
                {
                    return para.First<ParameterOverrideViewModel>().Value.ToString().Equals(this.GetTrueString(), StringComparison.OrdinalIgnoreCase);
                }
            }
            set
            {
                // Updates the first Italic override only, inside a redraw suppression.
                int key = SuppressUpdateView();
                foreach (ParameterOverrideViewModel parameter in ParameterOverrides)
                {
                    if (parameter.DataType == DataType.Italic)
                    {
                        parameter.Value = value.ToString();
                        OnPropertyChanged("IsItalic");
                        break;
                    }
                }
                ActivateUpdateView(key);
            }
        }
        public bool IsItalicConfigrable
        {
            get
            {
                IEnumerable<ParameterOverrideViewModel> para = from p
                                                               in this.ParameterOverrides
                                                               where p.DataType == DataType.Italic
                                                               select p;
                return (para.Count() > 0);
            }
        }

        public bool IsOverlined
        {
            // Same resolution as IsBold for the Overlined flag.
            get
            {
                /* get the override value for parameter*/
                IEnumerable<ParameterOverrideViewModel> para = from p
                                                               in this.ParameterOverrides
                                                               where p.DataType == DataType.Overlined
                                                               select p;
                if (para.Count() == 0)
                {
                    Text textSymbol = TextSymbol;
                    if (textSymbol == null)
                    {
                        return false;
                    }
                    bool retValue = false;
                    Boolean.TryParse(textSymbol.Overlined.Trim(new char[] { '\'' }), out retValue);
                    return retValue;
                }
                else
                {
                    return para.First<ParameterOverrideViewModel>().Value.ToString().Equals(this.GetTrueString(), StringComparison.OrdinalIgnoreCase);
                }
            }
            set
            {
                int key = SuppressUpdateView();
                foreach (ParameterOverrideViewModel parameter in ParameterOverrides)
                {
                    if (parameter.DataType == DataType.Overlined)
                    {
                        parameter.Value = value.ToString();

                        // Besides the override, the definition's own Text is updated. For graphics
                        // view models this is SimpleSymbolDefinitionOriginal rather than the
                        // definition shown.
                        SimpleSymbolDefinition symbolDefinition = SimpleSymbolDefinition;
                        if (this is SymbolGraphicsViewModel)
                        {
                            symbolDefinition = ((SymbolGraphicsViewModel)this).SimpleSymbolDefinitionOriginal;
                        }
                        if (symbolDefinition != null
                            && symbolDefinition.Graphics != null
                            && symbolDefinition.Graphics.GraphicBases != null
                            && symbolDefinition.Graphics.GraphicBases.Count > 0
                             )
                        {
                            Text text = symbolDefinition.Graphics.GraphicBases[0] as Text;
                            if (text != null)
                            {
                                // A definition that holds the "%OVERLINED%" reference keeps it, so
                                // the parameter binding is not replaced by a literal.
                                if (text.Overlined != "%OVERLINED%")
                                {
                                    text.Overlined = value.ToString();
                                }
                            }
                        }
                        OnPropertyChanged("IsOverlined");
                        break;
                    }
                }
                ActivateUpdateView(key);
            }
        }
        public bool IsOverlinedConfigrable
        {
            get
            {
                IEnumerable<ParameterOverrideViewModel> para = from p
                                                               in this.ParameterOverrides
                                                               where p.DataType == DataType.Overlined
                                                               select p;
                return (para.Count() > 0);
            }
        }
        //IsUnderlined
        public bool IsUnderlined
        {
            // Same resolution as IsBold for the Underlined flag.
            get
            {
                /* get the override value for parameter*/
                IEnumerable<ParameterOverrideViewModel> para = from p
                                                               in this.ParameterOverrides
                                                               where p.DataType == DataType.Underlined
                                                               select p;
                if (para.Count() == 0)
                {
                    Text textSymbol = TextSymbol;
                    if (textSymbol == null)
                    {
                        return false;
                    }
                    bool retValue = false;
                    Boolean.TryParse(textSymbol.Underlined.Trim(new char[] { '\'' }), out retValue);
                    return retValue;
                }
                else
                {
                    return para.First<ParameterOverrideViewModel>().Value.ToString().Equals(this.GetTrueString(), StringComparison.OrdinalIgnoreCase);
                }
            }
            set
            {
                // Updates the first Underlined override only, without touching the definition's
                // text.
                int key = SuppressUpdateView();
                foreach (ParameterOverrideViewModel parameter in ParameterOverrides)
                {
                    if (parameter.DataType == DataType.Underlined)
                    {
                        parameter.Value = value.ToString();

                        OnPropertyChanged("IsUnderlined");
                        break;
                    }
                }
                ActivateUpdateView(key);
            }
        }
        public bool IsUnderlinedConfigrable
        {
            get
            {
                IEnumerable<ParameterOverrideViewModel> para = from p
                                                               in this.ParameterOverrides
                                                               where p.DataType == DataType.Underlined
                                                               select p;
                return (para.Count() > 0);
            }
        }

        /// <summary>
        /// Get the text justification.
        /// </summary>
        /// <remarks>
        /// Gets the override value which may be set for the "Justification"
        /// text formatting option in parameters of label/annotation
        /// symbols, if available. In case there is no override value as such,
        /// the default justification is returned.
        /// </remarks>
        public Justification Justification
        {
            // Getter: the first Justification override is parsed as the enum, ignoring case. A
            // missing override or an unparsable value gives DefaultJustification.
            get
            {
                /* get the override value for parameter*/
                IEnumerable<ParameterOverrideViewModel> para = from p
                                                               in this.ParameterOverrides
                                                               where p.DataType == DataType.Justification
                                                               select p;
                if (para.Count() == 0)
                {
                    return Justification.DefaultJustification;
                   
                }
                else
                {

                    try
                    {
                        return (Justification)Enum.Parse(
                            typeof(Justification),
                            para.First<ParameterOverrideViewModel>().Value,
                            true);
                    }
                    catch
                    {
                        return Justification.DefaultJustification;
                    }
                }
            }
            set
            {
                // Unlike the style flags, this loop has no break. Every Justification override
                // receives the value, and each one raises its own notification.
                int key = SuppressUpdateView();
                foreach (ParameterOverrideViewModel parameter in ParameterOverrides)
                {
                    if (parameter.DataType == DataType.Justification)
                    {
                        parameter.Value =  value.ToString();
                        OnPropertyChanged("Justification");
                    }
                }
                ActivateUpdateView(key);
            }
        }
        public bool IsJustificationConfigrable
        {
            get
            {
                IEnumerable<ParameterOverrideViewModel> para = from p
                                                               in this.ParameterOverrides
                                                               where p.DataType == DataType.Justification
                                                               select p;
                return (para.Count() > 0);
            }
        }

        SpecificParameterViewModel _fontNameParameter;
        public SpecificParameterViewModel FontName
        {
            get
            {
                if (_fontNameParameter == null)
                {
                    // Font name resolved by data type, with the quoted default 'Arial'.
                    _fontNameParameter = new SpecificParameterViewModel(this, DataType.FontName, "'Arial'");
                }
                return _fontNameParameter;
            }
        }

        SymbolParameterViewModel _fontHeight;
        public SymbolParameterViewModel FontHeight
        {
            get
            {
                // Default font height is "4", the same base that GetInstanceSizeEx divides by. Y
                // scaling applies when FontHeightScalable allows it, and that choice is fixed at
                // creation.
                if (_fontHeight == null)
                {
                    if (FontHeightScalable)
                    {
                        _fontHeight = new SymbolParameterViewModel(this, DataType.FontHeight, "4", ScaleYForSymbolInstance);
                    }
                    else
                    {
                        _fontHeight = new SymbolParameterViewModel(this, DataType.FontHeight, "4", null);
                    }
                }
                return _fontHeight;
            }
        }

        /// <summary>
        /// Same rule as the other scalable checks, applied to the text's HeightScalable flag.
        /// </summary>
        bool FontHeightScalable
        {
            get
            {
                if (SimpleSymbolDefinition != null && TextSymbol != null)
                {
                    if (string.IsNullOrEmpty(TextSymbol.HeightScalable))
                    {
                        //default value
                        return true;
                    }
                    string textSizeScalable = TextSymbol.HeightScalable.Trim();
                    SymbolParameterViewModel textSizeScalableParameter = new SymbolParameterViewModel(this,
                           SimpleSymbolDefinition,
                           textSizeScalable,
                           this.GetTrueString(), 
                           DataType.Boolean,
                           null);
                    if (textSizeScalableParameter.ValueParameter.Equals(this.GetFalseString(), StringComparison.OrdinalIgnoreCase))
                    {
                        return false;
                    }
                    return true;
                }
                return true;
            }
        }

        SpecificParameterViewModel _fontColorParameter;
        public SpecificParameterViewModel FontColor
        {
            get
            {
                if (_fontColorParameter == null)
                {
                    // The text colour and the ghost, frame fill and frame line colours below are
                    // each resolved by data type with their own default colour string.
                    _fontColorParameter = new SpecificParameterViewModel(this, DataType.TextColor, "0xFF000000");
                }
                return _fontColorParameter;
            }
        }
        SpecificParameterViewModel _GhostColor;
        public SpecificParameterViewModel GhostColor
        {
            get
            {
                if (_GhostColor == null)
                {
                    _GhostColor = new SpecificParameterViewModel(this, DataType.GhostColor, "0xFF000000");
                }
                return _GhostColor;
            }
        }
        SpecificParameterViewModel _FrameFillColor;
        public SpecificParameterViewModel FrameFillColor
        {
            get
            {
                if (_FrameFillColor == null)
                {
                    _FrameFillColor = new SpecificParameterViewModel(this, DataType.FrameFillColor, "0xFF000000");
                }
                return _FrameFillColor;
            }
        }
        SpecificParameterViewModel _FrameLineColor;
        public SpecificParameterViewModel FrameLineColor
        {
            get
            {
                if (_FrameLineColor == null)
                {
                    _FrameLineColor = new SpecificParameterViewModel(this, DataType.FrameLineColor, "0xFF000000");
                }
                return _FrameLineColor;
            }
        }

        ParameterOverrideViewModel _parameterOverrideForTextContent;
        Text _textNode;
        /// <summary>
        /// Finds the first graphic as Text once and caches it. When the content names a parameter,
        /// the matching override is found and cached. The result is the override's value, else the
        /// parameter definition's default, else the literal content.
        /// </summary>
        private string GetTextContent()
        {
            if (_textNode == null && SimpleSymbolDefinition != null
                   && SimpleSymbolDefinition.Graphics != null
                   && SimpleSymbolDefinition.Graphics.GraphicBases != null
                   && SimpleSymbolDefinition.Graphics.GraphicBases.Count > 0)
            {
                _textNode = SimpleSymbolDefinition.Graphics.GraphicBases[0] as Text;
            }
            if (_textNode != null && _parameterOverrideForTextContent == null)
            {
                string content = _textNode.Content;
                // Only a non-empty id from ParseOverridedParameter marks the content as a
                // parameter reference. Otherwise the literal content is returned.
                string paraId = ParseOverridedParameter(content);
                if (!string.IsNullOrEmpty(paraId))
                {
                    _parameterOverrideForTextContent = GetOverridedParameter(SimpleSymbolDefinition.Name, paraId);
                    if (_parameterOverrideForTextContent != null)
                    {
                        return _parameterOverrideForTextContent.Value;
                    }
                    return GetDefalutValueFromParameterDefinition(paraId);
                }
                return content;
            }
            // Once the override is cached, later reads skip parsing and return its value.
            if (_textNode != null && _parameterOverrideForTextContent != null)
            {
                return _parameterOverrideForTextContent.Value;
            }
            return string.Empty;
        }
        public string TextContent
        {
            get { return GetTextContent(); }
            // The getter is called first to fill the override cache. Only parameter-bound text can
            // be edited here. Literal content ignores the assignment.
            set
            {
                string retValue = GetTextContent();
                if (_parameterOverrideForTextContent != null)
                {
                    _parameterOverrideForTextContent.Value = value;
                    OnPropertyChanged("TextContent");
                }
            }
        }
        public bool IsTextContentConfigurable
        {
            // Runs the lookup for its side effect of filling the cache, then reports whether an
            // override was found.
            get
            {
                GetTextContent();
                return !(null == _parameterOverrideForTextContent);
            }
        }

        SpecificParameterViewModel _HorizontalAlignment;
        public SpecificParameterViewModel HorizontalAlignment
        {
            get
            {
                if (_HorizontalAlignment == null)
                {
                    // Resolved by data type, with the quoted default 'Center'.
                    _HorizontalAlignment = new SpecificParameterViewModel(this, DataType.HorizontalAlignment, "'Center'");
                }
                return _HorizontalAlignment;
            }
        }
       

        public bool IsHorizontalAlignmentEditable
        {
            // Non-labels follow the parameter's own configurability. Labels are also locked on a
            // point rule with eight-surrounding placement, and on a line rule with path-label
            // placement.
            get 
            {
                if (!IsLabel)
                {
                    return HorizontalAlignment.IsConfigurable;
                }
                else
                {
                    if (!HorizontalAlignment.IsConfigurable)
                    {
                        return false;
                    }
                    if (Rule.IsPointRule && IsPositioningAlgorithmEightSurrounding)
                    {
                        return false;
                    }
                    if (Rule.IsLineRule && !IsPositioningFixedlocationChecked)
                    {
                        return false;
                    }
                    return true;
                }

            }
        }

        SpecificParameterViewModel _VerticalAlignment;
        public SpecificParameterViewModel VerticalAlignment
        {
            get
            {
                if (_VerticalAlignment == null)
                {
                    // Resolved by data type, with the quoted default 'Halfline'.
                    _VerticalAlignment = new SpecificParameterViewModel(
                        this, DataType.VerticalAlignment, "'Halfline'");
                }
                return _VerticalAlignment;
            }
        }

        public bool IsVerticalAlignmentEditable
        {
            // For labels, only point rules with eight-surrounding placement lock the vertical
            // alignment. Line rules do not.
            get 
            {
                if (!IsLabel)
                {
                    return VerticalAlignment.IsConfigurable;
                }
                else
                {
                    if (!VerticalAlignment.IsConfigurable)
                    {
                        return false;
                    }
                    if (Rule.IsPointRule && IsPositioningAlgorithmEightSurrounding)
                    {
                        return false;
                    }
                    return true;
                }

            }
        }


        SymbolParameterViewModel _lineSpacing;
        public SymbolParameterViewModel LineSpacing
        {
            get
            {
                if (_lineSpacing == null)
                {
                    // Defaults to one and is always scaled by Y. There is no scalable check,
                    // unlike line weight and font height.
                    _lineSpacing = new SymbolParameterViewModel(this, DataType.LineSpacing,
                        this.GetOneDoubleString(), ScaleYForSymbolInstance);
                }
                return _lineSpacing;
            }
        }

        SpecificParameterViewModel _Markup;
        public SpecificParameterViewModel Markup
        {
            get
            {
                if (_Markup == null)
                {
                    // Resolved by data type, with the quoted default 'Plain'.
                    _Markup = new SpecificParameterViewModel(this, DataType.Markup, "'Plain'");
                }
                return _Markup;
            }
        }
    }
}
