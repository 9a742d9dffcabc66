using System;
using System.Diagnostics;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Compiler;
using System.Workflow.ComponentModel.Serialization;
using System.Workflow.ComponentModel.Design;
using System.Workflow.Runtime;
using System.Workflow.Activities;
using System.Drawing;
using System.Drawing.Design;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.IO;
using System.Text;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.Gis.Map.Platform;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.Services.Utilities;
using UITypeEditor = Autodesk.Gis.Map.Workflow.ComponentModel.UITypeEditors.UITypeEditor;
using Autodesk.Gis.Map.Workflow.ComponentModel.UITypeEditors;
using Autodesk.AutoCAD.DatabaseServices;
using System.Security.Permissions;
using System.Resources;

using OSGeo.MapGuide;
#pragma warning disable 1591 // disable not documented warnings..
namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// This activity saves a layer to a file in xml format.
    /// </summary>
    [Description("Saves a layer in a .LAYER file")]
    [ToolboxItem(typeof(SaveLayerToolboxItem))]
    [ToolboxBitmap(typeof(AddGisLayer), "Resources.save_feature_layer.ico")]
    public class SaveLayer : MapSequence
    {
        public static DependencyProperty MapProperty = DependencyProperty.Register("Map", typeof(System.String), typeof(SaveLayer));
        public static DependencyProperty LayerProperty = DependencyProperty.Register("Layer", typeof(System.String), typeof(SaveLayer));
        public static DependencyProperty LayerFileProperty = DependencyProperty.Register("LayerFile", typeof(System.String), typeof(SaveLayer));

        /// <summary>
        /// The constructor of the activity class
        /// </summary>
        public SaveLayer(): base()
        {
            InitializeComponent();

            this.DisplayName = LocalizedStrings.GetString("SaveLayerFile");
        }
        /// <summary>
        /// Initializes the activity with the service provider when it's bound to the host
        /// </summary>
        /// <param name="provider"> Defines a mechanism for retrieving a service object; that is, an object that provides custom support to other objects.</param>
        protected override void Initialize(IServiceProvider provider)
        {
            base.Initialize(provider);
        }

        /// <summary>
        /// Gets/sets the Activity argument of the logic: The name of the map from which the layer will be saved.
        /// If this activity is executed in model, the default value of this parameter is set to the name of the current map.
        /// </summary>
        [MapWorkflowDisplayName("Map")]
        [MapWorkflowDescription("Map")]
        [MapCategory("Required Input Parameters")]
        [BindingRules(typeof(System.String), "Map")]
        [BindEditorProperty(true, false, true)]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string Map
        {
            get 
            {
                // On an empty value the getter stores the current map's name. Reading Map
                // therefore changes state, and it stays null when no document is open.
                if (string.IsNullOrEmpty((String)GetValue(SaveLayer.MapProperty)))
                {
                    string strMap = null;
                    // Without an open document there is no current map to ask.
                    if (Application.DocumentManager.Count > 0)
                    {
                        AcMapMap currentMap = AcMapMap.GetCurrentMap();
                        strMap = currentMap.Name;
                    }
                    SetValue(SaveLayer.MapProperty, strMap);
                }
                return ((System.String)(GetValue(SaveLayer.MapProperty))); 
            }
            set { SetValue(SaveLayer.MapProperty, value); }
        }
        
        /// <summary>
        /// Gets/sets the Activity argument of the logic: The name of the layer which will be saved to a file
        /// </summary>
        [BindingRules(typeof(System.String), "Layer")]
        [MapWorkflowDisplayName("LayerName")]
        [MapCategory("Required Input Parameters")]
        [BindEditorProperty(true, false, true)]
        [MapWorkflowDescription("Layer")]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string Layer
        {
            get
            {
                return ((System.String)(GetValue(SaveLayer.LayerProperty)));
            }
            set { SetValue(SaveLayer.LayerProperty, value); }
        }


        private string outputDirectory = string.Empty;

        /// <summary>
        /// Gets/sets the  Activity argument of the logic: The  outputDirectory where the layer file will be saved to
        /// </summary>
        [MapWorkflowDescription("PathToSaveLayerFile")]
        [MapWorkflowDisplayName("OutputDirectory")]
        [MapCategory("Required Input Parameters")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(false)]
        [Editor(typeof(FolderUIEditor), typeof(UITypeEditor))]
        public string OutputDirectory
        {
            get
            {
                return outputDirectory;
            }
            set
            {
                outputDirectory = value;
            }
        }

        /// <summary>
        /// Gets/sets the  Activity argument of the logic: The complete path(including the file name) of the file to which the layer was saved
        /// </summary>
        [MapWorkflowDescription("SavedLayer")]
        [BindingRules(typeof(String), ".Layer File Name")]
        [MapCategory("OutputParameters")]
        [MapWorkflowDisplayName("SavedLayer")]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string LayerFile
        {
            get
            {
                return GetValue(SaveLayer.LayerFileProperty) as String;
            }
            set
            {
                SetValue(SaveLayer.LayerFileProperty, value);
            }
        }

        /// <summary>
        /// Initialize the requirement of the activity's validation procedure
        /// </summary>
        /// <see cref="Autodesk.Gis.Map.Workflow.ComponentModel.MapSequence"/>
        protected override void InitializeValidation()
        {
            ActivityValidationItems reqProperties = new ActivityValidationItems();
            reqProperties.Items.Add(new ActivityValidationItem("Layer", typeof(String), LocalizedStrings.GetString("LayerNameNotSet")));
            reqProperties.Items.Add(new ActivityValidationItem("OutputDirectory", typeof(String), LocalizedStrings.GetString("DirectoryNotSet")));

            validationInfo.RequiredProperties.Add(reqProperties);

            base.InitializeValidation();
        }

        /// <summary>
        /// The main entry of the activity class
        /// </summary>
        /// <param name="executionContext"> The <see cref="System.Workflow.ComponentModel.ActivityExecutionContext"/>.
        /// </param>
        protected override void SubExecute(ActivityExecutionContext executionContext)
        {
            // executes the fundamental activity behavior
            base.SubExecute(executionContext);
            

            // Checks the backing field directly; OutputDirectory is a plain field, not a
            // dependency property.
            if (string.IsNullOrEmpty(outputDirectory))
            {
                //Validate the output directory
                throw new ApplicationException(LocalizedStrings.GetString("DirectoryToSaveLayerFileNotSet"));
            }

            // Then expand and check the complete path:
            string expandedFullPath = System.Environment.ExpandEnvironmentVariables(outputDirectory);
            // Environment variables such as %TEMP% are expanded before the existence check, so the
            // stored value may hold them.
            DirectoryInfo dirInfo = new DirectoryInfo(expandedFullPath);

            //check if this directory exists. If it doesn't, raise an exception:
            if (!dirInfo.Exists)
                throw new ApplicationException(LocalizedStrings.GetString("DirectoryToSaveLayerFileNotExist"));

            //validate the layer property:
            if (string.IsNullOrEmpty(Layer))
                throw new ApplicationException(LocalizedStrings.GetString("LayerNameNotSet"));

            string mapName = Map;
            // The getter already fills in an empty Map, so this only runs if no document was open
            // at that point.
            if (string.IsNullOrEmpty(Map))
            {
                AcMapMap currentMap = AcMapMap.GetCurrentMap();
                mapName = currentMap.Name;
            }

            // Maps are looked up in the working database, which need not be the current map chosen
            // above.
            AcMapMapManagementService mms = AcMapMapManagementService.GetInstance(HostApplicationServices.WorkingDatabase);
            AcMapMapCollection maps = mms.GetMaps();

            //validate the map name:
            if (!maps.Contains(mapName))
                throw new ApplicationException(LocalizedStrings.GetString("MapDoesNotExist"));

            AcMapMap map = maps.GetItem(mapName) as AcMapMap;

            MgLayerCollection layers = map.GetLayers();
            //validate the layer name:
            if (!layers.Contains(Layer))
                throw new ApplicationException(LocalizedStrings.GetString("LayerNotExist"));
            
            //Save the layer
            MgLayerBase layer = layers.GetItem(Layer);

            // The file is named after the layer's own Name plus ".layer". Directory C:\out and
            // layer Roads give C:\out\Roads.layer. An existing file of that name is passed
            // straight to SaveLayer.
            LayerFile = expandedFullPath + @"\" + layer.Name + @".layer";
            
            // The trace lines around the save show in the log whether SaveLayer returned.
            WriteTrace("Saving layer " + Layer + "...");
            map.SaveLayer(layer, LayerFile);
            WriteTrace("Saved layer " + Layer + "...");
        
        }

        #region Component Designer generated code
        [DebuggerNonUserCode]
        private void InitializeComponent()
        {
            this.Name = "SaveLayer";
        }
        #endregion

    }
}
#pragma warning restore 1591 // restore warnings
