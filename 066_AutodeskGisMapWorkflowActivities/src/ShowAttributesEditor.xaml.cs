/*
 * Provides the custom input panel for the ShowAttributes activity inside a MapInputEditor host.
 * SetHost stores the host and then builds the panel: the radio buttons reflect SourceType, and
 * drop-down bind editors for SelectedFeatures, Id and FeatureClass are registered with the host
 * and forward their changes to it. Toggling the radio buttons shows the matching panel and records
 * the new SourceType as the enum member's name. The four properties handled here are listed in
 * ExcludeProperties.
 */
namespace Autodesk.Gis.Map.Workflow.Activities
{
    using System.Collections.Specialized;
    using System.ComponentModel.Design;
    using System.Windows;
    using System.Windows.Controls;
    using System.Reflection;
    using System.Workflow.ComponentModel;
    using Autodesk.Gis.Map.Workflow.ComponentModel;
    using Autodesk.Gis.Map.Workflow.Services;

    /// <summary>
    /// Interaction logic for ShowAttributesEditor.xaml
    /// </summary>
    public partial class ShowAttributesEditor : UserControl, IInputEditor
    {

        #region Const

        /// <summary>
        /// Activity property names. They are used both to find each PropertyInfo by name and to
        /// fill ExcludeProperties.
        /// </summary>
        const string sourceType = "SourceType";
        const string selectedFeatures = "SelectedFeatures";
        const string featureClass = "FeatureClass";
        const string id = "Id";

        #endregion

        #region Private Members

        private MapInputEditor parentWindow = null;
        private ShowAttributes activity;
        /// <summary>
        /// Filled only by the constructor that takes an activity. The parameterless constructor
        /// leaves this empty and activity null.
        /// </summary>
        StringCollection excludeProperties = new StringCollection();

        #endregion

        #region Constructor & Initialization

        /// <summary>
        /// Default Constructor 
        /// </summary>
		public ShowAttributesEditor()
        {
            InitializeComponent();
        }

		public ShowAttributesEditor(Activity activity)
        {
            InitializeComponent();
            // Kept as ShowAttributes; Init reads its SourceType and reflects over its properties.
            this.activity = activity as ShowAttributes;

            excludeProperties.Add(sourceType);
            excludeProperties.Add(selectedFeatures);
            excludeProperties.Add(featureClass);
            excludeProperties.Add(id);            
        }

        #endregion

        #region IControlItem Members

        public FrameworkElement GetInputControl()
        {
            return this;
        }

        public StringCollection ExcludeProperties
        {
            get
            {
                return this.excludeProperties;
            }
        }

        #endregion

        #region IInputEditor Members

        /// <summary>
        /// Init runs only after parentWindow is set, because AddBindEditor writes into the host's
        /// PropertyControls.
        /// </summary>
        public void SetHost(MapInputEditor inputEditor)
        {
            parentWindow = inputEditor;
            Init();
        }

        #endregion

        #region Methods

        private void Init()
        {
            // Any SourceType other than SelectionSet checks the feature class radio button.
            SourceTypeEnum enumValue = this.activity.SourceType;
            if (enumValue == SourceTypeEnum.SelectionSet)
            {
                this.SlectionSetSource.IsChecked = true;
            }
            else
            {
                this.FeatureClassSource.IsChecked = true;
            }

            PropertyInfo[] properties = this.activity.GetType().GetProperties();
            AddBindEditor(properties, selectedFeatures, this.SelectedFeaturesPanel, this.SelectedFeaturesLabel);
            AddBindEditor(properties, id, this.ConnectionIDPanel, this.ConnectionIDLabel);
            AddBindEditor(properties, featureClass, this.FeatureClassNamePanel, this.FeatureClassNameLabel);
        }


        /// <summary>
        /// Creates a DropDownBindEditor for the named property inside parentPanel and registers it
        /// in the host's PropertyControls under its PropertyInfo, replacing any earlier entry for
        /// that key. Its changes are forwarded to the host, and the label's access key targets the
        /// editor's inner control.
        /// </summary>
        private void AddBindEditor(PropertyInfo[] properties, string propName, Panel parentPanel,Label nameField)
        {
            PropertyInfo propInfo = ActivityHelper.GetPropertyInfo(properties, propName);
            DropDownBindEditor editor = new DropDownBindEditor(propInfo, this.activity, parentPanel) { Margin = new Thickness(10, 0, 11, 11) };

            parentWindow.PropertyControls[propInfo] = editor;
            editor.OnPropertyValueChanged += new PropertyValueChangeHandler(OnPropertyValueChanged);
            nameField.Target = editor.KeyboardShortcutTarget;
        }

        private void OnPropertyValueChanged(object sender, PropertyEventArgs e)
        {
            if (parentWindow != null)
            {
                parentWindow.RecordPropertyValueChange(e);
            }
        }


        #endregion

        private void ChangeSourceType(object sender, RoutedEventArgs e)
        {
            // Returns while either radio button field is still null, so the handler does nothing
            // until both exist.
            if (this.SlectionSetSource == null || this.FeatureClassSource == null)
            {
                return;
            }

            PropertyInfo[] properties = this.activity.GetType().GetProperties();

            PropertyInfo propInfo = ActivityHelper.GetPropertyInfo(properties, sourceType);

            // Only one of the two source panels is visible at a time. SourceType is recorded as
            // the enum member's name, for example "SelectionSet".
            if (this.SlectionSetSource.IsChecked.Value)
            {
                this.FeatureClassSourcePanel.Visibility = Visibility.Collapsed;
                this.SelectionSetSourcePanel.Visibility = Visibility.Visible;
                this.parentWindow.RecordPropertyValueChange(new PropertyEventArgs(propInfo, SourceTypeEnum.SelectionSet.ToString()));
            }
            else
            {
                this.FeatureClassSourcePanel.Visibility = Visibility.Visible;
                this.SelectionSetSourcePanel.Visibility = Visibility.Collapsed;
                this.parentWindow.RecordPropertyValueChange(new PropertyEventArgs(propInfo, SourceTypeEnum.FeatureClass.ToString()));
            }

        }
    }
}
