/*
 * Provides the WPF parameter panel for a SelectFeatures activity inside a MapInputEditor host. The
 * constructor that takes the activity lists five properties for the host to hide, because this
 * panel edits them itself. The host then calls SetHost, and Init copies the activity's select type
 * and select mode into radio buttons and a combo box. Init also builds a drop-down bind editor for
 * each of the three layer properties and registers it with the host. Later changes to the radio
 * buttons, the combo box or the layer editors are reported to the host through
 * RecordPropertyValueChange; enum choices are sent as the enum member's name.
 */
using System.Collections.Specialized;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Workflow.Activities;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Compiler;
using System.Workflow.ComponentModel.Design;
using OSGeo.MapGuide;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.Services;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    #region SelectFeaturesEditor

    /// <summary>
    /// Class for the parameter editor of the SelectFeatures activity.
    /// </summary>
    public partial class SelectFeaturesEditor : UserControl, IInputEditor
    {
        #region Properties

        /// <summary>
        /// These strings must match SelectFeatures property names exactly. They serve both as
        /// exclusion keys and as reflection lookup names.
        /// </summary>
        private const string selectType = "SelectType";
        private const string layer = "Layer";
        private const string sourceLayer = "SourceLayer";
        private const string targetLayer = "TargetLayer";
        private const string selectMode = "SelectMode";

        #endregion

        #region Member variables

        /// <summary>
        /// Null until SetHost; Init and ChangeSelectedType use it without a null check.
        /// </summary>
        private MapInputEditor parentWindow = null;
        /// <summary>
        /// The cast gives null when the activity is not a SelectFeatures, and Init dereferences it.
        /// </summary>
        private SelectFeatures activity = null;

        #endregion

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the SelectFeaturesEditor class.
        /// </summary>
        public SelectFeaturesEditor()
        {
            // This constructor leaves the activity null and excludes no properties. Init reads the
            // activity, so SetHost needs an instance built with the other constructor.
            InitializeComponent();
        }

        /// <summary>
        /// Initializes a new instance of the SelectFeaturesEditor class.
        /// </summary>
        /// <param name="activity">The activity that is bound with this SelectFeaturesEditor.</param>
        public SelectFeaturesEditor(Activity activity)
        {
            InitializeComponent();
            this.activity = activity as SelectFeatures;

            // The host leaves these five properties out of its own list, so they are not shown
            // twice.
            excludeProperties.Add(selectType);
            excludeProperties.Add(layer);
            excludeProperties.Add(sourceLayer);
            excludeProperties.Add(targetLayer);
            excludeProperties.Add(selectMode);
        }

        #endregion

        #region GetInputeControl

        /// <summary>
        /// Gets the System.Windows.FrameworkElement this object is hosting.
        /// </summary>
        /// <returns>The System.Windows.FrameworkElement this object hosts, which generally
        /// returns with itself.</returns>
        public FrameworkElement GetInputControl()
        {
            return (this as FrameworkElement);
        }

        #endregion

        #region ExcludeProperties

        /// <summary>
        /// The collection is initialized at its declaration, so it already exists when the
        /// constructor body adds the names.
        /// </summary>
        private StringCollection excludeProperties = new StringCollection();

        /// <summary>
        /// Gets the StringCollection of the properties the editor do not
        /// want to see being shown in the MapInputEditor host.
        /// </summary>
        /// <returns>The StringCollection of the properties the editor do not
        /// want to see being shown in the MapInputEditor host.</returns>
        public StringCollection ExcludeProperties
        {
            get
            {
                // The same collection is returned on every call, not a copy.
                return (excludeProperties);
            }
        }

        #endregion

        #region SetHost

        /// <summary>
        /// Sets the MapInputEditor host instance.
        /// </summary>
        /// <param name="inputEditor">The MapInputEditor host instance. It is set by the framework.</param>
        public void SetHost(MapInputEditor inputEditor)
        {
            parentWindow = inputEditor;

            // Init runs only after parentWindow is set, because AddBindEditor writes into the
            // host's PropertyControls.
            Init();
        }

        #endregion

        #region Methods

        /// <summary>
        ///  Adjusts the view of the UI control for the SelectFeatures activity based on the given property.
        /// </summary>
        private void Init()
        {
            // A select type not listed here leaves the radio buttons as the XAML sets them.
            switch ( activity.SelectType )
            {
                case SelectTypeEnum.SelectByPrompt :
                    SelectByPrompt.IsChecked = true;
                    break;

                case SelectTypeEnum.SelectyByLayer :
                    SelectByLayer.IsChecked = true;
                    break;

                case SelectTypeEnum.SelectByLocation :
                    SelectByLocation.IsChecked = true;
                    break;
            }

            // Crossing maps to combo index 0 and Contains to index 1. This order must match the
            // combo box items and the reverse mapping in cmbPropValue_SelectionChanged.
            switch (activity.SelectMode)
            {
                case SelectModeEnum.Crossing:
                    selectModeComboBox.SelectedIndex = 0;
                    break;

                case SelectModeEnum.Contains:
                    selectModeComboBox.SelectedIndex = 1;
                    break;
            }

            selectModeLabel.Target = selectModeComboBox;

            // The property list is read once by reflection and reused for all three layer editors.
            PropertyInfo[] propertyInfos = activity.GetType().GetProperties();
            AddBindEditor(propertyInfos, layer, layerNamePanel, layerNameLabel);
            AddBindEditor(propertyInfos, sourceLayer, sourceLayerNamePanel, sourceLayerNameLabel);
            AddBindEditor(propertyInfos, targetLayer, targetLayerNamePanel, targetLayerNameLabel);
        }

        /// <summary>
        /// Looks up the named property, builds a drop-down bind editor in the given panel and
        /// registers it with the host under that PropertyInfo. The editor's change events are
        /// relayed to the host, and the label's access key is pointed at the editor. The activity
        /// is cast to MapSequence here.
        /// </summary>
        private void AddBindEditor(PropertyInfo[] properties, string propName, Panel parentPanel, Label nameField)
        {
            PropertyInfo pInfo = ActivityHelper.GetPropertyInfo(properties, propName);

            DropDownBindEditor dropDownBindEditor = new DropDownBindEditor(pInfo,
                (MapSequence)activity, parentPanel);

            dropDownBindEditor.Margin = new Thickness(10, 0, 11, 11);

            // Assigning by key replaces any control already registered for the same property.
            parentWindow.PropertyControls[pInfo] = dropDownBindEditor;

            dropDownBindEditor.OnPropertyValueChanged +=
                OnPropertyValueChanged;

            nameField.Target = dropDownBindEditor.KeyboardShortcutTarget;
        }

        private void cmbPropValue_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            ComboBox cmb = e.OriginalSource as ComboBox;
            // Only events raised by a ComboBox that add a selection are handled; a cleared
            // selection is ignored.
            if (cmb != null && e.AddedItems.Count > 0)
            {
                PropertyInfo pInfo = ActivityHelper.GetPropertyInfo(
                            activity.GetType().GetProperties(), selectMode);
                // The combo index is mapped back to an enum name, so index 1 records "Contains".
                // Any other index records nothing.
                switch (cmb.SelectedIndex)
                {
                    case 0:
                        parentWindow.RecordPropertyValueChange(new PropertyEventArgs(pInfo, SelectModeEnum.Crossing.ToString()));
                        break;

                    case 1:
                        parentWindow.RecordPropertyValueChange(new PropertyEventArgs(pInfo, SelectModeEnum.Contains.ToString()));
                        break;
                }
            }
        }

        private void OnPropertyValueChanged(object sender, PropertyEventArgs e)
        {
            // Changes are relayed only after a host has been set.
            if (parentWindow != null)
            {
                parentWindow.RecordPropertyValueChange(e);
            }
        }

        /// <summary>
        /// Changes the select type.
        /// </summary>       
        private void ChangeSelectedType(object sender, RoutedEventArgs e)
        {
            // Checked events can arrive while the XAML is still loading, before all three radio
            // buttons exist. Returning early avoids a null dereference.
            if (SelectByPrompt == null || SelectByLayer == null || SelectByLocation == null)
            {
                return;
            }

            PropertyInfo pInfo = ActivityHelper.GetPropertyInfo(
                            activity.GetType().GetProperties(), selectType);

            // The radio buttons are tested in order and the first checked one wins. It shows its
            // own panel, hides the other two and records its enum name as the new select type.
            if (SelectByPrompt.IsChecked.Value)
            {
                SelectByLayerPanel.Visibility = Visibility.Collapsed;
                SelectByPromptPanel.Visibility = Visibility.Visible;
                SelectByLocationPanel.Visibility = Visibility.Collapsed;

                //setproperty
                parentWindow.RecordPropertyValueChange(new PropertyEventArgs(pInfo,
                    SelectTypeEnum.SelectByPrompt.ToString()));

                return;
            }

            if (SelectByLayer.IsChecked.Value)
            {
                SelectByLayerPanel.Visibility = Visibility.Visible;
                SelectByPromptPanel.Visibility = Visibility.Collapsed;
                SelectByLocationPanel.Visibility = Visibility.Collapsed;

                //setproperty
                parentWindow.RecordPropertyValueChange(new PropertyEventArgs(pInfo,
                    SelectTypeEnum.SelectyByLayer.ToString()));

                return;
            }

            if (SelectByLocation.IsChecked.Value)
            {
                SelectByLayerPanel.Visibility = Visibility.Collapsed;
                SelectByPromptPanel.Visibility = Visibility.Collapsed;
                SelectByLocationPanel.Visibility = Visibility.Visible;

                //setproperty
                parentWindow.RecordPropertyValueChange(new PropertyEventArgs(pInfo,
                    SelectTypeEnum.SelectByLocation.ToString()));
            }
        }

        #endregion
    }

    #endregion
}
