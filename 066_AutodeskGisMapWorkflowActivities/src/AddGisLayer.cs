/*
 * Adds a GIS layer to the current map from a connection id, optionally limited to a named feature
 * class and geometry. It then renames the layer or reports its name, can zoom to it, and writes
 * the feature class and layer name back into its own bindable properties. SubExecute reads Id as a
 * resource identifier and chooses the raster, ODBC or plain add helper by resource type. Each map
 * change runs while the active document is locked, and the lock is released in a finally block.
 * Inside a ReplicatorActivity, the feature class for each pass comes from the replicator's child
 * data. At design time, designer verbs append follow-on activities bound to this activity's
 * LayerName.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Diagnostics;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;
using System.Workflow.ComponentModel.Compiler;
using System.Drawing;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.Gis.Map.Platform;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Platform.Utils;
using System.Workflow.Activities;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    [Description("Adds a Gis layer")]
    [System.Drawing.ToolboxBitmap(typeof(AddGisLayer), "Resources.add_a_feature_source_layer.ico")]
    [ToolboxItem(typeof(AddGisLayerToolboxItem))]
    public class AddGisLayer : MapSequence
    {
        /// <summary>
        /// Backing field for IsZoomToExtent. It starts as true, so a new activity zooms to the
        /// added layer unless this is switched off.
        /// </summary>
        private bool isZoomToExtent = true;
        public AddGisLayer()
        {
            InitializeComponent();
            this.DisplayName = LocalizedStrings.GetString("AddGisLayer");
        }

        /// <summary>
        /// Input and output: after a layer is added, SubExecute overwrites this with the layer's
        /// actual feature class name, including when no class was given and one was chosen
        /// automatically.
        /// </summary>
        public static DependencyProperty FeatureClassProperty = DependencyProperty.Register("FeatureClass", typeof(string), typeof(AddGisLayer));

        [MapWorkflowDescriptionAttribute("NameOfFeatureClass")]
        [MapWorkflowDisplayNameAttribute("Label_FeatureClass")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [BindingRulesAttribute(typeof(string), "Feature Class")]
        [BindEditorPropertyAttribute(true, false,true)]
        [MapCategoryAttribute("Optional Input Parameters")]
        [Browsable(false)]
        [Bindable(true)]
        public string FeatureClass
        {
            get { return ((string)(base.GetValue(FeatureClassProperty))); }
            set { base.SetValue(FeatureClassProperty, value); }
        }

        /// <summary>
        /// Read only on the plain add path. Raster and ODBC sources ignore it, and a null value is
        /// passed through unchanged.
        /// </summary>
        public static DependencyProperty GeometryProperty = DependencyProperty.Register("Geometry", typeof(string), typeof(AddGisLayer));

        [MapCategoryAttribute("Optional Input Parameters")]
        [BindingRulesAttribute(typeof(string), "Geometry Property")]
        [BindEditorPropertyAttribute(true, false, true)]
        [MapWorkflowDescriptionAttribute("GeometryName")]
        [Browsable(false)]
        [Bindable(true)]
        [MapWorkflowDisplayNameAttribute("Label_GeometryProperty")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string Geometry
        {
            get { return ((string)(base.GetValue(GeometryProperty))); }
            set { base.SetValue(GeometryProperty, value); }
        }

        /// <summary>
        /// A value that MapSequentialWorkflow.IsRootGroup accepts is replaced with null before it
        /// reaches the add helpers.
        /// </summary>
        public static DependencyProperty GroupProperty = DependencyProperty.Register("Group", typeof(string), typeof(AddGisLayer));

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [BindingRulesAttribute(typeof(string), "Root Group", false)]
        [BindEditorPropertyAttribute(true, false, true)]
        [MapWorkflowDescriptionAttribute("NameOfTheGroup")]
        [MapCategoryAttribute("Optional Input Parameters")]
        [MapWorkflowDisplayNameAttribute("Label_Group")]
        [BindingRulesAttribute(typeof(string), "Group")]
        public string Group
        {
            get { return ((string)(base.GetValue(GroupProperty))); }
            set { base.SetValue(GroupProperty, value); }
        }

        /// <summary>
        /// Parsed into an MgResourceIdentifier that picks the add helper. SubExecute throws when it
        /// is null or empty.
        /// </summary>
        public static DependencyProperty IdProperty = DependencyProperty.Register("Id", typeof(string), typeof(AddGisLayer));

        [BindEditorPropertyAttribute(false, false, true)]
        [Bindable(true)]
        [BindingRulesAttribute(typeof(string), "Connection ID")]
        [MapWorkflowDescriptionAttribute("ConnectionId")]
        [MapCategoryAttribute("Required Input Parameters")]
        [MapWorkflowDisplayNameAttribute("Label_ConnectionId")]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string Id
        {
            get { return ((string)(base.GetValue(IdProperty))); }
            set { base.SetValue(IdProperty, value); }
        }

        /// <summary>
        /// Input and output: a non-empty value renames the added layer, and an empty value receives
        /// the name the map gave the layer. Every designer verb binds its new activity to this
        /// property.
        /// </summary>
        public static DependencyProperty LayerNameProperty = DependencyProperty.Register("LayerName", typeof(string), typeof(AddGisLayer));

        [MapWorkflowOutputDisplayName("Layer")]
        [MapWorkflowDisplayNameAttribute("LayerName")]
        [BindingRulesAttribute(typeof(string), "Layer")]
        [MapCategoryAttribute("Optional Input/Output Parameters")]
        [Browsable(false)]
        [ReadOnly(true)]
        [Bindable(true)]
        [MapWorkflowDescriptionAttribute("NameOfTheGisLayer")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [BindEditorPropertyAttribute(true, false, true)]
        public string LayerName
        {
            get { return ((string)(base.GetValue(LayerNameProperty))); }
            set { base.SetValue(LayerNameProperty, value); }
        }

        /// <summary>
        /// A plain CLR property, not a DependencyProperty, so it is serialized but cannot be bound
        /// through the workflow property system.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(false)]
        [MapCategoryAttribute("Optional Input Parameters")]
        [MapWorkflowDisplayNameAttribute("Label_ZoomToExtent")]
        public bool IsZoomToExtent
        {
            get { return isZoomToExtent; }
            set { isZoomToExtent = value; }
        }

        protected override void InitializeValidation()
        {
            // The required-property list is rebuilt on every call, and clearing first keeps
            // repeated validation from stacking duplicate entries.
            validationInfo.RequiredProperties.Clear();

            // When PromptAtRuntime is set, Id is not registered as required, so design-time
            // validation accepts an empty connection id.
            if (!PromptAtRuntime)
            {
                ActivityValidationItems requiredProperty = new ActivityValidationItems();
                requiredProperty.Items.Add(new ActivityValidationItem("Id", typeof(string), LocalizedStrings.GetString("ConnectionIdNotSet")));
                validationInfo.RequiredProperties.Add(requiredProperty);
            }

            base.InitializeValidation();
        }

        protected override void SubExecute(ActivityExecutionContext executionContext)
        {
            // In a replicator, each child pass takes its FeatureClass from InitialChildData at
            // CurrentIndex. An item that is not a string becomes null, which sends the run down
            // the first-feature-class branch.
            if (this.Parent is ReplicatorActivity)
            {
                ReplicatorActivity r = this.Parent as ReplicatorActivity;
                FeatureClass = r.InitialChildData[r.CurrentIndex] as string;
            }

            // Checked after the replicator assignment, because a missing connection id stops the
            // run before any document lock is taken.
            if (String.IsNullOrEmpty(this.Id))
            {
                throw new ApplicationException(LocalizedStrings.GetString("ConnectionIdNotSet"));
            }

            string groupName = this.Group;
            if (MapSequentialWorkflow.IsRootGroup(groupName))
            {
                groupName = null;
            }
            
            OSGeo.MapGuide.MgLayerBase layer = null;
            if (!String.IsNullOrEmpty(this.FeatureClass))
            {
                this.WriteTrace("Creating layer using feature class " + this.FeatureClass);
                // FeatureClass is colon-separated. Items 0 and 1 go to every add call, and raster
                // sources also read items 2 and 3. A raster string such as "a:b:c:d" gives file
                // name "c:d", and "a:b:c" gives file name "c". Fewer than three parts throws
                // IndexOutOfRangeException for raster sources, and fewer than two for any source.
                string[] featClass = this.FeatureClass.Split(':');
                if (featClass.Length > 0)
                {
                    //Lock 
                    DocumentLock docLock = Application.DocumentManager.MdiActiveDocument.LockDocument();

                    // The lock is taken just before this try, so the finally releases it even when
                    // the add helper throws.
                    try
                    {
                        OSGeo.MapGuide.MgResourceIdentifier resId = new OSGeo.MapGuide.MgResourceIdentifier(Id);
                        // The resource type, not the FeatureClass text, decides which helper runs,
                        // so the same colon-separated string is read differently per source kind.
                        if (Util.IsRasterLayer(resId))
                        {
                            string fileName = featClass.Length > 3 ? featClass[2] + ":" + featClass[3] : featClass[2];
                            layer = Util.AddRasterToMap(resId, featClass[0], featClass[1], fileName, groupName);
                        }
                        else if (Util.IsODBCLayer(resId))
                        {
                            // ODBC sources get the fixed arguments "X", "Y" and an empty string,
                            // and Geometry is not passed.
                            layer = Util.AddODBCToMap(resId, featClass[0], featClass[1], groupName, "X", "Y", "");
                        }
                        else
                        {
                            layer = Util.AddToMap(resId, featClass[0], featClass[1], this.Geometry, groupName);
                        }
                    }
                    finally
                    {
                        if (docLock != null)
                        {
                            docLock.Dispose();
                        }
                    }
                }
            }
            else
            {
                // With no feature class given, only the resource id and group are handed over, and
                // the helper picks the class.
                this.WriteTrace("Creating layer using the feature class");
                //Lock 
                DocumentLock docLock = Application.DocumentManager.MdiActiveDocument.LockDocument();
                try
                {
                    // The resulting layer's FeatureClassName later fills FeatureClass, so
                    // downstream bindings see which class was used.
                    layer = Util.AddFirstFeatureClassToMap(new OSGeo.MapGuide.MgResourceIdentifier(Id), groupName);
                }
                finally
                {
                    if (docLock != null)
                    {
                        docLock.Dispose();
                    }
                }
            }

            // A null layer from any helper is treated as failure and goes to the throwing branch
            // below.
            if (null != layer)
            {
                this.FeatureClass = layer.FeatureClassName;

                if (!String.IsNullOrEmpty(LayerName))
                {
                    //Lock 
                    DocumentLock docLock = Application.DocumentManager.MdiActiveDocument.LockDocument();

                    // Renaming changes the map, so it runs under its own document lock.
                    try
                    {
                        layer.Name = LayerName;
                    }
                    finally
                    {
                        if (docLock != null)
                        {
                            docLock.Dispose();
                        }
                    }
                }
                else
                {
                    // With no requested name, the map-assigned name is copied out, so the zoom
                    // lookup below and bound follow-on activities can find the layer.
                    LayerName = layer.Name;
                }

                this.WriteTrace("Creating layer " + LayerName);

                if (IsZoomToExtent)
                {
                    this.WriteTrace("Zooming to layer extents");

                    // The layer is looked up by LayerName in the current map's layer collection
                    // and cast to AcMapLayer before zooming.
                    OSGeo.MapGuide.MgLayerCollection gisLayers = AcMapMap.GetCurrentMap().GetLayers();

                    AcMapLayer gisLayer = gisLayers.GetItem(LayerName) as AcMapLayer;
                    gisLayer.ZoomToLayer();

                    // Focus goes back to the active document window after the zoom.
                    WindowHelper.SetFocus(Application.DocumentManager.MdiActiveDocument.Window.Handle);
                }
            }
            else
            {
                // Failure is traced before the exception is thrown, so the workflow trace records
                // it.
                string error = LocalizedStrings.GetString("FailedToAddGisLayer");
                this.WriteTrace(error);
                throw new ApplicationException(error);
            }
        }

        /// <summary>
        /// Override the GetVerb function and add combo activities 
        /// </summary>
        public override List<ActivityDesignerVerb> GetVerbs()
        {
            // Starts from the base verbs and appends seven entries, each pairing a localized
            // caption, the activity type it creates and the handler that adds it.
            List<ActivityDesignerVerb> verbs = base.GetVerbs();

            base.AddVerbsHelper(verbs, LocalizedStrings.GetString("ChangeLayerProperties"), typeof(ChangeGisLayerProperties), new EventHandler(OnChangeLayerProperties));
            base.AddVerbsHelper(verbs, LocalizedStrings.GetString("ChangeGISLayerSymbology"), typeof(ChangeGisLayerSymbology), new EventHandler(OnChangeLayerSymbology));
            base.AddVerbsHelper(verbs, LocalizedStrings.GetString("DescribeExistingLayer"), typeof(DescribeExistingLayer), new EventHandler(OnDescribeExistingLayer));
            base.AddVerbsHelper(verbs, LocalizedStrings.GetString("PerformAnOverlay"), typeof(Overlay), new EventHandler(OnPerformAnOverlay));
            base.AddVerbsHelper(verbs, LocalizedStrings.GetString("RemoveGisLayer"), typeof(RemoveGisLayer), new EventHandler(OnRemoveGisLayer));
            base.AddVerbsHelper(verbs, LocalizedStrings.GetString("SaveLayerFile"), typeof(SaveLayer), new EventHandler(OnSaveLayerFile));
            base.AddVerbsHelper(verbs, LocalizedStrings.GetString("ZoomToExtent"), typeof(ZoomToExtents), new EventHandler(OnZoomToExtents));

            return verbs;
        }

        private void OnChangeLayerProperties(object sender, EventArgs e)
        {
            // Each handler adds the named activity and binds it to this activity's LayerName. The
            // last argument is the property on the new activity that receives the binding.
            base.AddAndBindMapActivity<ChangeGisLayerProperties>(LocalizedStrings.GetString("ChangeLayerProperties"), LayerNameProperty.ToString(), ChangeGisLayerProperties.LayerProperty);
        }

        private void OnChangeLayerSymbology(object sender, EventArgs e)
        {
            base.AddAndBindMapActivity<ChangeGisLayerSymbology>(LocalizedStrings.GetString("ChangeGISLayerSymbology"), LayerNameProperty.ToString(), ChangeGisLayerSymbology.LayerProperty);
        }

        private void OnDescribeExistingLayer(object sender, EventArgs e)
        {
            base.AddAndBindMapActivity<DescribeExistingLayer>(LocalizedStrings.GetString("DescribeExistingLayer"), LayerNameProperty.ToString(), DescribeExistingLayer.LayerProperty);
        }

        private void OnPerformAnOverlay(object sender, EventArgs e)
        {
            // Overlay is added with null as the target property, so the handler names no layer
            // property on the new activity.
            base.AddAndBindMapActivity<Overlay>(LocalizedStrings.GetString("PerformAnOverlay"), LayerNameProperty.ToString(), null);
        }

        private void OnRemoveGisLayer(object sender, EventArgs e)
        {
            base.AddAndBindMapActivity<RemoveGisLayer>(LocalizedStrings.GetString("RemoveGisLayer"), LayerNameProperty.ToString(), RemoveGisLayer.LayerNameProperty);
        }

        private void OnSaveLayerFile(object sender, EventArgs e)
        {
            base.AddAndBindMapActivity<SaveLayer>(LocalizedStrings.GetString("SaveLayerFile"), LayerNameProperty.ToString(), SaveLayer.LayerProperty);
        }

        private void OnZoomToExtents(object sender, EventArgs e)
        {
            ZoomToExtents a = base.AddAndBindMapActivity<ZoomToExtents>(LocalizedStrings.GetString("ZoomToExtent"), LayerNameProperty.ToString(), ZoomToExtents.LayerProperty);
            // Besides the LayerName binding, the new ZoomToExtents is set to zoom to a layer
            // rather than its other extent targets.
            a.ExtentTarget = ZoomToExtents.ExtentTargets.Layer;
        }

        /// <summary>
        /// CanModifyActivities is turned on only while the name is set and then turned off, so the
        /// composite's child list is not left open to changes.
        /// </summary>
        [DebuggerNonUserCode]
        private void InitializeComponent()
        {
            this.CanModifyActivities = true;
            this.Name = "AddGisLayer";
            this.CanModifyActivities = false;
        }
    }

    /// <summary>
    /// Gives the toolbox entry the same localized caption as the activity. The serialization
    /// constructor lets the toolbox rebuild the item from stored data.
    /// </summary>
    public class AddGisLayerToolboxItem : ActivityToolboxItem
    {
        public AddGisLayerToolboxItem(Type type)
            : base(type)
        {
            this.DisplayName = LocalizedStrings.GetString("AddGisLayer");
        }

        public AddGisLayerToolboxItem(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {
        }
    }
}
