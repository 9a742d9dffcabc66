/*
 * Deletes a feature source from the library repository together with the layers of the current map
 * that draw from it. SubExecute checks Id, turns it into a resource identifier and hands it to the
 * AutoCAD command service, which runs execute with it; without that service nothing happens.
 * execute removes the matching layers first and then deletes the resource if it still exists.
 */
using System;
using System.Collections.Generic;
using System.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.Services;
using System.Drawing;
using System.Drawing.Design;
using Autodesk.Gis.Map.Platform.Utils;
using Autodesk.Gis.Map.Platform;
using System.ComponentModel;
using System.Windows.Forms;
using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    [Description("Removes an Fdo connection")]
    [ToolboxItem(typeof(RemoveConnectionToolboxItem))]
    [ToolboxBitmap(typeof(RemoveConnection), "Resources.RemoveConnection.ico")]
    public class RemoveConnection : MapSequence
    {
        #region Methods

        #region Construction

        [System.Diagnostics.DebuggerNonUserCode]
        private void InitializeComponent()
        {
            this.CanModifyActivities = true;
            this.Name = "RemoveConnection";
            this.CanModifyActivities = false;
        }

        #endregion

        #region Constructors
        public RemoveConnection()
        {
            InitializeComponent();
            this.DisplayName = LocalizedStrings.GetString("RemoveConnection");
        }
        #endregion

        protected override void InitializeValidation()
        {
            ActivityValidationItems avi = new ActivityValidationItems();
            // Marks Id as required, with the same ConnectionIdNotSet message that SubExecute
            // throws for an empty Id.
            avi.Items.Add(new ActivityValidationItem("Id", typeof(string), LocalizedStrings.GetString("ConnectionIdNotSet")));
            this.validationInfo.RequiredProperties.Add(avi);

            base.InitializeValidation();
        }

        protected override void SubExecute(ActivityExecutionContext executionContext)
        {
            if (string.IsNullOrEmpty(Id))
            {
                throw new ApplicationException(LocalizedStrings.GetString("ConnectionIdNotSet"));
            }

            MgResourceIdentifier resId = null;
            resId = new MgResourceIdentifier(Id);
            // The work is routed through IAutoCADCommandService rather than done here, so a
            // missing service silently skips the removal.
            IAutoCADCommandService service = executionContext.GetService<IAutoCADCommandService>();
            if (service != null)
            {
                service.ExecuteInAutoCAD(execute, resId);
            }
        }

        private void execute(object data)
        {
            // The data argument is the MgResourceIdentifier built in SubExecute.
            MgResourceIdentifier resId = data as MgResourceIdentifier;
            MgLayerCollection layerCol = AcMapMap.GetCurrentMap().GetLayers();
            // The layers are copied to an array first so that removing from the live collection
            // does not disturb the loop.
            MgLayerBase[] layers = new MgLayerBase[layerCol.Count];
            layerCol.CopyTo(layers, 0);
            foreach (var layer in layers)
            {
                try
                {
                    var doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
                    // The document is locked once per layer, and the lock is released before the
                    // next layer.
                    using (doc.LockDocument())
                    {
                        //get layers whose featuresouce is the connection, remove those layers
                        if (layer.GetFeatureSourceId() == resId.ToString())
                        {
                            // The match compares the layer's feature source ID string with the
                            // full text of the identifier, so both must name the same resource ID.
                            AcMapMap.GetCurrentMap().GetLayers().Remove(layer);
                        }
                    }
                }
                catch (Exception exp)
                {
                    // A failure on one layer is reported in a message box, and the loop moves on
                    // to the remaining layers.
                    MessageBox.Show(exp.Message);
                }
            }
            //delete connection if it exists in the tree view
            if (Util.ResourceService.ResourceExists(resId))
            {
                // Deletion runs after the layer loop, whether or not each removal succeeded.
                Util.ResourceService.DeleteResource(resId);
            }
        }
        #endregion


        #region properties

        #region Id
        /// <summary>
        /// Id holds the full resource ID of the feature source, such as one listed by
        /// DescribeExistingConnections.
        /// </summary>
        public static System.Workflow.ComponentModel.DependencyProperty IdProperty = System.Workflow.ComponentModel.DependencyProperty.Register("Id", typeof(string), typeof(RemoveConnection));

        [MapWorkflowDisplayName("Label_ConnectionId")]
        [MapCategory("Required Input Parameters")]
        [MapWorkflowDescription("ConnectionId")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [BindEditorProperty(false, false, true)]
        [BrowsableAttribute(false)]
        [BindingRules(typeof(string), new string[] { "Connection ID" })]
        public string Id
        {
            get
            {
                return ((string)(this.GetValue(IdProperty)));
            }
            set
            {
                this.SetValue(IdProperty, value);
            }
        }
        #endregion

        #endregion
    }
}
