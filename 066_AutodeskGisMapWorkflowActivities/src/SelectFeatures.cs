using System;
using System.Collections.Generic;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;
using Autodesk.Gis.Map.Platform.Interop;
using Autodesk.Gis.Map.Platform;
using OSGeo.MapGuide;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.Services.Utilities;
using Autodesk.AutoCAD.Runtime;
using System.ComponentModel;
using System.Drawing;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using QuadatorApp = Autodesk.AutoCAD.ApplicationServices.Application;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// An activity encapsulating FDO-GIS feature selection
    /// </summary>
    [ToolboxItem(typeof(SelectFeaturesToolboxItem))]
    [Description("Selects Fdo features based on a number of criteria")]
    [ToolboxBitmap(typeof(SelectFeatures), "Resources.select_gis_features.ico")]
    public class SelectFeatures : MapSequence
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="SelectFeatures" /> class.
        /// </summary>
        public SelectFeatures()
        {
            // InitializeComponent sets Name, and the localized DisplayName is applied after it.
            this.InitializeComponent();
            DisplayName = LocalizedStrings.GetString("SelectGisFeatures");
        }

        /// <summary>
        /// use dependency property when possible for an Activity's property that may be bound to other properties
        /// or when type conversion is needed.
        /// </summary>
        public static DependencyProperty SourceLayerProperty = DependencyProperty.Register("SourceLayer", typeof(string), typeof(SelectFeatures));

        /// <summary>
        /// name of the source/origional layer from the current saved state
        /// </summary>
        [BindEditorProperty(true, false, true)]
        [Browsable(false), MapCategory("Optional Input Parameters")]
        [MapWorkflowDescription("SelectFeatures_SourceLayer")]
        [MapWorkflowDisplayName("SourceLayer")]
        [DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)]
        [BindingRulesAttribute(typeof(string), "Layer")] 
        public string SourceLayer
        {
            get { return ((string)(base.GetValue(SourceLayerProperty))); }
            set { base.SetValue(SourceLayerProperty, value); }
        }

        /// <summary>
        /// use dependency property when possible for an Activity's property that may be bound to other properties
        /// or when type conversion is needed.
        /// </summary>
        public static DependencyProperty TargetLayerProperty = DependencyProperty.Register("TargetLayer", typeof(string), typeof(SelectFeatures));

        /// <summary>
        /// name of the target of the origional layer from the current saved state
        /// </summary>
        [BindEditorProperty(true, false, true)]
        [Browsable(false), MapCategory("Optional Input Parameters")]
        [MapWorkflowDescription("SelectFeatures_TargetLayer")]
        [MapWorkflowDisplayName("TargetLayer")]
        [DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)]
        [BindingRulesAttribute(typeof(string), "Layer")]
        public string TargetLayer
        {
            get { return ((string)(base.GetValue(TargetLayerProperty))); }
            set { base.SetValue(TargetLayerProperty, value); }
        }

        /// <summary>
        /// use dependency property when possible for an Activity's property that may be bound to other properties
        /// or when type conversion is needed.
        /// </summary>
        public static DependencyProperty LayerProperty = DependencyProperty.Register("Layer", typeof(string), typeof(SelectFeatures));

        /// <summary>
        /// the name of the target layer from the current saved state
        /// </summary>
        [BindEditorProperty(true, false, true)]
        [Browsable(false), MapCategory("Optional Input Parameters")]
        [MapWorkflowDescription("LayerName")]
        [DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)]
        [BindingRulesAttribute(typeof(string), "Layer")]
        public string Layer
        {
            get { return ((string)(base.GetValue(LayerProperty))); }
            set { base.SetValue(LayerProperty, value); }
        }

        /// <summary>
        /// Adds the selected Features to the implied selection.
        /// </summary>
        /// <remarks>When selecting
        /// elements in the drawing, setting this property to true causes the
        /// selection to be Implied on the drawing view after the Activity is
        /// completed.</remarks>
        private bool setPickfirst;
        /// <summary>
        /// A plain field, not a dependency property, so SetPickfirst can be set but not bound to
        /// another activity's output.
        /// </summary>
        [Browsable(false)]
        [MapCategory("Optional Input Parameters")]
        [MapWorkflowDescription("SetPickfirst")]
        [MapWorkflowDisplayName("Label_SetPickfirst")]
        public bool SetPickfirst
        {
            get
            {
                return setPickfirst;
            }
            set
            {
                setPickfirst = value;
            }
        }

        /// <summary>
        /// use dependency property when possible for an Activity's property that may be bound to other properties
        /// or when type conversion is needed.
        /// </summary>
        public static DependencyProperty SelectedFeaturesProperty = DependencyProperty.Register("SelectedFeatures", typeof(MgSelectionBase), typeof(SelectFeatures));

        /// <summary>
        /// Property that holds the set of selected features.
        /// </summary>
        [BindEditorProperty(false, false, true)]
        [Browsable(false)]
        [Bindable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [BindingRules(typeof(MgSelectionBase), "Selection Set")]
        [MapWorkflowDescription("SelectedFeaturesDesc")]
        [ReadOnly(true)]
        [MapCategory("OutputParameters")]
        [MapWorkflowOutputDisplayName("SelectedFeatures")]        
        public MgSelectionBase SelectedFeatures
        {
            get { return ((MgSelectionBase)(base.GetValue(SelectedFeaturesProperty))); }
            set { base.SetValue(SelectedFeaturesProperty, value); }
        }

        /// <summary>
        /// select mode
        /// </summary>
        private SelectModeEnum selectModeEnum;
        /// <summary>
        /// Used only by the by-location path, where it chooses both the query operation and the
        /// exact geometry test.
        /// </summary>
        [MapCategory("Required Input Parameters")]
        [MapWorkflowDisplayName("SelectMode")]
        [MapWorkflowDescription("SelectFeatures_SelectMode")]
        [Browsable(false)]
        [DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)]
        public SelectModeEnum SelectMode
        {
            get
            {
                return selectModeEnum;
            }
            set
            {
                selectModeEnum = value;
            }
        }

        /// <summary>
        /// select type
        /// </summary>
        private SelectTypeEnum selectType;
        [Description("SelectType")]
        [DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)]
        [MapCategory("Required Input Parameters")]
        [Browsable(false)]
        public SelectTypeEnum SelectType
        {
            get
            {
                return selectType;
            }
            set
            {
                selectType = value;
            }
        }

        /// <summary>
        /// Initializes the SelectFeatures contained activities
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCode]
        private void InitializeComponent()
        {
            this.CanModifyActivities = true;
            this.Name = "SelectFeatures";
            this.CanModifyActivities = false;

        }

        /// <summary>
        /// Indicate whether further input parameters should be editable through a dialog box.
        /// </summary>
        /// <returns>true if edtor box is supported for the activity</returns>
        public override bool IsInputEditorSupported()
        {
            return true;
        }

        /// <summary>
        /// Gets the editor for the input parameters.
        /// </summary>
        /// <returns>the input editor</returns>
        public override IInputEditor GetInputEditor()
        {
            // A new editor is created on every call and bound to this activity instance.
            SelectFeaturesEditor editor = new SelectFeaturesEditor(this);
            
            return editor;
        }

        /// <summary>
        /// Select the features by prompting user
        /// </summary>
        private void SelectFeaturesByPrompt()
        {
            // Save the palette set's auto-roll-up state before rolling it up, so the drawing is
            // reachable while the user picks. The saved value is passed back at the end of this
            // method to restore the palette.
            bool bRollUp = MapWorkflowCallback.InvokePaletteSetAutoRollUpCallback(MapWorkflowCallback.OriginalPaletteSetAutoRollUp);
            MapWorkflowCallback.InvokePaletteSetCallback(MapWorkflowCallback.RollUpPaletteSet);
            Editor editor = QuadatorApp.DocumentManager.MdiActiveDocument.Editor;
            PromptSelectionOptions promptSelectionOptions = new PromptSelectionOptions();
            // Sub-selections allow single members of nested or complex entities to be picked, not
            // only whole top-level entities.
            promptSelectionOptions.AllowSubSelections = true;
            editor.WriteMessage(LocalizedStrings.GetString("PlsSelectFeatures"));

            // Give the drawing window focus so that GetSelection receives the user's picks.
            // Otherwise input stays with the palette that started the workflow.
            WindowHelper.SetFocus(QuadatorApp.DocumentManager.MdiActiveDocument.Window.Handle);
            Autodesk.AutoCAD.EditorInput.PromptSelectionResult psr = editor.GetSelection(promptSelectionOptions);
            // On cancel or any status other than OK, SelectedFeatures keeps whatever value it had
            // before this step.
            if (psr.Status == PromptStatus.OK)
            {
                this.SelectedFeatures = AcMapFeatureEntityService.GetSelection(psr.Value);
                // GetSelection may map the picked entities to no feature layers. The implied
                // selection is set only when the picks turned into a feature selection with
                // layers.
                if (SelectedFeatures != null && SelectedFeatures.GetLayers() != null)
                {
                    // This path does not check SetPickfirst. A successful on-screen pick always
                    // becomes the implied selection, and the same entity set is reused rather than
                    // rebuilt from SelectedFeatures.
                    QuadatorApp.DocumentManager.MdiActiveDocument.Editor.SetImpliedSelection(psr.Value);
                }
            }
            MapWorkflowCallback.InvokeRestorePaletteSetAutoRollUpCallback(MapWorkflowCallback.RestorePaletteSetAutoRollUp, bRollUp);
        }

        /// <summary>
        /// Selects the features by layer
        /// </summary>
        private void SelectFeaturesByLayer()
        {
            // An empty name is rejected before the map is read. A name that is not in the current
            // map is rejected next, so GetItem is only called for an existing layer.
            if(string.IsNullOrEmpty(Layer))
            {
                throw new System.ApplicationException(LocalizedStrings.GetString("LayerNameNotSet"));
            }

            MgLayerCollection layers = AcMapMap.GetCurrentMap().GetLayers();
            if(!layers.Contains(Layer))
            {
                throw new System.ApplicationException(LocalizedStrings.GetString("LayerNotExist"));
            }
            MgLayerBase layerBase = layers.GetItem(Layer);
            
            // Set SelectedFeatures
            MgFeatureQueryOptions featsQueryOptions = new MgFeatureQueryOptions();
            // Empty query options mean no filter, so every feature of the layer is selected.
            MgFeatureReader featsReader = layerBase.SelectFeatures(featsQueryOptions);

            SelectedFeatures = new AcMapSelection(AcMapMap.GetCurrentMap());
            // The count argument is 0 here, whereas the by-location path passes the number of
            // matches.
            SelectedFeatures.AddFeatures(layerBase, featsReader, 0);
            featsReader.Close();
            SetImpliedSelection();
        }

        /// <summary>
        /// Set the Implied Selection by using the Selected Features information.
        /// </summary>
        private void SetImpliedSelection()
        {
            // Applies to the by-layer and by-location paths. Nothing is pushed to the editor
            // unless SetPickfirst is true and the selection holds layers.
            if (SetPickfirst && SelectedFeatures != null && SelectedFeatures.GetLayers() != null)
            {
                // Builds a new AutoCAD selection set from the feature selection, so the implied
                // selection matches SelectedFeatures exactly.
                Autodesk.AutoCAD.EditorInput.SelectionSet ss = AcMapFeatureEntityService.AddFeaturesToSelectionSet(null, SelectedFeatures);
                QuadatorApp.DocumentManager.MdiActiveDocument.Editor.SetImpliedSelection(ss);
            }
        }
        
        /// <summary>
        /// Select the features based on their location relative to each other.
        /// </summary>
        private void SelectFeaturesByLocation()
        {
            MgLayerCollection layerCollection = AcMapMap.GetCurrentMap().GetLayers();

            #region argument check
            //check source layer
            if (string.IsNullOrEmpty(SourceLayer))
            {
                throw new System.ApplicationException(LocalizedStrings.GetString("SourceLayerEmpty"));
            }
            if(!layerCollection.Contains(SourceLayer))
            {
                throw new System.ApplicationException(LocalizedStrings.GetString("SourceLayerNotExist"));
            }

            //check target layer            
            if (string.IsNullOrEmpty(TargetLayer))
            {
                throw new System.ApplicationException(LocalizedStrings.GetString("TargetLayerEmpty"));
            }
            if(!layerCollection.Contains(TargetLayer))
            {
                throw new System.ApplicationException(LocalizedStrings.GetString("TargetLayerNotExist"));
            }
            #endregion /* argument check */

            // Pseudocode: 1 - get features from source layer within the extents of the target layer
            //             2 - get features from target layer
            //             3 - for each feature in the source layer, test against target layer.  
            //                 If successful, copy to new batchpropertycollection.  This will be the new selection set.
            MgLayerBase sourceLayerBase = layerCollection.GetItem(SourceLayer);
            AcMapLayer sourceLayer = sourceLayerBase as AcMapLayer;
            MgLayerBase targetLayerBase = layerCollection.GetItem(TargetLayer);
            AcMapLayer targetLayer = targetLayerBase as AcMapLayer;

            //get the name of the geom property for each layer
            string slGeomName = sourceLayerBase.GetFeatureGeometryName();
            string tlGeomName = targetLayerBase.GetFeatureGeometryName();
  
            MgAgfReaderWriter agfRW = new MgAgfReaderWriter();
            MgEnvelope extents = targetLayer.GetExtents();

            // Query the source layers based on the location of the feature in the target layer.
            MgFeatureQueryOptions sfeaturesQuery = new MgFeatureQueryOptions();
            // if mode is contains, query for source features lying within the target extents
            int mode = MgFeatureSpatialOperations.Intersects;
            if (SelectMode == SelectModeEnum.Contains)
            {
                mode = MgFeatureSpatialOperations.Within;
            }

            // The filter uses only the target layer's bounding rectangle. It is a coarse
            // pre-filter that may return features outside every target geometry.
            // GeometryMeetsCriteria below does the exact test against each target feature.
            MgGeometry geometry = GetGeometry(extents);
            sfeaturesQuery.SetSpatialFilter(slGeomName, geometry, mode);
            
            // This reader is consumed completely by Utility.GetFeatures further down. It is read
            // once and not used after that.
            MgFeatureReader sourceLayerResult = sourceLayerBase.SelectFeatures(sfeaturesQuery);
            
            {
                //result 2 is the whole target layer
                MgFeatureQueryOptions tfeaturesQuery = new MgFeatureQueryOptions();

                // The target layer is read without a filter. Every target feature is held in
                // memory and compared against each source feature, so the cost grows with source
                // count times target count.
                MgFeatureReader targetLayerResult = targetLayerBase.SelectFeatures(tfeaturesQuery);

                //result 3 is a batchpropertycollection
                MgClassDefinition classDef2 = targetLayerResult.GetClassDefinition();

                // Target geometries are loaded once here and reused for every source feature,
                // instead of querying the target layer again each time.
                MgBatchPropertyCollection batchPropsTargetLayer = Utility.GetFeatures(classDef2, targetLayerResult);

                MgBatchPropertyCollection selectFeatures = new MgBatchPropertyCollection();
                MgClassDefinition classDef = sourceLayerResult.GetClassDefinition();
                MgBatchPropertyCollection batchProps = Utility.GetFeatures(classDef, sourceLayerResult);

                MgProperty givenProperty;
                MgGeometryProperty geomProperty;
                MgByteReader byteReader;
                MgGeometry incomingGeom;

                foreach (MgPropertyCollection tpropertyCollection in batchProps)
                {
                    // A source feature without the geometry property is skipped and never
                    // selected.
                    givenProperty = (MgProperty)(tpropertyCollection.GetItem(slGeomName));
                    if (givenProperty != null)
                    {
                        geomProperty = givenProperty as MgGeometryProperty;
                        byteReader = geomProperty.GetValue();
                        incomingGeom = agfRW.Read(byteReader);

                        // A feature is kept if it matches at least one target feature, not all of
                        // them.
                        if (GeometryMeetsCriteria(incomingGeom, tlGeomName, batchPropsTargetLayer))
                        {
                            // The whole property collection is copied, so the identity properties
                            // are available for the lookup below.
                            selectFeatures.Add(tpropertyCollection);
                        }
                    }
                }

                // get the features of the source layer again.  We need to create a new FeatureReader with the features selected.  This will be assigned to the property SelectedFeatures
                {
                    // The layer is read again from the kept property collections. AddFeatures
                    // needs a reader over exactly the matching features, and the first reader has
                    // already been consumed.
                    MgFeatureReader featureReader = sourceLayer.GetFeatures(selectFeatures);
                    SelectedFeatures = new AcMapSelection(AcMapMap.GetCurrentMap());
                    // The count passed here is the number of matches. With no matches the
                    // selection is created empty but is still assigned.
                    SelectedFeatures.AddFeatures(sourceLayerBase, featureReader, selectFeatures.Count);
                    featureReader.Close();
                    SetImpliedSelection();
                }
            }
        }

        /// <summary>
        /// Gets the geometry
        /// </summary>
        /// <param name="extents">The extents</param>
        /// <returns>the geometry</returns>
        private MgGeometry GetGeometry(MgEnvelope extents)
        {
            // Example: extents (0,0)-(10,5) give the ring (0,0),(10,0),(10,5),(0,5),(0,0).
            double lx = extents.LowerLeftCoordinate.X;
            double ly = extents.LowerLeftCoordinate.Y;
            double ux = extents.UpperRightCoordinate.X;
            double uy = extents.UpperRightCoordinate.Y;

            MgGeometryFactory geometryFactory = new MgGeometryFactory();
            MgCoordinate coordinate1 = geometryFactory.CreateCoordinateXY(lx, ly);
            MgCoordinate coordinate2 = geometryFactory.CreateCoordinateXY(ux, ly);
            MgCoordinate coordinate3 = geometryFactory.CreateCoordinateXY(ux, uy);
            MgCoordinate coordinate4 = geometryFactory.CreateCoordinateXY(lx, uy);
            // The fifth point repeats the first because a linear ring must be closed.
            MgCoordinate coordinate5 = geometryFactory.CreateCoordinateXY(lx, ly);

            MgCoordinateCollection coordinateCollection = new MgCoordinateCollection();
            coordinateCollection.Add(coordinate1);
            coordinateCollection.Add(coordinate2);
            coordinateCollection.Add(coordinate3);
            coordinateCollection.Add(coordinate4);
            coordinateCollection.Add(coordinate5);

            MgLinearRing linearRing = geometryFactory.CreateLinearRing(coordinateCollection);
            // A polygon with no interior rings, so the whole rectangle counts.
            MgGeometry geometry = geometryFactory.CreatePolygon(linearRing, null);

            return geometry;
        }

        /// <summary>
        /// Determines if the geometry meets the criteria or not
        /// </summary>
        /// <param name="sourceFeatureGeom">The source feature geom</param>
        /// <param name="targetGeomPropName">Name of the target geom prop</param>
        /// <param name="targetFeatures">The target features</param>
        /// <returns>either true or false based on the criteria set</returns>
        private bool GeometryMeetsCriteria(MgGeometry sourceFeatureGeom, string targetGeomPropName, MgBatchPropertyCollection targetFeatures)
        {
            MgAgfReaderWriter agfRW = new MgAgfReaderWriter();
            MgProperty givenProperty;
            MgGeometryProperty geomProperty;
            MgByteReader byteReader;
            MgGeometry targetFeatureGeom;


            foreach (MgPropertyCollection propCollection in targetFeatures)
            {
                givenProperty = (MgProperty)(propCollection.GetItem(targetGeomPropName));
                if (givenProperty != null)
                {
                    geomProperty = givenProperty as MgGeometryProperty;
                    byteReader = geomProperty.GetValue();
                    targetFeatureGeom = agfRW.Read(byteReader);

                    // Only Crossing and Contains can match. Any other SelectMode makes this method
                    // return false for every source feature.
                    switch (SelectMode)
                    {
                        case SelectModeEnum.Crossing:
                            if (targetFeatureGeom.Intersects(sourceFeatureGeom))
                            {
                                // The method returns on the first target that matches, so the
                                // remaining targets are not read.
                                return true;
                            }
                            break;
                        case SelectModeEnum.Contains:
                            // The target feature must contain the source feature, not the other
                            // way round.
                            if (targetFeatureGeom.Contains(sourceFeatureGeom))
                            {
                                return true;
                            }
                            break;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Run the Activity
        /// </summary>
        /// <param name="executionContext">The execution context</param>
        protected override void SubExecute(ActivityExecutionContext executionContext)
        {
            // A SelectType outside these three does nothing and leaves SelectedFeatures unchanged.
            switch (SelectType)
            {
                case SelectTypeEnum.SelectByPrompt:
                    SelectFeaturesByPrompt();
                    break;
                case SelectTypeEnum.SelectyByLayer:
                    SelectFeaturesByLayer();
                    break;
                case SelectTypeEnum.SelectByLocation:
                    SelectFeaturesByLocation();
                    break;
            }
        }

        /// <summary>
        /// Displays the additional verbs when an Activity is selected on the activity list
        /// </summary>
        /// <returns>the list of verbs</returns>
        public override List<ActivityDesignerVerb> GetVerbs()
        {
            // Each verb adds a follow-up activity with its input bound to SelectedFeatures, so the
            // new step uses this step's output.
            List<ActivityDesignerVerb> verbList = base.GetVerbs();
            base.AddVerbsHelper(verbList, LocalizedStrings.GetString("CreateBuffer"), typeof(Buffer), new EventHandler(OnCreateBuffer));
            base.AddVerbsHelper(verbList, LocalizedStrings.GetString("ShowFeatureAttributes"), typeof(ShowAttributes), new EventHandler(OnShowFeatureAttributes));
            base.AddVerbsHelper(verbList, LocalizedStrings.GetString("ZoomToExtent"), typeof(ZoomToExtents), new EventHandler(OnZoomToExtent));
            base.AddVerbsHelper(verbList, LocalizedStrings.GetString("HighlightFeatures"), typeof(HighlightFeatures), new EventHandler(OnHighlightFeatures));

            return verbList;
        }

        /// <summary>
        /// Invokes when 'Create a Buffer' is invoked
        /// </summary>
        /// <param name="sender">The sender</param>
        /// <param name="e">The EventArgs</param>
        private void OnCreateBuffer(object sender, EventArgs e)
        {
            base.AddAndBindMapActivity<Buffer>(LocalizedStrings.GetString("CreateBuffer"), SelectFeatures.SelectedFeaturesProperty.ToString(), Buffer.SelectionProperty);
        }

        /// <summary>
        /// Invokes when 'Show Feature Attributes' is invoked
        /// </summary>
        /// <param name="sender">The sender</param>
        /// <param name="e">The EventArgs</param>
        private void OnShowFeatureAttributes(object sender, EventArgs e)
        {
            base.AddAndBindMapActivity<ShowAttributes>(LocalizedStrings.GetString("ShowFeatureAttributes"), SelectFeatures.SelectedFeaturesProperty.ToString(), ShowAttributes.SelectedFeaturesProperty);
        }

        /// <summary>
        /// Invokes when 'Zoom To Extents' is invoked
        /// </summary>
        /// <param name="sender">The sender</param>
        /// <param name="e">The EventArgs</param>
        private void OnZoomToExtent(object sender, EventArgs e)
        {
            ZoomToExtents ztExtent = base.AddAndBindMapActivity<ZoomToExtents>(LocalizedStrings.GetString("ZoomToExtent"), SelectFeatures.SelectedFeaturesProperty.ToString(), ZoomToExtents.SelectionSetProperty);
            // Without this the added activity would not zoom to the bound selection set.
            ztExtent.ExtentTarget = ZoomToExtents.ExtentTargets.SelectionSet;
        }

        /// <summary>
        /// Invokes when 'Highlight Features' is invoked
        /// </summary>
        /// <param name="sender">The sender</param>
        /// <param name="e">The EventArgs</param>
        private void OnHighlightFeatures(object sender, EventArgs e)
        {
            base.AddAndBindMapActivity<HighlightFeatures>(LocalizedStrings.GetString("HighlightFeatures"), SelectFeatures.SelectedFeaturesProperty.ToString(), HighlightFeatures.SelectedFeaturesProperty);
        }


        /// <summary>
        ///  Adds the activity properties to the log display
        /// </summary>
        public override List<ParameterDisplayInfo> DisplayParameters
        {
            get
            {

                List<ParameterDisplayInfo> displayList = new List<ParameterDisplayInfo>();

                ParameterDisplayInfo displayInfo;

                displayInfo = new ParameterDisplayInfo();
                displayInfo.Name = (LocalizedStrings.GetString("SelectFeatures_selectType"));
                // The backing field is read directly. This gives the same value as SelectType.
                displayInfo.Value = EnumTypeConverter.ConvertToString(selectType);
                displayInfo.IsBindingSet = false;
                displayList.Add(displayInfo);

                // Reading this property also rebuilds validationInfo.RequiredProperties for the
                // current SelectType. The required inputs therefore follow the chosen selection
                // type.
                switch (selectType)
                {
                    case SelectTypeEnum.SelectyByLayer:

                        displayInfo.Name = LocalizedStrings.GetString("SelectFeatures_Layer");
                        displayInfo.Value = ReflectionUtils.GetBindingValueDisplayName(this, LayerProperty);
                        displayInfo.IsBindingSet = IsBindingSet(LayerProperty);
                        displayList.Add(displayInfo);

                        // Clear the rules first so that requirements left from a previous
                        // SelectType do not apply.
                        this.validationInfo.RequiredProperties.Clear();
                        ActivityValidationItems l1Validation = new ActivityValidationItems();
                        l1Validation.Items.Add(new ActivityValidationItem("Layer", typeof(string), LocalizedStrings.GetString("LayerNotSetCorrectly")));
                        this.validationInfo.RequiredProperties.Add(l1Validation);

                        break;

                    case SelectTypeEnum.SelectByLocation:
                        displayInfo.Name = LocalizedStrings.GetString("SourceLayer");
                        displayInfo.Value = ReflectionUtils.GetBindingValueDisplayName(this, SourceLayerProperty);
                        displayInfo.IsBindingSet = IsBindingSet(SourceLayerProperty);
                        displayList.Add(displayInfo);

                        displayInfo.Name = LocalizedStrings.GetString("TargetLayer");
                        displayInfo.Value = ReflectionUtils.GetBindingValueDisplayName(this, TargetLayerProperty);
                        displayInfo.IsBindingSet = IsBindingSet(TargetLayerProperty);
                        displayList.Add(displayInfo);

                        displayInfo.Name = LocalizedStrings.GetString("SelectMode");
                        displayInfo.Value = EnumTypeConverter.ConvertToString(SelectMode);
                        displayInfo.IsBindingSet = false;
                        displayList.Add(displayInfo);

                        // Clear the rules first so that the Layer requirement from the by-layer
                        // type is dropped.
                        this.validationInfo.RequiredProperties.Clear();

                        ActivityValidationItems l3Validation = new ActivityValidationItems();
                        l3Validation.Items.Add(new ActivityValidationItem("SourceLayer", typeof(string), LocalizedStrings.GetString("SourceLayerEmpty")));
                        l3Validation.Items.Add(new ActivityValidationItem("TargetLayer", typeof(string), LocalizedStrings.GetString("TargetLayerEmpty")));
                        this.validationInfo.RequiredProperties.Add(l3Validation);
                        
                        break;

                    // The prompt type needs no layer input. The required properties are cleared.
                    case SelectTypeEnum.SelectByPrompt:
                        this.validationInfo.RequiredProperties.Clear();
                        break;
                }

                return displayList;
            }
        }
        
    }

    public class RemoveConnectionToolboxItem : ActivityToolboxItem
    {
        public RemoveConnectionToolboxItem(Type type)
            : base(type)
        {
            DisplayName = LocalizedStrings.GetString("RemoveConnection");
        }
        /// <summary>
        /// Deserialization constructor used when the toolbox item is restored from a serialized
        /// stream.
        /// </summary>
        public RemoveConnectionToolboxItem(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context)
        {
        }
    }
}
