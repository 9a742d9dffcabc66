using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Diagnostics;
using System.Drawing;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;

using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.ComponentModel.UITypeEditors;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Platform;
using Autodesk.AutoCAD.ApplicationServices;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    [ToolboxBitmap(typeof(ChangeGisLayerProperties), "Resources.ChangeGisLayerProperties.ico")]
    [Description("Changes properties of a Gis layer")]
    [ToolboxItem(typeof(ChangeGisLayerPropertiesToolboxItem))]
    public class ChangeGisLayerProperties : MapSequence
    {
        /// <summary>
        /// Visibility and Selectable are plain fields and not dependency properties, so they can be
        /// set in the designer but cannot be bound to other steps.
        /// </summary>
        private YesNoEnum visibility;
        private YesNoEnum selectable;

        /// <summary>
        /// dependency property of Layer.
        /// </summary>
        public static DependencyProperty LayerProperty = DependencyProperty.Register("Layer", typeof(string), typeof(ChangeGisLayerProperties));

        /// <summary>
        /// dependency property of Name.
        /// </summary>
        public static DependencyProperty NewNameProperty = DependencyProperty.Register("NewName", typeof(string), typeof(ChangeGisLayerProperties));

        /// <summary>
        /// Dependency property representing DrawOrderIndex.
        /// </summary>
        public static DependencyProperty DrawOrderIndexProperty = DependencyProperty.Register("DrawOrderIndex", typeof(int), typeof(ChangeGisLayerProperties));

        /// <summary>
        /// Dependency property representing Group.
        /// </summary>
        public static DependencyProperty GroupProperty = DependencyProperty.Register("Group", typeof(string), typeof(ChangeGisLayerProperties));

        /// <summary>
        /// Property of GIS layer, which indicates the name. 
        /// </summary>
        /// <value>
        /// The name of layer.
        /// </value>
        [MapCategory("Required Input Parameters")]
        [MapWorkflowDisplayName("Layer")]
        [MapWorkflowDescription("NameOfTheGisLayer")]
        [BindingRules(typeof(string), "Layer")]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [BindEditorProperty(true, false, true)]
        public string Layer
        {
            get
            {
                return GetValue(LayerProperty) as string;
            }

            set
            {
                this.SetValue(LayerProperty, value);
            }
        }        

        /// <summary>
        /// Property of GIS layer, which indicates the new name. 
        /// </summary>
        /// <value>
        /// The Current name can be replaced.
        /// </value>
        [MapCategory("Required Input/Output Parameters")]
        [MapWorkflowDisplayName("LayerNewName")]
        [MapWorkflowOutputDisplayName("Layer")]
        [MapWorkflowDescription("LayerNewNameDes")]
        [BindingRules(typeof(string), "Layer")]
        [BindingRules(typeof(string), "Any Category", false)]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [BindEditorProperty(true, false, true)]
        public string NewName
        {
            get
            {
                return (string)GetValue(NewNameProperty);
            }

            set
            {
                this.SetValue(NewNameProperty, value);
            }
        }

        /// <summary>
        /// Property of GIS layer, which indicates visibility. 
        /// </summary>
        /// <value>
        /// The visibility of Gis layer.
        /// </value>
        [MapCategory("Required Input Parameters")]
        [MapWorkflowDisplayName("LayerVisibility")]
        [MapWorkflowDescription("LayerVisibilityDes")]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public YesNoEnum Visibility
        {
            get
            {
                return this.visibility;
            }

            set
            {
                this.visibility = value;
            }
        }

        /// <summary>
        /// Property of GIS layer, which indicates selectable. 
        /// </summary>
        /// <value>
        /// The Specified whether this Gis layer is selectable.
        /// </value>
        [MapCategory("Required Input Parameters")]
        [MapWorkflowDescription("LayerSelectable")]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public YesNoEnum Selectable
        {
            get
            {
                return this.selectable;
            }

            set
            {
                this.selectable = value;
            }
        }

        /// <summary>
        /// Gets or sets the DrawOrderIndex.
        /// </summary>
        [MapCategory("Required Input Parameters")]
        [MapWorkflowDisplayName("LayerDrawOrderIndex")]
        [Editor(typeof(NumericUIEditor), typeof(UITypeEditor))]
        [MapWorkflowDescription("LayerDrawOrderIndexDes")]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public int DrawOrderIndex
        {
            get
            {
                return (int)GetValue(DrawOrderIndexProperty);
            }

            set
            {
                SetValue(DrawOrderIndexProperty, value);
            }
        }

        [MapCategory("Optional Input Parameters")]
        [MapWorkflowDisplayName("Group")]
        [MapWorkflowDescription("LayerGroupNameDes")]
        [BindingRules(typeof(string), "Group")]
        [BindingRules(typeof(string), "Root Group", false)]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [BindEditorProperty(true, false, true)]
        public string Group
        {
            get
            {
                return GetValue(GroupProperty) as string;
            }

            set
            {
                this.SetValue(GroupProperty, value);
            }            
        }

        /// <summary>
        /// Initializes a new instance of the ChangeGisLayerProperties class.
        /// </summary>
        public ChangeGisLayerProperties()
        {
            InitializeComponent();
            // -1 is the sentinel that leaves draw order unchanged; SubExecute accepts values from
            // -1 to the layer count minus one.
            DrawOrderIndex = -1;
            this.DisplayName = LocalizedStrings.GetString("ChangeLayerProperties");
        }

        [DebuggerNonUserCode]
        private void InitializeComponent()
        {
            this.CanModifyActivities = true;
            this.Name = "ChangeGisLayerProperties";
            this.CanModifyActivities = false;
        }

        /// <summary>
        /// Performs some validation information initialization.
        /// </summary>
        protected override void InitializeValidation()
        {
            ActivityValidationItems requiredProperties = new ActivityValidationItems();
            requiredProperties.Items.Add(new ActivityValidationItem("Layer", typeof(string), LocalizedStrings.GetString("LayerNameNotSet")));
            this.validationInfo.RequiredProperties.Add(requiredProperties);
            base.InitializeValidation();
        }

        /// <summary>
        /// Executes the activity on the designated context, asynchronously.
        /// </summary>
        /// <param name="executionContext">
        /// Base activity execution context. The derived classes override the Execute method and receive specialized context.
        /// </param>
        /// <exception cref="ApplicationException">The layer name has not been set yet.</exception>
        /// <exception cref="ApplicationException">The name of GIS layer indicated does not exist in the map.</exception>
        /// <exception cref="ApplicationException">Invalid draw order index.</exception>
        protected override void SubExecute(ActivityExecutionContext executionContext)
        {
            // This runtime check is needed in addition to the validator because the name can come
            // from a binding that resolves to empty.
            if (string.IsNullOrEmpty(this.Layer))
            {
                throw new ApplicationException(LocalizedStrings.GetString("LayerNameNotSet"));
            }

            OSGeo.MapGuide.MgLayerCollection layerCol = AcMapMap.GetCurrentMap().GetLayers();
            if (!layerCol.Contains(Layer))
            {
                throw new ApplicationException(LocalizedStrings.GetString("LayerNotExist"));
            }

            // The null check below is kept even though Contains has already confirmed the name
            // exists in the collection.
            OSGeo.MapGuide.MgLayerBase mgMapLayer = layerCol.GetItem(Layer);

            if (null != mgMapLayer)
            {
                // All changes to the layer are made while the active drawing is locked.
                using (Application.DocumentManager.MdiActiveDocument.LockDocument())
                {
                    // Visibility and selectability are changed only for Yes or No; any other enum
                    // value leaves the layer's current setting as it is.
                    if (Visibility == YesNoEnum.Yes)
                    {
                        mgMapLayer.SetVisible(true);
                    }
                    else if (Visibility == YesNoEnum.No)
                    {
                        mgMapLayer.SetVisible(false);
                    }

                    if (Selectable == YesNoEnum.Yes)
                    {
                        mgMapLayer.SetSelectable(true);
                    }
                    else if (Selectable == YesNoEnum.No)
                    {
                        mgMapLayer.SetSelectable(false);
                    }

                    // Renaming happens only when a new name is given; an empty value keeps the
                    // current name.
                    if (!string.IsNullOrEmpty(this.NewName))
                    {
                        mgMapLayer.SetName(this.NewName);
                    }

                    // NewName doubles as an output. It is always rewritten with the layer's actual
                    // name, renamed or not, so follow-up steps bound to NewName always get a valid
                    // layer name.
                    this.NewName = mgMapLayer.Name;

                    if (!string.IsNullOrEmpty(this.Group))
                    {
                        // A root group name detaches the layer from any group by setting Group to
                        // null rather than looking up a group of that name.
                        if (MapSequentialWorkflow.IsRootGroup(this.Group))
                        {
                            mgMapLayer.Group = null;
                        }
                        else
                        {
                            OSGeo.MapGuide.MgLayerGroupCollection layerGroupCol = AcMapMap.GetCurrentMap().GetLayerGroups();

                            if (layerGroupCol.Contains(this.Group))
                            {
                                mgMapLayer.Group = layerGroupCol.GetItem(this.Group);
                            }
                            else
                            {
                                // A group that does not exist yet is created and added to the map
                                // before the layer is assigned to it, so an unknown group name
                                // never fails.
                                AcMapLayerGroup mapGroup = new AcMapLayerGroup(this.Group);
                                layerGroupCol.Add(mapGroup);
                                mgMapLayer.Group = mapGroup;
                            }
                        }
                    }

                    // The index is checked only after the visibility, name and group changes have
                    // been applied. An invalid index therefore throws with those changes already
                    // made. With 5 layers the valid range is -1 to 4.
                    if ((DrawOrderIndex >= layerCol.Count) || (DrawOrderIndex < -1))
                    {
                        throw new ApplicationException(LocalizedStrings.GetString("InvalidDrawOrderIndex"));
                    }

                    if (DrawOrderIndex != -1)
                    {
                        // The layer is removed and then inserted at the index, which places it at
                        // that exact position. With layers A,B,C,D and index 0 applied to C, the
                        // order becomes C,A,B,D.
                        layerCol.Remove(mgMapLayer);
                        layerCol.Insert(DrawOrderIndex, mgMapLayer);
                    }
                }

            }
        }

        /// <summary>
        /// Contributes verbs for the ActivityDesigner.
        /// </summary>
        /// <returns>Queryable list of verbs for designer.</returns>
        public override List<ActivityDesignerVerb> GetVerbs()
        {
            // These verbs bind their follow-ups to NewName rather than Layer, so the chained step
            // sees the name left in place after any rename.
            List<ActivityDesignerVerb> verbs = base.GetVerbs();
            base.AddVerbsHelper(verbs,
                LocalizedStrings.GetString("ChangeGISLayerSymbology"),
                typeof(ChangeGisLayerSymbology),
                OnChangeLayerSymbology);
            base.AddVerbsHelper(verbs,
               LocalizedStrings.GetString("DescribeExistingLayer"),
               typeof(DescribeExistingLayer),
               OnDescribeExistingLayer);
            base.AddVerbsHelper(verbs,
                LocalizedStrings.GetString("PerformAnOverlay"),
                typeof(Overlay),
                OnPerformAnOverlay);
            base.AddVerbsHelper(verbs,
                LocalizedStrings.GetString("RemoveGisLayer"),
                typeof(RemoveGisLayer),
                OnRemoveGisLayer);
            base.AddVerbsHelper(verbs,
                LocalizedStrings.GetString("SaveLayerFile"),
                typeof(SaveLayer),
                OnSaveLayerFile);
            base.AddVerbsHelper(verbs,
                LocalizedStrings.GetString("ZoomToExtent"),
                typeof(ZoomToExtents),
                OnZoomToExtents);
            return verbs;
        }

        /// <summary>
        /// Change Gis Layer Symbology.
        /// </summary>
        private void OnChangeLayerSymbology(object sender, EventArgs e)
        {
            base.AddAndBindMapActivity<ChangeGisLayerSymbology>(LocalizedStrings.GetString("ChangeGISLayerSymbology"), NewNameProperty.ToString(), ChangeGisLayerSymbology.LayerProperty);
        }

        /// <summary>
        /// Descibe Existing Layer.
        /// </summary>
        private void OnDescribeExistingLayer(object sender, EventArgs e)
        {
            base.AddAndBindMapActivity<DescribeExistingLayer>(LocalizedStrings.GetString("DescribeExistingLayer"), NewNameProperty.ToString(), DescribeExistingLayer.LayerProperty);
        }

        /// <summary>
        /// Perform An Overlay.
        /// </summary>
        private void OnPerformAnOverlay(object sender, EventArgs e)
        {
            // Overlay is given no target property, so the binding to NewName is left for the user
            // to set up.
            base.AddAndBindMapActivity<Overlay>(LocalizedStrings.GetString("PerformAnOverlay"), NewNameProperty.ToString(), null);
        }

        /// <summary>
        /// Remove Gis Layer.
        /// </summary>
        private void OnRemoveGisLayer(object sender, EventArgs e)
        {
            base.AddAndBindMapActivity<RemoveGisLayer>(LocalizedStrings.GetString("RemoveGisLayer"), NewNameProperty.ToString(), RemoveGisLayer.LayerNameProperty);
        }

        /// <summary>
        /// Save Layer File.
        /// </summary>
        private void OnSaveLayerFile(object sender, EventArgs e)
        {
            base.AddAndBindMapActivity<SaveLayer>(LocalizedStrings.GetString("SaveLayerFile"), NewNameProperty.ToString(), SaveLayer.LayerProperty);
        }

        /// <summary>
        /// Zoom To Extent.
        /// </summary>
        private void OnZoomToExtents(object sender, EventArgs e)
        {
            ZoomToExtents ze = base.AddAndBindMapActivity<ZoomToExtents>(LocalizedStrings.GetString("ZoomToExtent"), NewNameProperty.ToString(), ZoomToExtents.LayerProperty);
            // Only the layer name gets bound, so the zoom target is set to Layer to match it.
            ze.ExtentTarget = ZoomToExtents.ExtentTargets.Layer;
        }
    }

    /// <summary>
    /// Customized Toolboxitem of ChangeGisLayerProperties.
    /// </summary>
    public class ChangeGisLayerPropertiesToolboxItem : ActivityToolboxItem
    {
        /// <summary>
        /// Initializes a new instance of the ChangeGisLayerPropertiesToolboxItem class.
        /// </summary>
        /// <param name="type">Type of current toolboxitem.</param>
        public ChangeGisLayerPropertiesToolboxItem(Type type)
            : base(type)
        {
            // The toolbox shows the same localized name that the activity sets as its DisplayName.
            DisplayName = LocalizedStrings.GetString("ChangeLayerProperties");
        }

        /// <summary>
        /// Initializes a new instance of the ChangeGisLayerPropertiesToolboxItem class.
        /// Constructor with serialization and deserialization arguments.
        /// </summary>
        /// <param name="info">
        /// A System.Runtime.Serialization.SerializationInfo object that contains the information
        /// required to serialize the new ChangeGisLayerPropertiesToolboxItem object.
        /// </param>
        /// <param name="context">
        /// A System.Runtime.Serialization.StreamingContext object that contains the source and destination
        /// of the serialized stream associated with the new ChangeGisLayerPropertiesToolboxItem object.
        /// </param>
        public ChangeGisLayerPropertiesToolboxItem(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {
        }
    }
}
