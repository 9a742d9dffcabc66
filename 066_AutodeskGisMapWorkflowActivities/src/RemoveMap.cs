/*
 * Defines a workflow activity that removes a named map from the active AutoCAD document's map
 * collection. The name comes from the Map property or from a replicator data item. SubExecute
 * throws when the name is empty or no map of that name exists. Removal happens directly inside a
 * document lock, with trace lines written before and after it.
 */
namespace Autodesk.Gis.Map.Workflow.Activities
{
    using System;
    using System.Workflow.ComponentModel;
    using System.ComponentModel;
    using System.Windows.Markup;
    using System.Workflow.ComponentModel.Compiler;
    using System.Workflow.Runtime;
    using System.Workflow.Activities;

    using Autodesk.Gis.Map.Workflow.Resource;
    using Autodesk.AutoCAD.ApplicationServices;
    using Autodesk.Gis.Map.Platform;
    using Autodesk.Gis.Map.Workflow.ComponentModel;
    using Autodesk.Gis.Map.Workflow.Services;
    using Autodesk.Gis.Map.Platform.Utils;
    using OSGeo.MapGuide;


    [global::System.Drawing.ToolboxBitmap(typeof(RemoveMap), "Resources.remove_map.ico")]
    [ToolboxItem(typeof(RemoveMapToolboxItem))]
    [Description("Removes a map")]
    public class RemoveMap : MapSequence
    {
        /// <summary>
        /// Backed by MapProperty and hidden from the standard property grid, so it is edited
        /// through the bind editor declared by the attributes.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [MapWorkflowDisplayName("Map")]
        [MapWorkflowDescription("Map")]
        [Browsable(false)]
        [BindEditorProperty(true, false, true)]
		[BindingRules(typeof(string), "Map")]
        [MapCategory("Required Input Parameters")]
        public string Map
        {
            get
            {
                return (string)GetValue(MapProperty);
            }
            set
            {
                SetValue(MapProperty, value);
            }
        }
        public static DependencyProperty MapProperty = DependencyProperty.Register("Map", typeof(string), typeof(RemoveMap));

        #region Constructor

        public RemoveMap()
        {
            InitializeComponent();
            DisplayName = LocalizedStrings.GetString("RemoveMap");
        }

        #endregion

        #region Protected Methods

        protected override void InitializeValidation()
        {
            ActivityValidationItems requiredItems = new ActivityValidationItems();
            // Map is registered as a required string whose absence reports the MapNameNotSet
            // message.
            requiredItems.Items.Add(new ActivityValidationItem("Map", typeof(string), LocalizedStrings.GetString("MapNameNotSet")));
            validationInfo.RequiredProperties.Add(requiredItems);
            base.InitializeValidation();
        }

        /// <summary>
        /// Inside a ReplicatorActivity, the running child's own data item overrides Map before the
        /// check below. A non-string item makes Map null and fails that check.
        /// </summary>
        protected override void SubExecute(ActivityExecutionContext executionContext)
        {
            // The active document is read before any check. Its database selects the map
            // management service used below.
            Document document = Application.DocumentManager.MdiActiveDocument;

            ReplicatorActivity replicatorActivity;
            if (Parent is ReplicatorActivity)
            {
                replicatorActivity = Parent as ReplicatorActivity;
                if (replicatorActivity.InitialChildData.Count > 0)
                {
                    // The item matching the running child instance is read.
                    int index = replicatorActivity.ExecutionType == ExecutionType.Parallel ? new System.Collections.Generic.List<Activity>(replicatorActivity.DynamicActivities).IndexOf(this) : replicatorActivity.CurrentIndex;
                    // An index outside the data, such as -1 from a parallel lookup that finds no
                    // match, leaves Map as it was.
                    if (index >= 0 && index < replicatorActivity.CurrentChildData.Count)
                        Map = replicatorActivity.CurrentChildData[index] as string;
                }
            }

            if(string.IsNullOrEmpty(Map))
            {
                throw new ApplicationException(LocalizedStrings.GetString("MapNameNotSet"));
            }

            AcMapMapManagementService mgr = AcMapMapManagementService.GetInstance(document.Database);
            AcMapMapCollection maps = mgr.GetMaps();
            // Unlike RemoveGroup, a missing map is an error rather than a silent no-op.
            if (!maps.Contains(Map))
            {
                throw new ApplicationException(LocalizedStrings.GetString("MapDoesNotExist"));
            }

            WriteTrace("Removing " + Map);
            // The map collection is changed only while the active document is locked. The second
            // trace line is written only if the removal returned without throwing.
            using (Application.DocumentManager.MdiActiveDocument.LockDocument())
            {
                MgMapBase amap = maps.GetItem(Map);
                maps.Remove(amap);
            }
            WriteTrace("Removed " + Map);
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Sets the activity's Name to its type name.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCode]
        private void InitializeComponent()
        {
            this.Name = "RemoveMap";
        }

        #endregion
                              
    }
}
