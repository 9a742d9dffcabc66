/*
 * Defines a workflow activity that removes a named layer group from the current map, along with
 * its toolbox item. SubExecute takes the group name from the Group property, or from the running
 * instance's data item when the parent is a ReplicatorActivity, and throws if the name is empty.
 * When the group exists, removal is handed to the IAutoCADCommandService, which calls execute.
 * execute locks the active document, removes the group and shows any exception in a message box.
 */
namespace Autodesk.Gis.Map.Workflow.Activities
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Workflow.ComponentModel;
    using System.Workflow.ComponentModel.Design;
    using System.Workflow.ComponentModel.Compiler;
    using System.Workflow.Runtime;
    using System.Workflow.Activities;

    using Autodesk.AutoCAD.ApplicationServices;
    using Autodesk.Gis.Map.Platform;
    using Autodesk.Gis.Map.Platform.Utils;
    using Autodesk.Gis.Map.Workflow.ComponentModel;
    using Autodesk.Gis.Map.Workflow.Resource;
    using Autodesk.Gis.Map.Workflow.Services;
    using OSGeo.MapGuide;

    [ToolboxItem(typeof(RemoveGroupToolboxItem))]
    [Description("Removes a group")]
    [global::System.Drawing.ToolboxBitmap(typeof(RemoveGroup), "Resources.RemoveGroup.ico")]
    public class RemoveGroup : MapSequence
    {
        /// <summary>
        /// Backed by GroupProperty. Browsable(false) hides it from the standard property grid, so
        /// it is edited through the bind editor declared by the attributes.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [MapWorkflowDisplayName("GroupName")]
        [MapWorkflowDescription("GroupName")]
        [Browsable(false)]
        [BindEditorProperty(true, false, true)]
        [BindingRules(typeof(string), "Group")]
        [MapCategory("Required Input Parameters")]
        public string Group
        {
            get
            {
                return (string)GetValue(GroupProperty);
            }
            set
            {
                SetValue(GroupProperty, value);
            }
        }
        public static DependencyProperty GroupProperty = DependencyProperty.Register("Group", typeof(string), typeof(RemoveGroup));

        #region Constructor
        
        public RemoveGroup()
        {
            InitializeComponent();
            DisplayName = LocalizedStrings.GetString("RemoveGroup");
        }
        
        #endregion

        /// <summary>
        /// Registers Group as a required string, with its error message, before the base validation
        /// setup runs.
        /// </summary>
        protected override void InitializeValidation()
        {
            ActivityValidationItems requiredItems = new ActivityValidationItems();
            requiredItems.Items.Add(new ActivityValidationItem("Group", typeof(string), LocalizedStrings.GetString("GroupNameNotSet")));
            validationInfo.RequiredProperties.Add(requiredItems);
            base.InitializeValidation();
        }

        protected override void SubExecute(ActivityExecutionContext executionContext)
        {
            ReplicatorActivity replicatorActivity;
            if (Parent is ReplicatorActivity)
            {
                replicatorActivity = Parent as ReplicatorActivity;
                // Without initial child data, Group keeps its own value.
                if (replicatorActivity.InitialChildData.Count > 0)
                {
                    // The item matching the running child instance is read.
                    int index = replicatorActivity.ExecutionType == ExecutionType.Parallel ? new List<Activity>(replicatorActivity.DynamicActivities).IndexOf(this) : replicatorActivity.CurrentIndex;
                    // Parallel execution finds this instance among the replicator's dynamic
                    // children. For example, the second of three parallel instances gets index 1
                    // and reads CurrentChildData[1]. Sequential execution uses CurrentIndex. An
                    // index outside the data, such as -1 when this instance is not found, leaves
                    // Group unchanged.
                    if (index >= 0 && index < replicatorActivity.CurrentChildData.Count)
                        Group = replicatorActivity.CurrentChildData[index] as string;
                }
            }

            if(string.IsNullOrEmpty(Group))
            {
                throw new ApplicationException(LocalizedStrings.GetString("GroupNameNotSet"));
            }

            MgLayerGroupCollection layerGroups = AcMapMap.GetCurrentMap().GetLayerGroups();

            // A group not in the current map, or a missing command service, ends the activity with
            // no error and no removal.
            if (layerGroups.Contains(Group))
            {
                IAutoCADCommandService service = executionContext.GetService<IAutoCADCommandService>();

                if (service != null)
                {
                    // Removal runs through the AutoCAD command service with null data; execute
                    // does not read its argument.
                    service.ExecuteInAutoCAD(execute, null);
                }
            }
        }

        /// <summary>
        /// Callback from the command service. The group is looked up by name and removed while the
        /// active document is locked. Any exception inside the try is shown to the user and not
        /// rethrown, so the workflow carries on.
        /// </summary>
        private void execute(object data)
        {
            MgLayerGroupCollection layerGroups = AcMapMap.GetCurrentMap().GetLayerGroups();

            try
            {
                Document document = Application.DocumentManager.MdiActiveDocument;
                using (document.LockDocument())
                {
                    MgLayerGroup layerGroup = layerGroups.GetItem(Group) as MgLayerGroup;
                    if (layerGroup != null)
                    {
                        layerGroups.Remove(layerGroup);
                    }
                }
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message);
            }
        }

        #region Private Methods

        [System.Diagnostics.DebuggerNonUserCode]
        private void InitializeComponent()
        {
            this.Name = "RemoveGroup";
        }

        #endregion
                              
    }

    /// <summary>
    /// Gives the RemoveGroup toolbox entry its localized display name. The second constructor
    /// restores a serialized item.
    /// </summary>
    public class RemoveGroupToolboxItem : ActivityToolboxItem
    {
        public RemoveGroupToolboxItem(Type type)
            : base(type)
        {
            DisplayName = LocalizedStrings.GetString("RemoveGroup");
        }

        public RemoveGroupToolboxItem(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context) { }
    }
}
