/*
 * Hosts a drop-down bind editor for one activity property and keeps the related properties
 * consistent with what the user picks. The constructor builds a FeatureClassDropDownBindEditor
 * inside overLayerControlPanel, subscribes PropertyValueChanged to it, then reads the geometry
 * type of any layer already stored in the property. Picking a layer clears the feature class and
 * feature source properties. Picking a feature class sets the feature source property to its
 * platform URI and clears the layer property. The derived changes and then the original change are
 * passed to the host through OnPropertyValueChanged, and GeomType is recomputed on every change.
 */
namespace Autodesk.Gis.Map.Workflow.ComponentModel.UITypeEditors
{
    using System;
    using System.Collections.Specialized;
    using System.ComponentModel;
    using System.ComponentModel.Design;
    using System.Windows;
    using System.Windows.Controls;
    using System.Reflection;
    using System.Workflow.ComponentModel;

    using Autodesk.Gis.Map.Platform;
    using Autodesk.Gis.Map.Platform.Utils;
    using Autodesk.Gis.Map.Workflow.Activities.GeoProcessingActivities;
    using Autodesk.Gis.Map.Workflow.ComponentModel;
    using Autodesk.Gis.Map.Workflow.Resource;
    using Autodesk.Gis.Map.Workflow.Services;

    using OSGeo.MapGuide;
    using Autodesk.Gis.Map.Platform.Modules.Fdo;
    using Autodesk.Gis.Map.Platform.Modules.Fdo.Utils;
    using Autodesk.Gis.Map.Platform.Modules.Fdo.Data;

    /// <summary>
    /// Interaction logic for FeatureClassLayerEditor.xaml
    /// </summary>
    public partial class FeatureClassLayerEditor : UserControl, IUITypeEditorControl
    {
        /// <summary>
        /// Flags enum to hold the drop-down items to be displayed
        /// </summary>
        [Flags]
        public enum Show
        {
            /// <summary>
            /// ShowFeatureClassesAndLayers is the bitwise union of the other two values (1 | 2 =
            /// 3). PropertyValueChanged compares DisplayWhat with ==, so this value matches neither
            /// branch that computes a geometry type.
            /// </summary>
            ShowFeatureClassesOnly = 1,
            ShowLayersOnly = 2,
            ShowFeatureClassesAndLayers = 3
        }

        #region Private Members

        /// <summary>
        /// Drop down option to diaplay
        /// </summary>
        private Show displayWhat = Show.ShowLayersOnly;    // Default

        /// <summary>
        /// Value of the property
        /// </summary>
        private object propValue;

        private PropertyInfo propInfo = null;

        /// <summary>
        /// Reflected at run time to find the related properties named by FeatureClassPropertyName,
        /// FeatureSourcePropertyName and LayerPropertyName.
        /// </summary>
        private Activity activity = null;

        /// <summary>
        /// These names are looked up only when a change arrives, so the host has to set them before
        /// the user changes the selection.
        /// </summary>
        private string featureClassPropertyName;

        private string featureSourcePropertyName;

        private string layerPropertyName;

        /// <summary>
        /// Geometry Type. 
        /// </summary>
        private string geomType = null;

        /// <summary>
        /// Geometry filter for selecting feature classes.
        /// </summary>        
        private StringCollection geomFilter = null;

        /// <summary>
        /// Reference to Property Binder
        /// </summary>
        private FeatureClassDropDownBindEditor bindEditor;

        #endregion // Private Members

        #region Constructor & Initialization

        /// <summary>
        /// Creates an instance of LayerEditor
        /// </summary>
        /// <param name="activity"></param>
        /// <param name="propInfo">Property Info</param>
        /// <param name="propValue">Value of the Property</param>
        public FeatureClassLayerEditor(Activity activity, PropertyInfo propInfo, object propValue)
        {
            InitializeComponent();

            this.propValue = propValue;
            this.propInfo = propInfo;
            this.activity = activity;
            // The bind editor is created and subscribed before the geometry lookup, because
            // GetLayerGeometryType reads the stored value through bindEditor.
            AddBindEditor(propInfo, this.overLayerControlPanel);
            // This call runs inside the constructor, before any caller can assign DisplayWhat, so
            // the default ShowLayersOnly decides which branch is evaluated here.
            GetLayerGeometryType();
        }

        #endregion Constructor & Initialization

        #region Event

        /// <summary>
        /// Event required for communication between IUITypeEditorControl and the Hosting Property Editor
        /// </summary>
        public event PropertyValueChangeHandler OnPropertyValueChanged;

        #endregion // Event

        #region Properties        

