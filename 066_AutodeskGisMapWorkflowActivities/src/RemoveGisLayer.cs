/*
 * Removes a named layer from the current map as a workflow step. Validation requires LayerName. At
 * run time, when the activity is a child of a ReplicatorActivity, the name is replaced by this
 * instance's child data item. SubExecute checks that the map contains the layer and hands the
 * removal to the AutoCAD command service, which calls execute while the active document is locked.
 * Errors during removal are shown in a message box instead of being thrown. An empty name fails
 * the activity with an exception.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Workflow.Activities;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Compiler;
using System.Workflow.ComponentModel.Design;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;
using Autodesk.Gis.Map.ObjectData;
using OSGeo.MapGuide;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.Services;
using acmm = Autodesk.Gis.Map.Platform.AcMapMap;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// This MapSequence removes the named layer from the current map.
    /// </summary>
    [Description("Removes a Gis layer")]
    [ToolboxItem(typeof(RemoveGisLayerToolboxItem))]
    [ToolboxBitmap(typeof(RemoveGisLayer), "Resources.RemoveGisLayer.ico")]
    public class RemoveGisLayer : MapSequence
    {
        #region Contructors

        /// <summary>
        /// Initializes a new instance of the RemoveGisLayer class.
        /// </summary>
        public RemoveGisLayer():base()
        {
            InitializeComponent();
            this.DisplayName = LocalizedStrings.GetString("RemoveGisLayer");
        }

        #endregion

        #region Dependencies Properties
        /// <summary>
        /// The dependency property LayerNameProperty.
        /// </summary>
        public static DependencyProperty LayerNameProperty =
                DependencyProperty.Register("LayerName", typeof(string), typeof(RemoveGisLayer));

        /// <summary>
        /// Gets or sets the LayerName Property which takes a string value.
        /// </summary>
        [Browsable(false)]
        [MapWorkflowDisplayName("LayerName")]
        [MapWorkflowDescription("NameofTheLayer")]
        [MapCategory("Required Input Parameters")]
        [BindingRules(typeof(string), "Layer")]
        [BindEditorProperty(true, false, true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string LayerName
        {
            get
            {
                // The name is stored in a dependency property, so a workflow binding can supply it
                // as well as a literal value.
                return ((string)(base.GetValue(RemoveGisLayer.LayerNameProperty)));
            }
            set
            {
                base.SetValue(RemoveGisLayer.LayerNameProperty, value);
            }
        }
        #endregion

        #region Designer generated code

        [System.Diagnostics.DebuggerNonUserCode]
        private void InitializeComponent()
        {
            this.CanModifyActivities = true;
            this.Name = "RemoveGisLayer";
            this.CanModifyActivities = false;
        }

        #endregion

        #region SubActivity
        #region Setup Validation
        /// <summary>
        /// Setup the basic property validation rules
        /// </summary>
        protected override void InitializeValidation()
        {
            // Adds one required-input rule: LayerName must be set, and the localized
            // LayerNameNotSet text is the validation message.
            ActivityValidationItems ruleList1 = new ActivityValidationItems();

            // Category : Required Input Parameters 
            //          : Layer Name is Required
            ruleList1.Items.Add(new ActivityValidationItem("LayerName", typeof(string), LocalizedStrings.GetString("LayerNameNotSet")));
            validationInfo.RequiredProperties.Add(ruleList1);

            // Call the Base class for validation.
            base.InitializeValidation();
        }
        #endregion


        protected override void OnActivityExecutionContextLoad(IServiceProvider provider)
        {
            base.OnActivityExecutionContextLoad(provider);
        }

        /// <summary>
        /// Execute Function
        /// </summary>
        /// <param name="data"></param>
        private void execute(object data)
        {
            // The layer collection is fetched before the try block, so a failure to get the
            // current map is not caught by the handler below.
            MgLayerCollection layers = (acmm.GetCurrentMap() as MgMapBase).GetLayers();
            try
            {
                Document doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
                // The layer is removed while the active document is locked; the using block
                // releases the lock even when removal throws.
                using (doc.LockDocument())
                {
                    MgLayerBase targetLayer = layers.GetItem(LayerName);
                    if (targetLayer != null)
                        layers.Remove(targetLayer);
                }
            }
            catch (System.Exception ex)
            {
                // Any removal error is reported to the user and is not rethrown, so the workflow
                // continues.
                MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// Removes the layer from the current map
        /// through the AutoCAD command service.
        /// </summary>
        /// <param name="executionContext"></param>
        protected override void SubExecute(ActivityExecutionContext executionContext)
        {
            // Inside a replicator, the running child's own data item overrides LayerName; a
            // non-string item sets it to null.
            if (this.Parent is ReplicatorActivity)
            {
                ReplicatorActivity replicator = this.Parent as ReplicatorActivity;
                // With no initial child data, the replicator does not change LayerName.
                if (replicator.InitialChildData.Count > 0)
                {
                    // In parallel execution the index is this instance's position among the
                    // replicator's dynamic activities; otherwise it is the replicator's current
                    // index. For example, the third of three parallel children gets index 2 and
                    // takes CurrentChildData[2]. An index out of range leaves LayerName unchanged.
                    int index = replicator.ExecutionType == ExecutionType.Parallel ? new List<Activity>(replicator.DynamicActivities).IndexOf(this) : replicator.CurrentIndex;
                    if (index >= 0 && index < replicator.CurrentChildData.Count)
                        LayerName = replicator.CurrentChildData[index] as string;
                }
            }

            MgLayerCollection layers = (acmm.GetCurrentMap() as MgMapBase).GetLayers();
            // A name that is not in the map is skipped without an error, and nothing is removed.
            if (!string.IsNullOrEmpty(LayerName) && layers.Contains(LayerName))
            {
                IAutoCADCommandService commandSvc = executionContext.GetService<IAutoCADCommandService>();
                // If the command service is not available, the layer is not removed and no error
                // is raised.
                if (commandSvc != null)
                    commandSvc.ExecuteInAutoCAD(execute, null);
            }

            // This check runs after the lookup, so only an empty name fails the activity; a
            // non-empty name that is missing from the map passes.
            if (string.IsNullOrEmpty(LayerName))
                throw new ApplicationException(LocalizedStrings.GetString("LayerNameNotSet"));
        }
        #endregion
    }
}
