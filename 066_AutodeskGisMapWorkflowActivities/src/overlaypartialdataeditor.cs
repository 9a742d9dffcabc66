/*
 * Builds and drives the input panel for an overlay activity. It lets the user name the source and
 * overlay data either as map layers or as feature classes with feature sources, and keeps the
 * dependent controls in step. SetHost must run first: it stores the host, picks the starting mode,
 * creates the six source and overlay editors, and registers them in the host's PropertyControls
 * map, which later handlers use to find controls by PropertyInfo. Change handlers record the
 * source and overlay geometry types, which filter the overlay editors and the overlay type
 * choices. Other handlers refresh unit controls and enforce the sliver tolerance input rules. The
 * suggest button asks OverlayMgd.FeatureEditor for tolerances and converts them into the selected
 * units.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using System.Text;
using System.Workflow.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Services;
using System.Reflection;
using Autodesk.Gis.Map.Workflow.ComponentModel.UITypeEditors;
using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// Interaction logic for OverlayPartialDataEditor.xaml
    /// </summary>
    public partial class OverlayPartialDataEditor : UserControl, IInputEditor
    {
        /// <summary>
        /// Property names returned through ExcludeProperties; filled once in the constructor.
        /// </summary>
        private StringCollection excludeProperties = new StringCollection();

        /// <summary>
        /// Activity property names for the source and overlay inputs. They are used for reflection
        /// lookups, for keys in the host's PropertyControls map, and for Contains tests when wiring
        /// editors, so renaming an activity property means changing the matching string here.
        /// </summary>
        const string sourceFeatureClassName = "SourceFeatureClass";
        const string sourceFeatureSourceName = "SourceFeatureSource";
        const string sourceLayerName = "SourceLayer";
        const string overlayFeatureClassName = "OverlayFeatureClass";
        const string overlayFeatureSourceName = "OverlayFeatureSource";
        const string overlayLayerName = "OverlayLayer";

        /// <summary>
        /// Null when the constructor receives an Activity that is not an Overlay.
        /// </summary>
        private Overlay activity;

        /// <summary>
        /// Host set in SetHost; its PropertyControls map is read by nearly every helper below, so
        /// those helpers need SetHost to have run.
        /// </summary>
        private MapInputEditor parentWindow;
        /// <summary>
        /// Geometry type strings such as "(Points)" or "(Lines)" read from the editors. They decide
        /// the overlay editor's GeomFilter and which overlay type items stay enabled.
        /// </summary>
        private string m_sourceGeomType;
        private string m_overlayGeomType;
        private bool sourceFeatureClassEnabled;
        private bool sourceLayerEnabled;
        private bool ignoreCommit;
        /// <summary>
        /// Units and length filled by refreshUnitControls from the source feature source.
        /// suggestButton_Click then uses them as the units to convert from.
        /// </summary>
        private AreaUnitType sliverUnitType;
        private LengthUnitType ordinateUnitType;
        private double unitLength;

        /// <summary>
        /// Editors created in SetHost; refreshSuggestButton and suggestButton_Click read their
        /// PropertyValue and BindEditor.
        /// </summary>
        FeatureClassLayerEditor sourceLayerEditor;
        FeatureClassLayerEditor overlayLayerEditor;
        FeatureClassLayerEditor sourceFeatureClassEditor;
        DropDownBindEditor sourceFeatureSourceEditor;
        FeatureClassLayerEditor overlayFeatureClassEditor;
        DropDownBindEditor overlayFeatureSourceEditor;

        /// <summary>
        /// Created once in SetHost and placed in the host's optional parameters pane; its tolerance
        /// text boxes, unit combo boxes and suggest button are used here.
        /// </summary>
        private OverlayOptionalDataEditor optionalDataEditor = null;

        /// <summary>
        /// Only stores the activity and fills the exclusion list; no editors exist until SetHost
        /// supplies the host.
        /// </summary>
        public OverlayPartialDataEditor(Activity activity)
        {
            InitializeComponent();
            this.activity = activity as Overlay;

            // The six source and overlay properties get their own editors in SetHost; the
            // tolerance, unit, validation and output property names are excluded as well.
            excludeProperties.Add(sourceLayerName);
            excludeProperties.Add(sourceFeatureClassName);
            excludeProperties.Add(sourceFeatureSourceName);
            excludeProperties.Add(overlayLayerName);
            excludeProperties.Add(overlayFeatureClassName);
            excludeProperties.Add(overlayFeatureSourceName);
            excludeProperties.Add("NeedToValidateOutputFile");
            excludeProperties.Add("LengthTolerance");
            excludeProperties.Add("CeilingTolerance");
            excludeProperties.Add("FloorTolerance");
            excludeProperties.Add("SliverUnit");
            excludeProperties.Add("OrdinateUnit");
            excludeProperties.Add("OutputProperties");
        }


        #region Methods
        /// <summary>
        /// Creates a drop-down bind editor for one feature source property. It registers the editor
        /// in the host map so getBindEditorForFeatureSource can find it, and routes its changes
        /// through OnPropertyValueChanged.
        /// </summary>
        private DropDownBindEditor AddBindEditor(PropertyInfo[] properties, string propName, Panel parentPanel, Label nameField)
        {
            PropertyInfo pInfo = ActivityHelper.GetPropertyInfo(properties, propName);
            DropDownBindEditor editor = new DropDownBindEditor(pInfo, (MapSequence)activity, parentPanel);
            // The overlay feature source editor gets no bottom margin; every other bind editor
            // gets 11.
            if (propName.Equals(overlayFeatureSourceName))
            {
                editor.Margin = new System.Windows.Thickness(10, 0, 11, 0);
            }
            else
            {
                editor.Margin = new System.Windows.Thickness(10, 0, 11, 11);
            }

            // Uses parentWindow directly, so this must only be called from SetHost after the host
            // is stored.
            parentWindow.PropertyControls[pInfo] = editor;
            editor.OnPropertyValueChanged += OnPropertyValueChanged;
            nameField.Target = editor.KeyboardShortcutTarget;
            return editor;
        }

        /// <summary>
        /// Creates a layer or feature class editor for propName and wires it to the matching source
        /// or overlay properties. It returns null when the property is missing. isLayer chooses
        /// layer-only or class-only display. isLayerChecked chooses which editors seed the stored
        /// geometry types: layer editors when true, class editors when false.
        /// </summary>
        private FeatureClassLayerEditor AddFeatureClassLayerEditor(PropertyInfo[] properties, string propName, bool isLayer, Panel parentPanel, Label nameField, bool bindable, bool isLayerChecked)
        {
            PropertyInfo pInfo = ActivityHelper.GetPropertyInfo(properties, propName);
            if (null != pInfo)
            {
                // The property's DescriptionAttribute text becomes the label tooltip.
                System.ComponentModel.DescriptionAttribute desAttri = ReflectionUtils.GetAttribute<System.ComponentModel.DescriptionAttribute>(pInfo);
                if (desAttri != null)
                {
                    nameField.ToolTip = desAttri.Description;
                }
                UITypeEditor typeEditor = null;
                // The editor is created and added to the panel only on this path.
                if (bindable)
                {
                    typeEditor = new FeatureClassLayerUIEditor();
                    typeEditor.Initialize(activity, pInfo);
                    nameField.Target = typeEditor.KeyboardShortcutTarget;
                    Control editor = typeEditor.Editor as Control;
                    if (editor != null)
                    {
                        // Overlay layer editor gets no bottom margin; others get 11.
                        if (propName.Equals(overlayLayerName))
                        {
                            editor.Margin = new System.Windows.Thickness(10, 0, 11, 0);
                        }
                        else
                        {
                            editor.Margin = new System.Windows.Thickness(10, 0, 11, 11);
                        }

                        FeatureClassLayerEditor fclEditor = editor as FeatureClassLayerEditor;
                        if (fclEditor != null)
                        {
                            // Current activity value, read only to set the enabled flags below.
                            object propValue = ReflectionUtils.GetPropertyValue(activity, pInfo);
                            if (isLayer)
                            {
                                fclEditor.LayerPropertyName = propName;
                                // Separates "SourceLayer" from "OverlayLayer". Each layer editor
                                // is pointed at its own side's feature class and feature source
                                // names and gets its side's change handler.
                                if (propName.Contains("Source"))
                                {
                                    fclEditor.OnPropertyValueChanged += OnSourceLayerDataChanged;
                                    fclEditor.FeatureClassPropertyName = sourceFeatureClassName;
                                    fclEditor.FeatureSourcePropertyName = sourceFeatureSourceName;
                                    // In layer mode the layer editor's geometry type seeds the
                                    // stored type; in class mode the class editor's does (see the
                                    // matching test below).
                                    if (isLayerChecked)
                                    {
                                        m_sourceGeomType = fclEditor.GeomType;
                                    }

                                    sourceLayerEnabled = (null != propValue);
                                }
                                else
                                {
                                    fclEditor.OnPropertyValueChanged += OnOverlayLayerDataChanged;
                                    fclEditor.FeatureClassPropertyName = overlayFeatureClassName;
                                    fclEditor.FeatureSourcePropertyName = overlayFeatureSourceName;
                                    if (isLayerChecked)
                                    {
                                        m_overlayGeomType = fclEditor.GeomType;
                                    }
                                    
                                }

                                // Layer editors list layers only; class editors further down list
                                // feature classes only.
                                fclEditor.DisplayWhat = FeatureClassLayerEditor.Show.ShowLayersOnly;
                            }
                            else
                            {
                                // Source side. Only the feature class editor gets the source
                                // feature change handler; the class, source and layer names are
                                // all linked so the editor knows its sibling properties.
                                if (propName.Contains(sourceFeatureClassName) || propName.Contains(sourceFeatureSourceName))
                                {
                                    if (propName.Contains(sourceFeatureClassName))
                                    {
                                        fclEditor.OnPropertyValueChanged += OnSourceFeatureDataChanged;
                                    }

                                    fclEditor.FeatureClassPropertyName = sourceFeatureClassName;
                                    fclEditor.FeatureSourcePropertyName = sourceFeatureSourceName;
                                    fclEditor.LayerPropertyName = sourceLayerName;
                                    // Opposite test to the layer branch, so exactly one editor per
                                    // side seeds the geometry type for the chosen mode.
                                    if (!isLayerChecked)
                                    {
                                        m_sourceGeomType = fclEditor.GeomType;
                                    }

                                    sourceFeatureClassEnabled = (null != propValue);
                                }
                                else
                                {
                                    if (propName.Contains(overlayFeatureClassName))
                                    {
                                        fclEditor.OnPropertyValueChanged += OnOverlayFeatureDataChanged;
                                    }
                                    fclEditor.FeatureClassPropertyName = overlayFeatureClassName;
                                    fclEditor.FeatureSourcePropertyName = overlayFeatureSourceName;
                                    fclEditor.LayerPropertyName = overlayLayerName;
                                    if (!isLayerChecked)
                                    {
                                        m_overlayGeomType = fclEditor.GeomType;
                                    }
                                    
                                }
                                fclEditor.DisplayWhat = FeatureClassLayerEditor.Show.ShowFeatureClassesOnly;
                            }
                        }
                        // Each created editor also gets the generic handler, which records the
                        // change with the host and refreshes the suggest button.
                        typeEditor.OnPropertyValueChanged += OnPropertyValueChanged;
                    }
                    parentPanel.Children.Add(editor);
                }
                if (typeEditor != null)
                {
                    // Registers the editor so later lookups by PropertyInfo, for example in
                    // refreshOverlayFeatureClassLayerEditor, find it.
                    parentWindow.PropertyControls[pInfo] = typeEditor.Editor;
                }
                nameField.Target = typeEditor.KeyboardShortcutTarget;
                return (typeEditor.Editor as FeatureClassLayerEditor);
            }
            return null;
        }

        /// <summary>
        /// Records null for both layer properties through the host. Nothing is recorded unless both
        /// properties exist and the host is set.
        /// </summary>
        private void resetLayerValues()
        {
            PropertyInfo propInfo = ActivityHelper.GetPropertyInfo(activity.GetType().GetProperties(), sourceLayerName);
            PropertyInfo propInfo2 = ActivityHelper.GetPropertyInfo(activity.GetType().GetProperties(), overlayLayerName);

            if (null != propInfo && null != propInfo2 && null != parentWindow)
            {
                parentWindow.RecordPropertyValueChange(new PropertyEventArgs(propInfo, null));
                parentWindow.RecordPropertyValueChange(new PropertyEventArgs(propInfo2, null));
            }
        }

        /// <summary>
        /// Records null for all four feature class and feature source properties, under the same
        /// all-present condition as resetLayerValues.
        /// </summary>
        private void resetFeatureClassValues()
        {
            PropertyInfo propInfo = ActivityHelper.GetPropertyInfo(activity.GetType().GetProperties(), sourceFeatureClassName);
            PropertyInfo propInfo2 = ActivityHelper.GetPropertyInfo(activity.GetType().GetProperties(), overlayFeatureClassName);
            PropertyInfo propInfo3 = ActivityHelper.GetPropertyInfo(activity.GetType().GetProperties(), sourceFeatureSourceName);
            PropertyInfo propInfo4 = ActivityHelper.GetPropertyInfo(activity.GetType().GetProperties(), overlayFeatureSourceName);

            if (null != propInfo && null != propInfo2 && null != propInfo3 && null != propInfo4 && null != parentWindow)
            {
                parentWindow.RecordPropertyValueChange(new PropertyEventArgs(propInfo, null));
                parentWindow.RecordPropertyValueChange(new PropertyEventArgs(propInfo2, null));
                parentWindow.RecordPropertyValueChange(new PropertyEventArgs(propInfo3, null));
                parentWindow.RecordPropertyValueChange(new PropertyEventArgs(propInfo4, null));
            }
        }

        /// <summary>
        /// Keeps the two input modes apart. When a feature source is bound, both layer values are
        /// cleared; when a layer is bound, all four class and source values are cleared.
        /// messageFromComboBox is true only from the feature class handlers and also copies the
        /// value into the matching feature source box.
        /// </summary>
        private void updateControls(PropertyEventArgs e, bool messageFromComboBox)
        {
            object value = e.Value;
            bool isBinded = (value is ActivityBind);

            // Each feature source branch acts only when the event's property name is that feature
            // source.
            if (e.PropertyInfo.Name == overlayFeatureSourceName)
            {
                if (messageFromComboBox)
                {
                    setFeatureSourceControlValue(overlayFeatureSourceName, e.Value);
                }
                if (isBinded)
                {
                    resetLayerValues();
                }
            }
            else if (e.PropertyInfo.Name == sourceFeatureSourceName)
            {
                if (messageFromComboBox)
                {
                    setFeatureSourceControlValue(sourceFeatureSourceName, e.Value);
                }
                if (isBinded)
                {
                    resetLayerValues();
                }
            }
            else if (e.PropertyInfo.Name == sourceLayerName || e.PropertyInfo.Name == overlayLayerName)
            {
                if (isBinded)
                {     
                    resetFeatureClassValues();
                }
            }
        }

        /// <summary>
        /// Runs only for a plain non-null value. It stores the overlay geometry type and recomputes
        /// the allowed overlay types.
        /// </summary>
        private void OnOverlayFeatureDataChanged(object sender, PropertyEventArgs e)
        {
            if ((!(e.Value is ActivityBind)) && (e.Value != null))
            {
                updateControls(e, true);
                FeatureClassLayerEditor editor = (FeatureClassLayerEditor)sender;
                m_overlayGeomType = editor.GeomType;

                refreshOverlayTypeComboBox();
            }
        }

        /// <summary>
        /// Runs only for a plain non-null value. It stores the source geometry type and re-filters
        /// the overlay class editor by it. It loads the unit controls from the chosen feature
        /// source, then recomputes the allowed overlay types.
        /// </summary>
        private void OnSourceFeatureDataChanged(object sender, PropertyEventArgs e)
        {
            if ((!(e.Value is ActivityBind)) && (e.Value != null))
            {
                updateControls(e, true);
                FeatureClassLayerEditor editor = (FeatureClassLayerEditor)sender;
                m_sourceGeomType = editor.GeomType;
                // Also enables the overlay feature source box; see
                // refreshOverlayFeatureClassLayerEditor.
                refreshOverlayFeatureClassLayerEditor(overlayFeatureClassName);

                // Units are refreshed only when the class editor's bind editor has a non-empty
                // feature source; it is first turned into a platform URI.
                FeatureClassDropDownBindEditor bindEditor = editor.BindEditor as FeatureClassDropDownBindEditor;
                if (null != bindEditor)
                {
                    string featureSource = bindEditor.FeatureSource;

                    if (!String.IsNullOrEmpty(featureSource))
                    {
                        string sourceFeatureSource = Activities.GeoProcessingActivities.OverlayUtils.GeneratePlatformFSUri(featureSource);
                        refreshUnitControls(sourceFeatureSource);
                    }
                }

                refreshOverlayTypeComboBox();
            }
        }

        /// <summary>
        /// Plain non-null overlay layer values only; stores the overlay geometry type and
        /// recomputes the overlay types.
        /// </summary>
        private void OnOverlayLayerDataChanged(object sender, PropertyEventArgs e)
        {
            if ((!(e.Value is ActivityBind)) && (e.Value != null))
            {
                FeatureClassLayerEditor editor = (FeatureClassLayerEditor)sender;
                m_overlayGeomType = editor.GeomType;
                refreshOverlayTypeComboBox();
            }
        }

        /// <summary>
        /// The condition holds for any non-null value, bound or not.
        /// </summary>
        private void OnSourceLayerDataChanged(object sender, PropertyEventArgs e)
        {
            if ((e.Value is ActivityBind) || (e.Value != null))
            {
                FeatureClassLayerEditor editor = (FeatureClassLayerEditor)sender;
                m_sourceGeomType = editor.GeomType;
                refreshOverlayFeatureClassLayerEditor(overlayLayerName);

                // The layer is looked up from the editor's value as a string. Units and overlay
                // types are refreshed only when a layer is found; its FeatureSourceId supplies the
                // units.
                MgLayerBase layer = Utility.GetMgLayer(sourceLayerEditor.PropertyValue.ToString());
                if (null != layer)
                {
                    refreshUnitControls(layer.FeatureSourceId);
                    refreshOverlayTypeComboBox();
                }                
            }
        }

        /// <summary>
        /// Shared handler for every editor created here. messageFromComboBox is false, so
        /// updateControls only does its binding resets.
        /// </summary>
        private void OnPropertyValueChanged(object sender, PropertyEventArgs e)
        {
            updateControls(e, false);
            if (null != parentWindow)
            {
                parentWindow.RecordPropertyValueChange(e);
            }

            refreshSuggestButton();
            // A new output file name clears the activity's NeedToValidateOutputFile flag.
            if (e.PropertyInfo.Name == "OutputFile" && activity != null)
            {
                activity.NeedToValidateOutputFile = false;
            }
        }

        public StringCollection ExcludeProperties
        {
            get { return excludeProperties; }
        }

        public FrameworkElement GetInputControl()
        {
            return this;
        }
        
        /// <summary>
        /// Reads an activity property by name through reflection.
        /// </summary>
        private object getPropValue(string propName)
        {
            PropertyInfo pInfo = ActivityHelper.GetPropertyInfo(activity.GetType().GetProperties(), propName);
            return ReflectionUtils.GetPropertyValue(activity, pInfo);
        }

        /// <summary>
        /// Called by the host before anything else here can run. Layer mode is the default. Feature
        /// class mode is chosen only when neither layer has a string value and at least one class
        /// or source property holds a non-empty string.
        /// </summary>
        public void SetHost(MapInputEditor inputEditor)
        {
            parentWindow = inputEditor;
            bool isLayerCheckedDefault = true;            

            object sourceLayerValue = getPropValue(sourceLayerName);
            object overlayLayerValue = getPropValue(overlayLayerName);
            object sourceFCValue = getPropValue(sourceFeatureClassName);
            object overlayFCValue = getPropValue(overlayFeatureClassName);
            object sourceFS = getPropValue(sourceFeatureSourceName);
            object overlayFS = getPropValue(overlayFeatureSourceName);

            // A value that is not a string, such as an ActivityBind, gives null here and so counts
            // as empty in the tests below.
            string sourceLayerValueStr = sourceLayerValue as string;
            string overlayLayerValueStr = overlayLayerValue as string;
            if (sourceLayerValue == null || string.IsNullOrEmpty(sourceLayerValueStr)) //If no Source Layer
            {
                if (overlayLayerValue == null || string.IsNullOrEmpty(overlayLayerValueStr)) //and no Overlay Layer
                {
                    // Example: no layers, SourceFeatureClass "Parcels", everything else null, so
                    // this holds and the panel opens with FeatureClasses checked.
                    if ((sourceFCValue != null && !string.IsNullOrEmpty(sourceFCValue as string))  //but either Source FC, Source FS, Overlay FC, Overlay FS contains value
                        || (overlayFCValue != null && !string.IsNullOrEmpty(overlayFCValue as string))
                        || (sourceFS != null && !string.IsNullOrEmpty(sourceFS as string))
                        || (overlayFS != null && !string.IsNullOrEmpty(overlayFS as string)))
                    {
                        isLayerCheckedDefault = false;
                    }
                }
            }           

            PropertyInfo[] properties = this.activity.GetType().GetProperties();

            // Editors are built in this order with the mode flag, so the geometry types stored
            // during creation match the chosen mode.
            sourceLayerEditor = AddFeatureClassLayerEditor(properties, sourceLayerName, true, sourceLayerPanel, sourceLayerLabel, true, isLayerCheckedDefault);
            overlayLayerEditor = AddFeatureClassLayerEditor(properties, overlayLayerName, true, overlayLayerPanel, overlayLayerLabel, true, isLayerCheckedDefault);
            sourceFeatureClassEditor = AddFeatureClassLayerEditor(properties, sourceFeatureClassName, false, sourceFeatureClassPanel, sourceFeatureClassLabel, true, isLayerCheckedDefault);
            sourceFeatureSourceEditor = AddBindEditor(properties, sourceFeatureSourceName, sourceFeatureSourcePanel, sourceFeatureSourceLabel);
            overlayFeatureClassEditor = AddFeatureClassLayerEditor(properties, overlayFeatureClassName, false, overlayFeatureClassPanel, overlayFeatureClassLabel, true, isLayerCheckedDefault);
            overlayFeatureSourceEditor = AddBindEditor(properties, overlayFeatureSourceName, overlayFeatureSourcePanel, overlayFeatureSourceLabel);

            // In class mode both feature source boxes start disabled but keep their values;
            // choosing a source class re-enables the overlay one.
            if (isLayerCheckedDefault)
            {
                Layers.IsChecked = true;
            }
            else
            {
                FeatureClasses.IsChecked = true;
                disableFeatureSourceControl(sourceFeatureSourceName, false);
                disableFeatureSourceControl(overlayFeatureSourceName, false);
            }
            
            // Guarded so the optional editor is only added to the host's pane once per instance.
            if (optionalDataEditor == null)
            {
                optionalDataEditor = new OverlayOptionalDataEditor(parentWindow, activity);
                optionalDataEditor.Margin = new System.Windows.Thickness(11, 0, 11, 11);
                StackPanel optionalPane = inputEditor.OptionalParametersElement as StackPanel;
                optionalPane.Children.Add(optionalDataEditor);
            }

            // PropertiesInitialized does setup that needs the host's property controls;
            // PreviewPropertyValueCommitted validates commits.
            inputEditor.PropertiesInitialized += new EventHandler(inputEditor_PropertiesInitialized);
            inputEditor.PreviewPropertyValueCommitted += inputEditor_PreviewPropertyValueCommitted;

            // Caps the custom area scroll viewer height, with a larger cap under the Vista_Aero
            // theme; nothing changes if the viewer is not found.
            ScrollViewer scrollVier = inputEditor.FindName("customAreaScrollViewer") as ScrollViewer;
            if (null != scrollVier)
            {
                if (Utility.CurrentTheme == Theme.Vista_Aero)
                {
                    scrollVier.MaxHeight = 297;
                }
                else
                {
                    scrollVier.MaxHeight = 271;
                }
            }  
        }

        /// <summary>
        /// Runs before the host commits a property value. A rejected output file name cancels the
        /// commit and gives a localized reason under the "SameNameExist" key.
        /// </summary>
        void inputEditor_PreviewPropertyValueCommitted(object sender, PreviewPropertyValueChangeEventArgs e)
        {
            if (e.PropertyInfo.Name == "OutputFile" && !ignoreCommit)
            {
                bool valid = Activities.GeoProcessingActivities.OverlayUtils.ValidateOutputFileName(e.Value as string, false);
                if (!valid)
                {
                    e.Cancel = true;
                    e.Reason = Autodesk.Gis.Map.Workflow.Resource.LocalizedStrings.GetString("SameNameExist");
                }
            }

            // RemoveSliver follows the tolerances. It reads the activity's current ceiling and
            // floor values, not e.Value, and turns sliver removal off when either one is -1.
            if (e.PropertyInfo.Name == "CeilingTolerance" || e.PropertyInfo.Name == "FloorTolerance")
            {
                object ceiling = getPropValue("CeilingTolerance");
                object floor = getPropValue("FloorTolerance");

                if (ceiling != null && floor != null)
                {
                    double c = (double)ceiling;
                    double f = (double)floor;
                    // Example: ceiling 5, floor -1 gives RemoveSliver false; ceiling 5, floor 2
                    // gives true.
                    if (c == -1 || f == -1)
                    {
                        activity.RemoveSliver = false;
                    }
                    else
                    {
                        activity.RemoveSliver = true;
                    }
                }
            }
        }

        /// <summary>
        /// Runs once the host has built its property controls. It hooks the tolerance text boxes
        /// and the suggest button, recomputes allowed overlay types, then reselects the activity's
        /// OverlayType.
        /// </summary>
        private void inputEditor_PropertiesInitialized(object sender, EventArgs e)
        {
            MapInputEditor editor = sender as MapInputEditor;
            if (editor == null)
            {
                return;
            }

            TrackKeysInTextBox(editor, "CeilingTolerance");
            TrackKeysInTextBox(editor, "FloorTolerance");
            TrackKeysInTextBox(editor, "LengthTolerance");

            AddEventForSuggestButton();

            // refreshOverlayTypeComboBox resets the selection to index 0, so the activity's
            // OverlayType is restored after it.
            refreshOverlayTypeComboBox();
            PropertyInfo propInfo = ActivityHelper.GetPropertyInfo(activity.GetType().GetProperties(), "OverlayType");
            ComboBox control = parentWindow.PropertyControls[propInfo] as ComboBox;
            if (control != null)
            {
                // The enum value is used as the item index, so the combo items must follow the
                // OverlayType order.
                control.SelectedIndex = (int)activity.OverlayType;
            }
        }

        /// <summary>
        /// Done here rather than in SetHost; does nothing if the optional editor does not exist.
        /// </summary>
        private void AddEventForSuggestButton()
        {
            if (null != optionalDataEditor)
            {
                optionalDataEditor.suggestButton.Click += new RoutedEventHandler(suggestButton_Click);
            }
        }

        /// <summary>
        /// Collects feature source, schema and class for both inputs from whichever mode is
        /// checked, asks for suggested tolerances, and writes them into the optional editor's text
        /// boxes in the currently selected units.
        /// </summary>
        void suggestButton_Click(object sender, RoutedEventArgs e)
        {
            string sourceFeatureSource = "";
            string sourceFeatureSchema = "";
            string sourceFeatureClass = "";
            string overlayFeatureSource = "";
            string overlayFeatureSchema = "";
            string overlayFeatureClass = "";

            // Layer mode: each layer's qualified class name is split on ':' into schema and class,
            // e.g. "Schema1:Parcels" gives "Schema1" and "Parcels".
            if (Layers.IsChecked.Value)
            {
                MgLayerBase sourceMgLayer = Utility.GetMgLayer(sourceLayerEditor.PropertyValue.ToString());
                sourceFeatureSource = sourceMgLayer.FeatureSourceId;
                string featureClass = sourceMgLayer.GetFeatureClassName();
                string[] separateFC = featureClass.Split(':');
                sourceFeatureSchema = separateFC[0];
                sourceFeatureClass = separateFC[1];

                MgLayerBase overlayMgLayer = Utility.GetMgLayer(overlayLayerEditor.PropertyValue.ToString());
                overlayFeatureSource = overlayMgLayer.FeatureSourceId;
                featureClass = overlayMgLayer.GetFeatureClassName();
                separateFC = featureClass.Split(':');
                overlayFeatureSchema = separateFC[0];
                overlayFeatureClass = separateFC[1];

            }
            else
            {
                // Class mode: schema and class come from the bind editors, and each feature source
                // is turned into a platform URI.
                FeatureClassDropDownBindEditor sourceFcBindEditor = sourceFeatureClassEditor.BindEditor; 
                sourceFeatureSource = Activities.GeoProcessingActivities.OverlayUtils.GeneratePlatformFSUri(sourceFcBindEditor.FeatureSource);
                sourceFeatureSchema = sourceFcBindEditor.Schema;
                sourceFeatureClass = sourceFcBindEditor.FeatureClass;

                FeatureClassDropDownBindEditor overlayFcBindEditor = overlayFeatureClassEditor.BindEditor;
                overlayFeatureSource = Activities.GeoProcessingActivities.OverlayUtils.GeneratePlatformFSUri(overlayFcBindEditor.FeatureSource);
                overlayFeatureSchema = overlayFcBindEditor.Schema;
                overlayFeatureClass = overlayFcBindEditor.FeatureClass;
            }
            // Passed by ref starting at 0; they are used only when the call returns true.
            double length = 0;
            double floor = 0;
            double ceiling = 0;

            bool result = OverlayMgd.FeatureEditor.SuggestOverlayTolerances(
                sourceFeatureSource, sourceFeatureSchema, sourceFeatureClass,
                overlayFeatureSource, overlayFeatureSchema, overlayFeatureClass,
                ref length, ref floor, ref ceiling);

            if (result)
            {
                LengthUnitType currentUnitType;
                AreaUnitType currentSliverUnitType;

                // Length goes from ordinateUnitType (set by refreshUnitControls) to the unit now
                // selected, whose combo index is cast to the enum. The converted value is also
                // kept in unitLength.
                currentUnitType = (LengthUnitType)optionalDataEditor.OrdinateUnitComboBox.SelectedIndex;
                unitLength = Activities.GeoProcessingActivities.OverlayUtils.UnitConversion(length, ordinateUnitType, currentUnitType, sourceFeatureSource);
                optionalDataEditor.LengthToleranceTextBox.Text = unitLength.ToString();

                // Floor and ceiling use the area unit pair instead: from sliverUnitType to the
                // selected sliver unit.
                currentSliverUnitType = (AreaUnitType)optionalDataEditor.SilverUnitComboBox.SelectedIndex;
                optionalDataEditor.FloorToleranceTextBox.Text = Activities.GeoProcessingActivities.OverlayUtils.UnitConversion(floor, sliverUnitType, currentSliverUnitType, sourceFeatureSource).ToString();
                optionalDataEditor.CeilingToleranceTextBox.Text = Activities.GeoProcessingActivities.OverlayUtils.UnitConversion(ceiling, sliverUnitType, currentSliverUnitType, sourceFeatureSource).ToString();
            }
        }

        /// <summary>
        /// Hooks key filtering on one tolerance text box. It returns quietly if the property or its
        /// host control is missing. LengthTolerance uses the shared OverlayUtils handlers. Ceiling
        /// and floor use the sliver handlers here plus a focus-loss check of the pair.
        /// </summary>
        private void TrackKeysInTextBox(MapInputEditor inputEditor, string propName)
        {
            PropertyInfo propInfo = ActivityHelper.GetPropertyInfo(activity.GetType().GetProperties(), propName);
            if (propInfo == null || !inputEditor.PropertyControls.ContainsKey(propInfo))
                return;
            
            TextBox control = inputEditor.PropertyControls[propInfo] as TextBox;
            if (control != null)
            {
                if (propName.Equals("LengthTolerance"))
                {
                    control.KeyDown += new KeyEventHandler(textBox_KeyDown);
                    control.TextChanged += new TextChangedEventHandler(textBox_TextChanged);
                }
                else
                {
                    control.KeyDown += new KeyEventHandler(sliverTextBox_KeyDown);
                    control.TextChanged += new TextChangedEventHandler(sliverTextBox_TextChanged);
                    control.LostKeyboardFocus += new KeyboardFocusChangedEventHandler(textBox_LostFocus);
                }
            }
        }

        /// <summary>
        /// Passes LengthTolerance key presses to the shared OverlayUtils filter.
        /// </summary>
        void textBox_KeyDown(object sender, KeyEventArgs e)
        {
            Activities.GeoProcessingActivities.OverlayUtils.ToleranceTextBox_KeyDown(sender, e);
        }

        /// <summary>
        /// Key filter for the ceiling and floor boxes. Setting Handled to true turns a key away.
        /// Digits and one decimal point are allowed from the numpad or from the top row without
        /// Shift.
        /// </summary>
        void sliverTextBox_KeyDown(object sender, KeyEventArgs e)
        {
            TextBox box = sender as TextBox;
            if (e.Key >= Key.NumPad0 && e.Key <= Key.NumPad9 || e.Key == Key.Decimal)
            {
                if (box.Text.Contains(".") && e.Key == Key.Decimal)
                {
                    e.Handled = true;
                }
                else
                {
                    e.Handled = false;
                }
            }
            else if ((e.Key >= Key.D0 && e.Key <= Key.D9 || e.Key == Key.OemPeriod) 
                && (e.KeyboardDevice.Modifiers != ModifierKeys.Shift))
            {
                if (box.Text.Contains(".") && e.Key == Key.OemPeriod)
                {
                    e.Handled = true;
                }
                else
                {
                    e.Handled = false;
                }
            }
            else if (e.Key == Key.OemMinus || e.Key == Key.Subtract)
            {
                // Only one minus sign is allowed anywhere in the text.
                if (box.Text.Contains("-"))
                {
                    e.Handled = true;
                }
                else
                {
                    e.Handled = false;
                }
            }
            else if (e.Key == Key.OemPlus || e.Key == Key.Add)
            {
                // A plus is allowed only right after an exponent mark and only once, e.g. "1e"
                // then "+" gives "1e+".
                if (box.Text.Contains("+") || (!box.Text.EndsWith("e") && !box.Text.EndsWith("E")))
                {
                    e.Handled = true;
                }
                else
                {
                    e.Handled = false;
                }
            }
            else if (e.Key == Key.E)
            {
                // Only one exponent mark, and none once the text starts with a minus.
                if (box.Text.Contains("e") || box.Text.Contains("E") || box.Text.StartsWith ("-"))
                {
                    e.Handled = true;
                }
                else
                {
                    e.Handled = false;
                }
            }
            else if ((e.KeyboardDevice.Modifiers == ModifierKeys.Alt) || (e.Key == Key.Tab))
            {
                // Alt combinations and Tab pass so shortcuts and focus moves still work; every
                // other key is marked handled.
                e.Handled = false;
            }
            else
            {
                e.Handled = true;
            }
        }

        /// <summary>
        /// Passes LengthTolerance text changes to the shared OverlayUtils handler.
        /// </summary>
        void textBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            Activities.GeoProcessingActivities.OverlayUtils.ToleranceTextBox_TextChanged(sender, e);
        }

        /// <summary>
        /// Undoes an insertion that leaves the ceiling or floor text invalid. The added characters
        /// are removed at the first change's offset and the caret is put back there.
        /// </summary>
        void sliverTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            TextBox box = sender as TextBox;

            // Only the first change is examined.
            TextChange[] change = new TextChange[e.Changes.Count];
            e.Changes.CopyTo(change, 0);
            int p = change[0].Offset;

            if (change[0].AddedLength > 0)
            {
                double toleranceValue = 0;
                // Reverted when parsing fails and the text is not a partial form ("-", or ending
                // in "e", "E", "+", "e-", "E-"), or when the text starts with an exponent mark, or
                // when it parses below zero other than -1. Example: "-" is kept, "-1" is kept,
                // "-2" loses the "2".
                if (!double.TryParse(box.Text, out toleranceValue) 
                    && (!box.Text.Equals("-") && !box.Text.EndsWith("e-") && !box.Text.EndsWith("E-") && !box.Text.EndsWith("+") && !box.Text.EndsWith("e") && !box.Text.EndsWith("E"))//happens if enters "-" or "e-" and "e."
                    || box.Text.StartsWith("e") || box.Text.StartsWith("E") || (toleranceValue < 0 && toleranceValue != -1)//happens once enters "-1"
                    )
                {
                    box.Text = box.Text.Remove(p, change[0].AddedLength);
                    box.Select(p, 0);
                }
            }
        }

        /// <summary>
        /// On leaving ceiling or floor, checks the pair and copies it to the activity. It acts only
        /// when both boxes are registered text boxes with non-empty text.
        /// </summary>
        void textBox_LostFocus(object sender, RoutedEventArgs e)
        {
            PropertyInfo ceiling = ActivityHelper.GetPropertyInfo(activity.GetType().GetProperties(), "CeilingTolerance");
            PropertyInfo floor = ActivityHelper.GetPropertyInfo(activity.GetType().GetProperties(), "FloorTolerance");

            if (ceiling != null && floor != null && parentWindow.PropertyControls.ContainsKey(ceiling) && parentWindow.PropertyControls.ContainsKey(floor))
            {
                TextBox textBoxCeiling = parentWindow.PropertyControls[ceiling] as TextBox;
                TextBox textBoxFloor = parentWindow.PropertyControls[floor] as TextBox;

                if (textBoxCeiling != null && textBoxFloor != null
                && !String.IsNullOrEmpty(textBoxCeiling.Text) && !String.IsNullOrEmpty(textBoxFloor.Text)) //check if they're not null to content
                {
                    double c, f; //check if they're double         
                    // If either text does not parse, both boxes go back to the activity's stored
                    // values.
                    if (!double.TryParse(textBoxCeiling.Text, out c) || !double.TryParse(textBoxFloor.Text, out f))
                    {
                        Activities.GeoProcessingActivities.OverlayUtils.ShowInvalidValueDlg();
                        textBoxCeiling.Text = activity.CeilingTolerance.ToString();
                        textBoxFloor.Text = activity.FloorTolerance.ToString();
                        return;
                    }

                    // -1 on either side skips the order check. Otherwise ceiling must not be below
                    // floor, e.g. ceiling 2 with floor 5 is rejected, and only the box that lost
                    // focus is restored.
                    if (c != -1 && f != -1 && c < f)
                    {
                        Activities.GeoProcessingActivities.OverlayUtils.ShowInvalidValueDlg();

                        if ((TextBox)sender == textBoxCeiling)
                        {
                            textBoxCeiling.Text = activity.CeilingTolerance.ToString();
                        }
                        else
                        {
                            textBoxFloor.Text = activity.FloorTolerance.ToString();
                        }                      
                        return;
                    }

                    // Both values are written only after passing both checks.
                    activity.CeilingTolerance = c;
                    activity.FloorTolerance = f;
                }
            }
        }

        /// <summary>
        /// Disables a feature source box found through the host map, clearing its text first when
        /// clearValue is true; does nothing if the box is not found.
        /// </summary>
        private void disableFeatureSourceControl(string featureSourceName, bool clearValue)
        {
            DropDownBindEditor bindEditor = getBindEditorForFeatureSource(featureSourceName);
            if (null != bindEditor)
            {
                if (clearValue)
                {
                    bindEditor.DefaultTextPropertyValue = string.Empty;
                }
                bindEditor.IsEnabled = false;
            }
        }

        /// <summary>
        /// Puts value's text into the feature source box. Callers pass only non-null values, which
        /// the feature change handlers check first.
        /// </summary>
        private void setFeatureSourceControlValue(string featureSourceName, object value)
        {
            DropDownBindEditor bindEditor = getBindEditorForFeatureSource(featureSourceName);
            if (null != bindEditor)
            {
                bindEditor.DefaultTextPropertyValue = value.ToString();
            }
        }

        /// <summary>
        /// Returns null when the property is not registered with the host or its control is not a
        /// DropDownBindEditor.
        /// </summary>
        private DropDownBindEditor getBindEditorForFeatureSource(string featureSourceName)
        {
            PropertyInfo pInfo = ActivityHelper.GetPropertyInfo(activity.GetType().GetProperties(), featureSourceName);
            if (parentWindow.PropertyControls.ContainsKey(pInfo))
            {
                return parentWindow.PropertyControls[pInfo] as DropDownBindEditor;
            }

            return null;
        }
        /// <summary>
        /// Sets the same enabled state on every overlay type item; callers then switch single items
        /// back.
        /// </summary>
        private void RefreshComboBox(ComboBox overlayTypeComboBox, bool enabled)
        {
            foreach (ComboBoxItem item in overlayTypeComboBox.Items)
            {
                item.IsEnabled = enabled;
            }
        }

        /// <summary>
        /// Enables the overlay editor for PropName and, once a source geometry type is known, sets
        /// its GeomFilter from that type.
        /// </summary>
        private void refreshOverlayFeatureClassLayerEditor(string PropName)
        {
            PropertyInfo propInfo = ActivityHelper.GetPropertyInfo(activity.GetType().GetProperties(), PropName);
            FeatureClassLayerEditor editor = (FeatureClassLayerEditor)parentWindow.PropertyControls[propInfo];
            editor.IsEnabled = true;
            if (null != m_sourceGeomType)
            {
                editor.GeomFilter = Activities.GeoProcessingActivities.OverlayUtils.GenerateGeomFilter(m_sourceGeomType);
            }

            // The overlay layer editor is pointed at the overlay feature class and feature source
            // properties. The overlay class editor is pointed at the overlay ones and also enables
            // its feature source box.
            if (PropName.Equals(overlayLayerName))
            {                
                editor.LayerPropertyName = overlayLayerName;
                editor.FeatureClassPropertyName = overlayFeatureClassName;
                editor.FeatureSourcePropertyName = overlayFeatureSourceName;
            }
            else
            {
                editor.FeatureClassPropertyName = overlayFeatureClassName;
                editor.FeatureSourcePropertyName = overlayFeatureSourceName;
                editor.LayerPropertyName = overlayLayerName;
                propInfo = ActivityHelper.GetPropertyInfo(activity.GetType().GetProperties(), overlayFeatureSourceName);
                DropDownBindEditor bindEditor = parentWindow.PropertyControls[propInfo] as DropDownBindEditor;
                bindEditor.IsEnabled = true;
            }
        }

        /// <summary>
        /// Recomputes which overlay types are allowed from the two stored geometry types, and
        /// always resets the selection to the first item.
        /// </summary>
        private void refreshOverlayTypeComboBox()
        {
            PropertyInfo propInfo = ActivityHelper.GetPropertyInfo(activity.GetType().GetProperties(), "OverlayType");
            ComboBox overlayTypeComboBox = parentWindow.PropertyControls[propInfo] as ComboBox;
            overlayTypeComboBox.SelectedIndex = 0;
            // Until both geometry types are known, every type stays enabled.
            if (String.IsNullOrEmpty(m_sourceGeomType) || String.IsNullOrEmpty(m_overlayGeomType))
            {
                RefreshComboBox(overlayTypeComboBox, true);
                return;
            }

            // With a points source, every type but items 1, 5 and 6 is enabled.
            if (m_sourceGeomType.Equals("(Points)"))
            {
                RefreshComboBox(overlayTypeComboBox, true);

                ComboBoxItem erase = (ComboBoxItem)overlayTypeComboBox.Items[1];
                ComboBoxItem connect = (ComboBoxItem)overlayTypeComboBox.Items[5];
                ComboBoxItem identity = (ComboBoxItem)overlayTypeComboBox.Items[6];
                erase.IsEnabled = false;
                connect.IsEnabled = false;
                identity.IsEnabled = false;
            }
            else if (m_sourceGeomType.Equals("(Lines)"))
            {
                // Lines against lines allows only item 0; lines against any other overlay type
                // disables items 1, 5 and 6 as for points. Any other source type enables
                // everything.
                if (m_overlayGeomType.Equals("(Lines)")) //Line Overlay Line
                {
                    RefreshComboBox(overlayTypeComboBox, false);
                    ComboBoxItem lineOverlayLine = (ComboBoxItem)overlayTypeComboBox.Items[0];
                    lineOverlayLine.IsEnabled = true;
                }
                else
                {
                    RefreshComboBox(overlayTypeComboBox, true);

                    ComboBoxItem erase = (ComboBoxItem)overlayTypeComboBox.Items[1];
                    ComboBoxItem connect = (ComboBoxItem)overlayTypeComboBox.Items[5];
                    ComboBoxItem identity = (ComboBoxItem)overlayTypeComboBox.Items[6];
                    erase.IsEnabled = false;
                    connect.IsEnabled = false;
                    identity.IsEnabled = false;
                }
            }
            else
            {
                RefreshComboBox(overlayTypeComboBox, true);
            }
        }

        /// <summary>
        /// Loads the source's ordinate unit, sliver unit and length into the fields, then shows
        /// them in the length box and the two unit combo boxes when those are registered. Each enum
        /// is used as a combo index.
        /// </summary>
        private void refreshUnitControls(string featureSource)
        {
            Activities.GeoProcessingActivities.OverlayUtils.GetSourceUnitTypeFromFeatureSource(featureSource, out ordinateUnitType, out sliverUnitType, out unitLength);
            PropertyInfo propInfo = ActivityHelper.GetPropertyInfo(activity.GetType().GetProperties(), "LengthTolerance");
            TextBox lengthTextBox = null;
            if (parentWindow.PropertyControls.ContainsKey(propInfo))
            {
                lengthTextBox = parentWindow.PropertyControls[propInfo] as TextBox;
            }
            if (lengthTextBox != null)
            {
                lengthTextBox.Text = unitLength.ToString();
            }

            propInfo = ActivityHelper.GetPropertyInfo(activity.GetType().GetProperties(), "SliverUnit");
            ComboBox sliverUnitComboBox = null;
            if (parentWindow.PropertyControls.ContainsKey(propInfo))
            {
                sliverUnitComboBox = parentWindow.PropertyControls[propInfo] as ComboBox;
            }
            if (sliverUnitComboBox != null)
            {
                sliverUnitComboBox.SelectedIndex = (int)sliverUnitType;
            }

            propInfo = ActivityHelper.GetPropertyInfo(activity.GetType().GetProperties(), "OrdinateUnit");
            ComboBox ordinateUnitComboBox = null;
            if (parentWindow.PropertyControls.ContainsKey(propInfo))
            {
                ordinateUnitComboBox = parentWindow.PropertyControls[propInfo] as ComboBox;
            }
            if (ordinateUnitComboBox != null)
            {
                ordinateUnitComboBox.SelectedIndex = (int)ordinateUnitType;
            }
        }

        /// <summary>
        /// Enables the suggest button only when the inputs for the checked mode hold plain values.
        /// Null or bound values disable it, since suggestButton_Click needs concrete sources.
        /// </summary>
        private void refreshSuggestButton()
        {
            if (Layers.IsChecked.Value)
            {
                // Layer mode needs both layer values present and unbound.
                if (sourceLayerEditor.PropertyValue != null && !(sourceLayerEditor.PropertyValue is ActivityBind)
                    && overlayLayerEditor.PropertyValue != null && !(overlayLayerEditor.PropertyValue is ActivityBind))
                {
                    optionalDataEditor.suggestButton.IsEnabled = true;
                }
                else
                {
                    optionalDataEditor.suggestButton.IsEnabled = false;
                }
            }
            else if (FeatureClasses.IsChecked.Value)
            {
                // In feature-class mode the button depends on the source class, the overlay
                // feature source and the overlay class.
                if (sourceFeatureClassEditor.PropertyValue != null && !(sourceFeatureClassEditor.PropertyValue is ActivityBind)
                    && overlayFeatureSourceEditor.PropertyValue != null && !(overlayFeatureSourceEditor.PropertyValue is ActivityBind)
                    && overlayFeatureClassEditor.PropertyValue != null && !(overlayFeatureClassEditor.PropertyValue is ActivityBind))
                {
                    optionalDataEditor.suggestButton.IsEnabled = true;
                }
                else
                {
                    optionalDataEditor.suggestButton.IsEnabled = false;
                }

            }
        }
        #endregion
    }
}
