using System;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Collections.Generic;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Compiler;
using System.Workflow.ComponentModel.Design;
using System.Workflow.Activities;
using System.ComponentModel;
using System.ComponentModel.Design;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.Gis.Map.Workflow;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.Services.Utilities;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Platform;
using Autodesk.AutoCAD.Customization;

using StudioCore = Autodesk.Gis.Map.Studio.Core;
using StudioFdo = Autodesk.Gis.Map.Studio.Fdo;
using OSGeo.MapGuide;
using System.Text;
using Autodesk.Gis.Map.Workflow.ComponentModel;
#pragma warning disable 1591 // disable not documented warnings..
namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// This is the activity class which creates a new map layer group in the current map
    /// </summary>
    [Description("Adds a group for map layers")]
    [ToolboxItem(typeof(AddGroupToolboxItem))]
    [ToolboxBitmap(typeof(AddGroup), "Resources.Add_Group.ico")]
    [ActivityValidator(typeof(MapPropertyValidator))]
    [Designer(typeof(DefaultMapActivityDesigner), typeof(IDesigner))]
    public class AddGroup: MapSequence
    {
        /// <summary>
        /// The constructor of the class
        /// </summary>
        public AddGroup()
        {
            InitializeComponent();

            DisplayName = LocalizedStrings.GetString("AddGroup");
        }

        /// <summary>
        /// Initializes the activity validations for the activity
        /// </summary>
        /// <see cref="Autodesk.Gis.Map.Workflow.ComponentModel.MapSequence"/>
        protected override void InitializeValidation()
        {
            ActivityValidationItems reqProperties = new ActivityValidationItems();
            reqProperties.Items.Add(new ActivityValidationItem("GroupName", typeof(String), LocalizedStrings.GetString("GroupNameNotSet")));
            validationInfo.RequiredProperties.Add(reqProperties);

            base.InitializeValidation();
        }

        /// <summary>
        /// The main entry of the class, which handles the group creation logic
        /// </summary>
        /// <param name="executionContext"></param>
        protected override void SubExecute(ActivityExecutionContext executionContext)
        {
            // get the layer collection from the current map obj
            MgLayerGroupCollection LayerGroupCol = AcMapMap.GetCurrentMap().GetLayerGroups();

            // validate if the provided groupname is not by accident an existing groupname
            if (!String.IsNullOrEmpty(GroupName))
            {
                // A group that already exists is left alone, with no error, so running the
                // activity twice is harmless.
                if (!LayerGroupCol.Contains(GroupName))
                {
                    ///  Doclock needed from start point
                    using (DocumentLock docLock = Application.DocumentManager.MdiActiveDocument.LockDocument())
                    {
                        // finally we create a new AcMapLayerGroup with the current GroupName (Property) and add it to the mapservice which adds it 
                        // to AcMapMAp which is accessible trough STUDIO.
                        AcMapLayerGroup newGroup = new AcMapLayerGroup(GroupName);
                        // Adding to the collection taken from the current map is what puts the
                        // group into that map.
                        LayerGroupCol.Add(newGroup);
                    }
                }
            }
            // (validation is triggered before we reach this point)
            else throw new ApplicationException(LocalizedStrings.GetString("GroupNameNotSet"));
        }

        /// <summary>
        /// Overriden GetVerbs() method, which adds 2 new activity verbs into the current group activity: RemoveGroup/ChangeGroupProperty
        /// </summary>
        /// <see cref="Autodesk.Gis.Map.Workflow.ComponentModel.MapSequence"/>
        /// <see cref="System.Workflow.ComponentModel.Design.ActivityDesignerVerb"/>
        /// <returns>a list of ActivityDesignerVerb objects</returns>
        public override System.Collections.Generic.List<ActivityDesignerVerb> GetVerbs()
        {
            // The base verbs come first and the group verbs are added after them.
            List<ActivityDesignerVerb> verbs = base.GetVerbs();

            base.AddVerbsHelper(verbs, LocalizedStrings.GetString("ChangeGroupProperties"), typeof(ChangeGroupProperties), new EventHandler(OnChangeGroupProperties));
            base.AddVerbsHelper(verbs, LocalizedStrings.GetString("RemoveGroup"), typeof(RemoveGroup), new EventHandler(OnRemoveGroup));

            return verbs;
        }

        private void OnChangeGroupProperties(object sender, EventArgs e)
        {
            // Adds a ChangeGroupProperties activity and binds its Group input to this activity's
            // GroupName, so it edits the group made here.
            AddAndBindMapActivity<ChangeGroupProperties>(LocalizedStrings.GetString("ChangeGroupProperties"), AddGroup.GroupNameProperty.ToString(), ChangeGroupProperties.GroupProperty);
        }

        private void OnRemoveGroup(object sender, EventArgs e)
        {
            // Likewise adds a RemoveGroup activity bound to the group name created here.
            AddAndBindMapActivity<RemoveGroup>(LocalizedStrings.GetString("RemoveGroup"), AddGroup.GroupNameProperty.ToString(), RemoveGroup.GroupProperty);
        }

        #region Activity parameters declaration
        /// <summary>
        /// Gets/sets the DependencyProperty for bounding the Activity argument of the logic: the group name which is to add
        /// </summary>
        public static DependencyProperty GroupNameProperty = DependencyProperty.Register("GroupName", typeof(System.String), typeof(AddGroup));

        /// <summary>
        /// Gets/sets the Activity argument of the logic. This value could bind to the "Group" parameter type of the previous activities bound to this activity in the model
        /// </summary>
        [MapWorkflowDescription("GroupName")]
        [MapWorkflowDisplayName("GroupName")]
        [MapWorkflowOutputDisplayName("Group")]
        [MapCategory("Required Input/Output Parameters")]
        [BindingRules(typeof(System.String), "Group")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(false)]
        [BindEditorProperty(true, false, true)]
        public string GroupName
        {
            get
            {
                string groupName = (string)GetValue(AddGroup.GroupNameProperty);
                return groupName;
            }
            set 
            { 
                SetValue(AddGroup.GroupNameProperty, value); 
            }
        }
        #endregion
 
        #region Component Designer generated code
        [DebuggerNonUserCode]
        private void InitializeComponent()
        {
            this.CanModifyActivities = true;
            this.Name = "AddGroup";
            this.CanModifyActivities = false;
        }
        #endregion
    }
}
#pragma warning restore 1591 // restore warnings
