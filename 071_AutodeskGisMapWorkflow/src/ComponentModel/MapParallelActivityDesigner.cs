/*
 * Designer for a parallel activity whose branches are exactly SequenceActivity instances. Inserted
 * activities are checked by type, new branches are created as SequenceActivity, and the smart tag
 * is hidden. A mouse release selects the activity if needed, and a right click then opens the
 * selection context menu.
 */
using System.Windows.Forms;
using System.Collections.ObjectModel;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Design;
using System.Windows.Forms.Design;
using System.Workflow.Activities;

using System.Collections.Generic;
using System.ComponentModel.Design;
namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    [ActivityDesignerTheme(typeof(MapParallelActivityDesignerTheme))]
    class MapParallelActivityDesigner : ParallelActivityDesigner
    {
        public MapParallelActivityDesigner()
        {
        }

        protected override bool ShowSmartTag
        {
            get
            {
                return false;
            }
        }

        public override bool CanInsertActivities(HitTestInfo insertLocation, ReadOnlyCollection<Activity> activitiesToInsert)
        {
            foreach (Activity activity in activitiesToInsert)
            {

                // The exact type comparison also rejects subclasses of SequenceActivity, unlike
                // the is test used for if-else branches. One rejected item fails the whole batch.
                if (activity.GetType() != typeof(SequenceActivity))
                {
                    return false;
                }
            }

            return base.CanInsertActivities(insertLocation, activitiesToInsert);
        }

        protected override CompositeActivity OnCreateNewBranch()
        {
            return new SequenceActivity();
        }

        protected override void OnMouseUp(System.Windows.Forms.MouseEventArgs e)
        {
            base.OnMouseUp(e);
            ISelectionService service = GetService(typeof(ISelectionService)) as ISelectionService;
            if (!service.GetComponentSelected(Activity))
            {
                // Selection happens before the menu is shown, so the menu is opened with this
                // activity selected. A click on an already selected activity leaves the selection
                // unchanged and shows no menu here.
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
