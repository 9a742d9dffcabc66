/*
 * Defines a map workflow activity that runs an overlay analysis of two inputs and writes the
 * result to a file. It also provides designer helpers that append follow-up activities bound to
 * that file. Input comes either from two named map layers or from two feature sources with
 * schema-qualified feature classes, and SubExecute picks the path by whether both layer names are
 * set. Tolerances are converted from the user's units into the units of the source feature source
 * before the native overlay call. The designer verbs and AddOverlayLayerActivity build a connect
 * activity bound to OutputFile and a layer activity bound to that connection's Id, so later
 * activities can use the output as a map layer.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;
using System.Workflow.ComponentModel.Compiler;
using System.Workflow.Activities;
using System.Reflection;
using System.Windows;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.Activities.DialogHelpers;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Platform;
using Autodesk.Gis.Map.Workflow.Services.Utilities;
using Autodesk.Gis.Map.Workflow.Activities.GeoProcessingActivities;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Windows;
using Autodesk.Gis.Map.Workflow.ComponentModel.UITypeEditors;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Colors;
using Autodesk.Gis.Ribbon;
using System.Windows.Interop;
using Autodesk.AutoCAD.EditorInput;
using DependencyProperty = System.Workflow.ComponentModel.DependencyProperty;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// Workflow activity for one overlay run. Its inputs live partly in dependency properties,
    /// which can be bound to other activities, and partly in plain fields, which hold fixed values.
    /// Execution happens in SubExecute, and design-time help comes from the verbs and the input
    /// editors.
    /// </summary>
    [Description("Performs an overlay analysis")]
    [ToolboxItem(typeof(OverlayToolboxItem))]
    [ToolboxBitmap(typeof(Overlay), "Resources.perform_an_overlay_analysis.ico")]
    public class Overlay : MapSequence
    {
        #region Public Properties
        /// <summary>
        /// Layer names for the layer-based path. SubExecute uses that path only when both of these
        /// are non-empty. Because they are registered dependency properties, an ActivityBind can
        /// feed them from an earlier activity's output.
        /// </summary>
        public static DependencyProperty SourceLayerProperty = DependencyProperty.Register("SourceLayer", typeof(string), typeof(Overlay));
        public static DependencyProperty OverlayLayerProperty = DependencyProperty.Register("OverlayLayer", typeof(string), typeof(Overlay));

        /// <summary>
        /// Feature sources and feature classes for the second input path, used when either layer
        /// name is empty. Each feature class string must hold a schema name and a class name
        /// separated by a colon, for example "Schema1:Parcels".
        /// </summary>
        public static DependencyProperty SourceFeatureSourceProperty = DependencyProperty.Register("SourceFeatureSource", typeof(string), typeof(Overlay));
        public static DependencyProperty OverlayFeatureSourceProperty = DependencyProperty.Register("OverlayFeatureSource", typeof(string), typeof(Overlay));
        public static DependencyProperty SourceFeatureClassProperty = DependencyProperty.Register("SourceFeatureClass", typeof(string), typeof(Overlay));
        public static DependencyProperty OverlayFeatureClassProperty = DependencyProperty.Register("OverlayFeatureClass", typeof(string), typeof(Overlay));
        /// <summary>
        /// Path of the file the overlay writes. The designer helpers bind new connect activities to
        /// this property by its name, and they choose the provider from its extension.
        /// </summary>
        public static DependencyProperty OutputFileProperty =
            DependencyProperty.Register("OutputFile", typeof(string), typeof(Overlay));
        /// <summary>
        /// Name for the layer that AddOverlayLayerActivity creates. It is hidden from
        /// serialization, and when it is empty the AddGisLayer activity keeps its own layer name.
        /// </summary>
        public static DependencyProperty OutputLayerNameProperty =
            DependencyProperty.Register("OutputLayerName", typeof(string), typeof(Overlay));

        /// <summary>
        /// When false, SubExecute ignores both sliver tolerances and passes -1 for each to the
        /// native overlay call.
        /// </summary>
        private bool m_removeSliver = true;
        /// <summary>
        /// When true, SubExecute expands environment variables in OutputFile, asks before
        /// overwriting an existing file, and checks the name with OverlayUtils before running.
        /// </summary>
        private bool m_needToValidateOutputFile = true; 

        [MapWorkflowDisplayName("Label_SourceLayer")]
        [MapCategory("Required Input Parameters"),
        MapWorkflowDescription("SourceLayer")]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [BindingRules(typeof(string), "Layer")]
        public string SourceLayer
        {
            get
            {
                return ((string)(base.GetValue(Overlay.SourceLayerProperty)));
            }
            set
            {
                base.SetValue(Overlay.SourceLayerProperty, value);
            }
        }

        [MapWorkflowDisplayName("Label_OverlayLayer")]
        [MapWorkflowDescription("OverlayLayer"), Browsable(false)]
        [MapCategory("Required Input Parameters")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [BindingRules(typeof(string), "Layer")]
        public string OverlayLayer
        {
            get
            {
                return ((string)(base.GetValue(Overlay.OverlayLayerProperty)));
            }
            set
            {
                base.SetValue(Overlay.OverlayLayerProperty, value);
            }
        }

        [MapWorkflowDisplayName("SourceFeatureSource"),
        MapWorkflowDescription("SourceFeatureSource"),
        Browsable(false),
        MapCategory("Required Input Parameters"),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [BindingRules(typeof(string), "Connection ID")]
        public string SourceFeatureSource
        {
            get
            {
                return ((string)(base.GetValue(Overlay.SourceFeatureSourceProperty)));
            }
            set
            {
                base.SetValue(Overlay.SourceFeatureSourceProperty, value);
            }
        }

        [MapWorkflowDisplayName("OverlayFeatureSource"),
        MapWorkflowDescription("OverlayFeatureSource"),
        Browsable(false),
        MapCategory("Required Input Parameters"),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [BindingRules(typeof(string), "Connection ID")]
        public string OverlayFeatureSource
        {
            get
            {
                return ((string)(base.GetValue(Overlay.OverlayFeatureSourceProperty)));
            }
            set
            {
                base.SetValue(Overlay.OverlayFeatureSourceProperty, value);
            }
        }

        [MapWorkflowDisplayName("SourceFeatureClass"),
        MapWorkflowDescription("SourceFeatureClass"),
        Browsable(false),
        MapCategory("Required Input Parameters"),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [BindingRules(typeof(string), "Feature Class")]
        public string SourceFeatureClass
        {
            get
            {
                return ((string)(base.GetValue(Overlay.SourceFeatureClassProperty)));
            }
            set
            {
                base.SetValue(Overlay.SourceFeatureClassProperty, value);
            }
        }

        [MapWorkflowDisplayName("OverlayFeatureClass"),
        MapWorkflowDescription("OverlayFeatureClass"),
        Browsable(false),
        MapCategory("Required Input Parameters"),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [BindingRules(typeof(string), "Feature Class")]
        public string OverlayFeatureClass
        {
            get
            {
                return ((string)(base.GetValue(Overlay.OverlayFeatureClassProperty)));
            }
            set
            {
                base.SetValue(Overlay.OverlayFeatureClassProperty, value);
            }
        }
        [Editor(typeof(FileUIEditor), typeof(UITypeEditor))]
        [FileUIEditorParametersAttribute("FileFormatFilter", "Save", true, true)]
        [MapWorkflowDisplayName("SaveTo")]
        [MapWorkflowOutputDisplayName("OutputFile")]
        [MapWorkflowDescription("OutputFile")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [MapCategory("Required Input/Output Parameters")]
        [Bindable(true)]
        [Browsable(false)]
        public string OutputFile
        {
            get
            {
                return ((string)(base.GetValue(Overlay.OutputFileProperty)));
            }
            set
            {
                base.SetValue(Overlay.OutputFileProperty, value);
            }
        }

        /// <summary>
        /// Stored in a plain field rather than a dependency property, so it holds a fixed value. It
        /// picks the operation string passed to the native call and the picture shown by
        /// DisplayImage, and the constructor sets it to Intersect.
        /// </summary>
        private OverlayType m_overlayType;
        [MapWorkflowDisplayName("Label_OverlayType")]
        [MapWorkflowDescription("TypeOfOverlay"),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
        Browsable(false)]
        [MapCategory("Required Input Parameters")]
        public OverlayType OverlayType
        {
            get
            {
                return m_overlayType;
            }
            set
            {
                m_overlayType = value;
            }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public string OutputLayerName
        {
            get
            {
                return ((string)(base.GetValue(Overlay.OutputLayerNameProperty)));
            }
            set
            {
                base.SetValue(Overlay.OutputLayerNameProperty, value);
            }
        }

        /// <summary>
        /// Cast to int and passed unchanged to the native overlay call. The constructor sets it to
        /// All.
        /// </summary>
        private OutputPropertiesType m_outputProperties;
        [MapWorkflowDisplayName("Label_OutputProperties")]
        [MapWorkflowDescription("DescriptionOfOutputProperties"),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
        Browsable(false)]
        [MapCategory("Optional Input Parameters")]
        public OutputPropertiesType OutputProperties
        {
            get
            {
                return m_outputProperties;
            }
            set
            {
                m_outputProperties = value;
            }
        }

        /// <summary>
        /// Length tolerance expressed in OrdinateUnit. SubExecute converts it into the source's
        /// length unit and passes it as the length fuzz. It stays 0 unless set, because the
        /// constructor leaves it alone.
        /// </summary>
        private double m_lengthTolerance;
        [MapWorkflowDisplayName("LengthTolerance")]
        [MapWorkflowDescription("LengthTolerance"),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
        Browsable(false)]
        [MapCategory("Optional Input Parameters")]
        public double LengthTolerance
        {
            get
            {
                return m_lengthTolerance;
            }
            set
            {
                m_lengthTolerance = value;
            }
        }

        /// <summary>
        /// Upper sliver area in SliverUnit. SubExecute converts it to the source's area unit, or
        /// replaces it with -1 when RemoveSliver is false.
        /// </summary>
        private double m_ceiling;
        [MapWorkflowDisplayName("Label_SliverMaximum")]
        [MapWorkflowDescription("SliverMaximum"),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
        Browsable(false)]
        [MapCategory("Optional Input Parameters")]
        public double CeilingTolerance
        {
            get
            {
                return m_ceiling;
            }
            set
            {
                m_ceiling = value;
            }
        }

        /// <summary>
        /// Lower sliver area in SliverUnit. It is converted and overridden exactly as
        /// CeilingTolerance is.
        /// </summary>
        private double m_floor;
        [MapWorkflowDisplayName("Label_SliverMinimum")]
        [MapWorkflowDescription("SliverMinimum"),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
        Browsable(false)]
        [MapCategory("Optional Input Parameters")]
        public double FloorTolerance
        {
            get
            {
                return m_floor;
            }
            set
            {
                m_floor = value;
            }
        }

        private QualifiedDataName m_sourceQualifiedDataName;
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        [BrowsableInInputEditor(false)]
        public QualifiedDataName SourceQualifiedDataName
        {
            get
            {
                return m_sourceQualifiedDataName;
            }
            set
            {
                m_sourceQualifiedDataName = value;
            }
        }

        private QualifiedDataName m_overlayQualifiedDataName;
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        [BrowsableInInputEditor(false)]
        public QualifiedDataName OverlayQualifiedDataName
        {
            get
            {
                return m_overlayQualifiedDataName;
            }
            set
            {
                m_overlayQualifiedDataName = value;
            }
        }

        /// <summary>
        /// Area unit in which CeilingTolerance and FloorTolerance are entered. It defaults to
        /// square_feet.
        /// </summary>
        private AreaUnitType m_sliverUnit;
        [MapWorkflowDescription("SliverUnit"),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
        Browsable(false)]
        [MapCategory("Optional Input Parameters")]
        [MapWorkflowDisplayName("SliverUnit")]
        public AreaUnitType SliverUnit
        {
            get
            {
                return m_sliverUnit;
            }
            set
            {
                m_sliverUnit = value;
            }
        }

        /// <summary>
        /// Length unit in which LengthTolerance is entered. It defaults to feet.
        /// </summary>
        private LengthUnitType m_ordinateUnit;
        [MapWorkflowDescription("OrdinateUnit"),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
        Browsable(false)]
        [MapWorkflowDisplayName("OrdinateUnit")]
        [MapCategory("Optional Input Parameters")]
        public LengthUnitType OrdinateUnit
        {
            get
            {
                return m_ordinateUnit;
            }
            set
            {
                m_ordinateUnit = value;
            }
        }

        /// <summary>
        /// Hidden from the property grid and the input editor but still serialized, so a value
        /// chosen elsewhere survives a save and reload of the workflow.
        /// </summary>
        [Browsable(false)]
        [BrowsableInInputEditor(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool RemoveSliver
        {
            get
            {
                return m_removeSliver;
            }
            set
            {
                m_removeSliver = value;
            }
        }

        /// <summary>
        /// Lets a workflow skip the existence prompt and the name check in SubExecute. When
        /// skipped, OutputFile is also used without expanding environment variables.
        /// </summary>
        [MapWorkflowDescription("Need to validate output file name"),
        Browsable(false),
        MapWorkflowDisplayName("NeedToValidateOutputFile"),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
        MapCategory("Optional Input Parameters")]
        public bool NeedToValidateOutputFile
        {
            get
            {
                return m_needToValidateOutputFile;
            }
            set
            {
                m_needToValidateOutputFile = value;
            }
        }
        #endregion

        #region Constructor And Destructor
        /// <summary>
        /// Sets the default overlay operation, units and output properties. The three sliver and
        /// length tolerances keep their default of 0.
        /// </summary>
        public Overlay()
        {
            InitializeComponent();
            this.OverlayType = OverlayType.Intersect;
            this.OrdinateUnit = LengthUnitType.feet;
            this.SliverUnit = AreaUnitType.square_feet;
            this.OutputProperties = OutputPropertiesType.All;
            // Starting from an empty string rather than null means the EndsWith checks in the
            // designer helpers get a non-null value on a new activity.
            this.OutputFile = string.Empty;
            this.DisplayName = LocalizedStrings.GetString("PerformAnOverlay");
        }
        #endregion

        #region Override Inherit Method and Protected Method
        /// <summary>
        /// Returning true tells the host to call GetInputEditor for this activity.
        /// </summary>
        public override bool IsInputEditorSupported()
        {
            return true;
        }

        /// <summary>
        /// The editor gets this instance, so values entered in it are written straight onto this
        /// activity.
        /// </summary>
        public override IInputEditor GetInputEditor()
        {
            OverlayPartialDataEditor inputEditor = new OverlayPartialDataEditor(this);
            return inputEditor;
        }

        /// <summary>
        /// Adds one verb per follow-up action on the overlay result. Every handler first builds a
        /// connection to OutputFile and an AddGisLayer activity, then appends the chosen activity
        /// bound to the new layer.
        /// </summary>
        public override List<ActivityDesignerVerb> GetVerbs()
        {
            List<ActivityDesignerVerb> baseVerbs = base.GetVerbs();
            base.AddVerbsHelper(baseVerbs, LocalizedStrings.GetString("AddGisLayer"), typeof(AddGisLayer),
                new EventHandler(OnCreateLayer));
            base.AddVerbsHelper(baseVerbs, LocalizedStrings.GetString("ChangeLayerProperties"), typeof(ChangeGisLayerProperties),
                new EventHandler(OnChangeLayerProperties));
            base.AddVerbsHelper(baseVerbs, LocalizedStrings.GetString("ChangeGISLayerSymbology"), typeof(ChangeGisLayerSymbology),
                new EventHandler(OnChangeLayerSymbology));
            base.AddVerbsHelper(baseVerbs, LocalizedStrings.GetString("DescribeExistingLayer"), typeof(DescribeExistingLayer),
                new EventHandler(OnDescribeExistingLayer));
            base.AddVerbsHelper(baseVerbs, LocalizedStrings.GetString("PerformAnOverlay"), typeof(Overlay),
                new EventHandler(OnPerformAnOverlay));
            base.AddVerbsHelper(baseVerbs, LocalizedStrings.GetString("RemoveGisLayer"), typeof(RemoveGisLayer),
                new EventHandler(OnRemoveGisLayer));
            base.AddVerbsHelper(baseVerbs, LocalizedStrings.GetString("SaveLayerFile"), typeof(SaveLayer),
                new EventHandler(OnSaveLayerFile));
            base.AddVerbsHelper(baseVerbs, LocalizedStrings.GetString("ZoomToExtent"), typeof(ZoomToExtents),
                new EventHandler(OnZoomToExtents));
            return baseVerbs;
        }

        private void OnCreateLayer(object sender, EventArgs e)
        {
            AddConnectAndAddLayerActivities();
        }

        /// <summary>
        /// Appends two activities to this sequence and returns the second. The first connects to
        /// OutputFile. The second is an AddGisLayer whose Id is bound to that connection's Id. The
        /// callers then bind a further activity to the returned layer's LayerName.
        /// </summary>
        private AddGisLayer AddConnectAndAddLayerActivities()
        {
            string overlayType = EnumTypeConverter.ConvertToString(OverlayType);
            string connectActivityDisplayName =
                LocalizedStrings.GetString("ConnectTo") + overlayType + LocalizedStrings.GetString("Output");
            ConnectToFdoDataStore newConnectoFdoDataStore;
            // The check is case-sensitive, so "out.SHP" takes the SDF branch. Any name not ending
            // in ".shp", including one with no extension, gets the SDF provider.
            if (OutputFile.EndsWith(".shp"))
            {
                newConnectoFdoDataStore = this.AddAndBindMapActivity<ConnectToFdoDataStore>(connectActivityDisplayName, Overlay.OutputFileProperty.ToString(), ConnectToFdoDataStore.FileNameProperty);
                newConnectoFdoDataStore.ProviderName = "OSGeo.SHP.3.6";
                // Besides the binding made by AddAndBindMapActivity, this branch sets an
                // ActivityBind from this activity's OutputFile onto FileName directly and then
                // validates the new activity.
                ActivityBind bind = new ActivityBind();
                bind.Name = this.Name;
                bind.Path = Overlay.OutputFileProperty.ToString();
                newConnectoFdoDataStore.SetBinding(ConnectToFdoDataStore.FileNameProperty, bind);
                newConnectoFdoDataStore.ValidateActivity(); 
            }
            else
            {
                newConnectoFdoDataStore = this.AddAndBindMapActivity<ConnectToFdoDataStore>(connectActivityDisplayName, Overlay.OutputFileProperty.ToString(), ConnectToFdoDataStore.FileNameProperty);
                newConnectoFdoDataStore.ProviderName = "OSGeo.SDF.3.6";
            }

            //Create Layer
            string addNewLayerDisplayName = string.Format(LocalizedStrings.GetString("CreateOverlayLayer"), overlayType);
            // The first argument names the connect activity just created, so the layer reads its
            // Id from that connection rather than from this overlay.
            AddGisLayer newAddGisLayerActivity = this.AddAndBindMapActivity<AddGisLayer>(newConnectoFdoDataStore.Name, addNewLayerDisplayName, ConnectToFdoDataStore.IdProperty.ToString(), AddGisLayer.IdProperty);

            // The caller receives the layer activity, not the connection, because follow-up
            // activities bind to its LayerName.
            return newAddGisLayerActivity;
        }

        /// <summary>
        /// Appends a connect activity and an AddGisLayer activity to the given workflow instead of
        /// to this sequence. The connection is bound to this activity's OutputFile by this
        /// activity's Name, so the pair must run after the overlay has written the file.
        /// </summary>
        public void AddOverlayLayerActivity(SequentialWorkflowActivity workflow)
        {
            string connectActivityDisplayName =
                string.Format(LocalizedStrings.GetString("ConnectToOverlayOutput"), OverlayType.ToString());
            ConnectToFdoDataStore con = CreateAndBindProperties<ConnectToFdoDataStore>(this.Name, connectActivityDisplayName, Overlay.OutputFileProperty.ToString(), ConnectToFdoDataStore.FileNameProperty);
            // This test is the reverse of the one in AddConnectAndAddLayerActivities. Here only
            // ".sdf" selects SDF, and every other name, including one with no extension, gets the
            // SHP provider.
            if (this.OutputFile.EndsWith(".sdf"))
            {
                con.ProviderName = "OSGeo.SDF.3.6";
            }
            else
            {
                con.ProviderName = "OSGeo.SHP.3.6";
            }
            // The connection is added before the layer. The layer's Id binding names the
            // connection, so the connection has to exist in the workflow first.
            workflow.Activities.Add(con);
            
            //Create Layer
            string addNewLayerDisplayName = string.Format(LocalizedStrings.GetString("CreateOverlayLayer"), OverlayType.ToString());
            // Binds the new layer's Id to the Id output of the connection just added, which is
            // found through con.Name.
            AddGisLayer addGisLayer = CreateAndBindProperties<AddGisLayer>(con.Name, addNewLayerDisplayName, ConnectToFdoDataStore.IdProperty.ToString(),  AddGisLayer.IdProperty);
            // The name is copied only when set, so an empty OutputLayerName leaves whatever
            // default AddGisLayer has.
            if (!string.IsNullOrEmpty(OutputLayerName))
            {
                addGisLayer.LayerName = OutputLayerName;
            }
            workflow.Activities.Add(addGisLayer); 
        }

        /// <summary>
        /// Builds a new activity of type T, gives it a display name, and binds its target property
        /// to a property of another activity, found by that activity's name and the property's
        /// name. It does not add the activity anywhere, so the caller must add it to a workflow.
        /// </summary>
        public T CreateAndBindProperties<T>(
            string sourceActivityName, string newActivityDisplayName,
            string sourceBindProperty, DependencyProperty targetBindProperty)
            where T : MapSequence, new()
        {
            MapSequence newActivity = new T();
            newActivity.DisplayName = newActivityDisplayName;

            ActivityBind newActivityBind = new ActivityBind(sourceActivityName, sourceBindProperty);
            newActivity.SetBinding(targetBindProperty, newActivityBind);
            // Called after SetBinding, so the new activity evaluates its outputs with the binding
            // already in place.
            newActivity.EvaluateOutputParameters();

            // The object was created as T, so this cast does not yield null.
            return newActivity as T;
        }

        /// <summary>
        /// Rebuilds the required-property lists each time it runs. Clearing first keeps repeated
        /// calls from stacking duplicate groups.
        /// </summary>
        protected override void InitializeValidation()
        {
            validationInfo.RequiredProperties.Clear();
            // When PromptAtRuntime is set, no properties are registered as required, so validation
            // does not ask for inputs that will be prompted for at run time.
            if (!this.PromptAtRuntime)
            {
                // Requirements for the layer path in SubExecute: both layer names, the operation
                // and the output file.
                ActivityValidationItems commonValidation = new ActivityValidationItems();
                commonValidation.Items.Add(new ActivityValidationItem("SourceLayer", typeof(string),
                   LocalizedStrings.GetString("SourceLayerPropertyNotSet")));
                commonValidation.Items.Add(new ActivityValidationItem("OverlayLayer", typeof(string),
                    LocalizedStrings.GetString("OverlayLayerPropertyNotSet")));
                commonValidation.Items.Add(new ActivityValidationItem("OverlayType", typeof(OverlayType),
                    LocalizedStrings.GetString("OverlayTypePropertyNotSet")));
                commonValidation.Items.Add(new ActivityValidationItem("OutputFile", typeof(string),
                   LocalizedStrings.GetString("OutputFilePropertyNotSet")));

                // Requirements for the feature-class path: both feature sources, both feature
                // classes, the operation and the output file.
                ActivityValidationItems advanceValidation = new ActivityValidationItems();
                advanceValidation.Items.Add(new ActivityValidationItem("SourceFeatureSource", typeof(string),
                    LocalizedStrings.GetString("SourceFeatureSourcePropertyNotSet")));
                advanceValidation.Items.Add(new ActivityValidationItem("OverlayFeatureSource", typeof(string),
                    LocalizedStrings.GetString("OverlayFeatureSourcePropertyNotSet")));
                advanceValidation.Items.Add(new ActivityValidationItem("SourceFeatureClass", typeof(string),
                    LocalizedStrings.GetString("SourceFeatureClassPropertyNotSet")));
                advanceValidation.Items.Add(new ActivityValidationItem("OverlayFeatureClass", typeof(string),
                    LocalizedStrings.GetString("OverlayFeatureClassPropertyNotSet")));
                advanceValidation.Items.Add(new ActivityValidationItem("OverlayType", typeof(OverlayType),
                    LocalizedStrings.GetString("OverlayTypePropertyNotSet")));
                advanceValidation.Items.Add(new ActivityValidationItem("OutputFile", typeof(string),
                   LocalizedStrings.GetString("OutputFilePropertyNotSet")));

                validationInfo.RequiredProperties.Add(commonValidation);
                validationInfo.RequiredProperties.Add(advanceValidation);
            }
            base.InitializeValidation();
        }

        /// <summary>
        /// Shows the overlay window modally and returns its dialog result. It uses
        /// OverlayAnalysisWindow, which is separate from the editor returned by GetInputEditor.
        /// </summary>
        public bool ShowInputEditor()
        {
            OverlayAnalysisWindow overlayWindow = new OverlayAnalysisWindow(this);
            
            overlayWindow.WindowStartupLocation = WindowStartupLocation.CenterScreen;
            WindowInteropHelper helper = new WindowInteropHelper(overlayWindow);
            IntPtr mainHandle = Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Handle;
            // Setting the AutoCAD main window as owner keeps the WPF dialog above the host window
            // and ties it to that window.
            helper.Owner = mainHandle;
            return overlayWindow.ShowDialog().Value;
        }

        protected override bool ShowInputDialog(MapInputEditor inputDialog)
        {
            return base.ShowInputDialog(inputDialog);
        }

        /// <summary>
        /// Runs the overlay. It converts the tolerances into the source's units, optionally checks
        /// the output file, then calls the layer-based or feature-class-based native overlay. It
        /// throws an ApplicationException if the file check fails, if the user declines to
        /// overwrite, or if the native call returns false.
        /// </summary>
        protected override void SubExecute(ActivityExecutionContext executionContext)
        {
            // Units are always read from the source input's feature source, never from the overlay
            // input, and the same units are used for all three tolerances.
            string featureSource = _GetFeatureSource();

            LengthUnitType sourceUnitType;
            AreaUnitType sourceAreaUnitType;
            double sourceArea;
            // Returns the source's length unit and area unit through out parameters. The
            // conversions below read both of them.
            OverlayUtils.GetSourceUnitTypeFromFeatureSource(featureSource, out sourceUnitType, out sourceAreaUnitType, out sourceArea);
            // For example, a CeilingTolerance of 100 with SliverUnit square_feet is converted into
            // whatever area unit the source reports before it reaches the native call.
            double ceiling = OverlayUtils.UnitConversion(CeilingTolerance, SliverUnit, sourceAreaUnitType, featureSource);
            double floor = OverlayUtils.UnitConversion(FloorTolerance, SliverUnit, sourceAreaUnitType, featureSource);
            double lengthFuzz = OverlayUtils.UnitConversion(LengthTolerance, OrdinateUnit, sourceUnitType, featureSource);

            // The -1 values replace the converted tolerances entirely. FloorTolerance and
            // CeilingTolerance are still converted above, but the results are discarded.
            if (!RemoveSliver)
            {
                ceiling = -1;
                floor = -1;
            }

            // Turns the operation enum into the string the native overlay expects.
            string strOverlayType = OverlayUtils.GetOverlayType(m_overlayType);

            MessageBoxResult result;
            // Expands environment variables and writes the result back into OutputFile, so a value
            // such as "%TEMP%\out.sdf" is stored as a real path before the existence check and the
            // native call.
            if (NeedToValidateOutputFile)
            {
                //expand environment variables
                OutputFile = System.Environment.ExpandEnvironmentVariables(OutputFile);

                // An existing file triggers a Yes/No prompt. Yes continues and lets the overlay
                // write to the same path; No aborts the run with an exception.
                if (System.IO.File.Exists(OutputFile) == true)//if Outfile file exists, then prompt user decide whether to override.
                {
                    result = System.Windows.MessageBox.Show(String.Format(LocalizedStrings.GetString("FileExistingWarning")
                        , OutputFile),
                        LocalizedStrings.GetString("FileExistsCaption"), MessageBoxButton.YesNo, MessageBoxImage.Warning);
                    if (result == MessageBoxResult.No)
                    {
                        throw new ApplicationException(LocalizedStrings.GetString("OverlayFailedDueToFileOverride"));
                    }
                }

                // Runs after the overwrite prompt, so a user who agreed to overwrite can still be
                // stopped here with the "SameNameExist" message.
                if (false == OverlayUtils.ValidateOutputFileName(OutputFile, true))
                {
                    throw new ApplicationException(LocalizedStrings.GetString("SameNameExist"));
                }
            }

            bool bSuccess;
            // Both layer names must be non-empty to use the layer path. If either is empty, the
            // feature-class path runs, even if one layer name was given.
            if (!string.IsNullOrEmpty(SourceLayer) && !string.IsNullOrEmpty(OverlayLayer))
            {
                bSuccess = OverlayMgd.FeatureEditor.Overlay(SourceLayer, OverlayLayer, strOverlayType, OutputFile, string.Empty, (int)this.OutputProperties, lengthFuzz, floor, ceiling);
            }
            else
            {
                // Splits at the first colon only. "Schema1:Parcels" gives schema "Schema1" and
                // class "Parcels", and "A:B:C" gives "A" and "B:C". A string without a colon makes
                // IndexOf return -1, and Substring(0, -1) then throws ArgumentOutOfRangeException.
                int position = SourceFeatureClass.IndexOf(":");
                string sourceSchemaName = SourceFeatureClass.Substring(0, position);
                string sourceFeatureClassName = SourceFeatureClass.Substring(position + 1);

                position = OverlayFeatureClass.IndexOf(":");
                string overlaySchemaName = OverlayFeatureClass.Substring(0, position);
                string overlayFeatureClassName = OverlayFeatureClass.Substring(position + 1);

                bSuccess = OverlayMgd.FeatureEditor.Overlay(SourceFeatureSource, sourceSchemaName, sourceFeatureClassName, strOverlayType,
                    OverlayFeatureSource, overlaySchemaName, overlayFeatureClassName, OutputFile, string.Empty, (int)this.OutputProperties, lengthFuzz, floor, ceiling);
            }
            // A false result from either native call is reported with the "UserCancelled" message.
            if (!bSuccess)
            {
                throw new ApplicationException(LocalizedStrings.GetString("UserCancelled"));
            }
        }

        #endregion

        #region OnMenu Function
        /// <summary>
        /// Each handler below creates the connection and layer for the overlay output, then appends
        /// one activity whose input property is bound to the new layer's LayerName.
        /// </summary>
        private void OnChangeLayerProperties(object sender, EventArgs e)
        {
            AddGisLayer addGisLayer = AddConnectAndAddLayerActivities();
            this.AddAndBindMapActivity<ChangeGisLayerProperties>(addGisLayer.Name, LocalizedStrings.GetString("ChangeLayerProperties"),
              AddGisLayer.LayerNameProperty.ToString(), ChangeGisLayerProperties.LayerProperty);
        }

        private void OnChangeLayerSymbology(object sender, EventArgs e)
        {
            AddGisLayer addGisLayer = AddConnectAndAddLayerActivities();
            this.AddAndBindMapActivity<ChangeGisLayerSymbology>(addGisLayer.Name, LocalizedStrings.GetString("ChangeGISLayerSymbology"),
              AddGisLayer.LayerNameProperty.ToString(), ChangeGisLayerSymbology.LayerProperty);
        }

        private void OnDescribeExistingLayer(object sender, EventArgs e)
        {
            AddGisLayer addGisLayer = AddConnectAndAddLayerActivities();
            this.AddAndBindMapActivity<DescribeExistingLayer>(addGisLayer.Name, LocalizedStrings.GetString("DescribeExistingLayer"),
              AddGisLayer.LayerNameProperty.ToString(), DescribeExistingLayer.LayerProperty);
        }

        private void OnPerformAnOverlay(object sender, EventArgs e)
        {
            AddGisLayer addGisLayer = AddConnectAndAddLayerActivities();
            // A new Overlay is appended after the output layer, with null passed as the target
            // property, unlike the other handlers, which name one.
            this.AddAndBindMapActivity<Overlay>(addGisLayer.Name, LocalizedStrings.GetString("PerformAnOverlay"),
              AddGisLayer.LayerNameProperty.ToString(), null);
        }

        private void OnRemoveGisLayer(object sender, EventArgs e)
        {
            AddGisLayer addGisLayer = AddConnectAndAddLayerActivities();
            this.AddAndBindMapActivity<RemoveGisLayer>(addGisLayer.Name, LocalizedStrings.GetString("RemoveGisLayer"),
              AddGisLayer.LayerNameProperty.ToString(), RemoveGisLayer.LayerNameProperty);
        }

        private void OnSaveLayerFile(object sender, EventArgs e)
        {
            AddGisLayer addGisLayer = AddConnectAndAddLayerActivities();
            this.AddAndBindMapActivity<SaveLayer>(addGisLayer.Name, LocalizedStrings.GetString("SaveLayerFile"),
              AddGisLayer.LayerNameProperty.ToString(), SaveLayer.LayerProperty);
        }

        private void OnZoomToExtents(object sender, EventArgs e)
        {
            AddGisLayer addGisLayer = AddConnectAndAddLayerActivities();
            ZoomToExtents zoomToExtents = this.AddAndBindMapActivity<ZoomToExtents>(addGisLayer.Name, LocalizedStrings.GetString("ZoomToExtent"),
                AddGisLayer.LayerNameProperty.ToString(), ZoomToExtents.LayerProperty);
            // Set after creation so that the appended zoom targets the bound layer.
            zoomToExtents.ExtentTarget = ZoomToExtents.ExtentTargets.Layer;
        }
        #endregion

        #region Public overrides
        /// <summary>
        /// Builds the summary shown for this activity. The feature-class entries are shown only
        /// when both the source feature class and the source feature source have a value or a
        /// binding; otherwise a single combined "Layers" entry is shown. The operation and the
        /// output file are always appended last.
        /// </summary>
        public override List<ParameterDisplayInfo> DisplayParameters
        {
            get
            {
                List<ParameterDisplayInfo> paramList = new List<ParameterDisplayInfo>();
                ParameterDisplayInfo param = default(ParameterDisplayInfo);
                // Only the source side is tested. When it passes, the overlay feature class and
                // source are listed as well, even if they are empty.
                if ((!String.IsNullOrEmpty(SourceFeatureClass) || this.IsBindingSet(SourceFeatureClassProperty)) &&
                    (!String.IsNullOrEmpty(SourceFeatureSource) || this.IsBindingSet(SourceFeatureSourceProperty)))
                {
                    param.Name = LocalizedStrings.GetString("SourceFeatureClass");
                    param.Value = ReflectionUtils.GetBindingValueDisplayName(this, SourceFeatureClassProperty);
                    param.IsBindingSet = this.IsBindingSet(SourceFeatureClassProperty);
                    paramList.Add(param);

                    param.Name = LocalizedStrings.GetString("SourceFeatureSource");
                    param.Value = ReflectionUtils.GetBindingValueDisplayName(this, SourceFeatureSourceProperty);
                    param.IsBindingSet = this.IsBindingSet(SourceFeatureSourceProperty);
                    paramList.Add(param);
                    param.Name = LocalizedStrings.GetString("OverlayFeatureClass");
                    param.Value = ReflectionUtils.GetBindingValueDisplayName(this, OverlayFeatureClassProperty);
                    param.IsBindingSet = this.IsBindingSet(OverlayFeatureClassProperty);
                    paramList.Add(param);

                    param.Name = LocalizedStrings.GetString("OverlayFeatureSource");
                    param.Value = ReflectionUtils.GetBindingValueDisplayName(this, OverlayFeatureSourceProperty);
                    param.IsBindingSet = this.IsBindingSet(OverlayFeatureSourceProperty);
                    paramList.Add(param);
                }
                else
                {
                    param.Name = LocalizedStrings.GetString("Layers");
                    string strTemp = ReflectionUtils.GetBindingValueDisplayName(this, SourceLayerProperty) + "/" +
                        ReflectionUtils.GetBindingValueDisplayName(this, OverlayLayerProperty);

                    // Both display names empty gives "/" alone, which is shown as an empty string.
                    // If only one is empty, the slash stays, for example "Roads/".
                    param.Value = strTemp == "/" ? string.Empty : strTemp;
                    // Marked as bound if either layer property has a binding.
                    param.IsBindingSet = this.IsBindingSet(SourceLayerProperty) || this.IsBindingSet(OverlayLayerProperty);
                    paramList.Add(param);
                }

                param.Name = LocalizedStrings.GetString("TypeOfOverlay");
                // OverlayType is a plain field, so it is never shown as bound.
                param.Value = EnumTypeConverter.ConvertToString((Enum)OverlayType);
                param.IsBindingSet = false;
                paramList.Add(param);

                param.Name = LocalizedStrings.GetString("OutputFile");
                // A null OutputFile is shown as an empty string.
                param.Value = OutputFile == null ? string.Empty : OutputFile;
                param.IsBindingSet = this.IsBindingSet(OutputFileProperty);
                paramList.Add(param);
                return paramList;
            }
        }

        /// <summary>
        /// Returns a picture of the current operation loaded from this assembly's embedded
        /// resources. It returns null when the resource stream is not found or when loading throws.
        /// </summary>
        public override System.Drawing.Image DisplayImage
        {
            get
            {
                try
                {
                    string strImageName = string.Empty;
                    // There is no default branch. An operation not listed keeps the empty name,
                    // and the lookup below then finds no matching image.
                    switch (OverlayType)
                    {
                        case OverlayType.Clip:
                            strImageName = "Autodesk.Gis.Map.Workflow.Activities.Resources.clip_polygon-polygon_equation.png";
                            break;
                        case OverlayType.Erase:
                            strImageName = "Autodesk.Gis.Map.Workflow.Activities.Resources.erase_polygon-polygon_equation.png";
                            break;
                        case OverlayType.Identity:
                            strImageName = "Autodesk.Gis.Map.Workflow.Activities.Resources.identify_polygon-polygon_equation.png";
                            break;
                        case OverlayType.Intersect:
                            strImageName = "Autodesk.Gis.Map.Workflow.Activities.Resources.intersect_polygon-polygon_equation.png";
                            break;
                        case OverlayType.Paste:
                            strImageName = "Autodesk.Gis.Map.Workflow.Activities.Resources.paste_polygon-polygon_equation.png";
                            break;
                        case OverlayType.Union:
                            strImageName = "Autodesk.Gis.Map.Workflow.Activities.Resources.union_polygon-polygon_equation.png";
                            break;
                        case OverlayType.SymmetricDifference:
                            strImageName = "Autodesk.Gis.Map.Workflow.Activities.Resources.symmetricDifference_polygon-polygon_equation.png";
                            break;
                    }
                    // The assembly of the runtime type is searched, so an instance of a derived
                    // type defined in another assembly looks for the resources there.
                    Assembly assembly = Assembly.GetAssembly(this.GetType());
                    System.IO.Stream manifestResourceStream = assembly.GetManifestResourceStream(strImageName);
                    System.Drawing.Image img = null;
                    if (manifestResourceStream != null)
                        img = new System.Drawing.Bitmap(manifestResourceStream);
                    return img;
                }
                catch (Exception) { }
                // Reached only when an exception was caught above. The exception is discarded and
                // the designer gets no image.
                return null;
            }
        }
        #endregion

        #region help function
        /// <summary>
        /// Returns SourceFeatureSource when it is set. Otherwise it looks up the feature source id
        /// of the layer named by SourceLayer in the current map. If that layer is not in the map,
        /// the original null or empty value is returned unchanged. It throws only when both
        /// SourceFeatureSource and SourceLayer are empty.
        /// </summary>
        private string _GetFeatureSource()
        {
            string featureSource = this.SourceFeatureSource;
            if (string.IsNullOrEmpty(featureSource))
            {
                if (!string.IsNullOrEmpty(this.SourceLayer))
                {
                    // Reads the map that is current when SubExecute runs, so the answer depends on
                    // which document is active at that moment.
                    Autodesk.Gis.Map.Platform.AcMapMap map = AcMapMap.GetCurrentMap();
                    OSGeo.MapGuide.MgLayerCollection layerCollection = map.GetLayers();
                    // Get the feature source of the source layer
                    if (layerCollection.Count > 0 && layerCollection.Contains(this.SourceLayer))
                    {
                        featureSource = layerCollection.GetItem(this.SourceLayer).FeatureSourceId;
                    }
                }
                else
                {
                    // Thrown from SubExecute before any tolerance conversion or file check takes
                    // place.
                    throw new Exception(LocalizedStrings.GetString("LayerFeatureClassAreEmpty"));
                }
            }
            return featureSource;
        }
        #endregion

        #region Initialize Activity
        #region Component Designer generated code

        /// <summary>
        /// Sets the activity name while CanModifyActivities is true, then turns modification off
        /// again before the constructor continues.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCode]
        private void InitializeComponent()
        {
            this.CanModifyActivities = true;
            this.Name = "Overlay";
            this.CanModifyActivities = false;
        }

        #endregion
        #endregion
    }
}
