/*
 * Keeps a linear history of activity insertions, removals and Enabled changes, and replays it
 * backwards or forwards on the MapWorkflowDesigner. currentPos counts how many recorded units are
 * currently applied. AddUndoUnit discards anything past that point before appending, and DoUndo
 * and DoRedo step it down or up and apply the unit through the activity designers. A remove
 * directly followed by an add of the same activity is stepped over as one move. While a replay
 * runs, isUndoRedoing stops the changes it causes from being recorded again, and every history
 * change refreshes the optional WPF undo and redo buttons.
 */
namespace Autodesk.Gis.Map.Workflow.Designer
{
    using System.Collections.Generic;
    using System.Workflow.ComponentModel;
    using System.Workflow.ComponentModel.Design;
    using System;
    using System.Reflection;
    using System.ComponentModel;
    using System.Drawing;
    using System.ComponentModel.Design;
    using System.Windows.Controls;


    public class MapWorkflowUndoEngine
    {
        private MapWorkflowDesigner workflowDesigner;
        private List<ActivityChangedUnit> undoUnitList = new List<ActivityChangedUnit>();
        /// <summary>
        /// Index just past the last applied unit; it ranges from 0 to the list count.
        /// </summary>
        private int currentPos;
        private bool isUndoRedoing;
        private WorkflowView view;

        public MapWorkflowUndoEngine(MapWorkflowDesigner designer)
        {
            workflowDesigner = designer;
        }

        public WorkflowView View
        {
            get
            {
                return this.view;
            }
            set
            {
                this.view = value;
            }
        }

        public void AddUndoUnit(ActivityChangedUnit undoUnit)
        {
            if (isUndoRedoing)
            {
                return;
            }

            // Property changes other than Enabled are not recorded; collection changes carry no
            // Member and always pass this check.
            if (undoUnit.Member != null && undoUnit.Member.Name != "Enabled")
            {
                //Do not support other undo operation for now
                return;
            }

            // A unit matching the preceding Remove in component, owner and index cancels it. For a
            // drag that drops an activity back at index 2, the Remove at 2 is deleted and the new
            // unit is never stored.
            if (filterUnmovedChange(undoUnit))
            {
                undoUnitList.RemoveAt(--currentPos); //do not record unmoved change                
            }
            else
            {
                undoUnitList.RemoveRange(currentPos, undoUnitList.Count - currentPos); //only if new unit be adding after undo, the following undos will be remove from list
                undoUnitList.Add(undoUnit);
                currentPos = undoUnitList.Count;
            }
            updateUndoRedoButtonsStauts();
        }

