/*
 * Looks up a layer by name in the current map and copies its feature class, group name,
 * visibility, selectability and collection position into output properties for later workflow
 * steps. Validation asks for the Layer input at design time only when the activity does not prompt
 * at run time, but execution rejects an empty name in every case. A name that is missing from the
 * map raises an ApplicationException instead of leaving the outputs unset. Designer verbs append
 * group activities bound to the Group output, and two extra toolbox classes only set localized
 * display names.
 */
using System;
using System.ComponentModel;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;
using System.Collections.Generic;
using Autodesk.Gis.Map.Workflow.Services;
using OSGeo.MapGuide;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Resource;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    [Description("Describes an existing Gis layer")]
    [global::System.Drawing.ToolboxBitmap(typeof(DescribeExistingLayer), "Resources.provide_existing_layer_names.ico")]
    [ToolboxItem(typeof(DescribeExistingLayerToolboxItem))]
    public class DescribeExistingLayer : MapSequence
    {
        [System.Diagnostics.DebuggerNonUserCode()]
        private void InitializeComponent()
        {
            this.Name = "DescribeExistingLayer";
        }

        /// <summary>
        /// Outputs below are marked ReadOnly for the property grid and are written only by
        /// SubExecute; each one is backed by a dependency property so other activities can bind to
        /// it.
        /// </summary>
        public static DependencyProperty FeatureClassProperty = DependencyProperty.Register("FeatureClass", typeof(string), typeof(DescribeExistingLayer));
        [MapCategory("OutputParameters")]
        [MapWorkflowDescription("NameOfFeatureClass")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(false)]
        [ReadOnly(true)]
        [MapWorkflowDisplayName("Label_FeatureClass")]
        [BindingRules(typeof(string), "Feature Class")]
        public string FeatureClass
        {
            get
            {
                return ((string)(base.GetValue(DescribeExistingLayer.FeatureClassProperty)));
            }
            set
            {
                base.SetValue(DescribeExistingLayer.FeatureClassProperty, value);
            }
        }

        public static DependencyProperty VisibleProperty = DependencyProperty.Register("Visible", typeof(bool), typeof(DescribeExistingLayer));
        [MapCategory("OutputParameters")]
        [MapWorkflowDescription("VisibilityOfLayer")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(false)]
        [ReadOnly(true)]
        [MapWorkflowOutputDisplayName("Visibility")]
        public bool Visible
        {
            get
            {
                return ((bool)(base.GetValue(DescribeExistingLayer.VisibleProperty)));
            }
            set
            {
                base.SetValue(DescribeExistingLayer.VisibleProperty, value);
            }
        }

        public static DependencyProperty SelectableProperty = DependencyProperty.Register("Selectable", typeof(bool), typeof(DescribeExistingLayer));
        [MapCategory("OutputParameters")]
        [MapWorkflowDescription("SelectabilityOfLayer")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(false)]
        [ReadOnly(true)]
        [MapWorkflowOutputDisplayName("SelectabilityOfLayer")]
        public bool Selectable
        {
            get
            {
                return ((bool)(base.GetValue(DescribeExistingLayer.SelectableProperty)));
            }
            set
            {
                base.SetValue(DescribeExistingLayer.SelectableProperty, value);
            }
        }

        /// <summary>
        /// Holds the name of the layer's group, or null when the layer belongs to no group; the
        /// "Group" binding rule lets group activities consume it.
        /// </summary>
        public static DependencyProperty GroupProperty = DependencyProperty.Register("Group", typeof(string), typeof(DescribeExistingLayer));
        [MapCategory("OutputParameters")]
        [MapWorkflowDescription("NameOfTheGroup")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(false)]
        [ReadOnly(true)]
        [MapWorkflowDisplayName("Label_Group")]
        [BindingRules(typeof(string), "Group")]
        public string Group
        {
            get
            {
                return ((string)(base.GetValue(DescribeExistingLayer.GroupProperty)));
            }
            set
            {
                base.SetValue(DescribeExistingLayer.GroupProperty, value);
            }
        }

        /// <summary>
        /// Receives the index the layer has in the current map's layer collection; the property
        /// exposing it is DrawOderIndex while the registered name is DrawOrderIndex.
        /// </summary>
        public static DependencyProperty DrawOrderIndexProperty = DependencyProperty.Register("DrawOrderIndex", typeof(int), typeof(DescribeExistingLayer));
        [MapCategory("OutputParameters")]
        [MapWorkflowDescription("DrawOrderIndex")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(false)]
        [ReadOnly(true)]
        [MapWorkflowOutputDisplayName("DrawOrderIndex")]
        public int DrawOderIndex
        {
            get
            {
                return ((int)(base.GetValue(DescribeExistingLayer.DrawOrderIndexProperty)));
            }
            set
            {
                base.SetValue(DescribeExistingLayer.DrawOrderIndexProperty, value);
            }
        }

        /// <summary>
        /// The one input: the layer name to look up, bindable to any string output tagged "Layer".
        /// </summary>
        public static DependencyProperty LayerProperty = DependencyProperty.Register("Layer", typeof(string), typeof(DescribeExistingLayer));
        [BindEditorProperty(true, false, true)]
        [BindingRules(typeof(string), "Layer")]
        [MapCategory("Required Input Parameters")]
        [MapWorkflowDescription("NameOfTheGisLayer")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(false)]
        [MapWorkflowDisplayName("LayerName")]
        public string Layer
        {
            get
            {
                return ((string)(base.GetValue(DescribeExistingLayer.LayerProperty)));
            }
            set
            {
                base.SetValue(DescribeExistingLayer.LayerProperty, value);
            }
        }

        public DescribeExistingLayer()
        {
            InitializeComponent();

            this.DisplayName = LocalizedStrings.GetString("DescribeExistingLayer");
        }

        /// <summary>
        /// The list is cleared first so repeated calls do not pile up duplicate items, and so
        /// switching PromptAtRuntime on removes the Layer requirement that an earlier call added.
        /// </summary>
        protected override void InitializeValidation()
        {
            validationInfo.RequiredProperties.Clear();
            if (!PromptAtRuntime)
            {
                ActivityValidationItems items = new ActivityValidationItems();
                items.Items.Add(new ActivityValidationItem("Layer", typeof(string), LocalizedStrings.GetString("LayerPropertyNotSet")));

                validationInfo.RequiredProperties.Add(items);
            }
            base.InitializeValidation();
        }

        /// <summary>
        /// Validates the name, resolves it against the current map's layers, then fills every
        /// output from that single layer object.
        /// </summary>
        protected override void SubExecute(ActivityExecutionContext executionContext)
        {
            // This check applies even when PromptAtRuntime skipped design-time validation, so an
            // unset or empty name fails here before any map access.
            if (string.IsNullOrEmpty(Layer))
            {
                throw new ApplicationException(LocalizedStrings.GetString("LayerNameNotSet"));
            }
            MgLayerCollection layers = Platform.AcMapMap.GetCurrentMap().GetLayers();
            string error;
            // An empty collection or an unknown name gives a LayerDoesNotExist message formatted
            // with the requested name; GetItem is reached only for a name the collection contains.
            if (layers.Count == 0 || !layers.Contains(Layer))
            {
                error = string.Format(LocalizedStrings.GetString("LayerDoesNotExist"), new object[] { Layer });
                throw new ApplicationException(error);
            }
            MgLayerBase item = layers.GetItem(Layer);

            // FeatureClass holds the layer's feature class name string as reported by the layer.
            this.FeatureClass = item.FeatureClassName;
            // A layer outside any group sets Group to null, so a value from an earlier run is
            // cleared.
            if (item.Group != null)
            {
                this.Group = item.Group.Name;
            }
            else
            {
                this.Group = null;
            }
            this.Visible = item.Visible;
            this.Selectable = item.Selectable;
            // IndexOf runs on the same collection the layer came from; for example, the first
            // layer in that collection yields 0.
            this.DrawOderIndex = layers.IndexOf(item);
        }

        /// <summary>
        /// Adds two verbs to the base list, each inserting a group activity fed by this activity's
        /// Group output.
        /// </summary>
        public override List<ActivityDesignerVerb> GetVerbs()
        {
            List<ActivityDesignerVerb> verbs = base.GetVerbs();
            base.AddVerbsHelper(verbs, LocalizedStrings.GetString("ChangeGroupProperties"), typeof(ChangeGroupProperties), OnChangeGroupProperties);
            base.AddVerbsHelper(verbs, LocalizedStrings.GetString("RemoveGroup"), typeof(RemoveGroup), OnRemoveGroup);
            return verbs;
        }

        /// <summary>
        /// Binds the inserted ChangeGroupProperties step's Group input to this activity's Group
        /// output, so it edits the group of the described layer.
        /// </summary>
        private void OnChangeGroupProperties(object sender, EventArgs e)
        {
            base.AddAndBindMapActivity<ChangeGroupProperties>(LocalizedStrings.GetString("ChangeGroupProperties"), GroupProperty.ToString(), ChangeGroupProperties.GroupProperty);
        }

        /// <summary>
        /// Same wiring as above, but the inserted RemoveGroup step removes the group found for the
        /// described layer.
        /// </summary>
        private void OnRemoveGroup(object sender, EventArgs e)
        {
            base.AddAndBindMapActivity<RemoveGroup>(LocalizedStrings.GetString("RemoveGroup"), GroupProperty.ToString(), RemoveGroup.GroupProperty);
        }
    }

    /// <summary>
    /// Toolbox entry that shows the localized "DescribeExistingConnections" label; the second
    /// constructor supports deserialization.
    /// </summary>
    public class DescribeExistingConnectionToolboxItem : ActivityToolboxItem
    {
        public DescribeExistingConnectionToolboxItem(Type type)
            : base(type)
        {
            this.DisplayName = LocalizedStrings.GetString("DescribeExistingConnections");
        }

        public DescribeExistingConnectionToolboxItem(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {
        }
    }

    /// <summary>
    /// Toolbox entry that shows the localized "DescribeFeatureClasses" label; apart from that it
    /// behaves as ActivityToolboxItem.
    /// </summary>
    public class DescribeFeatureClassesToolboxItem : ActivityToolboxItem
    {
        public DescribeFeatureClassesToolboxItem(Type type)
            : base(type)
        {
            this.DisplayName = LocalizedStrings.GetString("DescribeFeatureClasses");
        }

        public DescribeFeatureClassesToolboxItem(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {
        }
    }
}
