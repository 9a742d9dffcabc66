/*
 * Changes the visibility, name and parent of one layer group in the current map as a workflow
 * step. The designer supplies the group name, an optional new name and an optional parent through
 * the properties below, and InitializeValidation marks only Group as required. At run time
 * SubExecute first checks that the group and any given parent exist. It then locks the active
 * AutoCAD document and applies the three changes in order: visibility, rename, reparent. Empty or
 * unset inputs leave the matching setting as it is, and a designer verb adds a RemoveGroup
 * activity tied to the same group.
 */
using System;
using System.Collections.Generic;
using System.Workflow.ComponentModel;
using System.ComponentModel;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Platform;
using System.Drawing;
using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    [MapWorkflowDescription("ChangeGroupProperty")]
    [ToolboxItem(typeof(ChangeGroupPropertiesToolboxItem))]
    [ToolboxBitmap(typeof(ChangeGroupProperties), "Resources.ChangeGroupProperties.ico")]
    public class ChangeGroupProperties : MapSequence
    {
        #region Visibility
        /// <summary>
        /// Unlike the other inputs, this value lives in a plain field and is not registered as a
        /// dependency property.
        /// </summary>
        private YesNoEnum visibility;

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [MapCategory("Required Input Parameters")]
        [BrowsableAttribute(false)]
        [MapWorkflowDescription("GroupVisibility")]
        [MapWorkflowDisplayName("Visible")]
        public YesNoEnum Visibility
        {
            get
            {
                return this.visibility;
            }
            set
            {
                this.visibility = value;
            }
        }
        #endregion Visibility
        #region NewName
        /// <summary>
        /// Optional despite its category: an empty or null value skips the rename in SubExecute.
        /// </summary>
        [MapCategory("Required Input Parameters")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [BindEditorProperty()]
        [MapWorkflowDescription("NewGroupName")]
        [MapWorkflowDisplayName("Name")]
        [BrowsableAttribute(false)]
        public string NewName
        {
            get
            {
                return (string)GetValue(NewNameProperty);
            }
            set
            {
                SetValue(NewNameProperty, value);
            }
        }

        public static DependencyProperty NewNameProperty = DependencyProperty.Register("NewName", typeof(string), typeof(ChangeGroupProperties));
        #endregion NewName
        #region ParentGroup
        /// <summary>
        /// Optional, and empty keeps the current parent; besides an existing group name, a name
        /// that MapSequentialWorkflow.IsRootGroup accepts moves the group to the top level of the
        /// map.
        /// </summary>
        [MapCategory("Optional Input Parameters")]
        [BindingRules(typeof(string), new string[] { "Group" })]
        [BindingRules(typeof(string), new string[] { "Root Group" }, false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [MapWorkflowDescription("ParentGroupName")]
        [MapWorkflowDisplayName("Label_ParentGroupName")]
        [BindEditorProperty()]
        [BrowsableAttribute(false)]
        public string ParentGroup
        {
            get
            {
                return (string)GetValue(ParentGroupProperty);
            }
            set
            {
                SetValue(ParentGroupProperty, value);
            }
        }

        public static DependencyProperty ParentGroupProperty = DependencyProperty.Register("ParentGroup", typeof(string), typeof(ChangeGroupProperties));
        #endregion ParentGroup
        #region Group
        /// <summary>
        /// The group to change, looked up by name in the current map's layer groups; it must be
        /// non-empty and must exist, or SubExecute throws.
        /// </summary>
        [MapCategory("Required Input Parameters")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [BindEditorProperty()]
        [MapWorkflowDescription("GroupName")]
        [MapWorkflowDisplayName("Group")]
        [BindingRules(typeof(string), new string[] { "Group" })]
        [BrowsableAttribute(false)]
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

        public static DependencyProperty GroupProperty = DependencyProperty.Register("Group", typeof(string), typeof(ChangeGroupProperties));
        #endregion Group
        #region Methods

        #region Construction

        [System.Diagnostics.DebuggerNonUserCode]
        private void InitializeComponent()
        {
            this.CanModifyActivities = true;
            this.Name = "ChangeGroupProperties";
            this.CanModifyActivities = false;
        }
        #endregion

        #region Constructors
        public ChangeGroupProperties()
        {
            InitializeComponent();
            this.DisplayName = LocalizedStrings.GetString("ChangeGroupProperties");
        }
        #endregion Constructors
        protected override void InitializeValidation()
        {
            ActivityValidationItems avi = new ActivityValidationItems();
            // Registers Group as required so validation reports the GroupNameNotSet message when
            // it is missing; SubExecute throws the same message at run time.
            avi.Items.Add(new ActivityValidationItem("Group", typeof(string), LocalizedStrings.GetString("GroupNameNotSet")));
            this.validationInfo.RequiredProperties.Add(avi);
            base.InitializeValidation();
        }

        protected override void SubExecute(ActivityExecutionContext executionContext)
        {
            // All checks run before the document is locked, so a missing group or parent fails
            // before anything is changed.
            if (string.IsNullOrEmpty(Group))
            {
                throw new System.ApplicationException(LocalizedStrings.GetString("GroupNameNotSet"));
            }

            // Both the target group and the parent are resolved from this one collection of the
            // current map's groups.
            MgLayerGroupCollection groups = AcMapMap.GetCurrentMap().GetLayerGroups();
            if (groups.Contains(Group) == false)
            {
                throw new System.ApplicationException(LocalizedStrings.GetString("GroupNotExist"));
            }

            // A parent is accepted when it is empty, names an existing group, or is the root group
            // name; for example ParentGroup "Utilities" with no such group and not the root name
            // throws ParentGroupNotExist.
            if (string.IsNullOrEmpty(ParentGroup) == false && groups.Contains(ParentGroup) == false && MapSequentialWorkflow.IsRootGroup(ParentGroup) == false)
            {
                throw new System.ApplicationException(LocalizedStrings.GetString("ParentGroupNotExist"));
            }

            AcMapLayerGroup layerGroup = groups.GetItem(Group) as AcMapLayerGroup;
            var doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
            // The edits happen while the active document is locked, and the lock is released when
            // the block ends, even on an exception.
            using (doc.LockDocument())
            {
                #region Visibility
                // Any YesNoEnum value other than Yes or No leaves the visibility as it is.
                if (Visibility == YesNoEnum.Yes)
                {
                    layerGroup.SetVisible(true);
                }
                else if (Visibility == YesNoEnum.No)
                {
                    layerGroup.SetVisible(false);
                }
                #endregion Visibility
                #region NewName
                if (string.IsNullOrEmpty(NewName) == false)
                {
                    layerGroup.SetName(NewName);
                }
                #endregion NewName
                #region ParentName
                // Reparenting runs after the rename, and the parent is still looked up by its own
                // name in the collection fetched above.
                if (string.IsNullOrEmpty(ParentGroup) == false)
                {
                    if (MapSequentialWorkflow.IsRootGroup(ParentGroup))
                    {
                        // Passing null detaches the group from any parent, leaving it at the top
                        // level of the map.
                        layerGroup.SetGroup(null);
                    }
                    else
                    {
                        var pGrp = groups.GetItem(ParentGroup);
                        layerGroup.SetGroup(pGrp);
                    }
                }
                #endregion ParentName
            }
        }

        public override List<System.Workflow.ComponentModel.Design.ActivityDesignerVerb> GetVerbs()
        {
            List<System.Workflow.ComponentModel.Design.ActivityDesignerVerb> verbs = base.GetVerbs();
            // Adds a designer verb labelled with the localized RemoveGroup text that calls
            // OnRemoveGroup when chosen.
            AddVerbsHelper(verbs, LocalizedStrings.GetString("RemoveGroup"), typeof(RemoveGroup), new EventHandler(OnRemoveGroup));
            return verbs;
        }

        /// <summary>
        /// Adds a Remove Group activity bound to the group of this activity.
        /// </summary>
        /// <param name="sender">Object that triggers the call.</param>
        /// <param name="e">Information about the event.</param>
        private void OnRemoveGroup(object sender, EventArgs e)
        {
            // Passes the name of this activity's Group property together with RemoveGroup's own
            // Group property, so the added activity's group follows this one.
            AddAndBindMapActivity<RemoveGroup>(LocalizedStrings.GetString("RemoveGroup"), GroupProperty.ToString(), RemoveGroup.GroupProperty);
        }
        #endregion
    }
}