        private bool filterUnmovedChange(ActivityChangedUnit changeUnit)
        {
            if (currentPos > 0)
            {
                ActivityChangedUnit preUndoUnit = undoUnitList[currentPos - 1];
                if (preUndoUnit.Component == changeUnit.Component
                    && preUndoUnit.Owner == changeUnit.Owner
                    && preUndoUnit.Index == changeUnit.Index
                    && preUndoUnit.Action == ActivityCollectionChangeAction.Remove)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Undoes the unit just before currentPos. When that unit is an Add whose predecessor is a
        /// Remove of the same activity, as a cut and paste records, both are undone. So with
        /// [Remove A at 1, Add A at 3] and currentPos 2, A is taken out at 3, put back at 1, and
        /// currentPos ends at 0.
        /// </summary>
        public void DoUndo()
        {
            isUndoRedoing = true;
            if (currentPos > 0)
            {
                ActivityChangedUnit undoUnit = undoUnitList[currentPos - 1];
                Activity component = undoUnit.Component;

                currentPos--;
                commitUndoRedoChange(undoUnit, true);

                if (undoUnit.Action == ActivityCollectionChangeAction.Add && currentPos > 0)
                {
                    //cut operation consists of remove and insert actions, so need undo twice
                    undoUnit = undoUnitList[currentPos - 1];
                    if (undoUnit.Action == ActivityCollectionChangeAction.Remove && undoUnit.Component == component && undoUnit.Component.Name == component.Name)
                    {
                        currentPos--;
                        commitUndoRedoChange(undoUnit, true);
                    }
                }
            }
            isUndoRedoing = false;
            updateUndoRedoButtonsStauts();
        }

        /// <summary>
        /// Mirror of DoUndo: reapplies the unit at currentPos, and when it is a Remove followed by
        /// an Add of the same activity, reapplies that Add too.
        /// </summary>
        public void DoRedo()
        {
            isUndoRedoing = true;
            if (currentPos < undoUnitList.Count)
            {
                ActivityChangedUnit undoUnit = undoUnitList[currentPos];
                Activity component = undoUnit.Component;

                currentPos++;
                commitUndoRedoChange(undoUnit, false);

                if (undoUnit.Action == ActivityCollectionChangeAction.Remove && currentPos < undoUnitList.Count)
                {
                    undoUnit = undoUnitList[currentPos];
                    if (undoUnit.Action == ActivityCollectionChangeAction.Add && undoUnit.Component == component && undoUnit.Component.Name == component.Name)
                    {
                        currentPos++;
                        commitUndoRedoChange(undoUnit, false);
                    }
                }
            }
            updateUndoRedoButtonsStauts();
            isUndoRedoing = false;
        }

        public void Reset()
        {
            undoUnitList.Clear();
            currentPos = 0;
            updateUndoRedoButtonsStauts();
        }

        #region update Undo/Redo button status

        Button _undoButtton;

        public Button UndoButton
        {
            set
            {
                _undoButtton = value;
            }
        }

        Button _redoButton;

        public Button RedoButton
        {
            set
            {
                _redoButton = value;
            }
        }

        /// <summary>
        /// Undo is enabled while any unit is applied, and redo while any unit lies past currentPos.
        /// </summary>
        private void updateUndoRedoButtonsStauts()
        {
            if (_undoButtton != null)
            {
                _undoButtton.IsEnabled = currentPos > 0;
            }

            if (_redoButton != null)
            {
                _redoButton.IsEnabled = currentPos < undoUnitList.Count;
            }
        }

        #endregion

        /// <summary>
        /// Property units are replayed by reflection, writing OldValue on undo and NewValue on
        /// redo, after which the activity's designer and its parent are repainted. Collection units
        /// are inverted on undo, so an Add is removed and a Remove is reinserted, and they are
        /// replayed as recorded on redo. Insertion goes into the owner's designer at the recorded
        /// Index.
        /// </summary>
        private void commitUndoRedoChange(ActivityChangedUnit undoUnit, bool isUndo)
        {
            if (undoUnit.Member != null)
            {
                Type Type = undoUnit.Component.GetType();
                PropertyInfo propertyInfo = Type.GetProperty(undoUnit.Member.Name);

                object value = isUndo ? undoUnit.OldValue : undoUnit.NewValue;
                propertyInfo.SetValue(undoUnit.Component, value, null);

                ActivityDesigner ActivityDesigner = workflowDesigner.GetActivityDesigner(undoUnit.Component.Name);
                ActivityDesigner.Invalidate();
                ActivityDesigner.ParentDesigner.Invalidate();
            }
            else
            {
                // Each descendant's Name is set recursively to its QualifiedName before the
                // activity is removed or reinserted.
                makeChildActivitiesNameUnique(undoUnit.Component);
                CompositeActivity owner = undoUnit.Owner as CompositeActivity;

                CompositeActivityDesigner ownerDesigner = workflowDesigner.GetActivityDesigner(owner.Name) as CompositeActivityDesigner;
                ActivityCollectionChangeAction removeAction = isUndo ? ActivityCollectionChangeAction.Add : ActivityCollectionChangeAction.Remove;
                ActivityCollectionChangeAction insertAction = isUndo ? ActivityCollectionChangeAction.Remove : ActivityCollectionChangeAction.Add;
                if (undoUnit.Action == removeAction)
                {
                    ZoomToActivity(undoUnit.Component.QualifiedName);

                    ownerDesigner.RemoveActivities(new List<Activity>(new Activity[] { undoUnit.Component }).AsReadOnly());
                }
                else if (undoUnit.Action == insertAction)
                {
                    CompositeActivityDesigner.InsertActivities(ownerDesigner, new ConnectorHitTestInfo(ownerDesigner, HitTestLocations.Designer, undoUnit.Index), new List<Activity>(new Activity[] { undoUnit.Component }).AsReadOnly(), "Undo/Redo Description");
                    ZoomToActivity(undoUnit.Component.QualifiedName);
                }
            }
        }

        private void makeChildActivitiesNameUnique(Activity activity)
        {
            CompositeActivity compositeActivity = activity as CompositeActivity;
            if (compositeActivity == null)
            {
                return;
            }
            foreach (Activity child in compositeActivity.Activities)
            {
                child.Name = child.QualifiedName;
                makeChildActivitiesNameUnique(child);
            }
        }

        /// <summary>
        /// Does nothing while the designer is hidden. Otherwise the activity is scrolled into view
        /// with its top-left corner 12 units in from the view's corner, so a designer at (100, 40)
        /// gives a scroll position of (88, 28). It is then selected unless it already is.
        /// </summary>
        private void ZoomToActivity(string qualifiedName)
        {
            if(!workflowDesigner.IsVisible)
            {
                return;
            }

            ActivityDesigner ActivityDesigner = workflowDesigner.GetActivityDesigner(qualifiedName);
            ActivityDesigner.EnsureVisible();
            this.workflowDesigner.WorkflowView.ScrollPosition = new Point(ActivityDesigner.Location.X - 12, ActivityDesigner.Location.Y - 12);

            // Select ActivityDesigner
            ISelectionService selectionService = workflowDesigner.GetService(typeof(ISelectionService)) as ISelectionService;
            if (selectionService != null && !selectionService.GetComponentSelected(ActivityDesigner.Activity))
            {
                selectionService.SetSelectedComponents(new object[] { ActivityDesigner.Activity });
            }
        }
    }
}
