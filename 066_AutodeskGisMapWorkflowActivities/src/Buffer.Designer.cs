using System;
using System.ComponentModel;
using System.Drawing;
using System.Collections.Generic;
using System.Text;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Compiler;
using System.Workflow.ComponentModel.Serialization;
using System.Workflow.Runtime;
using System.Workflow.Activities;
using System.Workflow.ComponentModel.Design;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.Geometry;
using OSGeo.MapGuide;
using Autodesk.Gis.Map.Workflow.ComponentModel.UITypeEditors;
using Autodesk.Gis.Map.Workflow.Activities.Properties;
using Autodesk.Gis.Map.Platform;

using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using System.Runtime.InteropServices;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// Workflow activity which creates a buffer around a Gis Layer
    /// </summary>
    [ToolboxItem(typeof(BufferToolboxItem))]
    [ToolboxBitmap(typeof(Buffer), "Resources.Buffer.ico")]
    [Description(@"Creates a buffer around a Gis layer")]
    public class Buffer : MapSequence
    {

        #region design time constructs
        [MapCategory("Required Input Parameters")]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [BindingRules(typeof(MgSelectionBase), "Selection Set")]
        [MapWorkflowDisplayNameAttribute("SelectionSet")]
        [MapWorkflowDescriptionAttribute("Selection")]
        [BindEditorProperty(false, false, true)]
        public MgSelectionBase Selection
        {
            get
            {
                return (MgSelectionBase)this.GetValue(SelectionProperty);
            }
            set
            {
                this.SetValue(SelectionProperty, value);
            }
        }

        [BindEditorProperty(true, false, true)]
        [MapWorkflowDescriptionAttribute("BufferDistance")]
        [MapCategory("Required Input Parameters")]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [BindingRules(typeof(double), "Double-Precision Digital")]
        public double Distance
        {
            get
            {
                return (double)this.GetValue(DistanceProperty);
            }
            set
            {
                this.SetValue(DistanceProperty, value);
            }
        }

        DistanceUnitType distanceUnitType;
        private bool promptForDistance;
        [MapCategory("Required Input Parameters")]
        [MapWorkflowDescriptionAttribute("PromptForDistance")]
        [MapWorkflowDisplayName("Label_PromptForDistance")]
        [Browsable(false)]
        public bool PromptForDistance
        {
            get { return promptForDistance; }
            set { promptForDistance = value; }
        }

        [MapCategory("Required Input Parameters")]
        [MapWorkflowDescriptionAttribute("DistanceUnit")]
        [MapWorkflowDisplayNameAttribute("Distance_Unit")]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public DistanceUnitType DistanceUnit
        {
            get { return distanceUnitType; }
            set { distanceUnitType = value; }
        }

        private string buffeFile;

        [Browsable(false)]
        [MapCategory("Required Input/Output Parameters")]
        [MapWorkflowDisplayNameAttribute("SaveToSDF")]
        [MapWorkflowOutputDisplayName("OutputFile")]
        [MapWorkflowDescriptionAttribute("BufferFile")]
        [FileUIEditorParametersAttribute("SDFFileFilter", "Save", true)]
        [Editor(typeof(FileUIEditor), typeof(UITypeEditor))]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string BufferFile
        {
            get { return buffeFile; }
            set { buffeFile = value; }
        }

        [MapCategory("OutputParameters")]
        [MapWorkflowOutputDisplayName("Layer")]
        [MapWorkflowDescriptionAttribute("NameOfTheBufferLayer")]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [ReadOnly(true)]
        [Bindable(true)]
        [BindingRules(typeof(String), "Layer")]
        public string BufferLayerName
        {
            get
            {
                return (string)this.GetValue(BufferLayerNameProperty); 
            }
            set
            {
                this.SetValue(BufferLayerNameProperty, value);
            }
        }


        MergeOptionType mergeOption;
        [Browsable(false)]
        [MapCategory("Required Input Parameters")]
        [MapWorkflowDisplayNameAttribute("MergeOption")]
        [MapWorkflowDescriptionAttribute("MergeOption")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public MergeOptionType MergeOption
        {
            get { return mergeOption; }
            set { mergeOption = value; }
        }


        #endregion
        public static DependencyProperty SelectionProperty = DependencyProperty.Register("Selection", typeof(MgSelectionBase), typeof(Buffer));
        public static DependencyProperty DistanceProperty = DependencyProperty.Register("Distance", typeof(double), typeof(Buffer));
        public static DependencyProperty BufferLayerNameProperty = DependencyProperty.Register("BufferLayerName", typeof(String), typeof(Buffer));

        /// <summary>
        /// Converts a value from one unit to another
        /// </summary>
        /// <param name="value">The value to convert</param>
        /// <param name="oldUnit">The unit the value is given in</param>
        /// <param name="newUnit">The unit to convert to</param>
        /// <param name="result">The converted value</param>
        [DllImport("acdb18.dll", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Auto)]
        public extern static void acutCvUnit(double value, String oldUnit, String newUnit, out double result);


        /// <summary>
        /// Creates a new instance of the Buffer class
        /// </summary>
        public Buffer()
        {
            this.InitializeComponent();

            this.Distance = 1;

            this.DistanceUnit = GetCurrentMapUnitType();

            this.MergeOption = MergeOptionType.None;
            promptForDistance = true;
            this.DisplayName = LocalizedStrings.GetString("CreateBuffer");
        }

        [System.Diagnostics.DebuggerNonUserCode]
        private void InitializeComponent()
        {
            this.CanModifyActivities = true;
            this.Name = "Buffer";
            this.CanModifyActivities = false;
        }


        /// <summary>
        /// Initializes validation for this activity
        /// </summary>
        protected override void InitializeValidation()
        {
            ActivityValidationItems items = new ActivityValidationItems();
            items.Items.Add(new ActivityValidationItem(Buffer.SelectionProperty.Name, typeof(MgSelectionBase), LocalizedStrings.GetString("SelectionSetNotSet")));
            items.Items.Add(new ActivityValidationItem("BufferFile", typeof(string), LocalizedStrings.GetString("FileNameNotSet")));

            this.validationInfo.RequiredProperties.Add(items);

            base.InitializeValidation();
        }

        /// <summary>
        /// Performs the creation of the Buffer
        /// </summary>
        /// <param name="executionContext">The activity execution context</param>
        protected override void SubExecute(ActivityExecutionContext executionContext)
        {
            Editor edit = Application.DocumentManager.MdiActiveDocument.Editor;
            if(this.Selection == null)
            {
                throw(new ApplicationException(LocalizedStrings.GetString("InvalidSelection")));
            }
           
            // We need to check the promptForDistance here as this is
            // set in the variable when user "Stops Editing" per Bug 7435
            if(promptForDistance)
            {
                PromptDistanceOptions prDisOptionsNew = new PromptDistanceOptions(LocalizedStrings.GetString("EnterBufferDistance"));
                prDisOptionsNew.DefaultValue = this.Distance;

                PromptDoubleResult pdr = edit.GetDistance(prDisOptionsNew);

                if(pdr.Status == PromptStatus.OK)
                {
                    this.Distance = pdr.Value;
                }
                else
                {
                    throw (new ApplicationException(LocalizedStrings.GetString("InvalidDistance")));
                }

                double result;
                // converting this unit from drawing unit to map unit
                acutCvUnit(this.Distance, GetCurrentMapUnitType().ToString(), this.DistanceUnit.ToString(), out result);
                this.Distance = result; // assign this distance the converted value

            }
            // We should also check if the buffer file name is not null or empty as the user is allowed to change this dynamically using the property browser
            if(string.IsNullOrEmpty(this.BufferFile))
            {
                throw (new ApplicationException(LocalizedStrings.GetString("FileNameNotSet")));
            }
            
            //Modified fix for Bug#9630.
            BufferFile = Environment.ExpandEnvironmentVariables(BufferFile);

            System.IO.FileInfo FileOut = new System.IO.FileInfo(BufferFile);
            this.BufferLayerName = System.IO.Path.GetFileNameWithoutExtension(FileOut.Name);
            BufferMgd.CreateBuffer.PerformBuffer(this.Selection, this.Distance, this.DistanceUnit, this.BufferLayerName, this.BufferFile, this.MergeOption);
        }

        /// <summary>
        /// Gets the list of right-click HelpVerbs for this Activity
        /// </summary>
        /// <returns>List of new verb collection for this activity</returns>
        public override List<ActivityDesignerVerb> GetVerbs()
        {
            List<ActivityDesignerVerb> newVerbCollection = base.GetVerbs();

            base.AddVerbsHelper(newVerbCollection, LocalizedStrings.GetString("ChangeLayerProperties"), typeof(ChangeGisLayerProperties), new System.EventHandler(this.OnChangeLayerProperties));
            base.AddVerbsHelper(newVerbCollection, LocalizedStrings.GetString("ChangeGISLayerSymbology"), typeof(ChangeGisLayerSymbology), new System.EventHandler(this.OnChangeLayerSymbology));
            base.AddVerbsHelper(newVerbCollection, LocalizedStrings.GetString("DescribeExistingLayer"), typeof(DescribeExistingLayer), new System.EventHandler(this.OnDescribeExistingLayer));
            base.AddVerbsHelper(newVerbCollection, LocalizedStrings.GetString("PerformAnOverlay"), typeof(Overlay), new System.EventHandler(this.OnPerformAnOverlay));
            base.AddVerbsHelper(newVerbCollection, LocalizedStrings.GetString("RemoveGisLayer"), typeof(RemoveGisLayer), new System.EventHandler(this.OnRemoveGisLayer));
            base.AddVerbsHelper(newVerbCollection, LocalizedStrings.GetString("SaveLayerFile"), typeof(SaveLayer), new System.EventHandler(this.OnSaveLayerFile));
            base.AddVerbsHelper(newVerbCollection, LocalizedStrings.GetString("ZoomToExtent"), typeof(ZoomToExtents), new System.EventHandler(this.OnZoomToExtents));

            return newVerbCollection;
        }
        #region The following handlers help to implement the verbs under "Related activity" context menu option
        /// <summary>
        /// Event handler for ChangeLayerProperties Verb 
        /// </summary>
        private void OnChangeLayerProperties(object sender, EventArgs e)
        {
            base.AddAndBindMapActivity<ChangeGisLayerProperties>(LocalizedStrings.GetString("ChangeLayerProperties"), BufferLayerNameProperty.ToString(), ChangeGisLayerProperties.LayerProperty);
        }


        /// <summary>
        /// Event handler for ChangeLayerSymbology Verb 
        /// </summary>
        private void OnChangeLayerSymbology(object sender, EventArgs e)
        {
            base.AddAndBindMapActivity<ChangeGisLayerSymbology>(LocalizedStrings.GetString("ChangeGISLayerSymbology"), BufferLayerNameProperty.ToString(), ChangeGisLayerSymbology.LayerProperty);
        }


        /// <summary>
        /// Event handler for Describe Existing Layer Verb 
        /// </summary>
        private void OnDescribeExistingLayer(object sender, EventArgs e)
        {
            base.AddAndBindMapActivity<DescribeExistingLayer>(LocalizedStrings.GetString("DescribeExistingLayer"), BufferLayerNameProperty.ToString(), DescribeExistingLayer.LayerProperty);
        }

        /// <summary>
        /// Event handler for PerformAnOverlay Verb 
        /// </summary>
        private void OnPerformAnOverlay(object sender, EventArgs e)
        {
            base.AddAndBindMapActivity<Overlay>(LocalizedStrings.GetString("PerformAnOverlay"), BufferLayerNameProperty.ToString(), null);
        }


        /// <summary>
        /// Event handler for RemoveGisLayer Verb 
        /// </summary>
        private void OnRemoveGisLayer(object sender, EventArgs e)
        {
            base.AddAndBindMapActivity<RemoveGisLayer>(LocalizedStrings.GetString("RemoveGisLayer"), BufferLayerNameProperty.ToString(), RemoveGisLayer.LayerNameProperty);
        }

        /// <summary>
        /// Event handler for SaveLayerFile Verb 
        /// </summary>
        private void OnSaveLayerFile(object sender, EventArgs e)
        {
            base.AddAndBindMapActivity<SaveLayer>(LocalizedStrings.GetString("SaveLayerFile"), BufferLayerNameProperty.ToString(), SaveLayer.LayerProperty);
        }

        /// <summary>
        /// Event handler for ZoomToExtents Verb 
        /// </summary>
        private void OnZoomToExtents(object sender, EventArgs e)
        {
            ZoomToExtents zoomToExtentActivity = base.AddAndBindMapActivity<ZoomToExtents>(LocalizedStrings.GetString("ZoomToExtent"), BufferLayerNameProperty.ToString(), ZoomToExtents.LayerProperty);
            zoomToExtentActivity.ExtentTarget = ZoomToExtents.ExtentTargets.Layer;
        }

        #endregion
        internal static DistanceUnitType GetCurrentMapUnitType()
        {
            if (Application.DocumentManager.Count > 0)
            {
                try
                {
                    string SR = Autodesk.Gis.Map.Platform.AcMapMap.GetCurrentMap().GetMapSRS();
                    MgCoordinateSystemFactory csFact = new MgCoordinateSystemFactory();
                    MgCoordinateSystem mgCS = csFact.Create(SR);
                    int units = mgCS.GetUnitCode();
                    return GetUnitTypesFromUnitCode(units);
                }
                catch (System.Exception)
                {
                    // If at all above fails take feet by default as feet is the unit most used.
                }
            }
            return DistanceUnitType.feet;
        }
        internal static DistanceUnitType GetUnitTypesFromUnitCode(int unitCode)
        {
            switch (unitCode)
            {
                case 7:
                    return DistanceUnitType.centimeters;
                case 3:
                    return DistanceUnitType.inches;
                case 2:
                    return DistanceUnitType.feet;
                case 1:
                    return DistanceUnitType.meters;
                case 9:
                    return DistanceUnitType.yards;
                case 11:
                    return DistanceUnitType.miles;
                default:
                    return DistanceUnitType.feet;
            }
        }
    }
}
