/*
 * Records one designer change for the undo engine. The change is either an activity added to or
 * removed from a composite owner at a position, or a property of an activity changing from one
 * value to another. Each constructor fills only the properties of its own kind, so Member stays
 * null for collection changes, and Index, Owner and Action keep their defaults for property
 * changes.
 */
namespace Autodesk.Gis.Map.Workflow.Designer
{

    using System.ComponentModel;
    using System.Workflow.ComponentModel;
    using System;

    public class ActivityChangedUnit
    {
        /// <summary>
        /// For add, remove, cut and paste operations
        /// </summary>
        public ActivityChangedUnit(int index, Activity activity, object owner, ActivityCollectionChangeAction action)
        {
            this.Index = index;
            this.Component = activity;
            this.Owner = owner;
            this.Action = action;
        }

        /// <summary>
        /// For Property changed operations
        /// </summary>
        public ActivityChangedUnit(Activity activity, MemberDescriptor member, object oldValue, object newValue)
        {
            this.Component = activity;
            this.Member = member;
            this.OldValue = oldValue;
            this.NewValue = newValue;
        }


        public ActivityCollectionChangeAction Action
        {
            get;
            set;
        }
        public Activity Component
        {
            get;
            set;
        }
        public int Index
        {
            get;
            set;
        }
        public object Owner
        {
            get;
            set;
        }

        /// <summary>
        /// The undo engine tells the two kinds of change apart by whether this is null.
        /// </summary>
        public MemberDescriptor Member
        {
            get;
            set;
        }

        public object OldValue
        {
            get;
            set;
        }

        public object NewValue
        {
            get;
            set;
        }
    }
}
