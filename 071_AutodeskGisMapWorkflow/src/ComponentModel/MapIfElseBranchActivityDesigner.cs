/*
 * Designer for one branch of an if-else activity, laid out as a sequence. It hides the smart tag
 * and accepts only a parent whose activity is an IfElseActivity. A mouse release selects the
 * branch if it was not already selected, and a right click then opens the selection context menu.
 */
using System;
using System.Collections.Generic;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;
using System.Workflow.Activities;

using System.Windows.Forms;
using System.ComponentModel.Design;
namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    class MapIfElseBranchActivityDesigner : SequentialActivityDesigner
    {
        public MapIfElseBranchActivityDesigner()
        {
        }

        protected override bool ShowSmartTag
        {
            get
            {
                return false;
            }
        }

        public override bool CanBeParentedTo(CompositeActivityDesigner parentActivityDesigner)
        {
            if (parentActivityDesigner == null)
            {
                throw new ArgumentNullException("parentActivity");
            }
            // Both the IfElseActivity test and the base check must pass. A null designer raises
            // ArgumentNullException instead of returning false.
            return parentActivityDesigner.Activity is IfElseActivity && base.CanBeParentedTo(parentActivityDesigner);
        }

        protected override void OnMouseUp(System.Windows.Forms.MouseEventArgs e)
        {
            base.OnMouseUp(e);
            ISelectionService service = GetService(typeof(ISelectionService)) as ISelectionService;
            if (!service.GetComponentSelected(Activity))
            {
                service.SetSelectedComponents(new List<Activity>() { Activity });
                if (e.Button == MouseButtons.Right)
                {
                    IMenuCommandService service1 = GetService(typeof(IMenuCommandService)) as IMenuCommandService;
                    service1.ShowContextMenu(WorkflowMenuCommands.SelectionMenu, e.X, e.Y);
                }
            }
        }
    }
}
