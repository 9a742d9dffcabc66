/*
 * Shows the attribute values of map features in a modal form. The features come either from a
 * feature class reached through a connection id or from the layers of a selection set. SourceType
 * picks the mode: SubExecute checks the inputs that mode needs, reads features through the feature
 * service or the selection, and hands each reader to ShowFeatureClassAttributes or
 * ShowLayerAttributes, which build a Features object and display it. DisplayParameters lists the
 * inputs of the current mode for display and, as a side effect, resets the required-property list
 * to match that mode. The designer edits the inputs through ShowAttributesEditor.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Workflow.Activities;
using System.Workflow.ComponentModel;
using System.ComponentModel;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.Services.Utilities;
using System.Workflow.ComponentModel.Serialization;
using OSGeo.MapGuide;
using Autodesk.Gis.Map.Platform.Utils;
using System.Drawing;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.Gis.Map.Platform;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// Represents the activity that shows attributes in a layer
    /// </summary>
    [ToolboxBitmap(typeof(ShowAttributes), "Resources.ShowAttributes.ico")]
    [Description("Shows the attributes of a layer")]
    [System.ComponentModel.ToolboxItem(typeof(ShowAttributesToolboxItem))]
    public class ShowAttributes : MapSequence
    {
        /// <summary>
        /// Backing field for SourceType; unlike the other inputs it is a plain field rather than a
        /// dependency property.
        /// </summary>
        private SourceTypeEnum sourceType;

        /// <summary>
        /// Source type of features and attributes can be either SelectionSet/FeatureClass
        /// </summary>
        [DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)]
        [MapCategory("Required Input Parameters")]
        [Description("SourceType")]
        [Browsable(false)]
        public SourceTypeEnum SourceType
        {
            get { return sourceType; }
            set { sourceType = value; }
        }

        /// <summary>
        /// the dependency property holds the selection object
        /// </summary>
        public static DependencyProperty SelectedFeaturesProperty = DependencyProperty.Register("SelectedFeatures", typeof(MgSelectionBase), typeof(ShowAttributes));
        /// <summary>
        /// Selection set to get feature and attribute from
        /// </summary>
        [BindEditorProperty(false, false, true)]
        [MapCategory("Optional Input/Output Parameters")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [MapWorkflowDisplayName("SelectionSet")]
        [MapWorkflowDescription("SelectionSet")]
        [Description("Features in a selection")]
        [BindingRulesAttribute(typeof(MgSelectionBase), "Selection Set")]
        [Browsable(false)]
        public MgSelectionBase SelectedFeatures
        {
            get
            {
                return (MgSelectionBase)GetValue(SelectedFeaturesProperty);
            }
            set
            {
                SetValue(SelectedFeaturesProperty, value);
            }
        }
        /// <summary>
        /// FeatureClass to get features and attributes from
        /// </summary>
        [BindEditorProperty(true, false, true)]
        [MapCategory("Optional Input Parameters")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [MapWorkflowDisplayName("Label_FeatureClass")]
        [MapWorkflowDescription("ShowAttibutesFeatureClassDes")]
        [Browsable(false)]
        [BindingRulesAttribute(typeof(string), "Feature Class")]
        public string FeatureClass
        {
            get
            {
                // Read by SubExecute only in FeatureClass mode, where an empty or null value
                // raises an error.
                return (string)GetValue(FeatureClassProperty);
            }
            set
            {
                SetValue(FeatureClassProperty, value);
            }
        }


        /// <summary>
        /// the dependency property holds the feature class name
        /// </summary>
        public static DependencyProperty FeatureClassProperty = DependencyProperty.Register("FeatureClass", typeof(string), typeof(ShowAttributes));

        /// <summary>
        /// Profile id of a featureclass
        /// </summary>
        [BindEditorProperty(false, false, true)]
        [MapCategory("Optional Input Parameters")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [MapWorkflowDisplayName("Label_ConnectionId")]
        [MapWorkflowDescription("ShowAttributesConnectionId")]
        [Browsable(false)]
        [BindingRulesAttribute(typeof(string), "Connection ID")]
        public string Id
        {
            get
            {
                // Turned into an MgResourceIdentifier in SubExecute, so its text must be a
                // resource identifier string.
                return (string)GetValue(IdProperty);
            }
            set
            {
                SetValue(IdProperty, value);
            }
        }

        /// <summary>
        /// the dependency property holds the Profile id of a featureclass
        /// </summary>
        public static DependencyProperty IdProperty = DependencyProperty.Register("Id", typeof(string), typeof(ShowAttributes));

        /// <summary>
        /// Default Constructor
        /// </summary>
        public ShowAttributes()
        {
            InitializeComponent();

            // The shown name comes from the localized resources, while Name stays the fixed
            // identifier set in InitializeComponent.
            this.DisplayName = LocalizedStrings.GetString("ShowFeatureAttributes");
        }

        [System.Diagnostics.DebuggerNonUserCode]
        private void InitializeComponent()
        {
            this.CanModifyActivities = true;
            this.Name = "ShowAttributes";
            this.CanModifyActivities = false;
        }

        /// <summary>
        /// specify whether input editor is supported.
        /// </summary>
        public override bool IsInputEditorSupported()
        {
            return true;
        }

        /// <summary>
        /// Get input editor for the activity.
        /// </summary>
        public override IInputEditor GetInputEditor()
        {
            // A new editor tied to this activity is created on every call.
            ShowAttributesEditor editor = new ShowAttributesEditor(this);
            return editor;
        }

        /// <summary>
        /// Execute the Activity
        /// </summary>
        protected override void SubExecute(ActivityExecutionContext executionContext)
        {
            // Every failure, including the input errors thrown below, is rethrown as a plain
            // ApplicationException carrying only the message, so the original exception type and
            // inner exception are not passed on.
            try
            {
                // Any SourceType other than FeatureClass goes to the selection-set branch.
                if (SourceType == SourceTypeEnum.FeatureClass)
                {
                    // The connection id is checked before the class name, so when both are missing
                    // only the connection error is reported.
                    if (string.IsNullOrEmpty(this.Id))
                    {
                        throw new ApplicationException(LocalizedStrings.GetString("ConnectionIdNotSet"));
                    }
                    if (string.IsNullOrEmpty(this.FeatureClass))
                    {
                        throw new ApplicationException(LocalizedStrings.GetString("FeatureClassPropertyNotSet"));
                    }
                    MgResourceIdentifier sourceFileId = new MgResourceIdentifier(this.Id);
                    Util.FeatureService.GetSchemas(sourceFileId);

                    // Query options with nothing set apply no filter, so all features of the class
                    // are read.
                    MgFeatureQueryOptions queryOptions = new MgFeatureQueryOptions();
                    MgFeatureReader reader = Util.FeatureService.SelectFeatures(sourceFileId, this.FeatureClass, queryOptions);

                    ShowFeatureClassAttributes(this.FeatureClass, reader);
                
                }
                else
                {
                    if (this.SelectedFeatures == null)
                    {
                        throw new ApplicationException(LocalizedStrings.GetString("InvalidSelection"));
                    }
                    // A selection with no layers shows nothing and ends without an error.
                    if (SelectedFeatures.GetLayers() != null && SelectedFeatures.GetLayers().Count > 0)
                    {
                        MgFeatureReader reader;
                        // One modal dialog opens per layer, and the next opens only after the
                        // previous one is closed.
                        foreach (MgLayerBase layer in SelectedFeatures.GetLayers())
                        {
                            // Reads only the selected features of this layer, taken from the
                            // layer's own feature class.
                            reader = SelectedFeatures.GetSelectedFeatures(layer, layer.FeatureClassName, false);
                            ShowLayerAttributes(layer, reader);
                        }
                    }
                    
                }

            }
            catch (Exception exception)
            {
                throw new ApplicationException(exception.Message);
            }
        }

        internal void ShowLayerAttributes(MgLayerBase layer, MgFeatureReader reader)
        {
            MgClassDefinition classDef = reader.GetClassDefinition();
            // The class definition and the property batches collected from the same reader are
            // paired in Features, together with the layer.
            MgBatchPropertyCollection featureCollection = Utility.GetFeatures(classDef, reader);
            Features features = new Features(classDef, featureCollection, layer);
            AttributesForm attribForm = new AttributesForm();
            // The as cast yields null for a layer that is not an AcMapLayer, and that null is
            // passed on to the form.
            attribForm.SetData(features, layer as AcMapLayer);
            // Blocks until the user closes the form, which also holds back the rest of the
            // workflow run.
            Application.ShowModalDialog(attribForm);
        }

        internal void ShowFeatureClassAttributes(string featureClass, MgFeatureReader reader)
        {
            MgClassDefinition classDef = reader.GetClassDefinition();
            MgBatchPropertyCollection featureCollection = Utility.GetFeatures(classDef, reader);
            // This mode has no layer, so null is passed and the form receives the class name
            // instead.
            Features features = new Features(classDef, featureCollection, null);
            AttributesForm attribForm = new AttributesForm();
            attribForm.SetData(features, featureClass);
            Application.ShowModalDialog(attribForm);
        }

        /// <summary>
        /// display parameters for activities
        /// </summary>
        public override List<ParameterDisplayInfo> DisplayParameters
        {
            get
            {
                // The list starts with the source type and then adds only the entries of the
                // current mode; for example, FeatureClass mode yields three entries: source type,
                // connection id and feature class.
                List<ParameterDisplayInfo> list = new List<ParameterDisplayInfo>();

                ParameterDisplayInfo info;

                info = new ParameterDisplayInfo();
                info.Name = LocalizedStrings.GetString("SelectFeatures_selectType");
                info.Value = EnumTypeConverter.ConvertToString(this.SourceType);
                info.IsBindingSet = false;
                list.Add(info);


                switch (SourceType)
                {

                    case SourceTypeEnum.SelectionSet:
                        info = new ParameterDisplayInfo();

                        info.Name = LocalizedStrings.GetString("SelectionSet");
                        // Value is filled only when a binding exists, so an unbound selection set
                        // leaves it unset.
                        if (this.GetBinding(ShowAttributes.SelectedFeaturesProperty) != null)
                        {
                            info.Value = ReflectionUtils.GetPropertyValue(this.GetBinding(ShowAttributes.SelectedFeaturesProperty));
                        }
                        info.IsBindingSet = this.IsBindingSet(ShowAttributes.SelectedFeaturesProperty);
                        list.Add(info);

                        // Clearing before adding keeps exactly one required set, the one for the
                        // current mode, however often this getter runs or the mode changes.
                        validationInfo.RequiredProperties.Clear();
                        ActivityValidationItems item1 = new ActivityValidationItems();
                        item1.Items.Add(new ActivityValidationItem("SelectedFeatures", typeof(MgSelectionBase), LocalizedStrings.GetString("SelectionSetNotSet")));
                        validationInfo.RequiredProperties.Add(item1);
                        break;
                    case SourceTypeEnum.FeatureClass:
                        info = new ParameterDisplayInfo();

                        info.Name = LocalizedStrings.GetString("ConnectionId");
                        if (this.GetBinding(ShowAttributes.IdProperty) != null)
                        {
                            info.Value = ReflectionUtils.GetPropertyValue(this.GetBinding(ShowAttributes.IdProperty));
                        }
                        info.IsBindingSet = this.IsBindingSet(ShowAttributes.IdProperty);
                        list.Add(info);

                        info = new ParameterDisplayInfo();
                        info.Name = LocalizedStrings.GetString("FeatureClass");
                        // Unlike the connection id, this value is taken from the property itself
                        // rather than from its binding.
                        info.Value = this.FeatureClass;
                        info.IsBindingSet = this.IsBindingSet(ShowAttributes.FeatureClassProperty);
                        list.Add(info);

                        // In this mode both the connection id and the feature class are required,
                        // matching the checks made in SubExecute.
                        validationInfo.RequiredProperties.Clear();
                        ActivityValidationItems item = new ActivityValidationItems();
                        item.Items.Add(new ActivityValidationItem("Id", typeof(string), LocalizedStrings.GetString("ConnectionIdNotSet")));
                        item.Items.Add(new ActivityValidationItem("FeatureClass", typeof(string), LocalizedStrings.GetString("FeatureClassPropertyNotSet")));
                        validationInfo.RequiredProperties.Add(item);

                        break;
                }

                return list;
            }
        }
    }
}
