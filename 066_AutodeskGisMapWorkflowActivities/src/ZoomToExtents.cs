/*
 * Zooms the current map window to an extent picked by ExtentTarget. The target can be the whole
 * current map, a named layer of the current map, the combined bounding box of every feature in a
 * selection set, or an envelope given directly. SubExecute builds an MgEnvelope for that target
 * and zooms only when the envelope is non-null and not null-flagged. It then returns focus to the
 * active document window and writes the map extent back into Extent, so Extent is both input and
 * output. Inputs live in dependency properties so they can be bound, while ExtentTarget is a plain
 * field. Reading DisplayParameters also rewrites the required-property validation list to match
 * the current target.
 */
using System;
using System.Text;
using System.Drawing;
using System.Drawing.Design;
using System.Diagnostics;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Collections.Generic;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Compiler;
using System.Workflow.ComponentModel.Serialization;
using System.Workflow.ComponentModel.Design;
using System.Workflow.Runtime;
using System.Workflow.Activities;
using System.Windows.Forms;
using System.Security.Permissions;

using OSGeo.MapGuide;

using Autodesk.Gis.Map.Platform;
using Autodesk.Map.Utilities;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.Services.Utilities;
using Autodesk.Gis.Map.Workflow.Resource;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// The activity class to zoom the current map window to a certain extents
    /// </summary>
    [Description("Zooms the current screen to a given extents")]
    [ToolboxItem(typeof(ZoomToExtentsToolboxItem))]
    [ToolboxBitmap(typeof(ZoomToExtents), "Resources.ZoomToExtents.ico")]
    public class ZoomToExtents : MapSequence
    {
        /// <summary>
        /// Defines the possible target types to zoom to extents
        /// </summary>
        [TypeConverter(typeof(MapActivityEnumConverter))]
        public enum ExtentTargets
        {
            /// <summary>
            /// The current map window 
            /// </summary>
            Map = 0,
            /// <summary>
            /// The layer which the extents will be set as the current map window extents
            /// </summary>
            Layer = 1,
            /// <summary>
            /// The selection set whose bounding box will be set as the current map window's extents
            /// </summary>
            SelectionSet = 2,
            /// <summary>
            /// The extents specified will be set as the current map window extents
            /// </summary>
            Extent = 3
        }
        /// <summary>
        /// Gets/sets the map activity argument for this activity: which map the extents of which is to be zoomed to 
        /// </summary>
        [MapWorkflowDescription("MapWhoseExtentToZoom")]
        [MapCategory("Required Input Parameters")]
        [BindingRules(typeof(string), "Map")]
        [BindEditorProperty(false, false, true)]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string Map
        {
            // Stored in MapProperty; SubExecute reads the current map directly and does not
            // consult this value.
            get { return ((string)(base.GetValue(ZoomToExtents.MapProperty))); }
            set { base.SetValue(ZoomToExtents.MapProperty, value); }
        }

        /// <summary>
        /// The layer whose extents will be used to zoom
        /// </summary>
        [MapWorkflowDescription("LayerWhoseExtentToZoom")]
        [MapCategory("Required Input Parameters")]
        [BindingRules(typeof(string), "Layer")]
        [BindEditorProperty(true, false, true)]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string Layer
        {
            get
            {
                // Null until set or bound; with the Layer target, a null or empty name makes
                // SubExecute throw LayerNotSetCorrectly.
                return (string)GetValue(ZoomToExtents.LayerProperty);
            }
            set
            {
                SetValue(ZoomToExtents.LayerProperty, value);
            }
        }

        /// <summary>
        /// The selection set whose bounding box will be used to zoom
        /// </summary>
        [MapWorkflowDescription("SelectionSetWhoseExtentToZoom")]
        [MapCategory("Required Input Parameters")]
        [BindingRules(typeof(MgSelectionBase), "Selection Set")]
        [BindEditorProperty(false, false, true)]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public MgSelectionBase SelectionSet
        {
            get
            {
                // Null until set or bound; with the SelectionSet target, a null here throws
                // SelectionSetNotSet before any layer is read.
                return (MgSelectionBase)GetValue(ZoomToExtents.SelectionSetProperty);
            }
            set
            {
                SetValue(ZoomToExtents.SelectionSetProperty, value);
            }
        }

        /// <summary>
        /// The extents the map will be zoomed to 
        /// </summary>
        [MapWorkflowOutputDisplayName("Extent")]
        [MapCategory("Required Input/Output Parameters")]
        [MapWorkflowDescription("ExtentToZoom")]
        [BindingRules(typeof(MgEnvelope), "Extent")]
        [BindEditorProperty(false, false, true)]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public MgEnvelope Extent
        {
            get
            {
                // Read as the zoom target only when ExtentTarget is Extent; after each execution
                // it holds the map extent that SubExecute writes back.
                return ((MgEnvelope)(base.GetValue(ZoomToExtents.ExtentProperty)));
            }
            set
            {
                base.SetValue(ZoomToExtents.ExtentProperty, value);
            }
        }

        /// <summary>
        /// The target the current map window should zoom to
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(false)]
        public ExtentTargets ExtentTarget
        {
            // A plain field rather than a dependency property, so it cannot be bound; it picks the
            // branch in both SubExecute and DisplayParameters.
            get { return extTarget; }
            set { extTarget = value; }
        }
        /// <summary>
        /// Defaults to the whole current map, the one target that needs no further input.
        /// </summary>
        private ExtentTargets extTarget = ExtentTargets.Map;

        /// <summary>
        /// Constructs a ZoomToExtents activity
        /// </summary>
        public ZoomToExtents()
        {
            InitializeComponent();

            base.DisplayName = LocalizedStrings.GetString("ZoomToExtent");
        }

        /// <summary>
        /// Name is assigned while CanModifyActivities is briefly true, and it is switched back off
        /// afterwards so the composite stays locked.
        /// </summary>
        [DebuggerNonUserCode]
        private void InitializeComponent()
        {
            this.CanModifyActivities = true;
            this.Name = "ZoomToExtents";
            this.CanModifyActivities = false;
        }

        /// <summary>
        /// We support input editor in the ZoomToExtent activity
        /// </summary>
        /// <see cref="Autodesk.Gis.Map.Workflow.ComponentModel.MapSequence"/>
        /// <returns>true, we support IDs input editor in the ZoomToExtent activity</returns>
        public override bool IsInputEditorSupported()
        {
            // Paired with GetInputEditor below, which supplies the editor this flag advertises.
            return true;
        }

        /// <summary>
        /// Gets the editor for the activity
        /// </summary>
        /// <see cref="Autodesk.Gis.Map.Workflow.ComponentModel.MapSequence"/>
        /// <see cref="Autodesk.Gis.Map.Workflow.ComponentModel.IInputEditor"/>
        /// <returns>The ZoomToExtent activity editor object</returns>
        public override IInputEditor GetInputEditor()
        {
            // A new editor is built on each call and given this activity to edit.
            return new ZoomToExtentsEditor(this);
        }

        /// <summary>
        /// The main entry of the ZoomToExtents activity
        /// </summary>
        /// <param name="executionContext">
        /// The <see cref="System.Workflow.ComponentModel.ActivityExecutionContext"/>.
        /// </param>
        protected override void SubExecute(ActivityExecutionContext executionContext)
        {
            // Stays null if ExtentTarget holds a value outside the four cases, and the check after
            // the switch then skips the zoom.
            MgEnvelope extents = null;

            switch (ExtentTarget)
            {
                case ExtentTargets.Map:
                    // The Map target always uses the current map's extent, whatever the Map
                    // property holds.
                    extents = AcMapMap.GetCurrentMap().GetMapExtent();
                    break;
                case ExtentTargets.Layer:
                    // Validate the layer property
                    MgLayerCollection layers = AcMapMap.GetCurrentMap().GetLayers();
                    // An empty name and a name missing from the current map's layers both lead to
                    // the same exception.
                    if (!String.IsNullOrEmpty(Layer) && layers.Contains(Layer))
                    {
                        // The item is cast to AcMapLayer to reach GetExtents.
                        AcMapLayer layer = layers.GetItem(Layer) as AcMapLayer;
                        extents = layer.GetExtents();
                    }
                    else
                        throw new ApplicationException(LocalizedStrings.GetString("LayerNotSetCorrectly"));
                    break;
                case ExtentTargets.SelectionSet:
                    if (SelectionSet == null)
                        throw new ApplicationException(LocalizedStrings.GetString("SelectionSetNotSet"));

                    MgReadOnlyLayerCollection selLayers = SelectionSet.GetLayers();
                    // Minimums start at double.MaxValue and maximums at double.MinValue, the most
                    // negative double, so the first bounding box read replaces all four.
                    double minX = double.MaxValue,
                        minY = double.MaxValue,
                        maxX = double.MinValue,
                        maxY = double.MinValue;

                    // Created only when the first geometry arrives, so if it is still null after
                    // the loop, no feature was read from any layer.
                    MgAgfReaderWriter agfRW = null;

                    for (int iLayer = 0; iLayer < selLayers.Count; iLayer++)
                    {
                        MgLayerBase layer = selLayers[iLayer];
                        
                        MgFeatureReader fr = SelectionSet.GetSelectedFeatures(layer, layer.GetFeatureClassName(), true);
                        
                        try
                        {
                        // The geometry property name is fetched once per layer and reused for
                        // every feature of that layer.
                        string geomName = layer.GetFeatureGeometryName();

                        while (fr.ReadNext())
                        {
                            // The geometry arrives as a byte stream that agfRW parses into an
                            // MgGeometry before its envelope can be taken.
                            MgByteReader bReader = fr.GetGeometry(geomName);
                            if(agfRW == null)
                                agfRW = new MgAgfReaderWriter();
                            MgGeometry geom = agfRW.Read(bReader);
                            MgEnvelope bbox = geom.Envelope();

                            // Each feature widens the running box: boxes (0,0)-(2,3) and
                            // (1,-1)-(4,2) give a minimum of (0,-1) and a maximum of (4,3).
                            minX = (bbox.LowerLeftCoordinate.X < minX) ? bbox.LowerLeftCoordinate.X : minX;
                            minY = (bbox.LowerLeftCoordinate.Y < minY) ? bbox.LowerLeftCoordinate.Y : minY;
                            maxX = (bbox.UpperRightCoordinate.X > maxX) ? bbox.UpperRightCoordinate.X : maxX;
                            maxY = (bbox.UpperRightCoordinate.Y > maxY) ? bbox.UpperRightCoordinate.Y : maxY;
                        }
                        }
                        finally
                        {
                            // Closing in finally releases each layer's reader even when reading or
                            // parsing throws.
                            fr.Close();
                        }
                    }
                    // With an empty selection the envelope is left null-flagged, so the IsNull
                    // check below skips the zoom.
                    extents = (agfRW == null) ? new MgEnvelope() : new MgEnvelope(minX, minY, maxX, maxY);
                    break;
                case ExtentTargets.Extent:
                    if (Extent == null)
                        throw new ApplicationException(LocalizedStrings.GetString("ExtentNotSet"));
                    // The given envelope is used unchanged for the zoom and is replaced by the map
                    // extent at the end of the method.
                    extents = Extent;
                    break;
            }
            // The null test covers the unmatched-target case, and IsNull covers a null-flagged
            // envelope such as the one built for an empty selection.
            if(extents != null && !extents.IsNull())
                AcMapMap.GetCurrentMap().ZoomToExtent(extents);
            // Focus returns to the active document window whether or not a zoom took place.
            WindowHelper.SetFocus(Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Window.Handle);
            // Writes the map extent after the zoom into Extent so that bound later activities can
            // read it; with the Extent target this overwrites the input.
            Extent = AcMapMap.GetCurrentMap().GetMapExtent();
        }

        /// <summary>
        /// A helper method for ModelUI - not intended to be called from user code.
        /// </summary>
        [Browsable(false)]
        public override List<ParameterDisplayInfo> DisplayParameters
        {
            get
            {
                // The list is rebuilt on each read: the first entry always shows the target, and
                // the second depends on which target is chosen.
                List<ParameterDisplayInfo> paramInfos = new List<ParameterDisplayInfo>();
                ParameterDisplayInfo pInfo = new ParameterDisplayInfo();

                pInfo.Name = LocalizedStrings.GetString("Target");
                // Shows the target through the enum converter rather than its raw member name.
                pInfo.Value = EnumTypeConverter.ConvertToString(ExtentTarget);
                paramInfos.Add(pInfo);

                pInfo = new ParameterDisplayInfo();
                if (ExtentTargets.Map == ExtentTarget)
                {
                    pInfo.Name = LocalizedStrings.GetString("Map");
                    pInfo.Value = LocalizedStrings.GetString("CurrentMap");
                    // Reading this property also resets the validation rules, and with the Map
                    // target no property is required.
                    validationInfo.RequiredProperties.Clear();
                }
                else if (ExtentTargets.Layer == extTarget)
                {
                    pInfo.Name = LocalizedStrings.GetString("Layer");
                    pInfo.Value = ReflectionUtils.GetBindingValueDisplayName(this, LayerProperty);
                    // Lets the model UI show whether the layer comes from a binding or from a
                    // literal value.
                    pInfo.IsBindingSet = IsBindingSet(LayerProperty);
                    // Clearing before adding keeps repeated reads from piling up duplicate
                    // requirements.
                    validationInfo.RequiredProperties.Clear();
                    ActivityValidationItems avis = new ActivityValidationItems();
                    avis.Items.Add(new ActivityValidationItem("Layer", typeof(string), LocalizedStrings.GetString("LayerNotSetCorrectly")));
                    validationInfo.RequiredProperties.Add(avis);
                }
                else if (ExtentTargets.SelectionSet == extTarget)
                {
                    pInfo.Name = LocalizedStrings.GetString("SelectionSet");
                    pInfo.Value = ReflectionUtils.GetBindingValueDisplayName(this, SelectionSetProperty);
                    pInfo.IsBindingSet = IsBindingSet(SelectionSetProperty);
                    validationInfo.RequiredProperties.Clear();
                    ActivityValidationItems avis = new ActivityValidationItems();
                    avis.Items.Add(new ActivityValidationItem("SelectionSet", typeof(string), LocalizedStrings.GetString("SelectionSetNotSet")));
                    validationInfo.RequiredProperties.Add(avis);
                }
                else
                {
                    // This branch takes the Extent target and any other value of the enum.
                    pInfo.Name = LocalizedStrings.GetString("Extent");
                    pInfo.Value = ReflectionUtils.GetBindingValueDisplayName(this, ExtentProperty);
                    pInfo.IsBindingSet = IsBindingSet(ExtentProperty);
                    validationInfo.RequiredProperties.Clear();
                    ActivityValidationItems avis = new ActivityValidationItems();
                    avis.Items.Add(new ActivityValidationItem("Extent", typeof(string), LocalizedStrings.GetString("ExtentNotSet")));
                    validationInfo.RequiredProperties.Add(avis);
                }
                paramInfos.Add(pInfo);

                return paramInfos;
            }
        }

        /// <summary>
        /// Define the class variables
        /// </summary>
        public static DependencyProperty MapProperty = DependencyProperty.Register("Map", typeof(System.String), typeof(ZoomToExtents));
        
        /// <summary>
        /// The registered names match the wrapper property names and the names that
        /// DisplayParameters passes to ActivityValidationItem.
        /// </summary>
        public static DependencyProperty LayerProperty = DependencyProperty.Register("Layer", typeof(System.String), typeof(ZoomToExtents));
        public static DependencyProperty SelectionSetProperty = DependencyProperty.Register("SelectionSet", typeof(MgSelectionBase), typeof(ZoomToExtents));
        public static DependencyProperty ExtentProperty = DependencyProperty.Register("Extent", typeof(MgEnvelope), typeof(ZoomToExtents));
    }
}
