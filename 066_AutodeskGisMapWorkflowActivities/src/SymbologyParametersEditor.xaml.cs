/*
 * Provides the WPF editor where a user sets the point, line and polygon symbology parameters of a
 * ChangeGisLayerSymbology activity for a chosen layer. The constructor copies the activity's
 * DynamicProperties into a working collection. SetHost attaches the host window and runs Init,
 * which builds the layer chooser and the three style panels and fills them from that copy. Control
 * changes then add, update or remove keyed string entries in the copy, and each such change
 * reports the whole collection to the host as the new DynamicProperties value. Choosing a layer
 * detects its geometry type and shows the matching panels. The getValues button reads the layer's
 * current definition into the controls.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media.Imaging;
using System.Globalization;
using System.Reflection;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;
using System.Collections.Specialized;
using Autodesk.Gis.Map.Workflow.Activities;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.ComponentModel.Design;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Platform;
using Autodesk.Gis.Map.Shared;
using Autodesk.Gis.Map.Shared.WPFControls;
using Autodesk.Gis.Map.Platform.Utils;
using Autodesk.Gis.ObjectModels.LayerDefinition;
using Autodesk.Spatial.Studio.UI.StyleEditor;
using Autodesk.Spatial.Studio.UI;
using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// Interaction logic for SymbologyParametersEditor.xaml
    /// </summary>
    public partial class SymbologyParametersEditor : UserControl, IInputEditor
    {
        /// <summary>
        /// Geometry combinations a layer's default geometry property can allow, as mapped by
        /// DetectGeometryType. Its name is stored as text under the GeometryType key and parsed
        /// back by Init, so renaming a member breaks restoring editors that were already saved.
        /// </summary>
        enum LayerGeometryType
        {
            Point,
            Line,
            Polygon,
            PointLine,
            PointPolygon,
            LinePolygon,
            PointLinePolygon,
            Unknown
        }
        //layer section properties
        const string layerName = "Layer";
        /// <summary>
        /// "Layer" and "DynamicProperties" are names of activity properties. They are found by
        /// reflection and are also the two names returned through ExcludeProperties.
        /// </summary>
        const string dynamicProperties = "DynamicProperties";

        //dynamic properties
        const string Point_SymbolType = "Point_SymbolType";
        /// <summary>
        /// Like Point_SymbolType above, these strings are keys of entries in the working
        /// DynamicProperties copy. Each control carries its key in its Tag, so the shared handlers
        /// know which entry to write.
        /// </summary>
        const string Point_SymbolSizeContext = "Point_SymbolSizeContext";
        const string Point_SymbolWidth = "Point_SymbolWidth";
        const string Point_SymbolHeight = "Point_SymbolHeight";
        const string Point_SymbolUnit = "Point_SymbolUnit";
        const string Point_SymbolShape = "Point_SymbolShape";
        const string Point_SymbolDrawingName = "Point_SymbolDrawingName";
        const string Point_SymbolName = "Point_SymbolName";
        const string Point_FillColor = "Point_FillColor";
        const string Point_EdgeColor = "Point_EdgeColor";
        const string Point_Rotation = "Point_Rotation";
        const string Line_LinePattern = "Line_LinePattern";
        const string Line_LineColor = "Line_LineColor";
        const string Line_LineThinkness = "Line_LineThinkness";
        const string Line_LineUnit = "Line_LineUnit";
        const string Polygon_FillPattern = "Polygon_FillPattern";
        const string Polygon_ForegroundColor = "Polygon_ForegroundColor";
        const string Polygon_Transparency = "Polygon_Transparency";
        const string Polygon_BorderLinePattern = "Polygon_BorderLinePattern";
        const string Polygon_BorderLineColor = "Polygon_BorderLineColor";
        const string Polygon_BorderLineThinkness = "Polygon_BorderLineThinkness";
        const string Polygon_BorderLineUnit = "Polygon_BorderLineUnit";
        const string SOLID = "Solid";
        /// <summary>
        /// MarkSymbol and BlockSymbol are the values stored under Point_SymbolType, and
        /// InitSymbolPreview compares against them exactly. GeometryType keys the stored geometry
        /// name.
        /// </summary>
        const string MARKSYMBOL = "MarkSymbol";
        const string BLOCKSYMBOL = "BlockSymbol";
        const string GEOMETRYTYPE = "GeometryType";

        private SymbolPreview symbolPreview;
        private ColorComboBox pointStyleFillColorComboBox;
        private ColorComboBox pointStyleEdgeColorComboBox;
        private ColorComboBox lineStyleLineColorComboBox;
        private LineWeightComboBox lineStyleLineWeightComboBox;
        private LineStyleComboBox lineStyleLinePatternComboBox;
        private ColorComboBox polygonStyleFillColorComboBox;
        private ColorComboBox polygonStyleBorderLineColorComboBox;
        private LineWeightComboBox polygonStyleBorderLineWeightComboBox;
        private FillPatternComboBox polygonStyleFillPatternComboBox;
        private LineStyleComboBox polygonStyleBorderLinePatternComboBox;
        private TransparencySlider polygonStyleTransparencySlider;
        /// <summary>
        /// Stays null when the editor is given another kind of activity, because of the as cast in
        /// the constructor.
        /// </summary>
        private ChangeGisLayerSymbology activity = null;
        private MapInputEditor parentWindow;
        /// <summary>
        /// Working copy of the activity's DynamicProperties. All edits go here and are handed to
        /// the host by RecordDynamicPropertyChange; the activity's own collection is not written by
        /// this class.
        /// </summary>
        private WorkflowParameterBindingCollection tempDynamicProperties = null;
        /// <summary>
        /// Unknown until a layer is chosen or a stored geometry name is restored. RestoreEditor
        /// resets it to Unknown.
        /// </summary>
        private LayerGeometryType currentLayerGeometryType = LayerGeometryType.Unknown;
        /// <summary>
        /// Created on the first symbol button click and reused afterwards.
        /// </summary>
        private Autodesk.Spatial.Studio.UI.StyleEditor.SymbolPicker symbolPicker;
        /// <summary>
        /// Besides holding the layer chooser, it marks whether Init has already run: while it is
        /// null, Init builds everything.
        /// </summary>
        private DropDownBindEditor layerBindEditor;

        /// <summary>
        /// Filled once in the constructor and returned as is by ExcludeProperties.
        /// </summary>
        private StringCollection excludeProperties = new StringCollection();

        /// <summary>
        /// Builds the control and prepares the working copy. Controls that depend on the host are
        /// not created until SetHost calls Init.
        /// </summary>
        public SymbologyParametersEditor(System.Workflow.ComponentModel.Activity activity)
        {
            InitializeComponent();

            // One pair of up and down icons is loaded from embedded resources and its image
            // sources are shared by the point, line and polygon section headers.
            System.Windows.Controls.Image pointDown = ImageResourceHelper.GetWPFImage(this.GetType().Assembly, "Autodesk.Gis.Map.Workflow.Activities.Resources.adpm_bttnDn.ico");
            System.Windows.Controls.Image pointUp = ImageResourceHelper.GetWPFImage(this.GetType().Assembly, "Autodesk.Gis.Map.Workflow.Activities.Resources.adpm_bttnUp.ico");
            pointTypeDownImage.Source = pointDown.Source;
            pointTypeUpImage.Source = pointUp.Source;
            lineTypeDownImage.Source = pointDown.Source;
            lineTypeUpImage.Source = pointUp.Source;
            polygonTypeDownImage.Source = pointDown.Source;
            polygonTypeUpImage.Source = pointUp.Source;

            // Set activity
            this.activity = activity as ChangeGisLayerSymbology;

            // Clone the DynamicProperties
            tempDynamicProperties = new WorkflowParameterBindingCollection(this.activity);
            // Each binding is copied one by one, so edits stay in the new collection.
            foreach (WorkflowParameterBinding binding in this.activity.DynamicProperties)
            {
                WorkflowParameterBinding copy = new WorkflowParameterBinding(binding.ParameterName);
                // A binding that is set is copied as the binding itself rather than as its current
                // value, so a bound parameter stays bound in the copy.
                if (binding.IsBindingSet(WorkflowParameterBinding.ValueProperty))
                    copy.SetBinding(WorkflowParameterBinding.ValueProperty, binding.GetBinding(WorkflowParameterBinding.ValueProperty));
                else
                    copy.Value = binding.Value;
                // If two source bindings share a parameter name, both are added; how the
                // collection treats that depends on WorkflowParameterBindingCollection.
                tempDynamicProperties.Add(copy);
            }

            // The same two names the constructor puts in this list are the ones the class handles
            // itself: Layer through its own bind editor, DynamicProperties through the working
            // copy.
            excludeProperties.Add(layerName);
            excludeProperties.Add(dynamicProperties);

			getValues.Click += new RoutedEventHandler(getValues_Click);
        }

		private void getValues_Click(object sender, RoutedEventArgs e)
		{
			// layerBindEditor exists only after Init has run. The button is enabled only by
			// AutoDisplayEditor once the geometry type is known, and disabled again by
			// RestoreEditor.
			GetCurrentLayerValues(layerBindEditor.PropertyValue.ToString());
		}

		/// <summary>
		/// Loads the layer's definition XML from the resource service, parses it into the layer
		/// definition object model and pushes the first rule of each point, line or area style into
		/// the matching controls. Only vector layers are read, and only their first scale range.
		/// </summary>
		private void GetCurrentLayerValues(string layerName)
		{
			MgLayerBase mgLayer = Utility.GetMgLayer(layerName);
			MgResourceIdentifier layDef = mgLayer.LayerDefinition;
			MgByteReader ldContent = Util.ResourceService.GetResourceContent(layDef);
			string ldContentString = ldContent.ToString();
			Autodesk.Gis.ObjectModels.LayerDefinition.LayerDefinition layerDefinition = new Autodesk.Gis.ObjectModels.LayerDefinition.LayerDefinition(ldContentString);

			if (layerDefinition.BaseLayerDefinition is VectorLayerDefinition)
			{
				VectorLayerDefinition vectorLayerDefinition = layerDefinition.BaseLayerDefinition as VectorLayerDefinition;
				// Only the first scale range is read; a layer with several ranges shows the
				// styling of the first one alone.
				FeatureTypeStyleCollection featureTypeStyleCollection = ((VecScaleRange)vectorLayerDefinition.VectorScaleRanges[0]).FeatureTypeStyles;
				for (int i = 0; i < featureTypeStyleCollection.Count; i++)
				{
					Type type = featureTypeStyleCollection[i].GetType();
					// The checks compare exact runtime types with ==, so a subclass of one of
					// these style types is not matched. A range holding all three style types
					// fills all three panels.
					if (type == typeof(PointTypeStyle))
					{
						PointRuleCollection pointRules = (featureTypeStyleCollection[i] as PointTypeStyle).PointRules;
						GetPointValues(pointRules);
					}
					if (type == typeof(LineTypeStyle))
					{
						LineRuleCollection lineRules = (featureTypeStyleCollection[i] as LineTypeStyle).LineRules;
						GetLineValues(lineRules);
					}
					if (type == typeof(AreaTypeStyle))
					{
						AreaRuleCollection polygonRules = (featureTypeStyleCollection[i] as AreaTypeStyle).AreaRules;
						GetPolygonValues(polygonRules);
					}
				}

			}
		}

		/// <summary>
		/// Copies the first area rule's stroke and fill into the polygon controls; other rules are
		/// ignored, and an empty collection leaves the controls unchanged.
		/// </summary>
		private void GetPolygonValues(AreaRuleCollection areaRules)
		{
			if (areaRules.Count <= 0)
			{
				return;
			}

			Autodesk.Gis.ObjectModels.LayerDefinition.Stroke stroke = areaRules[0].AreaSymbolization2D.Stroke;

			polygonStyleUnits.Text = stroke.Unit.ToString();

			polygonStyleFillPatternComboBox.Pattern = areaRules[0].AreaSymbolization2D.Fill.FillPattern;
			polygonStyleFillColorComboBox.SelectedDrawingColor = Conversion.StringToColor(areaRules[0].AreaSymbolization2D.Fill.ForegroundColor);
			polygonStyleBorderLineColorComboBox.SelectedDrawingColor = Conversion.StringToColor(stroke.Color);
			polygonStyleBorderLinePatternComboBox.LineStyle = stroke.LineStyle;

			double thinkness;
			// Thickness is text in the definition. It is parsed with the invariant culture, so
			// "0.5" gives 0.5 in any locale. If parsing fails, the result is 0: "abc" becomes a
			// weight of 0 rather than an error.
			double.TryParse(stroke.Thickness, NumberStyles.Float, NumberFormatInfo.InvariantInfo, out thinkness);
			polygonStyleBorderLineWeightComboBox.LineWeight = thinkness;
		}

		/// <summary>
		/// Takes the first stroke of the first line rule. An empty rule collection returns early,
		/// but a rule with no strokes is not checked.
		/// </summary>
		private void GetLineValues(LineRuleCollection lineRules)
		{
			if (lineRules.Count <= 0)
			{
				return;
			}

			Autodesk.Gis.ObjectModels.LayerDefinition.Stroke stroke = lineRules[0].LineSymbolization2Ds[0];

			lineStyleLinePatternComboBox.LineStyle = stroke.LineStyle;

			lineStyleLineColorComboBox.SelectedDrawingColor = Conversion.StringToColor(stroke.Color);
			double thinkness;
			double.TryParse(stroke.Thickness, NumberStyles.Float, NumberFormatInfo.InvariantInfo, out thinkness);

			lineStyleLineWeightComboBox.LineWeight = thinkness;

			lineStyleUnits.Text = stroke.Unit.ToString();
		}

		/// <summary>
		/// Shows the first point rule in the preview and copies its symbol size, aspect, colors,
		/// rotation and unit into the point controls.
		/// </summary>
		private void GetPointValues(PointRuleCollection pointRules)
		{
			if (pointRules.Count <= 0)
			{
				return;
			}

			Autodesk.Gis.ObjectModels.LayerDefinition.Symbol symbol = ((PointSymbolization)pointRules[0].PointSymbolization2D).Symbol;
			// Assigning the preview object may raise SymbolPreviewChanged, whose handler writes
			// the symbol type and name back into the dynamic properties.
			symbolPreview.Object = pointRules[0];

			// Index 1 means device units and index 2 means mapping units, the same mapping
			// InitPointEditor and the selection handler use. Index 0 is left untouched here;
			// elsewhere it means the entry is removed.
			if (symbol.SizeContext == SizeContext.DeviceUnits)
			{
				pointStyleSymbolSizeContext.SelectedIndex = 1;
			}
			else if (symbol.SizeContext == SizeContext.MappingUnits)
			{
				pointStyleSymbolSizeContext.SelectedIndex = 2;
			}

			pointStyleSymbolWidth.Text = symbol.SizeX;
			pointStyleSymbolHeight.Text = symbol.SizeY;

			symbolMaintainAspectRation.IsChecked = symbol.MaintainAspect;

			// Mark symbols supply fill and edge colors. Block symbols supply block and layer
			// colors, shown in the same two combos. Any other symbol kind leaves both combos
			// unchanged.
			if (symbol is MarkSymbol)
			{
				pointStyleFillColorComboBox.SelectedDrawingColor = Conversion.StringToColor((symbol as MarkSymbol).Fill.ForegroundColor);
				pointStyleEdgeColorComboBox.SelectedDrawingColor = Conversion.StringToColor((symbol as MarkSymbol).Edge.Color);
			}
			else if (symbol is BlockSymbol)
			{
				pointStyleFillColorComboBox.SelectedDrawingColor = Conversion.StringToColor((symbol as BlockSymbol).BlockColor);
				pointStyleEdgeColorComboBox.SelectedDrawingColor = Conversion.StringToColor((symbol as BlockSymbol).LayerColor);
			}

			pointStyleRotation.Text = symbol.Rotation;

			// The unit goes only into whichever unit combo is visible. If both are collapsed, it
			// is not shown at all.
			if (pointStyleMappingUnits.Visibility == Visibility.Visible)
			{
				pointStyleMappingUnits.Text = symbol.Unit.ToString();
			}
			else if (pointStyleDeviceUnits.Visibility == Visibility.Visible)
			{
				pointStyleDeviceUnits.Text = symbol.Unit.ToString();
			}
		}

        #region IInputEditor Members

        /// <summary>
        /// The host displays this control itself as the custom input area.
        /// </summary>
        public FrameworkElement GetInputControl()
        {
            return this;
        }

        public StringCollection ExcludeProperties
        {
            get
            {
                return excludeProperties;
            }
        }

        /// <summary>
        /// Attaches this editor to its host. The handler is removed from any previous host before
        /// the new one is subscribed, so calling SetHost again does not deliver each key twice.
        /// </summary>
        public void SetHost(MapInputEditor inputEditor)
        {
            if (parentWindow != null)
            {
                parentWindow.KeyDown -= parentWindow_KeyDown;
            }
            parentWindow = inputEditor;
            parentWindow.KeyDown += parentWindow_KeyDown;

			ScrollViewer scrollViewer = inputEditor.FindName("customAreaScrollViewer") as ScrollViewer;
			if (scrollViewer != null)
			{
				// The scroll area height depends on the current theme: 323 under the Aero theme,
				// 304 otherwise.
				if (Theme.Vista_Aero == Utility.CurrentTheme)
				{
					scrollViewer.MaxHeight = 323;
				}
				else
				{
					scrollViewer.MaxHeight = 304;
				}
			}

            // Init must come after parentWindow is assigned, because AddBindEditor registers with
            // the host and change recording goes through it. Thanks to its null guard, later
            // SetHost calls only move the key handler.
            Init();
        }

        #endregion

		/// <summary>
		/// Alt+I, Alt+N and Alt+Y toggle the point, line and polygon panels. While Alt is held, WPF
		/// reports the key in SystemKey rather than Key, which is why SystemKey is tested. The
		/// toggle methods ignore their arguments, so passing null is enough.
		/// </summary>
		private void parentWindow_KeyDown(object sender, KeyEventArgs e)
		{
			if (Keyboard.Modifiers == ModifierKeys.Alt && e.SystemKey == Key.I)
			{
                PointType_MouseLeftButtonUp(null, null);
			}
            else if (Keyboard.Modifiers == ModifierKeys.Alt && e.SystemKey == Key.N)
            {
                LineType_MouseLeftButtonUp(null, null);
            }
            else if (Keyboard.Modifiers == ModifierKeys.Alt && e.SystemKey == Key.Y)
            {
                PolygonType_MouseLeftButtonUp(null, null);
            }
			base.OnKeyDown(e);
		}

        #region private methods

        /// <summary>
        /// Builds the layer chooser and the three style editors from the working copy, then
        /// restores the saved geometry type. Because it runs only while layerBindEditor is null,
        /// the controls are never created twice.
        /// </summary>
        private void Init()
        {
            if (layerBindEditor == null)
            {
                PropertyInfo[] properties = activity.GetType().GetProperties();

                AddBindEditor(properties, layerName, layerNameDockPanel, layerNameLabel);

                InitPointEditor();
                InitLineEditor();
                InitPolygonEditor();
                //Restore the geomety type
                string geomType = this.GetDynamicPropertyValue(GEOMETRYTYPE);
                if (geomType != null)
                {
                    currentLayerGeometryType = (LayerGeometryType)Enum.Parse(typeof(LayerGeometryType), geomType);
                    AutoDisplayEditor();
                }
            }
        }

        /// <summary>
        /// Add bind editor for input parameter.
        /// </summary>
        private void AddBindEditor(PropertyInfo[] properties, string propName, Panel parentPanel, Label nameField)
        {
            PropertyInfo property_Layer = ActivityHelper.GetPropertyInfo(properties, propName);
            layerBindEditor = new DropDownBindEditor(property_Layer, activity, parentPanel);
            layerBindEditor.Margin = new Thickness(10, 0, 11, 11);
            // Registering in the host's PropertyControls under the property itself lets the host
            // find this editor by that property.
            parentWindow.PropertyControls[property_Layer] = layerBindEditor;
            layerBindEditor.OnPropertyValueChanged += OnPropertyValueChanged;
            nameField.Target = layerBindEditor.KeyboardShortcutTarget;
        }

        /// <summary>
        /// Runs whenever the chosen layer changes. The change is first passed to the host. All
        /// panels are then hidden and the type reset. A null value stops there, leaving everything
        /// hidden; otherwise the new type is detected, stored and used to show panels.
        /// </summary>
        private void OnPropertyValueChanged(object sender, PropertyEventArgs e)
        {
            if (parentWindow != null)
            {
                parentWindow.RecordPropertyValueChange(e);
            }

            this.RestoreEditor();
            if (e.Value == null)
            {
                return;
            }

            this.currentLayerGeometryType = DetectGeometryType(e);
            // Storing the type name means a reopened editor shows the same panels in Init without
            // querying the map again. Unknown is stored too when detection fails.
            this.SetDynamicProperty(GEOMETRYTYPE, this.currentLayerGeometryType.ToString());
            this.AutoDisplayEditor();
        }

        /// <summary>
        /// Creates the preview and color combos for point symbols and fills them and the XAML
        /// combos from the working copy. Event handlers for the XAML combos are attached last, so
        /// setting their initial values does not write anything back.
        /// </summary>
        private void InitPointEditor()
        {
            //add symbol preview
            symbolPreview = new SymbolPreview();
            SymbolPreviewDockPanel.Children.Add(symbolPreview);
            symbolPreview.ScaleToFit = true;

            //init symbol preview
            InitSymbolPreview();

            //add fill color
            pointStyleFillColorComboBox = new ColorComboBox();
            pointStyleFillColorDockPanel.Children.Add(pointStyleFillColorComboBox);

            //add edge color
            pointStyleEdgeColorComboBox = new ColorComboBox();
            pointStyleEdgeColorDockPanel.Children.Add(pointStyleEdgeColorComboBox);

            //init fill color 
            InitColorComboBox(Point_FillColor, pointStyleFillColorComboBox);

            //init edge color 
            InitColorComboBox(Point_EdgeColor, pointStyleEdgeColorComboBox);

            //default value is Mapping Unit
            if (tempDynamicProperties.Contains(Point_SymbolSizeContext))
            {
                string sizeContext = tempDynamicProperties[Point_SymbolSizeContext].Value.ToString();

                // Any stored value other than DeviceUnits, including unexpected text, selects
                // mapping units. With no stored entry, both the index and the unit combos'
                // visibility stay as the XAML sets them.
                if (sizeContext.Equals(SizeContext.DeviceUnits.ToString()))
                {
                    pointStyleSymbolSizeContext.SelectedIndex = 1;
                    pointStyleDeviceUnits.Visibility = Visibility.Visible;
                    pointStyleMappingUnits.Visibility = Visibility.Collapsed;
                }
                else
                {
                    pointStyleSymbolSizeContext.SelectedIndex = 2;
                    pointStyleDeviceUnits.Visibility = Visibility.Collapsed;
                    pointStyleMappingUnits.Visibility = Visibility.Visible;
                }
            }

            //add symbol units
            InitUnits(Point_SymbolUnit, pointStyleDeviceUnits);
            InitUnits(Point_SymbolUnit, pointStyleMappingUnits);

            //add rotation
            if (tempDynamicProperties.Contains(Point_Rotation))
            {
                pointStyleRotation.Text = tempDynamicProperties[Point_Rotation].Value.ToString();
            }

            //add symbol width
            if (tempDynamicProperties.Contains(Point_SymbolWidth))
            {
                pointStyleSymbolWidth.Text = tempDynamicProperties[Point_SymbolWidth].Value.ToString();
            }

            //add symbol height
            if (tempDynamicProperties.Contains(Point_SymbolHeight))
            {
                pointStyleSymbolHeight.Text = tempDynamicProperties[Point_SymbolHeight].Value.ToString();
            }

            pointStyleSymbolSizeContext.SelectionChanged += pointStyleSymbolSizeContext_SelectionChanged;
            pointStyleSymbolWidth.LostFocus += pointStyleSymbolWidth_LostFocus;
            pointStyleSymbolHeight.LostFocus += pointStyleSymbolHeight_LostFocus;
            pointStyleRotation.LostFocus += pointStyleRotation_LostFocus;
        }

        /// <summary>
        /// Index 0 removes the rotation entry. Any other state, a picked item or typed text, stores
        /// the combo's text as it is.
        /// </summary>
        void pointStyleRotation_LostFocus(object sender, RoutedEventArgs e)
        {
            ComboBox combo = sender as ComboBox;
            if (combo.SelectedIndex == 0)
            {
                this.RemoveDynamicProperty(Point_Rotation);
                return;
            }

            this.SetDynamicProperty(Point_Rotation, combo.Text);
        }

        /// <summary>
        /// Index 0 removes the entry and typed text (index -1) is stored. Picking any other list
        /// item leaves the stored width as it was.
        /// </summary>
        void pointStyleSymbolWidth_LostFocus(object sender, RoutedEventArgs e)
        {
            ComboBox combo = sender as ComboBox;
            if (combo.SelectedIndex == 0)
            {
                this.RemoveDynamicProperty(Point_SymbolWidth);
                return;
            }

            if (combo.SelectedIndex == -1)//user input
            {
                this.SetDynamicProperty(Point_SymbolWidth, combo.Text);
            }
        }

        /// <summary>
        /// Same rules as for width: index 0 removes the entry, typed text is stored, and other list
        /// items change nothing.
        /// </summary>
        void pointStyleSymbolHeight_LostFocus(object sender, RoutedEventArgs e)
        {
            ComboBox combo = sender as ComboBox;
            if (combo.SelectedIndex == 0)
            {
                this.RemoveDynamicProperty(Point_SymbolHeight);
                return;
            }

            if (combo.SelectedIndex == -1)//user input
            {
                this.SetDynamicProperty(Point_SymbolHeight, combo.Text);
            }
        }

        /// <summary>
        /// Index 1 stores device units and index 2 mapping units, each showing its own unit combo
        /// and hiding the other. Index 0 removes the entry but leaves the visibility of both unit
        /// combos as it was.
        /// </summary>
        void pointStyleSymbolSizeContext_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            ComboBox combo = e.OriginalSource as ComboBox;
            switch (combo.SelectedIndex)
            {
                case 0:
                    this.RemoveDynamicProperty(Point_SymbolSizeContext);
                    break;
                case 1:
                    this.SetDynamicProperty(Point_SymbolSizeContext, SizeContext.DeviceUnits.ToString());
                    pointStyleMappingUnits.Visibility = Visibility.Collapsed;
                    pointStyleDeviceUnits.Visibility = Visibility.Visible;
                    break;
                case 2:
                    this.SetDynamicProperty(Point_SymbolSizeContext, SizeContext.MappingUnits.ToString());
                    pointStyleMappingUnits.Visibility = Visibility.Visible;
                    pointStyleDeviceUnits.Visibility = Visibility.Collapsed;
                    break;
            }
        }

        /// <summary>
        /// Opens the symbol picker and, on OK, stores the choice and shows a default symbol of that
        /// kind in the preview. Entries of the other symbol kind are left in place, and
        /// Point_SymbolType decides which set InitSymbolPreview reads later.
        /// </summary>
        private void OnSymbolButtonClicked(object sender, EventArgs e)
        {
            if (symbolPicker == null)
            {
                symbolPicker = new Autodesk.Spatial.Studio.UI.StyleEditor.SymbolPicker();
            }
            symbolPicker.GenerateSymbolList();

            if (symbolPicker.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                PointRule rule = new PointRule();
                rule.PointSymbolization2D = new PointSymbolization2D();
                if (symbolPicker.IsMarkSymbol)
                {
                    SetDynamicProperty(Point_SymbolType, MARKSYMBOL);
                    SetDynamicProperty(Point_SymbolShape, symbolPicker.MarkSymbolShape.ToString());
                    
                    // The picker's shape is converted to the Shape enum through its name, so the
                    // two enums must share member names or Enum.Parse throws.
                    MarkSymbol symbol = StyleUIUtil.CreateDefaultMarkSymbol((Shape)Enum.Parse(typeof(Shape),symbolPicker.MarkSymbolShape.ToString()));
                    rule.PointSymbolization2D.Symbol = symbol;
                }
                else
                {
                    SetDynamicProperty(Point_SymbolType, BLOCKSYMBOL);

                    string drawingName = symbolPicker.DrawingName;
                    string symbolName = symbolPicker.SymbolName;

                    SetDynamicProperty(Point_SymbolDrawingName, drawingName);
                    SetDynamicProperty(Point_SymbolName, symbolName);

                    BlockSymbol symbol = StyleUIUtil.CreateDefaultBlockSymbol(drawingName, symbolName);
                    rule.PointSymbolization2D.Symbol = symbol;
                }

                symbolPreview.Object = rule;
            }
        }

        /// <summary>
        /// Creates the line color, weight and pattern controls and binds each, together with the
        /// XAML units combo, to its dynamic property key.
        /// </summary>
        private void InitLineEditor()
        {
            //add line color
            lineStyleLineColorComboBox = new ColorComboBox();
            lineStyleLineColorDockPanel.Children.Add(lineStyleLineColorComboBox);

            //add line weight
            lineStyleLineWeightComboBox = new LineWeightComboBox();
            lineStyleLineWeightDockPanel.Children.Add(lineStyleLineWeightComboBox);

            //add line pattern
            lineStyleLinePatternComboBox = new LineStyleComboBox();
            lineStyleLinePatternDockPanel.Children.Add(lineStyleLinePatternComboBox);

            InitColorComboBox(Line_LineColor, lineStyleLineColorComboBox);
            InitLineWeightComboBox(Line_LineThinkness, lineStyleLineWeightComboBox);
            InitLineStyleComboBox(Line_LinePattern, lineStyleLinePatternComboBox);
            InitUnits(Line_LineUnit, lineStyleUnits);
        }

        /// <summary>
        /// Creates the polygon fill, border and transparency controls and binds each, together with
        /// the XAML units combo, to its dynamic property key.
        /// </summary>
        private void InitPolygonEditor()
        {
            //add fill color
            polygonStyleFillColorComboBox = new ColorComboBox();
            polygonStyleFillColorDockPanel.Children.Add(polygonStyleFillColorComboBox);

            //add border line color
            polygonStyleBorderLineColorComboBox = new ColorComboBox();
            polygonStyleBorderLineColorDockPanel.Children.Add(polygonStyleBorderLineColorComboBox);

            //add border line Weight
            polygonStyleBorderLineWeightComboBox = new LineWeightComboBox();
            polygonStyleBorderLineWeightDockPanel.Children.Add(polygonStyleBorderLineWeightComboBox);

            //add fill pattern
            polygonStyleFillPatternComboBox = new FillPatternComboBox();
            polygonStyleFillPatternDockPanel.Children.Add(polygonStyleFillPatternComboBox);

            //add border line pattern
            polygonStyleBorderLinePatternComboBox = new LineStyleComboBox();
            polygonStyleBorderLinePatternDockPanel.Children.Add(polygonStyleBorderLinePatternComboBox);

            //add transparency slider
            polygonStyleTransparencySlider = new TransparencySlider();
            polygonStyleTransparecyDockPanel.Children.Add(polygonStyleTransparencySlider);

            InitFillPatternComboBox(Polygon_FillPattern, polygonStyleFillPatternComboBox);
            InitColorComboBox(Polygon_ForegroundColor, polygonStyleFillColorComboBox);
            InitColorComboBox(Polygon_BorderLineColor, polygonStyleBorderLineColorComboBox);
            InitLineWeightComboBox(Polygon_BorderLineThinkness, polygonStyleBorderLineWeightComboBox);
            InitLineStyleComboBox(Polygon_BorderLinePattern, polygonStyleBorderLinePatternComboBox);
            InitTransparecySlider(Polygon_Transparency, polygonStyleTransparencySlider);
            InitUnits(Polygon_BorderLineUnit, polygonStyleUnits);
        }

        #region use generic function to init UI and generate data

        /// <summary>
        /// Each Init helper follows one pattern: store the key in Tag, attach the shared handler,
        /// then load the stored value if there is one. An absent entry leaves the control at its
        /// default.
        /// </summary>
        private void InitColorComboBox(string propName, ColorComboBox combo)
        {
            combo.Tag = propName;
            combo.SelectionChanged += ColorComboBox_ColorChanged;
            string color = this.GetDynamicPropertyValue(propName);
            if (color != null)
            {
                combo.SelectedDrawingColor = Conversion.StringToColor(color);
            }
        }

        void InitLineWeightComboBox(string propName, LineWeightComboBox combo)
        {
            combo.Tag = propName;
            combo.SelectionChanged += LineWeightComboBox_SelectionChanged;

            string weight = this.GetDynamicPropertyValue(propName);
            if (weight != null)
            {
                double doubleWeight;
                // Parsed with the invariant culture, as the weight handler formats it. Text that
                // does not parse becomes a weight of 0.
                double.TryParse(weight, NumberStyles.Float, NumberFormatInfo.InvariantInfo, out doubleWeight);
                combo.LineWeight = doubleWeight;
            }
        }
        private void InitLineStyleComboBox(string propName, LineStyleComboBox combo)
        {
            combo.Tag = propName;
            combo.SelectionChanged += LineStyleComboBox_SelectionChanged;
            string style = this.GetDynamicPropertyValue(propName);
            if (style != null)
            {
                combo.LineStyle = style;
            }
        }
        private void InitFillPatternComboBox(string propName, FillPatternComboBox combo)
        {
            combo.Tag = propName;
            combo.SelectionChanged += FillPatternComboBox_SelectionChanged;
            string pattern = this.GetDynamicPropertyValue(propName);
            if (pattern != null)
            {
                combo.Pattern = pattern;
            }
        }
        private void InitTransparecySlider(string propName, TransparencySlider slider)
        {
            slider.Tag = propName;
            slider.TransparencyValueChanged += slider_TransparencyValueChanged;
            string transparency = this.GetDynamicPropertyValue(propName);
            if (transparency != null)
            {
                double doubleTr;
                double.TryParse(transparency, NumberStyles.Float, NumberFormatInfo.InvariantInfo, out doubleTr);
                slider.Transparency = doubleTr;
            }
        }
        /// <summary>
        /// The stored unit is shown only if the combo is visible at this moment. For point units
        /// that depends on the size context chosen just before in InitPointEditor.
        /// </summary>
        private void InitUnits(string propName, ComboBox combo)
        {
            combo.Tag = propName;
            combo.LostFocus += Units_LostFocus;
            string unit = this.GetDynamicPropertyValue(propName);
            if (unit != null)
            {
                if (Visibility.Visible == combo.Visibility)
                {
                    combo.Text = unit;
                }
            }
        }

        #endregion

        #region point symbol editor event handler
        /// <summary>
        /// Rebuilds a preview rule from the stored symbol entries. A missing or empty type leaves
        /// the preview unset. A mark symbol with no stored shape falls back to Square. Any other
        /// type string still shows a rule, just without a symbol.
        /// </summary>
        private void InitSymbolPreview()
        {
			symbolPreview.SymbolPreviewChanged += symbolPreview_SymbolPreviewChanged;

            string symbolType = this.GetDynamicPropertyValue(Point_SymbolType);
            // IsNullOrEmpty is needed here because an entry created by AddDynamicProperty starts
            // as an empty string, not null.
            if (!string.IsNullOrEmpty(symbolType))
            {
                PointRule rule = new PointRule();
                rule.PointSymbolization2D = new PointSymbolization2D();
                if (symbolType == MARKSYMBOL)
                {
                    string shape = this.GetDynamicPropertyValue(Point_SymbolShape);
                    if (string.IsNullOrEmpty(shape))
                    {
                        shape = Shape.Square.ToString();
                    }
                    MarkSymbol symbol = StyleUIUtil.CreateDefaultMarkSymbol((Shape)Enum.Parse(typeof(Shape), shape));
                    rule.PointSymbolization2D.Symbol = symbol;
                }
                else if (symbolType == BLOCKSYMBOL)
                {
                    string drawingName = this.GetDynamicPropertyValue(Point_SymbolDrawingName);
                    string symbolName = this.GetDynamicPropertyValue(Point_SymbolName);
                    // Missing drawing or symbol names arrive here as null and are passed on as
                    // they are.
                    BlockSymbol symbol = StyleUIUtil.CreateDefaultBlockSymbol(drawingName, symbolName);
                    rule.PointSymbolization2D.Symbol = symbol;
                }

                symbolPreview.Object = rule;
            }
        }

		/// <summary>
		/// Writes the previewed symbol's kind and identity back into the dynamic properties,
		/// mirroring what OnSymbolButtonClicked stores for a picked symbol.
		/// </summary>
		void symbolPreview_SymbolPreviewChanged(object sender, EventArgs e)
		{
			PointRule rule = symbolPreview.Object as PointRule;
			Autodesk.Gis.ObjectModels.LayerDefinition.Symbol symbol = ((PointSymbolization)rule.PointSymbolization2D).Symbol;
			if (symbol is MarkSymbol)
			{
                this.SetDynamicProperty(Point_SymbolType, MARKSYMBOL);
				this.SetDynamicProperty(Point_SymbolShape, (symbol as MarkSymbol).Shape.ToString());
			}
			else if (symbol is BlockSymbol)
			{
                this.SetDynamicProperty(Point_SymbolType, BLOCKSYMBOL);
				this.SetDynamicProperty(Point_SymbolDrawingName, (symbol as BlockSymbol).DrawingName);
                this.SetDynamicProperty(Point_SymbolName, (symbol as BlockSymbol).BlockName);
			}
		}

        #region event handlers

		/// <summary>
		/// A color that ColorToString turns into an empty string removes the entry, so an empty
		/// color leaves no key behind rather than storing empty text.
		/// </summary>
		private void ColorComboBox_ColorChanged(object sender, EventArgs e)
        {
            ColorComboBox combo = sender as ColorComboBox;
            if (combo != null)
            {
				Color color = combo.SelectedDrawingColor;

				string strValue = Conversion.ColorToString(color);

				if (string.IsNullOrEmpty(strValue))
                {
					RemoveDynamicProperty(combo.Tag.ToString());
					return;
				}

				SetDynamicProperty(combo.Tag.ToString(), strValue);
			}
		}

		private void LineWeightComboBox_SelectionChanged(object sender, EventArgs e)
		{
			LineWeightComboBox combo = sender as LineWeightComboBox;
			if (combo != null)
			{
				// A double never turns into an empty string, so this handler always stores a
				// value, 0 included; the text uses InvariantInfo, as loading does.
				string strValue = combo.LineWeight.ToString(NumberFormatInfo.InvariantInfo);

				if (string.IsNullOrEmpty(strValue))
				{
					RemoveDynamicProperty(combo.Tag.ToString());
					return;
				}

				SetDynamicProperty(combo.Tag.ToString(), strValue);
			}
		}
		/// <summary>
		/// An empty or null line style removes the entry; any other style name is stored under the
		/// combo's key.
		/// </summary>
		private void LineStyleComboBox_SelectionChanged(object sender, EventArgs e)
		{
			LineStyleComboBox combo = sender as LineStyleComboBox;
			if (combo != null)
			{
				string strValue = combo.LineStyle;

				if (string.IsNullOrEmpty(strValue))
				{
					RemoveDynamicProperty(combo.Tag.ToString());
					return;
				}

				SetDynamicProperty(combo.Tag.ToString(), strValue);
			}
		}
		/// <summary>
		/// Like line styles, an empty pattern removes the entry and any other pattern name is
		/// stored.
		/// </summary>
		private void FillPatternComboBox_SelectionChanged(object sender, EventArgs e)
		{
            FillPatternComboBox combo = sender as FillPatternComboBox;
			if (combo != null)
			{
				string strValue = combo.Pattern;

				if (string.IsNullOrEmpty(strValue))
				{
					RemoveDynamicProperty(combo.Tag.ToString());
					return;
				}

				SetDynamicProperty(combo.Tag.ToString(), strValue);
			}
		}

		private void slider_TransparencyValueChanged(object sender, EventArgs e)
		{
            TransparencySlider slider = sender as TransparencySlider;
			if (slider != null)
			{
				// Transparency is always stored, and never removed, once the slider changes; the
				// text uses InvariantInfo, as loading does.
				string strValue = slider.Transparency.ToString(NumberFormatInfo.InvariantInfo);

				SetDynamicProperty(slider.Tag.ToString(), strValue);
			}
		}
		/// <summary>
		/// Shared by all unit combos. Index 0 removes the key named in the combo's Tag; otherwise
		/// the current text is stored.
		/// </summary>
		private void Units_LostFocus(object sender, RoutedEventArgs e)
		{
			ComboBox combo = sender as ComboBox;
			if (combo.SelectedIndex == 0)
			{
				RemoveDynamicProperty(combo.Tag.ToString());
				return;
			}

			SetDynamicProperty(combo.Tag.ToString(), combo.Text);
		}
        #endregion

        #endregion

        #region AutoDisplayEditor and RestoreEditor
        /// <summary>
        /// Shows the panels matching the detected geometry. PointLinePolygon shows none, although
        /// the section toggles can still open them. Any known type enables getValues; Unknown
        /// leaves it as RestoreEditor set it.
        /// </summary>
        private void AutoDisplayEditor()
        {
            switch (this.currentLayerGeometryType)
            {
                case LayerGeometryType.Point:
                    this.ShowGeometryEditor(this.stylePointPanel, true);
                    break;
                case LayerGeometryType.Line:
                    this.ShowGeometryEditor(this.styleLinePanel, true);
                    break;
                case LayerGeometryType.Polygon:
                    this.ShowGeometryEditor(this.stylePolygonPanel, true);
                    break;
                case LayerGeometryType.PointLine:
                    this.ShowGeometryEditor(this.stylePointPanel, true);
                    this.ShowGeometryEditor(this.styleLinePanel, true);
                    break;
                case LayerGeometryType.PointPolygon:
                    this.ShowGeometryEditor(this.stylePointPanel, true);
                    this.ShowGeometryEditor(this.stylePolygonPanel, true);
                    break;
                case LayerGeometryType.LinePolygon:
                    this.ShowGeometryEditor(this.styleLinePanel, true);
                    this.ShowGeometryEditor(this.stylePolygonPanel, true);
                    break;
                case LayerGeometryType.PointLinePolygon:
                    break;
                case LayerGeometryType.Unknown:
                    break;
            }

            if (this.currentLayerGeometryType != LayerGeometryType.Unknown)
            {
                this.getValues.IsEnabled = true;
            }
        }

        private void ShowGeometryEditor(StackPanel geometryPanel, bool show)
        {
			if (show)
			{
                geometryPanel.Visibility = Visibility.Visible;
			}
			else
			{
                geometryPanel.Visibility = Visibility.Collapsed;
			}
        }

        /// <summary>
        /// Resets the type to Unknown, disables getValues and hides all three panels.
        /// OnPropertyValueChanged calls it before detecting the new layer's geometry.
        /// </summary>
        private void RestoreEditor()
        {
            this.currentLayerGeometryType = LayerGeometryType.Unknown;
            this.getValues.IsEnabled = false;

            this.ShowGeometryEditor(this.stylePointPanel, false);
            this.ShowGeometryEditor(this.styleLinePanel, false);
            this.ShowGeometryEditor(this.stylePolygonPanel, false);
        }

        /// <summary>
        /// A bound layer value is only known at run time, so it yields Unknown. So does a name that
        /// is empty or not in the current map. Otherwise the allowed types of the layer class's
        /// default geometry property decide the result.
        /// </summary>
        private LayerGeometryType DetectGeometryType(PropertyEventArgs e)
        {
            if (e.Value is ActivityBind)
            {
                return LayerGeometryType.Unknown;
            }
            string layerName = e.Value.ToString();
            MgLayerCollection layers = AcMapMap.GetCurrentMap().GetLayers();
            if (string.IsNullOrEmpty(layerName) || !layers.Contains(layerName))
            {
                return LayerGeometryType.Unknown;
            }

            MgLayerBase mgLayer = layers.GetItem(layerName);
            MgResourceIdentifier layDef = mgLayer.LayerDefinition;
            MgByteReader ldContent = Util.ResourceService.GetResourceContent(layDef);
            string ldContentString = ldContent.ToString();

            MgClassDefinition classDef = mgLayer.GetClassDefinition();
            string featureClassName = mgLayer.FeatureClassName;

            MgPropertyDefinitionCollection propDefs = classDef.GetProperties();
            MgGeometricPropertyDefinition geomPropDef = propDefs.GetItem(classDef.DefaultGeometryPropertyName) as MgGeometricPropertyDefinition;
            int geomTypes = geomPropDef.GeometryTypes;

            // The cases match sums of MgFeatureGeometricType constants. A property allowing both
            // points and surfaces reports that sum and maps to PointPolygon. Any value not listed
            // yields Unknown.
            switch (geomTypes)
            {
                case MgFeatureGeometricType.Point:
                    return LayerGeometryType.Point;
                case MgFeatureGeometricType.Curve:
                    return LayerGeometryType.Line;
                case MgFeatureGeometricType.Surface:
                    return LayerGeometryType.Polygon;
                case MgFeatureGeometricType.Point + MgFeatureGeometricType.Surface:
                    return LayerGeometryType.PointPolygon;
                case MgFeatureGeometricType.Point + MgFeatureGeometricType.Curve:
                    return LayerGeometryType.PointLine;
                case MgFeatureGeometricType.Curve + MgFeatureGeometricType.Surface:
                    return LayerGeometryType.LinePolygon;
                case MgFeatureGeometricType.Point + MgFeatureGeometricType.Curve + MgFeatureGeometricType.Surface:
                    return LayerGeometryType.PointLinePolygon;
                default:
                    return LayerGeometryType.Unknown;
            }
        }

        /// <summary>
        /// Each toggle flips its panel between collapsed and visible. They are called from mouse
        /// clicks on the section headers and with null arguments from the Alt key handler.
        /// </summary>
        private void PointType_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            if (this.stylePointPanel.Visibility == Visibility.Collapsed)
            {
                this.ShowGeometryEditor(this.stylePointPanel, true);
            }
            else
            {
                this.ShowGeometryEditor(this.stylePointPanel, false);
            }
        }

        private void LineType_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            if (this.styleLinePanel.Visibility == Visibility.Collapsed)
            {
                this.ShowGeometryEditor(this.styleLinePanel, true);
            }
            else
            {
                this.ShowGeometryEditor(this.styleLinePanel, false);
            }
        }

        private void PolygonType_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            if (this.stylePolygonPanel.Visibility == Visibility.Collapsed)
            {
                this.ShowGeometryEditor(this.stylePolygonPanel, true);
            }
            else
            {
                this.ShowGeometryEditor(this.stylePolygonPanel, false);
            }
        }

        #endregion

        /// <summary>
        /// Creates the entry if needed and then sets its value. Every call reports the whole
        /// collection to the host, so setting several keys in a row sends several notifications.
        /// </summary>
        private void SetDynamicProperty(string propertyName, string value)
        {
            if (!tempDynamicProperties.Contains(propertyName))
            {
                AddDynamicProperty(propertyName);
            }

            tempDynamicProperties[propertyName].SetValue(WorkflowParameterBinding.ValueProperty, value);
            this.RecordDynamicPropertyChange();
        }

        /// <summary>
        /// Returns null only when no entry exists. An entry created by AddDynamicProperty and never
        /// set returns an empty string instead.
        /// </summary>
        private string GetDynamicPropertyValue(string propertyName)
        {
            if (tempDynamicProperties.Contains(propertyName))
            {
                return tempDynamicProperties[propertyName].Value.ToString();
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// New entries start as an empty string, so an entry always holds a value before
        /// SetDynamicProperty overwrites it.
        /// </summary>
        private void AddDynamicProperty(string propertyName)
        {
            WorkflowParameterBinding binding = new WorkflowParameterBinding(propertyName);
            binding.Value = string.Empty;
            tempDynamicProperties.Add(binding);
        }

        /// <summary>
        /// Removing a key that is absent is allowed and still notifies the host.
        /// </summary>
        private void RemoveDynamicProperty(string propertyName)
        {
            if (tempDynamicProperties.Contains(propertyName))
            {
                tempDynamicProperties.Remove(propertyName);
            }

            this.RecordDynamicPropertyChange();
        }

        /// <summary>
        /// Looks up the activity's DynamicProperties property by reflection and hands the host the
        /// working copy as its new value. This relies on parentWindow, which is assigned in
        /// SetHost.
        /// </summary>
        private void RecordDynamicPropertyChange()
        {
            // Notify the designer for redrawing
            PropertyInfo propInfoDynamicProperties = ActivityHelper.GetPropertyInfo(activity.GetType().GetProperties(), dynamicProperties);

            parentWindow.RecordPropertyValueChange(new PropertyEventArgs(propInfoDynamicProperties, tempDynamicProperties));
        }

        #endregion
    }
}
