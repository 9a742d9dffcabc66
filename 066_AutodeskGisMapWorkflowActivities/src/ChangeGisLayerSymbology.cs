/*
 * Rewrites the stylization of one named layer in the current map. It reads the layer definition
 * XML from the resource service and edits the first rule of each point, line and area style in the
 * first scale range. It then writes the XML back to the same resource and refreshes the layer
 * under a document lock. The edits come from DynamicProperties, a binding collection looked up by
 * fixed string keys, and each edit is applied only when its key is present. When the global
 * enhanced stylization mode is on, or the chosen layer already holds composite styles, the
 * activity disables itself and shows a message-only editor. Execution throws in the global mode,
 * and the toolbox item locks itself in that mode.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Diagnostics;
using System.Drawing.Design;
using System.Linq;
using System.ComponentModel;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Serialization;
using System.ComponentModel.Design.Serialization;
using System.Windows.Controls;

using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.UI;
using Autodesk.Gis.Map.Workflow.Activities.Properties;
using Autodesk.Gis.Map.Platform.Utils;
using Autodesk.Gis.ObjectModels.LayerDefinition;
using Autodesk.Gis.Map.Platform;
using Autodesk.Gis.Map.Platform.Interop;
using Autodesk.AutoCAD.ApplicationServices;
using OSGeo.MapGuide;
using System.Xml.Linq;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// Change the symbology of a GIS layer
    /// </summary>
    [Description("Changes symbology of a GIS layer")]
    [DesignerSerializer(typeof(Autodesk.Gis.Map.Workflow.ComponentModel.DynamicPropertySerializer), typeof(WorkflowMarkupSerializer))]
    [ToolboxBitmap(typeof(ChangeGisLayerSymbology), "Resources.ChangeLayerSymbology.ico")]
    [ToolboxItem(typeof(ChangeStylizationToolboxItem))]
    public class ChangeGisLayerSymbology : MapSequence
    {
        #region Property declaration
        /// <summary>
        /// Dynamic properties to store various properties of layer symbology
        /// </summary>
        [Description("Dynamic properties to store various properties of layer symbology")]
        [Browsable(false)]//To NOT SHOWING IN A Editable LIST
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public WorkflowParameterBindingCollection DynamicProperties
        {
            // The getter uses a soft cast, so any stored value that is not a
            // WorkflowParameterBindingCollection reads back as null.
            get { return GetValue(DynamicPropertiesProperty) as WorkflowParameterBindingCollection; }
            set { SetValue(DynamicPropertiesProperty, value); }
        }

        /// <summary>
        /// Registered as a metadata property with the same non-browsable, content-serialized
        /// attributes as the wrapper, so the bindings are persisted by their contents rather than
        /// as a single value.
        /// </summary>
        public static DependencyProperty DynamicPropertiesProperty = DependencyProperty.Register("DynamicProperties", typeof(WorkflowParameterBindingCollection), typeof(ChangeGisLayerSymbology), new PropertyMetadata(DependencyPropertyOptions.Default | DependencyPropertyOptions.Metadata, new Attribute[] { new BrowsableAttribute(false), new DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Content) }));

        [BindEditorProperty(true, false, true)]
        [MapWorkflowDescription("NameOfTheGisLayer")]
        [BindingRules(typeof(string), "Layer")]
        [Autodesk.Gis.Map.Workflow.Resource.MapCategory("Required Input Parameters")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(false)]
        public string Layer
        {
            get
            {
                return ((string)(base.GetValue(ChangeGisLayerSymbology.LayerProperty)));
            }
            set
            {
                base.SetValue(ChangeGisLayerSymbology.LayerProperty, value);
            }
        }

        /// <summary>
        /// The name stored here is the key used to find the layer in the current map's layer
        /// collection, both at execution and in the enhanced-stylization check.
        /// </summary>
        public static DependencyProperty LayerProperty = DependencyProperty.Register("Layer", typeof(string), typeof(ChangeGisLayerSymbology));
        #endregion

        #region Editor stuff
        /// <summary>
        /// Determines whether a custom editor is supported
        /// </summary>
        /// <returns></returns>
        public override bool IsInputEditorSupported()
        {
            return true;
        }

        /// <summary>
        /// An input editor for activity
        /// </summary>
        /// <returns></returns>
        public override IInputEditor GetInputEditor()
        {
            // Either check switches to a fresh message-only editor. The per-layer check parses the
            // layer definition on every call, and an empty or unknown layer name passes it.
            if (AcMapDisplayManagementService.IsEnhancedMode() || DoesLayerUseEnhancedStylization())
                return new DisabledStylizationEditor();

            // The parameter editor is created once per activity and reused, so its state survives
            // repeated requests.
            if (symbologyParametersEditor == null)
            {
                symbologyParametersEditor = new SymbologyParametersEditor(this);
            }

            // A WPF element can have only one logical parent, so the cached editor is taken out of
            // any panel it was shown in before being handed out again. Adding it to a new panel
            // would otherwise fail.
            StackPanel stackPane = symbologyParametersEditor.Parent as StackPanel;

            if (stackPane != null)
            {
                stackPane.Children.Remove(symbologyParametersEditor);
            }

            return symbologyParametersEditor;
        }

        /// <summary>
        /// Enabled value.
        /// Always false while enhanced stylization is in use.
        /// </summary>
        [MapCategory("Activity")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [LocalizedDisplayName("Enabled")]
        [Browsable(true)]
        public override bool Enabled
        {
            get { return base.Enabled; }
            // While either check is true, any assigned value is dropped and false is stored.
            // Re-enabling takes another assignment after the mode changes.
            set
            {
                //If mode is Enhanced stylization they enable by default due to workflow being 
                //its a legacy API we need to make show its disabled
                if (AcMapDisplayManagementService.IsEnhancedMode() || DoesLayerUseEnhancedStylization())
                    base.Enabled = false;
                else
                    base.Enabled = value;
            }
        }

        #endregion

        /// <summary>
        /// Constructor
        /// </summary>
        public ChangeGisLayerSymbology()
        {
            // InitializeComponent sets the activity name; the localized display name and an empty
            // binding collection owned by this instance are set after it.
            InitializeComponent();

            //Set the value of few properties to be set at the time of their drawing on the workflow design surface
            base.DisplayName = LocalizedStrings.GetString("ChangeGISLayerSymbology");
            this.DynamicProperties = new WorkflowParameterBindingCollection(this);
        }

        /// <summary>
        /// Initialize validation for the parameters used
        /// </summary>
        protected override void InitializeValidation()
        {
            // The Enabled setter forces false here anyway, so this only takes effect in the global
            // mode.
            if (AcMapDisplayManagementService.IsEnhancedMode())
            {
                Enabled = false;
            }

            // Layer is registered as a required string property, reported with the localized
            // LayerPropertyNotSet message when missing.
            ActivityValidationItems itemsProp = new ActivityValidationItems();
            itemsProp.Items.Add(new ActivityValidationItem(("Layer"), typeof(string), LocalizedStrings.GetString("LayerPropertyNotSet")));
            this.validationInfo.RequiredProperties.Add(itemsProp);

            base.InitializeValidation();
        }

        /// <summary>
        /// Event handler to determine when the activity execution context is loaded in Visual Studio
        /// </summary>
        /// <param name="provider"></param>
        protected override void OnActivityExecutionContextLoad(IServiceProvider provider)
        {
            base.OnActivityExecutionContextLoad(provider);
        }

        /// <summary>
        /// Change the symbology of a GIS layer
        /// </summary>
        /// <param name="executionContext"></param>
        protected override void SubExecute(ActivityExecutionContext executionContext)
        {
            // The layer is resolved by name in the map current at run time, not at design time.
            MgLayerCollection layers = AcMapMap.GetCurrentMap().GetLayers();

            // An empty name and a name absent from the map both raise the same LayerNotExist
            // exception.
            if (string.IsNullOrEmpty(this.Layer) || !layers.Contains(this.Layer))
            {
                throw new ApplicationException(LocalizedStrings.GetString("LayerNotExist"));
            }

            // The item is cast to AcMapLayer, so the found layer must be of that type.
            AcMapLayer layer = (AcMapLayer)layers.GetItem(this.Layer);

            //explicitly check the stylization mode. If mode is Enhanced Stylization then throw exception
            if (AcMapDisplayManagementService.IsEnhancedMode())
                throw new ApplicationException(LocalizedStrings.GetString("InvalidModeForChangingSymbology"));

            //change the symbology of the layer
            ChangeLayerSymbology(layer);

            // After the edit, focus goes back to the window of the active drawing.
            Autodesk.Gis.Map.Workflow.Services.WindowHelper.SetFocus(
               Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Window.Handle);
        }

        /// <summary>
        /// Changes the symbology of a layer
        /// </summary>
        /// <param name="layer"></param>
        private void ChangeLayerSymbology(MgLayerBase layer)
        {
            // The layer's definition resource is read as text and parsed into the layer definition
            // object model.
            MgResourceIdentifier mgRI = layer.LayerDefinition;
            MgByteReader mgBL = Autodesk.Gis.Map.Platform.Utils.Util.ResourceService.GetResourceContent(mgRI);
            string sourceXML = mgBL.ToString();

            LayerDefinition layerDef = new LayerDefinition(sourceXML);
            // Only vector layer definitions are edited. Any other kind is left untouched, with no
            // write-back and no refresh.
            if (layerDef.BaseLayerDefinition is VectorLayerDefinition)
            {
                //Vector layer definition has elements like VectorLayerDefinition and VectorScaleRange
                VectorLayerDefinition vecLayerDef = layerDef.BaseLayerDefinition as VectorLayerDefinition;
                // Only the first scale range is changed; the styles of every other range keep
                // their old values.
                FeatureTypeStyleCollection analysisTheme = ((VecScaleRange)vecLayerDef.VectorScaleRanges[0]).FeatureTypeStyles;

                // Type matching is exact, so a style whose runtime type is not exactly one of the
                // three classes is skipped.
                for (int i = 0; i < analysisTheme.Count; ++i)
                {
                    Type type = analysisTheme[i].GetType();
                    if (type == typeof(PointTypeStyle))
                    {
                        //retrieve the actual style information of analysisTheme
                        PointRuleCollection pointRules = (analysisTheme[i] as PointTypeStyle).PointRules;
                        ProcessPoint(pointRules);
                    }
                    if (type == typeof(LineTypeStyle))
                    {
                        //retrieve the actual style information of analysisTheme
                        LineRuleCollection lineRules = (analysisTheme[i] as LineTypeStyle).LineRules;
                        ProcessLine(lineRules);
                    }
                    if (type == typeof(AreaTypeStyle))
                    {
                        //retrieve the actual style information of analysisTheme
                        AreaRuleCollection areaRules = (analysisTheme[i] as AreaTypeStyle).AreaRules;
                        ProcessPolygon(areaRules);
                    }
                }

                // The edited object model is serialized back to XML, turned into bytes and written
                // over the same resource identifier. This replaces the stored definition.
                string sNewXML = layerDef.Serialize(false);
                byte[] barray = Util.StringToBytes(sNewXML);
                MgByteSource byteSource = new MgByteSource(barray, barray.Length);

                Util.ResourceService.SetResource(layer.LayerDefinition, byteSource.GetReader(), null);

                // The refresh runs while the active drawing is locked; the lock is released when
                // the using block ends.
                Document dwg = Application.DocumentManager.MdiActiveDocument;
                using (DocumentLock dwgLock = dwg.LockDocument())
                {
                    layer.ForceRefresh();
                }
            }
        }

        /// <summary>
        /// Edits only the first point rule and keeps the current symbol kind unless
        /// Point_SymbolType asks for the other one. Mark to mark and block to block edit in place;
        /// a switch builds a default symbol and puts it into the rule. Size context, width, height,
        /// unit and rotation are set afterwards on whichever symbol is then in the rule.
        /// </summary>
        private void ProcessPoint(PointRuleCollection pointRules)
        {
            // With no rules nothing is changed.
            if (pointRules.Count > 0)
            {
                //change the style
                Symbol symbol = ((PointSymbolization)pointRules[0].PointSymbolization2D).Symbol;

                // An absent Point_SymbolType leaves this empty, which means keeping the existing
                // symbol kind.
                string symbolType = string.Empty;
                if (this.DynamicProperties.Contains(Point_SymbolType))
                {
                    symbolType = this.DynamicProperties[Point_SymbolType].Value.ToString();
                }

                if (symbol is MarkSymbol)
                {
                    // An empty type or MarkSymbol edits the existing mark. The shape name must
                    // parse as a Shape member.
                    if (string.IsNullOrEmpty(symbolType) || symbolType == MARKSYMBOL)
                    {
                        if (this.DynamicProperties.Contains(Point_SymbolShape))
                        {
                            string shape = this.DynamicProperties[Point_SymbolShape].Value.ToString();
                            (symbol as MarkSymbol).Shape = (Shape)Enum.Parse(typeof(Shape), shape);
                        }

                        if (this.DynamicProperties.Contains(Point_FillColor))
                            (symbol as MarkSymbol).Fill.ForegroundColor = this.DynamicProperties[Point_FillColor].Value.ToString();

                        if (this.DynamicProperties.Contains(Point_EdgeColor))
                            (symbol as MarkSymbol).Edge.Color = this.DynamicProperties[Point_EdgeColor].Value.ToString();
                    }

                    // Switching a mark to a block reads the drawing name and symbol name without a
                    // presence check, so both keys are expected whenever the type is BlockSymbol.
                    if (symbolType == BLOCKSYMBOL)
                    {
                        string drawingName = this.DynamicProperties[Point_SymbolDrawingName].Value.ToString();
                        string symbolName = this.DynamicProperties[Point_SymbolName].Value.ToString();
                        Autodesk.Gis.ObjectModels.LayerDefinition.BlockSymbol blockSymbol = Autodesk.Spatial.Studio.UI.StyleEditor.StyleUIUtil.CreateDefaultBlockSymbol(drawingName, symbolName);
                        // For block symbols the point fill color becomes BlockColor and the edge
                        // color becomes LayerColor.
                        if (this.DynamicProperties.Contains(Point_FillColor))
                            blockSymbol.BlockColor = this.DynamicProperties[Point_FillColor].Value.ToString();

                        if (this.DynamicProperties.Contains(Point_EdgeColor))
                            blockSymbol.LayerColor = this.DynamicProperties[Point_EdgeColor].Value.ToString();

                        ((PointSymbolization)pointRules[0].PointSymbolization2D).Symbol = blockSymbol;
                    }
                }
                else if (symbol is BlockSymbol)
                {
                    // An empty type or BlockSymbol edits the existing block. Each of drawing,
                    // block name and the two colors changes only if its key exists.
                    if (string.IsNullOrEmpty(symbolType) || symbolType == BLOCKSYMBOL)
                    {
                        if (this.DynamicProperties.Contains(Point_SymbolDrawingName))
                            (symbol as BlockSymbol).DrawingName = this.DynamicProperties[Point_SymbolDrawingName].Value.ToString();

                        if (this.DynamicProperties.Contains(Point_SymbolName))
                            (symbol as BlockSymbol).BlockName = this.DynamicProperties[Point_SymbolName].Value.ToString();

                        if (this.DynamicProperties.Contains(Point_FillColor))
                            (symbol as BlockSymbol).BlockColor = this.DynamicProperties[Point_FillColor].Value.ToString();

                        if (this.DynamicProperties.Contains(Point_EdgeColor))
                            (symbol as BlockSymbol).LayerColor = this.DynamicProperties[Point_EdgeColor].Value.ToString();
                    }

                    // Switching a block to a mark needs Point_SymbolShape. Enum.Parse throws for a
                    // name that is not a Shape member.
                    if (symbolType == MARKSYMBOL)
                    {
                        string shape = this.DynamicProperties[Point_SymbolShape].Value.ToString();
                        Autodesk.Gis.ObjectModels.LayerDefinition.MarkSymbol markSymbol = Autodesk.Spatial.Studio.UI.StyleEditor.StyleUIUtil.CreateDefaultMarkSymbol((Shape)Enum.Parse(typeof(Shape), shape));
                        if (this.DynamicProperties.Contains(Point_FillColor))
                            markSymbol.Fill.ForegroundColor = this.DynamicProperties[Point_FillColor].Value.ToString();

                        if (this.DynamicProperties.Contains(Point_EdgeColor))
                            markSymbol.Edge.Color = this.DynamicProperties[Point_EdgeColor].Value.ToString();

                        ((PointSymbolization)pointRules[0].PointSymbolization2D).Symbol = markSymbol;
                    }
                }

                // These run after any swap and read the symbol back from the rule, so they act on
                // the new symbol. For example, mark to block with width "10" sets SizeX to "10" on
                // the new block.
                if (this.DynamicProperties.Contains(Point_SymbolSizeContext))
                {
                    string sizeContext = this.DynamicProperties[Point_SymbolSizeContext].Value.ToString();
                    ((PointSymbolization)pointRules[0].PointSymbolization2D).Symbol.SizeContext = (SizeContext)Enum.Parse(typeof(SizeContext), sizeContext);
                }

                // Width, height and rotation are stored as the binding's text with no numeric
                // conversion.
                if (this.DynamicProperties.Contains(Point_SymbolWidth))
                {
                    ((PointSymbolization)pointRules[0].PointSymbolization2D).Symbol.SizeX = this.DynamicProperties[Point_SymbolWidth].Value.ToString();
                }

                if (this.DynamicProperties.Contains(Point_SymbolHeight))
                {
                    ((PointSymbolization)pointRules[0].PointSymbolization2D).Symbol.SizeY = this.DynamicProperties[Point_SymbolHeight].Value.ToString();
                }

                // The unit text must name a LengthUnit member or Enum.Parse throws.
                if (this.DynamicProperties.Contains(Point_SymbolUnit))
                {
                    ((PointSymbolization)pointRules[0].PointSymbolization2D).Symbol.Unit = (LengthUnit)Enum.Parse(typeof(LengthUnit), this.DynamicProperties[Point_SymbolUnit].Value.ToString());
                }

                if (this.DynamicProperties.Contains(Point_Rotation))
                {
                    ((PointSymbolization)pointRules[0].PointSymbolization2D).Symbol.Rotation = this.DynamicProperties[Point_Rotation].Value.ToString();
                }
            }
        }
        /// <summary>
        /// Edits only the first stroke of the first line rule. Pattern, color, thickness and unit
        /// are each set only when their key is present.
        /// </summary>
        private void ProcessLine(LineRuleCollection lineRules)
        {
            if (lineRules.Count > 0)
            {
                Stroke lineSymbol = lineRules[0].LineSymbolization2Ds[0];

                #region Line line pattern and color

                if (this.DynamicProperties.Contains(Line_LinePattern))
                {
                    lineSymbol.LineStyle = this.DynamicProperties[Line_LinePattern].Value.ToString();
                }

                if (this.DynamicProperties.Contains(Line_LineColor))
                {
                    lineSymbol.Color = this.DynamicProperties[Line_LineColor].Value.ToString();
                }
                if (this.DynamicProperties.Contains(Line_LineThinkness))
                {
                    lineSymbol.Thickness = this.DynamicProperties[Line_LineThinkness].Value.ToString();
                }
                if (this.DynamicProperties.Contains(Line_LineUnit))
                {
                    // The unit text must name a LengthUnit member or Enum.Parse throws.
                    lineSymbol.Unit = (LengthUnit)Enum.Parse(typeof(LengthUnit), this.DynamicProperties[Line_LineUnit].Value.ToString());
                }
                #endregion
            }
        }
        /// <summary>
        /// Edits the fill and border stroke of the first area rule only; with no rules nothing
        /// changes.
        /// </summary>
        private void ProcessPolygon(AreaRuleCollection areaRules)
        {
            if (areaRules.Count > 0)
            {
                Fill fill = areaRules[0].AreaSymbolization2D.Fill;

                // The pattern is set before the color so the Solid test below sees the new
                // pattern.
                if (this.DynamicProperties.Contains(Polygon_FillPattern))
                {
                    fill.FillPattern = this.DynamicProperties[Polygon_FillPattern].Value.ToString();
                }

                // Transparency is applied only inside this branch, so it has no effect unless a
                // foreground color is also bound.
                if (this.DynamicProperties.Contains(Polygon_ForegroundColor))
                {
                    Color fillForegroundColor = Autodesk.Spatial.Studio.UI.Conversion.StringToColor(this.DynamicProperties[Polygon_ForegroundColor].Value.ToString());
                    // The comparison with "Solid" is exact and case-sensitive; other patterns keep
                    // the parsed color's alpha.
                    if (fill.FillPattern == SOLID)
                    {
                        if (this.DynamicProperties.Contains(Polygon_Transparency))
                        {
                            var strTransparency = this.DynamicProperties[Polygon_Transparency].Value.ToString();
                            double dTransparency;
                            // NumberStyles.Integer accepts only whole numbers with optional sign
                            // and whitespace. For example, "12.5" fails to parse and the
                            // transparency is ignored.
                            var result = double.TryParse(strTransparency, System.Globalization.NumberStyles.Integer, null, out dTransparency);
                            // Values outside 0 to 100 are ignored as well.
                            if (result && (dTransparency >= 0 && dTransparency <= 100))
                            {
                                // Percent transparency becomes alpha while RGB is kept. For
                                // example, 25 gives round(0.75 * 255) = round(191.25) = 191; 0
                                // gives 255, opaque; 100 gives 0. Math.Round rounds halves to
                                // even, so 50 gives 127.5, then 128.
                                fillForegroundColor = Color.FromArgb((int)System.Math.Round((100 - dTransparency) / 100 * 255), fillForegroundColor);
                            } 
                        }
                    }

                    fill.ForegroundColor =
                        Autodesk.Spatial.Studio.UI.Conversion.ColorToString(fillForegroundColor);
                }

                // The border stroke is edited whether or not any fill key was present.
                Stroke stroke = areaRules[0].AreaSymbolization2D.Stroke;

                if (this.DynamicProperties.Contains(Polygon_BorderLinePattern))
                {
                    stroke.LineStyle = this.DynamicProperties[Polygon_BorderLinePattern].Value.ToString();
                }
                if (this.DynamicProperties.Contains(Polygon_BorderLineColor))
                {
                    stroke.Color = this.DynamicProperties[Polygon_BorderLineColor].Value.ToString();
                }
                if (this.DynamicProperties.Contains(Polygon_BorderLineThinkness))
                {
                    stroke.Thickness = this.DynamicProperties[Polygon_BorderLineThinkness].Value.ToString();
                }
                if (this.DynamicProperties.Contains(Polygon_BorderLineUnit))
                {
                    stroke.Unit = (LengthUnit)Enum.Parse(typeof(LengthUnit), this.DynamicProperties[Polygon_BorderLineUnit].Value.ToString());
                }
            }
        }

        /// <summary>
        /// Returns true when the layer definition XML has any CompositeTypeStyle under
        /// LayerDefinition, VectorLayerDefinition and VectorScaleRange. It returns false for an
        /// empty or unknown layer name.
        /// </summary>
        private bool DoesLayerUseEnhancedStylization()
        {
            bool doesLayerUseEnhancedStylization = false;

            MgLayerCollection layers = AcMapMap.GetCurrentMap().GetLayers();

            if (!string.IsNullOrEmpty(this.Layer) && layers.Contains(this.Layer))
            {
                //Get the layer definition object
                MgResourceIdentifier mgRI = layers.GetItem(this.Layer).LayerDefinition;
                MgByteReader mgBL = Autodesk.Gis.Map.Platform.Utils.Util.ResourceService.GetResourceContent(mgRI);
                string sourceXML = mgBL.ToString();

                //Read layer stylization xml and check if it contains composite stylization. This test may not be reliable when the file has both modes of stylization
                XDocument doc = XDocument.Parse(sourceXML);
                // Elements returns a sequence, possibly empty, and it is the Count test further
                // down that decides.
                var layerDefinitionElement = doc.Elements("LayerDefinition");

                if (layerDefinitionElement != null)
                {
                    //usual stylization
                    var vectorLayerDefinitionElement = layerDefinitionElement.Elements(/*No I18N Tag*/"VectorLayerDefinition");
                    if (vectorLayerDefinitionElement != null)
                    {
                        //more than one element exists in enhanced stylization
                        var featureTypeStyleElement = vectorLayerDefinitionElement.Elements(/*No I18N Tag*/"VectorScaleRange").Elements("CompositeTypeStyle");

                        // One CompositeTypeStyle in any scale range is enough for true, even if
                        // ordinary styles are also present.
                        if (featureTypeStyleElement != null && featureTypeStyleElement.Count() > 0)
                        {
                            return true;
                        }
                    }
                }
            }

            return doesLayerUseEnhancedStylization;
        }

        #region Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCode]
        private void InitializeComponent()
        {
            this.CanModifyActivities = true;
            this.Name = "ChangeGisLayerSymbology";
            this.CanModifyActivities = false;
        }
        #endregion

        #region Fields
        /// <summary>
        /// These strings are the binding names looked up in DynamicProperties, so each must equal
        /// the name under which its value is stored.
        /// </summary>
        private const string Point_SymbolType = "Point_SymbolType";
        private const string Point_SymbolSizeContext = "Point_SymbolSizeContext";
        private const string Point_SymbolWidth = "Point_SymbolWidth";
        private const string Point_SymbolHeight = "Point_SymbolHeight";
        private const string Point_SymbolUnit = "Point_SymbolUnit";
        private const string Point_SymbolShape = "Point_SymbolShape";
        private const string Point_SymbolDrawingName = "Point_SymbolDrawingName";
        private const string Point_SymbolName = "Point_SymbolName";
        private const string Point_FillColor = "Point_FillColor";
        private const string Point_EdgeColor = "Point_EdgeColor";
        private const string Point_Rotation = "Point_Rotation";

        private const string Line_LinePattern = "Line_LinePattern";
        private const string Line_LineColor = "Line_LineColor";
        private const string Line_LineThinkness = "Line_LineThinkness";
        private const string Line_LineUnit = "Line_LineUnit";

        private const string Polygon_FillPattern = "Polygon_FillPattern";
        private const string Polygon_ForegroundColor = "Polygon_ForegroundColor";
        private const string Polygon_Transparency = "Polygon_Transparency";
        private const string Polygon_BorderLinePattern = "Polygon_BorderLinePattern";
        private const string Polygon_BorderLineColor = "Polygon_BorderLineColor";
        private const string Polygon_BorderLineThinkness = "Polygon_BorderLineThinkness";
        private const string Polygon_BorderLineUnit = "Polygon_BorderLineUnit";

        /// <summary>
        /// SOLID is compared exactly with the fill pattern text. MARKSYMBOL and BLOCKSYMBOL are the
        /// two values of Point_SymbolType that trigger a symbol switch.
        /// </summary>
        private const string SOLID = "Solid";
        private const string MARKSYMBOL = "MarkSymbol";
        private const string BLOCKSYMBOL = "BlockSymbol";


        /// <summary>
        /// Created on first use in GetInputEditor and reused afterwards.
        /// </summary>
        private SymbologyParametersEditor symbologyParametersEditor;
        #endregion
    }

    /// <summary>
    /// Disables activity when enhanced stylization is used
    /// </summary>
    public class DisabledStylizationEditor : IInputEditor
    {
        /// <summary>
        /// Returns an input control which contains the static text message saying editor disabled
        /// </summary>
        /// <returns></returns>
        public System.Windows.FrameworkElement GetInputControl()
        {
            // A new message window is built on each call.
            StyleModeMessageWindow window = new StyleModeMessageWindow();
            return window;
        }

        /// <summary>
        /// Needs to be implemented to prevent an error due to undefined property name
        /// </summary>
        public System.Collections.Specialized.StringCollection ExcludeProperties
        {
            get { return null; }
        }      

        /// <summary>
        /// Set host of the window
        /// </summary>
        /// <param name="inputEditor">input editor</param>
        public void SetHost(MapInputEditor inputEditor)
        {
        }
    }

    /// <summary>
    /// Locks toolbox on enhanced stylization mode
    /// </summary>
    public class ChangeStylizationToolboxItem : System.Workflow.ComponentModel.Design.ActivityToolboxItem
    {
        /// <summary>
        /// The mode is checked once at construction, so a later mode change does not lock or unlock
        /// an existing item.
        /// </summary>
        public ChangeStylizationToolboxItem(Type type) : base(type)
        {
            this.DisplayName = LocalizedStrings.GetString("ChangeGISLayerSymbology");
            if (AcMapDisplayManagementService.IsEnhancedMode())
                Lock();   
        }

        /// <summary>
        /// Items rebuilt from serialized state repeat the mode check so they are locked the same
        /// way.
        /// </summary>
        public ChangeStylizationToolboxItem(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context)
        {
            if (AcMapDisplayManagementService.IsEnhancedMode())
                Lock(); 
        }
    }
}
