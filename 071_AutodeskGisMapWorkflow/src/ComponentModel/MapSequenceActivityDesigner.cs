/*
 * Designer for a sequence activity that uses MapSequenceActivityDesignerTheme, hides the smart tag
 * and adds no rules on children. On mouse release it selects the activity if it is not yet
 * selected. When the right button was used, it then opens the workflow selection context menu at
 * the pointer.
 */
using System.Windows.Forms;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;
using System.Collections.Generic;
using System.ComponentModel.Design;
using System.Windows.Forms.Design;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    [ActivityDesignerTheme(typeof(MapSequenceActivityDesignerTheme))]
    class MapSequenceActivityDesigner : SequenceDesigner
    {
        public MapSequenceActivityDesigner()
        {
        }

        protected override bool ShowSmartTag
        {
            get
            {
                return false;
            }
        }

        protected override void OnMouseUp(System.Windows.Forms.MouseEventArgs e)
        {
            base.OnMouseUp(e);
            ISelectionService service = GetService(typeof(ISelectionService)) as ISelectionService;
            if (!service.GetComponentSelected(Activity))
            {
                // The list holds only this activity, replacing whatever was selected before.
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
