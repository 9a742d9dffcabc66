/*
 * Imports a layer definition file into the current map as a workflow step and publishes the
 * imported layer's name for later steps. At run time SubExecute expands environment variables in
 * FileName, checks that the file exists, imports it while the active document is locked, and
 * stores the resulting layer name in LoadedLayer. At design time GetVerbs offers follow-on
 * activities, and each verb handler adds one and binds its layer input to LoadedLayer, so the
 * chain reads the name this step produced. The two dependency properties hold all state that is
 * bound between steps.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;
using System.Workflow.Activities;

using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;

using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Platform;

using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// The designer and toolbox item attributes decide how the activity is drawn and how it is
    /// labelled when dragged from the toolbox.
    /// </summary>
    [Designer(typeof(DefaultMapActivityDesigner), typeof(IDesigner))]
    [ToolboxItem(typeof(LoadLayerFileToolboxItem))]
    [Description("Create a layer from .LAYER file")]
    [ToolboxBitmap(typeof(LoadLayerFile), "Resources.LoadLayer.ico")]
    public class LoadLayerFile : MapSequence
    {
        /// <summary>
        /// Dependency property representing FileName
        /// </summary>
        public static DependencyProperty FileNameProperty = DependencyProperty.Register("FileName", typeof(object), typeof(LoadLayerFile));

        /// <summary>
        /// Dependency property representing LoadedLayer
        /// </summary>
        public static DependencyProperty LoadedLayerProperty = DependencyProperty.Register("LoadedLayer", typeof(String), typeof(LoadLayerFile));

        /// <summary>
        /// The name of the .Layer file.
        /// </summary>
        /// <value>Name of the .Layer file</value>
        [FileUIEditorParameters("LayerFileFormatFilter", "SelectLayerFile", false)]
        [MapCategory("Required Input Parameters")]
        [MapWorkflowDisplayName("FileName")]
        [MapWorkflowDescription("PathToTheLayerFile")]
        [BindingRules(typeof(object), ".Layer File Name")]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [BindEditorProperty(true, true, true)]
        public object FileName
        {
            get
            {
                // Returns the stored value without conversion; it only becomes a path when
                // SubExecute calls ToString on it.
                return base.GetValue(FileNameProperty);
            }

            set
            {
                base.SetValue(FileNameProperty, value);
            }
        }

        /// <summary>
        /// The layer name to be returned.
        /// </summary>
        /// <value>The layer name read from the .Layer file.</value>
        [MapCategory("OutputParameters")]
        [MapWorkflowOutputDisplayName("Layer")]
        [MapWorkflowDescription("ImportedLayerName")]
        [Browsable(false)]
        [ReadOnly(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [BindingRules(typeof(string), "Layer")]
        public string LoadedLayer
        {
            get
            {
                // The as cast yields null rather than throwing if the stored value is not a
                // string, for example before any import has run.
                return base.GetValue(LoadedLayerProperty) as string;
            }

            set
            {
                // Written by SubExecute after a successful import; later activities bound to this
                // property read the value set here.
                base.SetValue(LoadedLayerProperty, value);
            }
        }

        /// <summary>
        /// Initializes a new instance of the LoadLayerFile class.
        /// </summary>
        public LoadLayerFile()
        {
            // InitializeComponent sets Name, and the localized DisplayName is applied afterwards
            // so the designer shows the translated title.
            InitializeComponent();
            this.DisplayName = LocalizedStrings.GetString("LoadLayerFile");
        }

        [DebuggerNonUserCode]
        private void InitializeComponent()
        {
            this.CanModifyActivities = true;
            this.Name = "LoadLayerFile";
            this.CanModifyActivities = false;
        }

        /// <summary>
        /// Performs some validation information initialization.
        /// </summary>
        protected override void InitializeValidation()
        {
            // Declares FileName as a required input with a localized message when it is unset.
            ActivityValidationItems requiredProperties = new ActivityValidationItems();
            requiredProperties.Items.Add(new ActivityValidationItem("FileName", typeof(string), LocalizedStrings.GetString("LayerFileNameNotSet")));
            this.validationInfo.RequiredProperties.Add(requiredProperties);
            // The base call comes after the item is added, so the base validation setup runs with
            // this activity's requirement already registered.
            base.InitializeValidation();
        }

        /// <summary>
        /// Executes the step on the designated context, asynchronously.
        /// </summary>
        /// <param name="executionContext">
        /// Base activity execution context. The derived classes override the Execute method and receive specialized context.
        /// </param>
        /// <exception cref="FileNotFoundException">File specified can not be found.</exception>
        protected override void SubExecute(ActivityExecutionContext executionContext)
        {
            // FileName is typed object so it can be bound to values of different types; its string
            // form is taken as the path.
            String file = FileName.ToString();
            // Expands tokens such as %TEMP%, so "%TEMP%\roads.layer" becomes the full temporary
            // folder path before the existence check.
            file = Environment.ExpandEnvironmentVariables(file);
            // The check happens before the document is locked, so a missing file fails early with
            // the expanded path quoted in the message.
            if (!File.Exists(file))
            {
                throw new FileNotFoundException(String.Format(LocalizedStrings.GetString("FileDoesntExistText"), "\"" + file + "\""));
            }

            // Importing modifies the map, so the active document is locked; the using block
            // releases the lock even if ImportLayer throws.
            using (Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.LockDocument())
            {
                MgLayerBase mgNewMapLayer = AcMapMap.GetCurrentMap().ImportLayer(file);
                // When ImportLayer returns null, LoadedLayer is left unchanged and no error is
                // raised.
                if (mgNewMapLayer != null)
                {
                    LoadedLayer = mgNewMapLayer.Name;
                }
            }
            // Runs after the lock is released and passes the active drawing window's handle to
            // WindowHelper.SetFocus.
            WindowHelper.SetFocus(Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Window.Handle);
        }

        /// <summary>
        /// Contributes verbs for the ActivityDesigner.
        /// </summary>
        /// <returns>Queryable list of verbs for designer.</returns>
        public override List<ActivityDesignerVerb> GetVerbs()
        {
            // Each AddVerbsHelper call pairs a localized caption and an activity type with the
            // handler that inserts that activity.
            List<ActivityDesignerVerb> verbs = base.GetVerbs();
            base.AddVerbsHelper(verbs,
                LocalizedStrings.GetString("ChangeLayerProperties"),
                typeof(ChangeGisLayerProperties),
                OnChangeLayerProperties);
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
            // The list holds the base verbs followed by seven layer-related verbs, in the order
            // added above.
            return verbs;
        }

        /// <summary>
        /// Change Gis Layer Properties.
        /// </summary>
        private void OnChangeLayerProperties(object sender, EventArgs e)
        {
            // The second argument names LoadedLayer as the binding source, and the third is the
            // property on the new activity that receives the layer name.
            base.AddAndBindMapActivity<ChangeGisLayerProperties>(LocalizedStrings.GetString("ChangeLayerProperties"), LoadedLayerProperty.ToString(), ChangeGisLayerProperties.LayerProperty);
        }

        /// <summary>
        /// Change Gis Layer Symbology.
        /// </summary>
        private void OnChangeLayerSymbology(object sender, EventArgs e)
        {
            base.AddAndBindMapActivity<ChangeGisLayerSymbology>(LocalizedStrings.GetString("ChangeGISLayerSymbology"), LoadedLayerProperty.ToString(), ChangeGisLayerSymbology.LayerProperty);
        }

        /// <summary>
        /// Descibe Existing Layer.
        /// </summary>
        private void OnDescribeExistingLayer(object sender, EventArgs e)
        {
            base.AddAndBindMapActivity<DescribeExistingLayer>(LocalizedStrings.GetString("DescribeExistingLayer"), LoadedLayerProperty.ToString(), DescribeExistingLayer.LayerProperty);
        }

        /// <summary>
        /// Perform An Overlay.
        /// </summary>
        private void OnPerformAnOverlay(object sender, EventArgs e)
        {
            // No target property is given here, so the layer name is not bound to a named input on
            // the new Overlay activity.
            base.AddAndBindMapActivity<Overlay>(LocalizedStrings.GetString("PerformAnOverlay"), LoadedLayerProperty.ToString(), null);
        }

        /// <summary>
        /// Remove Gis Layer.
        /// </summary>
        private void OnRemoveGisLayer(object sender, EventArgs e)
        {
            // The remove activity receives the name through its LayerNameProperty rather than a
            // LayerProperty.
            base.AddAndBindMapActivity<RemoveGisLayer>(LocalizedStrings.GetString("RemoveGisLayer"), LoadedLayerProperty.ToString(), RemoveGisLayer.LayerNameProperty);
        }
       
        /// <summary>
        /// Save Layer File.
        /// </summary>
        private void OnSaveLayerFile(object sender, EventArgs e)
        {
            base.AddAndBindMapActivity<SaveLayer>(LocalizedStrings.GetString("SaveLayerFile"), LoadedLayerProperty.ToString(), SaveLayer.LayerProperty);
        }

        /// <summary>
        /// Zoom To Extent.
        /// </summary>
        private void OnZoomToExtents(object sender, EventArgs e)
        {
            // The new activity's layer input is bound to LoadedLayer like the others.
            ZoomToExtents ze = base.AddAndBindMapActivity<ZoomToExtents>(LocalizedStrings.GetString("ZoomToExtent"), LoadedLayerProperty.ToString(), ZoomToExtents.LayerProperty);
            // Sets the zoom target to the layer, so the zoom uses the bound layer's extent rather
            // than another target.
            ze.ExtentTarget = ZoomToExtents.ExtentTargets.Layer;
        }

        private void OnZoomCommandEnded(object sender, ExternalDataEventArgs e)
        {
        }

        private void OnlyOneLayerExistsInMap(object sender, ConditionalEventArgs e)
        {
            // Sets the condition to true exactly when the current map holds a single layer; with
            // zero or two or more layers it is false.
            e.Result = (1 == AcMapMap.GetCurrentMap().GetLayers().Count);
        }

        private void PostRegen(object sender, EventArgs e)
        {
            // Queues the regen command string on the active document rather than running it
            // synchronously inside this handler.
            Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.SendStringToExecute("_regen", false, false, true);
        }

        private void RegenEnded(object sender, ExternalDataEventArgs e)
        {
        }
    }
}
