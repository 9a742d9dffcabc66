/*
 * Designer for a replicator activity, drawn as a sequence, that allows at most one child. Inserts
 * are refused once any enabled child exists, or when more than one activity arrives at once. A
 * mouse release selects the activity if needed, and a right click then opens the selection context
 * menu.
 */
using System.Collections.ObjectModel;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;
using System.Collections.Generic;
using System.Windows.Forms;
using System.ComponentModel.Design;


namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    [ActivityDesignerTheme(typeof(MapReplicatorActivityDesignerTheme))]
    class MapReplicatorActivityDesigner : SequenceDesigner
    {
        public MapReplicatorActivityDesigner()
        {
        }

        public override bool CanInsertActivities(HitTestInfo insertLocation, ReadOnlyCollection<Activity> activitiesToInsert)
        {
            // When the activity is not a CompositeActivity, the child check is skipped. For
            // example, with one enabled child any insert fails, and with none only a single-item
            // batch reaches the base check.
            CompositeActivity activity = this.Activity as CompositeActivity;
            if ((activity != null) && (activity.EnabledActivities.Count > 0))
            {
                return false;
            }
            if (activitiesToInsert.Count > 1)
            {
                return false;
            }
            return base.CanInsertActivities(insertLocation, activitiesToInsert);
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
