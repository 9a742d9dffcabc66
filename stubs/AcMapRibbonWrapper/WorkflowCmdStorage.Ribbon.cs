// Stand-in for the map add-on's ribbon wrapper, as the map ribbon's workflow combo (015) uses it: the
// workflow a change names, and the most recently used workflow files (newest first), kept for the CAD
// session as the rest of the storage is.
using System.Collections;

namespace AcMapRibbonWrapper
{
    public partial class WorkflowChangedEventArgs
    {
        // UpdateCurrent records the workflow before it makes the change's arguments.
        private readonly string newValue = WorkflowCmdStorage.CurrentWorkflow;

        /// <summary>The workflow (file, or title of an unsaved one) the change is about.</summary>
        public string NewValue
        {
            get { return newValue; }
        }
    }

    public static partial class WorkflowCmdStorage
    {
        /// <summary>How many recent workflow files the list keeps.</summary>
        public const int MaxOfMRU = 10;

        private static ArrayList mruList = new ArrayList();

        /// <summary>The recent workflow files, newest first; a copy of what is set, at most MaxOfMRU.</summary>
        public static ArrayList MRUList
        {
            get { return new ArrayList(mruList); }
            set { mruList = value == null ? new ArrayList() : value.GetRange(0, System.Math.Min(value.Count, MaxOfMRU)); }
        }
    }
}