        /// <summary>
        /// Gets a reference to <see cref="BindEditor"/>
        /// </summary>
        public FeatureClassDropDownBindEditor BindEditor
        {
            get
            {
                return this.bindEditor;
            }
        }

        /// <summary>
        /// Retrieves the Control to be associated with the Label
        /// </summary>
        public UIElement KeyboardShortcutTarget
        {
            get
            {
                // Delegates to the bind editor, so a label's access key moves focus to the
                // editor's inner control rather than to this UserControl.
                return this.bindEditor.KeyboardShortcutTarget;
            }
        }

        /// <summary>
        /// Gets or sets the options to display in drop-down
        /// </summary>
        public Show DisplayWhat
        {
            get
            {
                return displayWhat;
            }
            set
            {
                displayWhat = value;
            }
        }

        /// <summary>
        /// Gets the value of the Property
        /// </summary>
        public object PropertyValue
        {
            get
            {
                return propValue;
            }
        }

        public string FeatureClassPropertyName
        {
            get
            {
                return featureClassPropertyName;
            }
            set
            {
                featureClassPropertyName = value;
            }
        }

        public string FeatureSourcePropertyName
        {
            get
            {
                return featureSourcePropertyName;
            }
            set
            {
                featureSourcePropertyName = value;
            }
        }

        public string LayerPropertyName
        {
            get
            {
                return layerPropertyName;
            }
            set
            {
                layerPropertyName = value;
            }
        }

        /// <summary>
        /// Get geomType
        /// </summary>
        public string GeomType
        {
            // Null until a type is found. Every handled change first sets it to an empty string,
            // so callers may see either null or empty when no type applies.
            get
            {
                return this.geomType;
            }
        }

        /// <summary>
        /// Geometry filter for selecting feature classes.
        /// </summary>
        public StringCollection GeomFilter
        {
            set
            {
                this.geomFilter = value;
            }

            get
            {
                return this.geomFilter;
            }
        }

        #endregion Properties

        #region Methods

        #region Generic Methods

        /// <summary>
        /// Creates the appropriate BindEditor for the given PropertyInfo and adds it to the parentPanel
        /// </summary>
        /// <param name="propInfo">Property of the Activity for which the Value is to be edited</param>
        /// <param name="parentPanel">The StackPanel to which the bindEditor is to be added</param>
        private void AddBindEditor(PropertyInfo propInfo, Panel parentPanel)
        {
            // The activity is passed through an as-cast to MapSequence, so an activity of any
            // other type reaches the bind editor as null.
            this.bindEditor = new FeatureClassDropDownBindEditor(propInfo, this.activity as MapSequence, parentPanel);
            this.bindEditor.OnPropertyValueChanged += new PropertyValueChangeHandler(PropertyValueChanged);
        }

        /// <summary>
        /// Treats a stored plain value as a layer name and derives geomType from that layer's class
        /// definition in the current map. An ActivityBind value binds to another activity's member
        /// rather than naming a layer, so it is skipped. A name not found among the map's layers
        /// leaves geomType null.
        /// </summary>
        private void GetLayerGeometryType()
        {
            if (this.DisplayWhat == Show.ShowLayersOnly)
            {
                if ((this.bindEditor.PropertyValue != null) && (this.bindEditor.PropertyValue is ActivityBind == false))
                {
                    string layerName = this.bindEditor.PropertyValue.ToString();
                    MgLayerCollection layers = AcMapMap.GetCurrentMap().GetLayers();
                    if (layers.Contains(layerName) == false)
                    {
                        return;
                    }

                    MgLayerBase layer = layers.GetItem(layerName);
                    MgClassDefinition classSchema = layer.GetClassDefinition();
                    this.geomType = OverlayUtils.GetGeometryType(classSchema);
                }
            }
        }

        /// <summary>
        /// Sets the feature name base on selection of featureClass and featureSource from the available information
        /// </summary>
        private void setFeatureClassAndFeatureSource(string fcSchema, string fcValue, string fsValue)
        {
            // Raises two change events, first for the feature class property and then for the
            // feature source property. Passing all nulls clears both properties, which is how a
            // layer choice resets them.
            PropertyInfo[] properties = this.activity.GetType().GetProperties();


            // Generate fully qualified feaure class name. e.g. Schema:Parcels
            string fcPath = null;
            // If either part is missing, null is sent and the property is cleared; a partial name
            // such as ":Parcels" is never produced.
            if (!string.IsNullOrEmpty(fcSchema) && !string.IsNullOrEmpty(fcValue))
            {
                fcPath = fcSchema + ":" + fcValue;
            }

            PropertyInfo propInfo = ActivityHelper.GetPropertyInfo(properties, this.featureClassPropertyName);
            if (OnPropertyValueChanged != null)
            {
                OnPropertyValueChanged(this, new PropertyEventArgs(propInfo, fcPath));
            }

            // build feature source
            string fsUri = null;
            if (!string.IsNullOrEmpty(fsValue))
            {
                // A non-empty source name is converted to a platform feature source URI by
                // OverlayUtils. An empty or null name sends null instead.
                fsUri = OverlayUtils.GeneratePlatformFSUri(fsValue);
            }

            PropertyInfo featureSourceInfo = ActivityHelper.GetPropertyInfo(properties, this.featureSourcePropertyName);
            if (OnPropertyValueChanged != null)
            {
                OnPropertyValueChanged(this, new PropertyEventArgs(featureSourceInfo, fsUri));
            }
        }

