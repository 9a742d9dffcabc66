/*
 * Builds a modal WPF dialog that edits the public properties of a MapSequence workflow activity
 * and writes the edits to the activity only when the dialog is accepted. On Loaded, CreateControls
 * either hosts the activity's own input editor or reflects over the activity's properties and
 * builds a label and an editor for each property in a required or optional input category. Every
 * edit from a stock control, bind editor or custom editor flows through RecordPropertyValueChange,
 * which validates it and parks it in a pending dictionary. CommitPropertyChanges later converts
 * each pending value to its property type, writes it and raises notifications. Subscribers watch
 * these steps through the public events, and the preview events can veto a change or a commit.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using System.Text;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media;
using System.Workflow.ComponentModel;
using System.Reflection;
using System.ComponentModel;
using Autodesk.Gis.Map.Workflow.Resource;
using System.Workflow.Activities;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.Services.Runtime;
using Autodesk.Windows;
using Autodesk.Gis.Map.Workflow.ComponentModel.UITypeEditors;
using Autodesk.Gis.Map.Workflow.Profile;
using Autodesk.Gis.Map.Workflow.Services.Utilities;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    /// <summary>
    /// Interaction logic for MapInputEditor.xaml
    /// </summary>
    public partial class MapInputEditor : Window
    {
        /// <summary>
        /// Selects which public event FireNotification raises. Only the two
        /// Preview...ValueChanged/Committed members let a handler cancel, and so veto, the step.
        /// </summary>
        private enum EventType
        {
            EventType_PreviewPropertiesInitialized,
            EventType_PropertiesInitialized,
            EventType_PreviewPropertyValueChanged,
            EventType_PropertyValueChanged,
            EventType_PreviewPropertyValueCommitted,
            EventType_PropertyValueReverted,
            EventType_PropertyValueCommitted,
            EventType_PreviewPropertyLoaded,
            EventType_PropertyLoaded
        }

        /// <summary>
        /// Pending edits keyed by property. A later edit of the same property overwrites the
        /// earlier one, and nothing reaches the activity until CommitPropertyChanges runs.
        /// </summary>
        private Dictionary<PropertyInfo, Object> changedPropertyValues = new Dictionary<PropertyInfo, object>();
        /// <summary>
        /// Snapshot of the public property values, taken in the constructor before any edit. It
        /// supplies the old value for the component-change notification raised after each commit.
        /// </summary>
        private Dictionary<PropertyInfo, Object> originalPropertyValues = new Dictionary<PropertyInfo, object>();
        /// <summary>
        /// Maps each generated property to the control that edits it. A UITypeEditor's own editor
        /// lands here only when it is not bindable; otherwise the wrapping bind editor is stored.
        /// </summary>
        private Dictionary<PropertyInfo, UIElement> propertyControls = new Dictionary<PropertyInfo, UIElement>();
        
        /// <summary>
        /// Set with an as-cast, so it is null for any activity that is not a MapSequence. The
        /// constructor reads its type immediately, so callers must pass a MapSequence.
        /// </summary>
        private MapSequence parentActivity;
        /// <summary>
        /// Value of PromptAtRuntime when the controls were built. At commit time it is compared
        /// with the check box, so the property is written only if the user actually toggled it.
        /// </summary>
        private bool promptAtRuntime;
        /// <summary>
        /// True only while CreateControls runs inside the Loaded handler. During that time
        /// displayNameChanged ignores the text that UpdateCommonProperties puts into the
        /// display-name box, so it isn't recorded as a user edit.
        /// </summary>
        private bool isLoading;

        /// <summary>
        /// Text of the dialog's title element. displayNameChanged also rewrites it as the user
        /// types a new display name.
        /// </summary>
        public string InputTitle
        {
            get
            {
                return activityTitle.Text;
            }
            set
            {
                activityTitle.Text = value;
            }
        }

        /// <summary>
        /// Returns the dictionary instance itself, not a copy, so callers see controls as they are
        /// registered and share the same map.
        /// </summary>
        public Dictionary<PropertyInfo, UIElement> PropertyControls
        {
            get { return this.propertyControls; }
        }

        /// <summary>
        /// These three properties expose the dialog's layout containers to outside code without
        /// exposing the named XAML fields.
        /// </summary>
        public UIElement MainContainer
        {
            get { return this.coreGrid; }
        }

        public UIElement RequiredParametersElement
        {
            get { return this.requiredParametersPanel; }
        }

        public UIElement OptionalParametersElement
        {
            get { return this.optionalParametersPanel; }
        }

        /// <summary>
        /// The preview event fires before the first property is visited and the other after all
        /// grids and the common fields are filled. Neither fires when the activity's own input
        /// editor excludes no properties, because CreateControls returns early.
        /// </summary>
        public event EventHandler PreviewPropertiesInitialized;
        public event EventHandler PropertiesInitialized;

        /// <summary>
        /// Raised by RecordPropertyValueChange. A PreviewPropertyValueChanged handler that sets
        /// Cancel keeps the edit out of the pending set, and PropertyValueChanged follows only
        /// edits that were accepted.
        /// </summary>
        public event PreviewPropertyValueChangeHandler PreviewPropertyValueChanged;
        public event PropertyValueChangeHandler PropertyValueChanged;

        /// <summary>
        /// Raised during commit for each pending property. Cancelling the preview leaves the
        /// activity property untouched and adds the value and reason to the veto dialog.
        /// </summary>
        public event PreviewPropertyValueChangeHandler PreviewPropertyValueCommitted;
        public event PropertyValueChangeHandler PropertyValueCommitted;

        public event PropertyValueChangeHandler PropertyValueReverted;

        /// <summary>
        /// Raised once for each generated property, before and after its controls are built, with
        /// the activity's current value read through reflection.
        /// </summary>
        public event PropertyValueChangeHandler PreviewPropertyLoaded;
        public event PropertyValueChangeHandler PropertyLoaded;

        /// <summary>
        /// Only event hooks and the value snapshot are set up here. Control creation waits for
        /// Loaded, so CreateControls can use the window's real ActualWidth when it sizes editors.
        /// </summary>
        public MapInputEditor(Activity activity)
        {
            InitializeComponent();
            
            this.parentActivity = activity as MapSequence;

            this.Loaded += new RoutedEventHandler(MapInputEditor_Loaded);
            this.Closed += new EventHandler(MapInputEditor_Closed);
            // Reads each value through the property getter. A getter that throws leaves that
            // property out of the snapshot, so its later component-change notification reports a
            // null old value.
            PropertyInfo[] propertyInfos = this.parentActivity.GetType().GetProperties(BindingFlags.Public | BindingFlags.Instance);
            foreach (PropertyInfo pi in propertyInfos)
            {
                try
                {
                this.originalPropertyValues[pi] = pi.GetValue(this.parentActivity, null);
                }
                catch (Exception)
                {
                    // There are some activity classes in which some of the properties throw exception when requested for their values, while using the GetValue method.
                }
            }
            
            // ContentRendered fires after the first layout pass. It is the first point where the
            // scroll viewer's computed scrollbar visibility reflects the generated content.
            this.ContentRendered += new EventHandler(MapInputEditor_ContentRendered);
        }

        /// <summary>
        /// When the required area needs a vertical scrollbar, sets each BindEditor that sits
        /// directly in a required-parameter grid to the window width less 40; a window 500 wide
        /// gives 460. BindEditors nested inside a DockPanel are not direct grid children and are
        /// not reached.
        /// </summary>
        private void MapInputEditor_ContentRendered(object sender, EventArgs e)
        {
            if (requiredAreaScrollViewer.ComputedVerticalScrollBarVisibility == Visibility.Visible)
            {
                foreach (UIElement child in requiredParametersPanel.Children)
                {
                    if (child is Grid)
                    {
                        Grid gridChild = child as Grid;
                        foreach (UIElement element in gridChild.Children)
                        {
                            if (element is BindEditor)
                            {
                                BindEditor be = element as BindEditor;
                                be.WindowWidth = this.ActualWidth - 40;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Writes the pending edits when the window closes with a true DialogResult and some edits
        /// are still pending. A Cancel, a plain close, or an OK that already committed and cleared
        /// the edits leaves nothing to do here.
        /// </summary>
        void MapInputEditor_Closed(object sender, EventArgs e)
        {
            if (this.DialogResult.GetValueOrDefault() && this.DialogResult.HasValue)
            {
                if (this.changedPropertyValues.Count > 0)
                {
                    this.CommitPropertyChanges();
                    this.ClearPropertyValues();
                }
            }            
        }

        /// <summary>
        /// The finally block resets the flag even if building the controls throws, so later
        /// display-name edits are still recorded.
        /// </summary>
        private void MapInputEditor_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                isLoading = true;
                this.CreateControls();
            }
            finally
            {
                isLoading = false;
            }
        }

        /// <summary>
        /// Hosts an activity-supplied editor. The host is given to the editor before its control is
        /// requested, and a null control leaves both panels as they are.
        /// </summary>
        private void AddActivityInputEditor(IInputEditor editor)
        {
            editor.SetHost(this);
            FrameworkElement control = editor.GetInputControl();
            if (control != null)
            {
                // PT# 51527 - If there are no excluded properties, it means that there are
                // no custom controls. Hence, we can hide the customControlPanel as well as its parent container required Parameter.
                if ((editor.ExcludeProperties!= null) && (editor.ExcludeProperties.Count == 0))
                {
                    // A null ExcludeProperties list leaves the required panel visible, although
                    // CreateControls then generates no property grids either.
                    requiredParametersPanel.Visibility = Visibility.Collapsed;                    
                }

                this.customControlPanel.Visibility = Visibility.Visible;
                this.customControlPanel.Children.Add(control);
            }
        }

        /// <summary>
        /// Builds the editing UI. With an activity input editor, its exclusion list decides what
        /// happens next: a null or empty list means the custom control covers everything, and only
        /// the display name and prompt check box are filled. A non-empty list still generates
        /// editors for the other qualifying properties, and their required grids join the custom
        /// panel. Without an input editor, every qualifying property is generated.
        /// </summary>
        protected virtual void CreateControls()
        {
            bool required = true;
            StringCollection excludeProperties = null;

            if (parentActivity != null && this.parentActivity.IsInputEditorSupported())
            {
                IInputEditor editor = this.parentActivity.GetInputEditor();
                // Lays out the custom control first. If it has no explicit width (NaN), it is
                // given the window's current width.
                editor.GetInputControl().UpdateLayout();
                if (Double.IsNaN(editor.GetInputControl().Width))
                    editor.GetInputControl().Width = this.ActualWidth;

                this.AddActivityInputEditor(editor);

                excludeProperties = editor.ExcludeProperties;
                if (excludeProperties != null && excludeProperties.Count > 0)
                {
                    required = true;
                }
                else
                {
                    required = false;
                }
            }

            // Early exit for a custom editor that excludes nothing. No initialization or load
            // events fire, and no property grids are built.
            if (!required)
            {
                this.UpdateCommonProperties();
                return;
            }

            FireNotification(null, null, EventType.EventType_PreviewPropertiesInitialized);

            PropertyInfo[] propertyInfos = this.parentActivity.GetType().GetProperties(BindingFlags.Public | BindingFlags.Instance);

            // Shortcut letters already taken, stored upper-case. The dialog's reserved labels go
            // in first, so generated labels avoid those letters where they can.
            List<char> usedShortcuts = new List<char>();

            // Add reserved shortcuts used in PromptInputsView
            this.AddReservedShortcuts(usedShortcuts);

            // Only the label of the first required grid gets an extra 11 units of top margin.
            bool bFirstRequiredParameter = true;
            
            foreach (PropertyInfo propertyInfo in propertyInfos)
            {
                // A property is skipped when it is marked not browsable in the input editor, or
                // when the custom editor lists its name as excluded.
                BrowsableInInputEditorAttribute attr = propertyInfo.GetAttribute<BrowsableInInputEditorAttribute>();
                if (attr != null && attr.Browsable == false)
                    continue;

                if (excludeProperties != null && excludeProperties.Contains(propertyInfo.Name))
                    continue;

                bool isRequired = false;
                bool isOptional = false;

                // The category decides placement. The required input and input/output categories
                // go to the required area, and the optional ones go to the optional expander. Any
                // other category, or none, hides the property. Each category is compared with what
                // MapSequence.GetCategory returns for the four names.
                CategoryAttribute categoryAttribute = propertyInfo.GetAttribute<CategoryAttribute>();
                if (categoryAttribute != null)
                {
                    isRequired = (categoryAttribute.Category == MapSequence.GetCategory("Required Input Parameters", categoryAttribute)) || (categoryAttribute.Category == MapSequence.GetCategory("Required Input/Output Parameters", categoryAttribute));
                    if (!isRequired)
                    {
                        isOptional = (categoryAttribute.Category == MapSequence.GetCategory("Optional Input Parameters", categoryAttribute)) || (categoryAttribute.Category == MapSequence.GetCategory("Optional Input/Output Parameters", categoryAttribute));
                    }
                }

                if (!isRequired && !isOptional)
                {
                    continue;
                }

                // Each property gets a grid with one column and two auto-height rows: the label in
                // row 0 and the editor in row 1.
                Grid paramGrid = new Grid();
                this.createRowDefinitions(paramGrid);
                this.createColumnDefinitions(paramGrid);

                Label nameLabel = CreateNameField(propertyInfo, usedShortcuts);
                paramGrid.Children.Add(nameLabel);
                Grid.SetRow(nameLabel, 0);

                if (isRequired)
                {
                    if (bFirstRequiredParameter)
                    {
                        nameLabel.Margin = new Thickness(nameLabel.Margin.Left, nameLabel.Margin.Top + 11, nameLabel.Margin.Right, nameLabel.Margin.Bottom);
                        bFirstRequiredParameter = false;
                    }
                }
        
                // The preview-load notification comes before any editor reads or wraps the
                // property, and PropertyLoaded comes after its controls exist.
                FireNotification(propertyInfo, null, EventType.EventType_PreviewPropertyLoaded);

                UIElement control = null;
                EditorAttribute editorAttribute = propertyInfo.GetAttribute<EditorAttribute>();
                // A workflow dependency property, or any property with an Editor attribute, goes
                // to a custom or bind editor. Everything else gets a stock control from
                // CreateStockControl.
                System.Workflow.ComponentModel.DependencyProperty dependencyProp = System.Workflow.ComponentModel.DependencyProperty.FromName(propertyInfo.Name, this.parentActivity.GetType());
                if ((dependencyProp != null) || (editorAttribute != null))
                {
                    UITypeEditor uiTypeEditor = null;
                    bool bindable = false;
                    DockPanel dockPanel = null;

                    if (editorAttribute != null)
                    {
                        // Both types are resolved by name. If the base type is UITypeEditor, the
                        // editor is created with its parameterless constructor and initialized
                        // against this activity and property.
                        Type editorType = Type.GetType(editorAttribute.EditorTypeName);
                        Type editorBaseType = Type.GetType(editorAttribute.EditorBaseTypeName);
                        if (typeof(UITypeEditor).IsAssignableFrom(editorBaseType))
                        {
                            uiTypeEditor = Activator.CreateInstance(Type.GetType(editorAttribute.EditorTypeName)) as UITypeEditor;
                            if (uiTypeEditor != null)
                            {
                                uiTypeEditor.Initialize(this.parentActivity, propertyInfo);
                                bindable = uiTypeEditor.Bindable;
                                // A non-bindable editor is the property's only editor, so the
                                // label's access key targets it. A bindable one is wrapped by the
                                // bind editor created below, which receives the DockPanel holding
                                // it.
                                if (!bindable)
                                {
                                    nameLabel.Target = uiTypeEditor.KeyboardShortcutTarget;
                                    Control customEditorControl = uiTypeEditor.Editor as Control;
                                    if (customEditorControl != null) customEditorControl.Margin = new Thickness(11, 0, 11, 11);
                                    this.propertyControls[propertyInfo] = uiTypeEditor.Editor;
                                }
                                UIElement editorControl = uiTypeEditor.Editor;

                                if (dockPanel == null)
                                    dockPanel = new DockPanel();

                                dockPanel.Children.Add(editorControl);
                                paramGrid.Children.Add(dockPanel);
                                Grid.SetRow(dockPanel, 1);

                                uiTypeEditor.OnPropertyValueChanged += new PropertyValueChangeHandler(this.editor_OnPropertyValueChanged);
                            }
                        }
                        else if (typeof(UIElement).IsAssignableFrom(editorBaseType))
                        {
                            // Element editors are built with the activity and this window as
                            // constructor arguments, so their type must offer that constructor or
                            // Activator throws.
                            Object editor = Activator.CreateInstance(editorType, new Object[] { this.parentActivity, this });
                            if (editor != null)
                            {
                                control = editor as UIElement;
                                paramGrid.Children.Add(control);
                            }
                        }
                    }

                    // Bind editors serve bindable UITypeEditors and dependency properties that
                    // have no Editor attribute. When a DockPanel already holds the UITypeEditor,
                    // it is handed over and the bind editor is not put into row 1 directly.
                    if (bindable || (editorAttribute == null))
                    {
                        // Check attribute BindEditorPropertyAttribute is on the PropertyInfo, check if need to use DropDownBindEditor                        
                        Autodesk.Gis.Map.Workflow.Services.BindEditorPropertyAttribute pBindEditorPropertyAttribute = propertyInfo.GetAttribute<Autodesk.Gis.Map.Workflow.Services.BindEditorPropertyAttribute>();
                        // The drop-down variant is used only when BindEditorPropertyAttribute asks
                        // for it. Otherwise the standard BindEditor also gets the UITypeEditor,
                        // window width and label.
                        if (pBindEditorPropertyAttribute !=null && pBindEditorPropertyAttribute.UseDropDownBindEditor)
                        {
                            Autodesk.Gis.Map.Workflow.Services.DropDownBindEditor dpBindEditor = new Autodesk.Gis.Map.Workflow.Services.DropDownBindEditor(propertyInfo, this.parentActivity, dockPanel);
                            nameLabel.Target = dpBindEditor.KeyboardShortcutTarget;                            
                            dpBindEditor.Margin = new Thickness(10, 0, 11, 11);
                            this.propertyControls[propertyInfo] = dpBindEditor;

                            if (dockPanel == null)
                            {
                                paramGrid.Children.Add(dpBindEditor);
                                Grid.SetRow(dpBindEditor, 1);
                            }
                            dpBindEditor.OnPropertyValueChanged += new PropertyValueChangeHandler(this.bindEditor_OnPropertyValueChanged);
                        }
                        else
                        {
                            BindEditor editor = new BindEditor(propertyInfo, this.parentActivity, uiTypeEditor, this.ActualWidth, dockPanel, nameLabel);
                            editor.Margin = new Thickness(11, 0, 11, 11);
                            this.propertyControls[propertyInfo] = editor;

                            if (dockPanel == null)
                            {
                                paramGrid.Children.Add(editor);
                                Grid.SetRow(editor, 1);
                            }
                            editor.OnPropertyValueChanged += new PropertyValueChangeHandler(this.bindEditor_OnPropertyValueChanged);
                        }                        
                    }
                }
                else
                {
                    control = this.CreateStockControl(propertyInfo, paramGrid);
                }

                // control is set only by the UIElement-editor path or the stock-control path.
                // Registering it points the label's access key at it. The UIElement editor gets no
                // Grid.SetRow call, so it stays in row 0, the default.
                if (control != null)
                {
                    this.propertyControls[propertyInfo] = control;
                    
                    if (control != null)
                        nameLabel.Target = control;
                }

                FireNotification(propertyInfo, null, EventType.EventType_PropertyLoaded);

                // When the custom editor excludes some properties, required grids are added to the
                // custom panel after the custom control. Otherwise they go to the required panel.
                // The optional panel is revealed the first time an optional grid arrives.
                if (isRequired)
                {
                    if (excludeProperties != null && excludeProperties.Count > 0)
                        this.customControlPanel.Children.Add(paramGrid);
                    else
                        this.requiredParametersPanel.Children.Add(paramGrid);
                }
                else if (isOptional)
                {
                    if (Visibility.Collapsed == this.mainOptionalParametersPanel.Visibility)
                        this.mainOptionalParametersPanel.Visibility = Visibility.Visible;
                    this.optionalParametersPanel.Children.Add(paramGrid);
                }
            }

            // The common fields are filled after the loop and before PropertiesInitialized, so
            // handlers of that event already see the display name and the check box set.
            this.UpdateCommonProperties();

            FireNotification(null, null, EventType.EventType_PropertiesInitialized);
        }

        /// <summary>
        /// Copies PromptAtRuntime and DisplayName into the common fields and remembers
        /// PromptAtRuntime for the comparison at commit time. It runs while isLoading is true, so
        /// the text it sets is not recorded as an edit. The label target gives the display-name
        /// label's access key to the text box.
        /// </summary>
        private void UpdateCommonProperties()
        {
            if (this.parentActivity != null)
            {
                this.chkPromptAtRuntime.IsChecked = this.parentActivity.PromptAtRuntime;
                this.promptAtRuntime = this.parentActivity.PromptAtRuntime;
                txtDisplayName.Text = this.parentActivity.DisplayName;
                lblDisplayName.Target = txtDisplayName;
            }
        }

        /// <summary>
        /// Registers an existing access key: the character after the first underscore, upper-cased,
        /// so "Ab_c" adds 'C'. A name without an underscore, or one that ends with its only
        /// underscore, adds nothing.
        /// </summary>
        private void AddShortcut(String name, List<Char> usedShortcutChars)
        {
            int index = name.IndexOf('_');
            if (index != -1 && index+1 < name.Length)
            {
                char key = name[index + 1];
                usedShortcutChars.Add(Char.ToUpper(key));
            }
        }

        /// <summary>
        /// Reserves the letters of the prompt check box, the display-name label and the expander
        /// header as they read at load time. The header text changes later when the expander
        /// toggles, but only the text read here is reserved.
        /// </summary>
        private void AddReservedShortcuts(List<Char> usedShortcutChars)
        {
            String name = this.chkPromptAtRuntime.Content.ToString();
            this.AddShortcut(name, usedShortcutChars);

            name = this.lblDisplayName.Content.ToString();
            this.AddShortcut(name, usedShortcutChars);

            name = this.optionalParametersExpander.Header.ToString();
            this.AddShortcut(name, usedShortcutChars);
        }

        /// <summary>
        /// Returns the name with an underscore before its access-key character, so WPF shows that
        /// letter as the label's shortcut, and records the chosen letter in usedShortcutChars.
        /// </summary>
        private static String GetShortcutEmbeddedName(String name, List<Char> usedShortcutChars)
        {
            // A name that already has an underscore is returned unchanged, even if its letter is
            // taken, and that letter is registered. When the underscore is the last character, the
            // name falls through to the generated scheme below.
            if (name.Contains("_"))
            {
                int dotIndex = name.IndexOf('_');
                if (dotIndex + 1 < name.Length)
                {
                    char key = name[dotIndex + 1];
                    if (!usedShortcutChars.Contains(Char.ToUpper(key)))
                        usedShortcutChars.Add(Char.ToUpper(key));
                    return name;
                }
            }

            // Walks the name and puts an underscore before the first character whose upper-case
            // form is unused and is not a space. With 'L' used, "Layer Name" keeps 'L', marks 'a'
            // to give "L_a", reserves 'A', then appends "yer Name" to give "L_ayer Name".
            char[] nameChars = name.ToCharArray();
            StringBuilder sb = new StringBuilder();
            int length = nameChars.Length;
            int i = 0;
            bool nameContainsShortcut = false;

            for (; i < length; i++)
            {
                char c = nameChars[i];
                if (usedShortcutChars.Contains(Char.ToUpper(c)) || c == ' ')
                {
                    sb.Append(c);
                }
                else
                {
                    sb.Append("_");
                    sb.Append(c);
                    nameContainsShortcut = true;
                    usedShortcutChars.Add(Char.ToUpper(c));
                    break;
                }
            }

            // After a break at index i, the unprocessed text starts at i+1. If the loop runs to
            // the end, i equals length and nothing more is appended.
            if (i + 1 < length)
            {
                sb.Append(name.Substring(i + 1));
            }

            // If every character is taken or is a space, a leading underscore is added. For
            // example, "AB" with 'A' and 'B' used becomes "_AB", which makes 'A' the access key
            // even though another label already has it.
            if (!nameContainsShortcut)
            {
                sb.Insert(0, "_");
            }

            return sb.ToString();
        }


        /// <summary>
        /// A ColumnDefinition with no width set takes the default star width, so the single column
        /// fills the grid.
        /// </summary>
        private void createColumnDefinitions(Grid paramGrid)
        {
            ColumnDefinition columnDef = new ColumnDefinition();
            paramGrid.ColumnDefinitions.Add(columnDef);
        }

        /// <summary>
        /// Both rows size to their content. The boolean path in CreateStockControl later removes
        /// the second row, because its check box replaces the label in row 0.
        /// </summary>
        private void createRowDefinitions(Grid paramGrid)
        {
            RowDefinition rowDef1 = new RowDefinition();
            rowDef1.Height = GridLength.Auto;
            RowDefinition rowDef2 = new RowDefinition();
            rowDef2.Height = GridLength.Auto;
            paramGrid.RowDefinitions.Add(rowDef1);
            paramGrid.RowDefinitions.Add(rowDef2);
        }

        /// <summary>
        /// Raises the event chosen by eventType and returns a veto reason, or an empty string when
        /// nothing was vetoed. If a property is given but no value, the activity's current value is
        /// read by reflection first, outside the try. Any exception thrown by a handler or by the
        /// designer notification is swallowed and reported as no veto.
        /// </summary>
        private String FireNotification(PropertyInfo propInfo, Object propValue, EventType eventType)
        {
            Object value = propValue;
            if (propInfo != null && propValue == null)
            {
                value = ReflectionUtils.GetPropertyValue(this.parentActivity, propInfo);
            }
            try
            {
                switch (eventType)
                {
                    case EventType.EventType_PreviewPropertiesInitialized:
                        {
                            if (this.PreviewPropertiesInitialized != null)
                            {
                                this.PreviewPropertiesInitialized(this, EventArgs.Empty);
                            }
                        }
                        break;
                    case EventType.EventType_PropertiesInitialized:
                        {
                            if (this.PropertiesInitialized != null)
                            {
                                this.PropertiesInitialized(this, EventArgs.Empty);
                            }
                        }
                        break;
                    case EventType.EventType_PreviewPropertyValueChanged:
                        PreviewPropertyValueChangeEventArgs preview = new PreviewPropertyValueChangeEventArgs(propInfo, value);
                        if (this.PreviewPropertyValueChanged != null)
                        {
                            this.PreviewPropertyValueChanged(this, preview);
                        }
                        if (preview.Cancel)
                        {
                            // A handler that cancels without giving a reason still yields a
                            // non-empty string, the localized NoReasonForVeto text, because
                            // callers treat only an empty result as acceptance.
                            return (String.IsNullOrEmpty(preview.Reason) ? LocalizedStrings.GetString("NoReasonForVeto") : preview.Reason);
                        }
                        break;
                    case EventType.EventType_PropertyValueChanged:
                        if (this.PropertyValueChanged != null)
                        {
                            this.PropertyValueChanged(this, new PropertyEventArgs(propInfo, value));
                        }
                        break;
                    case EventType.EventType_PreviewPropertyValueCommitted:
                        PreviewPropertyValueChangeEventArgs prevEventArgs = new PreviewPropertyValueChangeEventArgs(propInfo, value);
                        if (this.PreviewPropertyValueCommitted != null)
                        {
                            this.PreviewPropertyValueCommitted(this, prevEventArgs);
                        }
                        if (prevEventArgs.Cancel)
                        {
                            return (String.IsNullOrEmpty(prevEventArgs.Reason) ? LocalizedStrings.GetString("NoReasonForVeto") : prevEventArgs.Reason);
                        }
                        break;
                    case EventType.EventType_PropertyValueReverted:
                        if (this.PropertyValueReverted != null)
                        {
                            this.PropertyValueReverted(this, new PropertyEventArgs(propInfo, value));
                        }
                        break;
                    case EventType.EventType_PropertyValueCommitted:
                        if (this.PropertyValueCommitted != null)
                        {
                            this.PropertyValueCommitted(this, new PropertyEventArgs(propInfo, value));
                        }

                        // Raise a component change for each committed property so that undo-redo works.
                        DefaultMapActivityDesigner activityDesigner = this.parentActivity.Designer as DefaultMapActivityDesigner;
                        // The old value comes from the constructor snapshot, or null if the
                        // property is absent from it. The new value is propValue exactly as passed
                        // in, even when it is null, not the reflected value.
                        if (activityDesigner != null)
                        {
                            object oldVal = null;
                            if (this.originalPropertyValues.ContainsKey(propInfo))
                            {
                                oldVal = this.originalPropertyValues[propInfo];
                            }
                            ActivityHelper.RaiseComponentChanged(activityDesigner.View, this.parentActivity, propInfo.Name, oldVal, propValue);
                        }

                        break;
                    case EventType.EventType_PreviewPropertyLoaded:
                        if (this.PreviewPropertyLoaded != null)
                        {
                            this.PreviewPropertyLoaded(this, new PropertyEventArgs(propInfo, value));
                        }
                        break;
                    case EventType.EventType_PropertyLoaded:
                        if (this.PropertyLoaded != null)
                        {
                            this.PropertyLoaded(this, new PropertyEventArgs(propInfo, value));
                        }
                        break;
                }
            }
            catch (Exception)
            {
            }
            return String.Empty;
        }
      
        /// <summary>
        /// Builds a standard control for a property that has no custom editor, wires its change
        /// handler and returns it. Properties of other types get no control and show only their
        /// label.
        /// </summary>
        protected virtual UIElement CreateStockControl(PropertyInfo propertyInfo, Grid paramGrid)
        {
            Object value = ReflectionUtils.GetPropertyValue(this.parentActivity, propertyInfo);

            UIElement control = null;
            EditorAttribute editorAttribute = propertyInfo.GetAttribute<EditorAttribute>();
            if (editorAttribute != null)
            {
                Type editorType = Type.GetType(editorAttribute.EditorTypeName);
                Type editorBaseType = Type.GetType(editorAttribute.EditorBaseTypeName);
                if (typeof(UIElement).IsAssignableFrom(editorBaseType))
                {
                    Object editor = Activator.CreateInstance(editorType, new Object[] { this.parentActivity, this });
                    if (editor != null)
                    {
                        control = editor as UIElement;
                        paramGrid.Children.Add(control);
                    }
                }
            }
            else
            {
                // Enum properties get a combo box in row 1, tagged with the PropertyInfo so its
                // handler knows which property changed.
                if (typeof(Enum).IsAssignableFrom(propertyInfo.PropertyType))
                {
                    ComboBox cmb = new ComboBox();
                    cmb.Height = 20;
                    cmb.SnapsToDevicePixels = true;
                    cmb.Margin = new Thickness(10, 0, 11, 11);
                    cmb.Tag = propertyInfo;
                    paramGrid.Children.Add(cmb);
                    Grid.SetRow(cmb, 1);

                    // The items show the localized display text. The current value is preselected
                    // by matching its ToString with each member's ToString. The selection handler
                    // records display text, which CommitPropertyChanges turns back into an enum
                    // value with a TypeConverter.
                    Dictionary<Enum, string> enumValues = EnumTypeConverter.GetValues(propertyInfo.PropertyType, System.Globalization.CultureInfo.CurrentUICulture);
                    ComboBoxItem selectedItem = null;
                    foreach (Enum val in enumValues.Keys)
                    {
                        ComboBoxItem cmbItem = new ComboBoxItem();
                        cmbItem.Content = enumValues[val];
                        cmb.Items.Add(cmbItem);
                        if (value != null && (value.ToString() == val.ToString()))
                        {
                            selectedItem = cmbItem;
                        }

                    }
                    if (selectedItem != null)
                    {
                        cmb.SelectedItem = selectedItem;
                    }

                    cmb.SelectionChanged += new SelectionChangedEventHandler(cmbPropValue_SelectionChanged);

                    control = cmb;
                }
                else if (typeof(Boolean).IsAssignableFrom(propertyInfo.PropertyType))
                {
                    // Boolean properties replace the label with a check box. This relies on
                    // CreateControls having added the label as child 0. The trailing ':' added by
                    // CreateNameField is cut off, while its underscore access key is kept, and the
                    // now-empty second row is removed.
                    Label lblBool = paramGrid.Children[0] as Label;
                    CheckBox checkBox = new CheckBox();
                    checkBox.Height = 20;
                    checkBox.Margin = new Thickness(11, 0, 11, 5);
                    checkBox.Tag = propertyInfo;
                    checkBox.Foreground = Brushes.White;
                    checkBox.VerticalAlignment = System.Windows.VerticalAlignment.Center;
                    checkBox.Content = lblBool.Content.ToString().Substring(0, lblBool.Content.ToString().Length - 1);
                    paramGrid.Children.Remove(lblBool);
                    paramGrid.Children.Add(checkBox);
                    Grid.SetRow(checkBox, 0);
                    paramGrid.RowDefinitions.RemoveAt(1);
                    if (value != null)
                    {
                        // Current values are set before the Click handler is attached, so
                        // initializing the box records no change. The text box and combo box below
                        // follow the same order.
                        checkBox.IsChecked = Boolean.Parse(value.ToString());
                    }
                    checkBox.Click += new RoutedEventHandler(cbPropValue_Click);

                    control = checkBox;
                }
                else if (typeof(Double).IsAssignableFrom(propertyInfo.PropertyType) ||
                         typeof(String).IsAssignableFrom(propertyInfo.PropertyType) ||
                         typeof(Int32).IsAssignableFrom(propertyInfo.PropertyType) ||
                         typeof(Single).IsAssignableFrom(propertyInfo.PropertyType))
                {
                    // Double, String, Int32 and Single properties share a plain text box. The raw
                    // text is recorded and doSanityCheck decides whether it parses. Other numeric
                    // types such as Int16 and Int64 get no stock control.
                    TextBox textBox = new TextBox();
                    textBox.Height = 20;
                    textBox.Margin = new Thickness(11, 0, 11, 11);
                    textBox.Tag = propertyInfo;
                    paramGrid.Children.Add(textBox);
                    Grid.SetRow(textBox, 1);
                    if (value != null)
                    {
                        textBox.Text = value.ToString();
                    }
                    textBox.TextChanged += new TextChangedEventHandler(tb_TextChanged);

                    control = textBox;
                }
            }

            return control;
        }

        /// <summary>
        /// Records the check box's nullable IsChecked value as the new value of the tagged
        /// property.
        /// </summary>
        private void cbPropValue_Click(object sender, RoutedEventArgs e)
        {
            CheckBox cb = e.OriginalSource as CheckBox;
            if (cb != null)
                RecordPropertyValueChange(new PropertyEventArgs(cb.Tag as PropertyInfo, cb.IsChecked));
        }

        /// <summary>
        /// Records the text after every keystroke. For an int property, typing "12" and then "12x"
        /// leaves "12" pending, because doSanityCheck rejects "12x" and the earlier entry stays in
        /// the dictionary.
        /// </summary>
        private void tb_TextChanged(object sender, TextChangedEventArgs e)
        {
            TextBox tb = e.OriginalSource as TextBox;
            if (tb != null)
                RecordPropertyValueChange(new PropertyEventArgs(tb.Tag as PropertyInfo, tb.Text));
        }

        /// <summary>
        /// Ignores changes made while loading. Otherwise it mirrors the typed text into the dialog
        /// title at once and records it as a DisplayName change if the activity exposes that
        /// property.
        /// </summary>
        private void displayNameChanged(object sender, TextChangedEventArgs e)
        {
            TextBox tb = e.OriginalSource as TextBox;
            if (tb != null && !isLoading)
            {
                this.activityTitle.Text = tb.Text;
                if (this.parentActivity != null)
                {
                    PropertyInfo[] propertyInfos = parentActivity.GetType().GetProperties(BindingFlags.Public | BindingFlags.Instance);
                    PropertyInfo dnPropertyInfo = ActivityHelper.GetPropertyInfo(propertyInfos, "DisplayName");
                    if (dnPropertyInfo != null)
                        RecordPropertyValueChange(new PropertyEventArgs(dnPropertyInfo, tb.Text));
                }
            }
        }

        /// <summary>
        /// Records the chosen item's display text, not the enum value itself. A change with no
        /// added items, such as a cleared selection, records nothing.
        /// </summary>
        private void cmbPropValue_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            ComboBox cmb = e.OriginalSource as ComboBox;
            if (cmb != null)
            {
                if (e.AddedItems.Count > 0)
                {
                    String value = (e.AddedItems[0] as ComboBoxItem).Content.ToString();
                    RecordPropertyValueChange(new PropertyEventArgs(cmb.Tag as PropertyInfo, value));
                }
            }
        }

        /// <summary>
        /// The two expander handlers switch the header between its localized show and hide texts.
        /// </summary>
        private void OnOptionalExpanderCollapsed(object sender, RoutedEventArgs e)
        {
            this.optionalParametersExpander.Header = Autodesk.Gis.Map.Workflow.Resource.LocalizedStrings.GetString("Label_ShowOptionalParameters");
        }

        private void OnOptionalExpanderExpanded(object sender, RoutedEventArgs e)
        {
            this.optionalParametersExpander.Header = Autodesk.Gis.Map.Workflow.Resource.LocalizedStrings.GetString("Label_HideOptionalParameters");
        }

        /// <summary>
        /// Every editor path ends here. An edit must pass, in order, the type sanity check, the
        /// activity's own ValidatePropertyValue and the preview-change veto. A rejection at any
        /// step drops the edit silently and leaves any earlier pending value for that property in
        /// place.
        /// </summary>
        public void RecordPropertyValueChange(PropertyEventArgs e)
        {
            if (this.doSanityCheck(e.PropertyInfo, e.Value))
            {
                if (this.parentActivity.ValidatePropertyValue(e.PropertyInfo, e.Value))
                {
                    string reason = FireNotification(e.PropertyInfo, (Object)e.Value, EventType.EventType_PreviewPropertyValueChanged);
                    if (String.IsNullOrEmpty(reason))
                    {
                        this.changedPropertyValues[e.PropertyInfo] = (Object)e.Value;
                        FireNotification(e.PropertyInfo, (Object)e.Value, EventType.EventType_PropertyValueChanged);
                    }
                }
            }
        }

        /// <summary>
        /// Returns true when the value or the property is null, when the value is an ActivityBind,
        /// and for any type not checked below. For bool, float, double, short, int and long it
        /// returns the result of TryParse on the value's ToString in the current culture.
        /// </summary>
        private bool doSanityCheck(PropertyInfo propInfo, Object value)
        {
            if (value == null || propInfo == null)
            {
                return true;
            }

            Type type = propInfo.PropertyType;

            String valueObject = value.ToString();

            bool output = true;

            if (value is ActivityBind)
            {
                return output;
            }

            bool b = true;
            if (type == typeof(bool))
            {
                output = Boolean.TryParse(valueObject, out b);
            }

            float f = float.NaN;

            if (type == typeof(float))
            {
                output = Single.TryParse(valueObject, out f);
            }

            double d = Double.NaN;

            if (type == typeof(double))
            {
                output = Double.TryParse(valueObject, out d);
            }

            short s = Int16.MaxValue;

            if (type == typeof(short))
            {
                output = Int16.TryParse(valueObject, out s);
            }

            int n = Int32.MaxValue;

            if (type == typeof(int))
            {
                output = Int32.TryParse(valueObject, out n);
            }

            long l = Int64.MaxValue;

            if (type == typeof(long))
            {
                output = long.TryParse(valueObject, out l);
            }

            if (typeof(System.Enum).IsAssignableFrom(type))
            {
                TypeConverter typeConverter = TypeDescriptor.GetConverter(propInfo.PropertyType);
                if (typeConverter != null)
                {
                    // For an enum property, the value must either already have the enum type or be
                    // convertible by the enum's TypeConverter from its own type, such as a string.
                    output = (typeConverter.CanConvertFrom(value.GetType()) || propInfo.PropertyType == value.GetType());
                }
            }

            return output;
        }

        /// <summary>
        /// Reports whether the runtime service counts at least one running workflow.
        /// </summary>
        private bool isWorkflowRunning()
        {
            MapWorkflowRuntimeService service = MapWorkflowRuntimeService.GetInstance();
            int count = service.RunningWorkflowCount;

            return ( count > 0 );            
        }

        /// <summary>
        /// Keeps committed values in the change recorder only while at least one workflow is
        /// running. Otherwise nothing is recorded.
        /// </summary>
        private void recordPropertyChangeDuringRuntime(PropertyInfo propInfo, Object value)
        {
            if (!isWorkflowRunning())
            {
                return;
            }

            recordPropertyChange(propInfo, value);
        }

        /// <summary>
        /// Stores the value in a three-level lookup: current workflow file name, then the
        /// activity's qualified name, then the property. Missing levels are created, and a repeated
        /// property overwrites its earlier value.
        /// </summary>
        private void recordPropertyChange(PropertyInfo propInfo, Object value)
        {
            MapWorkflowRuntimeService service = MapWorkflowRuntimeService.GetInstance();

            // First populate changes
            WorkflowChangeRecorder recorder = WorkflowChangeRecorder.GetInstance();
            if (!recorder.DoesEntryExistForWorkflow(service.CurrentWorkflowFileName))
            {
                recorder.AddWorkflowEntry(service.CurrentWorkflowFileName);
            }

            ChangeTable table = recorder[service.CurrentWorkflowFileName];
            if (!table.ContainsKey(this.parentActivity.QualifiedName))
            {
                table[this.parentActivity.QualifiedName] = new PropertyChanges();
            }

            PropertyChanges change = table[this.parentActivity.QualifiedName];
            change[propInfo] = value;
        }

        /// <summary>
        /// Commits one converted value. A veto records the value and reason and returns false with
        /// the property untouched. Otherwise the value is written, recorded for a running workflow,
        /// and announced with PropertyValueCommitted, which also raises the designer component
        /// change.
        /// </summary>
        private bool commitPropertyChange(PropertyInfo propInfo, Object value, Dictionary<PropertyInfo, PropertyChangeInfo> vetoedChanges)
        {
            string reason = FireNotification(propInfo, value, EventType.EventType_PreviewPropertyValueCommitted);
            if (!String.IsNullOrEmpty(reason))
            {
                vetoedChanges[propInfo] = new PropertyChangeInfo(value, reason);
                return false;
            }
            // A parameter-binding collection is refilled in place, so the activity keeps its own
            // collection instance. If either side isn't such a collection, nothing is copied, but
            // the commit notifications still fire.
            if (propInfo.PropertyType == typeof(WorkflowParameterBindingCollection))
            {
                WorkflowParameterBindingCollection workflowParams = propInfo.GetValue(this.parentActivity, null) as WorkflowParameterBindingCollection;
                WorkflowParameterBindingCollection newParams = value as WorkflowParameterBindingCollection;

                if (workflowParams != null && newParams != null)
                {
                    workflowParams.Clear();
                    for (int i = 0; i < newParams.Count; i++)
                    {
                        workflowParams.Add(newParams[i]);
                    }
                }
            }
            else
            {
                propInfo.SetValue(this.parentActivity, value, null);
            }
            recordPropertyChangeDuringRuntime(propInfo, value);
            FireNotification(propInfo, value, EventType.EventType_PropertyValueCommitted);
            return true;
        }

        /// <summary>
        /// Parses the value's text into the primitive named by type, then commits it. The text has
        /// passed doSanityCheck's TryParse for the same type, so Parse normally succeeds. A type
        /// outside the six listed leaves val null.
        /// </summary>
        private bool commitPropertyChange<T>(Type type, PropertyInfo propInfo, Object value, Dictionary<PropertyInfo, PropertyChangeInfo> vetoedChanges)
        {
            Object val = null;
            if (type == typeof(bool))
            {
                val = Boolean.Parse(value.ToString());
            }

            if (type == typeof(float))
            {
                val = Single.Parse(value.ToString());
            }

            if (type == typeof(double))
            {
                val = Double.Parse(value.ToString());
            }

            if (type == typeof(short))
            {
                val = Int16.Parse(value.ToString());
            }

            if (type == typeof(int))
            {
                val = Int32.Parse(value.ToString());
            }

            if (type == typeof(long))
            {
                val = Int64.Parse(value.ToString());
            }

            return this.commitPropertyChange(propInfo, val, vetoedChanges);
        }

        /// <summary>
        /// Applies every pending edit to the activity. Each value is converted according to its
        /// property type, and vetoes are collected and shown together at the end. The method
        /// returns true in every case, so OnOKClicked always closes the dialog unless an override
        /// returns false.
        /// </summary>
        protected virtual bool CommitPropertyChanges()
        {
            Dictionary<PropertyInfo, PropertyChangeInfo> vetoedChanges = new Dictionary<PropertyInfo, PropertyChangeInfo>();
            foreach (PropertyInfo pi in changedPropertyValues.Keys)
            {
                Object value = this.changedPropertyValues[pi];

                System.Workflow.ComponentModel.DependencyProperty dependencyProp = System.Workflow.ComponentModel.DependencyProperty.FromName(pi.Name, this.parentActivity.GetType());
                // An ActivityBind on a dependency property becomes a binding via SetBinding
                // instead of a plain value. It goes through the same preview veto, runtime
                // recording and committed notification as other values.
                if ((dependencyProp != null) && ((value is ActivityBind)))
                {
                    String reason = FireNotification(pi, value, EventType.EventType_PreviewPropertyValueCommitted);
                    if (String.IsNullOrEmpty(reason))
                    {
                        this.parentActivity.SetBinding(dependencyProp, value as ActivityBind);                       
                        recordPropertyChangeDuringRuntime(pi, value);
                        FireNotification(pi, (Object)value, EventType.EventType_PropertyValueCommitted);
                    }
                    else
                    {
                        vetoedChanges[pi] = new PropertyChangeInfo(value, reason);
                    }
                }
                else if (value == null)
                {
                    // A null pending value, such as an indeterminate check box, is committed as
                    // null without conversion.
                    this.commitPropertyChange(pi, null, vetoedChanges);
                }                    
                else if (pi.PropertyType == typeof(String))
                {
                    this.commitPropertyChange(pi, value.ToString(), vetoedChanges);
                }
                else if (pi.PropertyType == typeof(bool))
                {
                    this.commitPropertyChange<bool>(typeof(bool), pi, value, vetoedChanges);
                }
                else if (pi.PropertyType == typeof(float))
                {
                    this.commitPropertyChange<float>(typeof(float), pi, value, vetoedChanges);
                }
                else if (pi.PropertyType == typeof(double))
                {
                    this.commitPropertyChange<double>(typeof(double), pi, value, vetoedChanges);
                }
                else if (pi.PropertyType == typeof(short))
                {
                    this.commitPropertyChange<short>(typeof(short), pi, value, vetoedChanges);
                }
                else if (pi.PropertyType == typeof(int))
                {
                    this.commitPropertyChange<int>(typeof(int), pi, value, vetoedChanges);
                }
                else if (pi.PropertyType == typeof(long))
                {
                    this.commitPropertyChange<long>(typeof(long), pi, value, vetoedChanges);
                }
                else
                {
                    // Enum values arrive as display text from the combo box and are converted back
                    // with the enum's TypeConverter in the current UI culture. If conversion
                    // throws, the raw value is committed instead by the fallback below.
                    if (typeof(System.Enum).IsAssignableFrom(pi.PropertyType))
                    {
                        try
                        {
                            TypeConverter typeConverter = TypeDescriptor.GetConverter(pi.PropertyType);
                            if (typeConverter != null)
                            {
                                Object localvalue = typeConverter.ConvertFromString(null, System.Globalization.CultureInfo.CurrentUICulture, value.ToString());
                                this.commitPropertyChange(pi, localvalue, vetoedChanges);
                                continue;
                            }
                        }
                        catch (Exception)
                        {
                        }
                    }  
                    this.commitPropertyChange(pi, value, vetoedChanges);
                }
            }

            // Need to do this after all other properties are set
            if (this.parentActivity != null)
            {
                PropertyInfo[] propertyInfos = this.parentActivity.GetType().GetProperties(BindingFlags.Public | BindingFlags.Instance);
                PropertyInfo piPromptAtRuntime = ActivityHelper.GetPropertyInfo(propertyInfos, "PromptAtRuntime");
                if (piPromptAtRuntime != null)
                {
                    // An unchecked or indeterminate box counts as false. PromptAtRuntime is
                    // committed only if that result differs from the value read at load.
                    Boolean val = this.chkPromptAtRuntime.IsChecked.HasValue && this.chkPromptAtRuntime.IsChecked.Value;
                    if (this.promptAtRuntime != val)
                    {
                        this.commitPropertyChange(piPromptAtRuntime, val, vetoedChanges);
                    }
                }
            }

            // Validation and the designer refresh run after all writes, even when every change was
            // vetoed. The veto dialog comes last.
            this.parentActivity.ValidateActivity();
            this.parentActivity.RefreshDesigner();
            this.displayVetoedChanges(vetoedChanges);

            return true;
        }

        /// <summary>
        /// Pairs a vetoed value with the reason returned by the preview-commit handler, for the
        /// summary dialog.
        /// </summary>
        internal struct PropertyChangeInfo
        {
            internal PropertyChangeInfo(Object value, String reason)
            {
                this.Value = value;
                this.Reason = reason;
            }

            internal Object Value;
            internal String Reason;
        }

        /// <summary>
        /// Shows one task dialog that lists every vetoed property, then empties the dictionary.
        /// Entries are concatenated as "Name: value;reason" with no separator between them, so two
        /// vetoes read "A: 1;r1B: 2;r2".
        /// </summary>
        private void displayVetoedChanges(Dictionary<PropertyInfo, PropertyChangeInfo> vetoedChanges)
        {
            if (vetoedChanges.Count > 0)
            {
                TaskDialog dlg = new TaskDialog();
                dlg.WindowTitle = LocalizedStrings.GetString("VetoedChangesTitle");
                dlg.MainInstruction = LocalizedStrings.GetString("VetoedChangesHeader");

                StringBuilder errorMessage = new StringBuilder();
                foreach (PropertyInfo pi in vetoedChanges.Keys)
                {
                    PropertyChangeInfo info = vetoedChanges[pi];
                    errorMessage.Append(pi.Name + ": " + info.Value + ";" + info.Reason);
                }
                dlg.ContentText = errorMessage.ToString();
                dlg.CommonButtons = TaskDialogCommonButtons.Ok;
                dlg.Show();

                vetoedChanges.Clear();
            }
        }
        
        /// <summary>
        /// Clears both the pending edits and the snapshot. The activity needs no rollback, because
        /// edits are never written to it before commit.
        /// </summary>
        protected virtual void DiscardPropertyChanges()
        {
            this.ClearPropertyValues();
        }

        private void ClearPropertyValues()
        {
            this.changedPropertyValues.Clear();
            this.originalPropertyValues.Clear();
        }

        /// <summary>
        /// The bind-editor and custom-editor handlers both forward straight to
        /// RecordPropertyValueChange, so every editor type shares the same validation and veto
        /// path.
        /// </summary>
        void bindEditor_OnPropertyValueChanged(Object sender, PropertyEventArgs e)
        {
            this.RecordPropertyValueChange(e);
        }

        void editor_OnPropertyValueChanged(Object sender, PropertyEventArgs e)
        {
            this.RecordPropertyValueChange(e);
        }

        /// <summary>
        /// Builds the property label. Its text is the property name, replaced by a non-empty
        /// DisplayName attribute, which is in turn replaced by a non-empty MapWorkflowDisplayName
        /// attribute. An access key is embedded and a ':' appended. The tooltip is the Description
        /// attribute text, or the raw property name when there is none.
        /// </summary>
        private Label CreateNameField(PropertyInfo propertyInfo, List<Char> usedShortcuts)
        {
            String propertyName = propertyInfo.Name;

            DisplayNameAttribute displayNameAtt = propertyInfo.GetAttribute<DisplayNameAttribute>();
            if (displayNameAtt != null && displayNameAtt.DisplayName != null && !String.IsNullOrEmpty(displayNameAtt.DisplayName))
            {
                propertyName = displayNameAtt.DisplayName;
            }

            // Localized display name attribute will replace non-localized display name attribute
            MapWorkflowDisplayNameAttribute displayNameLocAtt = propertyInfo.GetAttribute<MapWorkflowDisplayNameAttribute>();
            if (displayNameLocAtt != null && displayNameLocAtt.DisplayName != null && !String.IsNullOrEmpty(displayNameLocAtt.DisplayName))
            {
                propertyName = displayNameLocAtt.DisplayName;
            }

            Label labelbox = new Label();
            labelbox.VerticalAlignment = System.Windows.VerticalAlignment.Top;
            labelbox.HorizontalAlignment = System.Windows.HorizontalAlignment.Left;
            labelbox.Foreground = Brushes.White;
            labelbox.Padding = new Thickness(0, 0, 0, 0);
            labelbox.Margin = new Thickness(11, 0, 11, 5);

            DescriptionAttribute descriptionAtt = propertyInfo.GetAttribute<DescriptionAttribute>();
            if (descriptionAtt != null)
            {
                labelbox.ToolTip = descriptionAtt.Description;
            }
            else
            {
                labelbox.ToolTip = propertyInfo.Name;
            }

            labelbox.Content = GetShortcutEmbeddedName(propertyName, usedShortcuts) + ":";

            return labelbox;
        }

        #region Event Handling

        /// <summary>
        /// Lets the user drag the window by clicking anywhere on it except an Image, so image-based
        /// buttons such as help still receive their clicks.
        /// </summary>
        private void MapInputEditor_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            // Base call causes a routedEvent.Handled = true for e.
            // Unset this flag in case of clicking on inner controls.
            base.OnMouseLeftButtonDown(e);

            UIElement child = e.OriginalSource as UIElement;
            if (child != null && (child is Image))
            {
                return;
            }

            this.DragMove();
        }

        /// <summary>
        /// If committing throws, the window is closed without setting DialogResult, so the Closed
        /// handler sees no true result and does not try the commit again.
        /// </summary>
        private void OnOKClicked(object sender, RoutedEventArgs e)
        {
            bool close = true;
            try
            {
                // CommitPropertyChanges also runs from the Closed handler once DialogResult is
                // true, so the pending changes are cleared here after the commit and the Closed
                // handler finds nothing left to apply.
                close = this.CommitPropertyChanges();
                if (close)
                {
                    this.ClearPropertyValues();
                    this.DialogResult = true;
                }
            }
            catch (Exception)
            {
                this.Close();
            }
        }

        /// <summary>
        /// Setting DialogResult throws when the window was not opened with ShowDialog. The catch
        /// then closes it directly, with the pending edits already discarded.
        /// </summary>
        private void OnCancelClicked(object sender, RoutedEventArgs e)
        {
            try
            {
            this.DiscardPropertyChanges();
            this.DialogResult = false;
            }
            catch (Exception)
            {
                this.Close();
            }
        }

        /// <summary>
        /// The help icon and F1 both open the same help through HelpUtil.
        /// </summary>
        private void OnHelp(object sender, MouseButtonEventArgs e)
        {
            Autodesk.Gis.Map.Workflow.Services.HelpUtil.ShowHelp();
        }

        private void OnF1Help(object sender, RoutedEventArgs e)
        {
            Autodesk.Gis.Map.Workflow.Services.HelpUtil.ShowHelp();
        }

        #endregion
    }
}
