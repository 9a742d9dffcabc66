// Stand-in for the map add-on's ribbon wrapper (AcMapRibbonWrapper.WorkflowCmdStorage): the workflow
// commands' shared state (current workflow, last used folders) and the change event the ribbon and the
// workflow palette listen to. The native module kept it for the CAD session; so does this one.
using System;

namespace AcMapRibbonWrapper
{
    /// <summary>
    /// What changed the current workflow: the names the workflow commands and the ribbon report.
    /// </summary>
    public enum WorkflowChangedType
    {
        External,
        Created,
        Open,
        Saved,
        IntermediateSaved
    }

    public partial class WorkflowChangedEventArgs : EventArgs
    {
        private readonly WorkflowChangedType changedType;

        public WorkflowChangedEventArgs(WorkflowChangedType changedType)
        {
            this.changedType = changedType;
        }

        public WorkflowChangedType ChangedType
        {
            get { return changedType; }
        }
    }

    public delegate void OnCurrentWorkflowChanged(object sender, WorkflowChangedEventArgs args);

    public static partial class WorkflowCmdStorage
    {
        private static string currentWorkflow = string.Empty;

        public static event OnCurrentWorkflowChanged CurrentWorkflowChanged;

        /// <summary>
        /// While true, UpdateCurrent records the workflow without raising CurrentWorkflowChanged.
        /// </summary>
        public static bool SuppressedCurrentWorkflowChanged { get; set; }

        public static string LastUsedDirectory { get; set; }

        public static string OverlayLastUsedDirectory { get; set; }

        /// <summary>
        /// The workflow file in use; setting it raises no event.
        /// </summary>
        public static string CurrentWorkflow
        {
            get { return currentWorkflow; }
            set { currentWorkflow = value ?? string.Empty; }
        }

        /// <summary>
        /// Records the current workflow and tells the listeners how it changed.
        /// </summary>
        public static void UpdateCurrent(string workflow, WorkflowChangedType changedType)
        {
            CurrentWorkflow = workflow;
            OnCurrentWorkflowChanged handler = CurrentWorkflowChanged;
            if (!SuppressedCurrentWorkflowChanged && handler != null)
            {
                handler(null, new WorkflowChangedEventArgs(changedType));
            }
        }
    }
}