        #endregion Generic Methods

        #region EventHandlers

        /// <summary>
        /// Handles every value change from the bind editor. The geometry type is reset first and
        /// then recomputed for the chosen layer or feature class. Events for the related properties
        /// are raised before the original event is forwarded, so the host receives the clearing of
        /// those properties ahead of the edited value.
        /// </summary>
        private void PropertyValueChanged(object sender, PropertyEventArgs e)
        {
            FeatureClassDropDownBindEditor source = sender as FeatureClassDropDownBindEditor;
            this.geomType = string.Empty;
            // A null value or an ActivityBind leaves geomType empty, and the handler only forwards
            // the event.
            if ((e.Value != null) && (e.Value is ActivityBind == false))
            {
                if (this.DisplayWhat == Show.ShowLayersOnly)
                {
                    string layerName = e.Value.ToString();
                    MgLayerCollection layers = AcMapMap.GetCurrentMap().GetLayers();
                    // A layer name missing from the current map leaves geomType empty and the
                    // related properties unchanged.
                    if(layers.Contains(layerName))
                    {
                        MgLayerBase layer = layers.GetItem(layerName);
                        MgClassDefinition classSchema = layer.GetClassDefinition();

                        this.geomType = OverlayUtils.GetGeometryType(classSchema);

                        // reset featureSource and featureClass to empty
                        setFeatureClassAndFeatureSource(null, null, null);
                    }
                }
                else
                {
                    // Only ShowFeatureClassesOnly reaches this lookup; with
                    // ShowFeatureClassesAndLayers (3) the condition fails and geomType stays
                    // empty. The feature source, schema and class all come from the sender and
                    // must all be non-empty.
                    if (this.DisplayWhat == Show.ShowFeatureClassesOnly &&
                        !string.IsNullOrEmpty(source.FeatureSource) &&
                        !string.IsNullOrEmpty(source.Schema) &&
                        !string.IsNullOrEmpty(source.FeatureClass))
                    {
                        string featureSource = OverlayUtils.GeneratePlatformFSUri(source.FeatureSource);
                        string schema = source.Schema;
                        string featureClass = source.FeatureClass;
                        MgResourceIdentifier resId = new MgResourceIdentifier(featureSource);
                        // The class definition is fetched from the feature service by resource id,
                        // schema and class name, and only its geometry type is kept.
                        MgClassDefinition classSchema = Autodesk.Gis.Map.Platform.Utils.Util.FeatureService.GetClassDefinition(resId, schema, featureClass);
                        this.geomType = OverlayUtils.GetGeometryType(classSchema);

                        // update base on feature source
                        PropertyInfo[] properties = this.activity.GetType().GetProperties();
                        PropertyInfo propInfo = ActivityHelper.GetPropertyInfo(properties, this.featureSourcePropertyName);
                        if (OnPropertyValueChanged != null)
                        {
                            // The feature source property receives the URI form, not the raw name
                            // read from the bind editor.
                            OnPropertyValueChanged(this, new PropertyEventArgs(propInfo, featureSource));
                        }

                        // reset layer name to empty
                        propInfo = ActivityHelper.GetPropertyInfo(properties, this.layerPropertyName);
                        if (OnPropertyValueChanged != null)
                        {
                            // The layer property is cleared with an empty string, not with null.
                            OnPropertyValueChanged(this, new PropertyEventArgs(propInfo, string.Empty));
                        }
                    }

                }
            }

            // Cached just before the original event is forwarded, so PropertyValue matches the
            // bind editor's current value when the host handles it.
            this.propValue = this.bindEditor.PropertyValue;

            if (OnPropertyValueChanged != null)
            {
                OnPropertyValueChanged(this, e);
            }
        }

        #endregion EventHandlers

        #endregion Methods
    }
}
