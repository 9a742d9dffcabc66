/*
 * Passes each tracking record of a workflow instance to one listener delegate, together with a
 * one-line text of the record; with no listener the records are dropped.
 */
using System.Workflow.Runtime.Tracking;

namespace Autodesk.Gis.Map.Workflow.Services
{
    /// <summary>
    /// Hands each tracking record of one workflow instance to the tracking service's listener.
    /// </summary>
    public class MapWorkflowTrackingChannel : TrackingChannel
    {
        private TrackingEventDelegate listener;

        public MapWorkflowTrackingChannel(TrackingEventDelegate listener)
        {
            this.listener = listener;
        }

        protected override void Send(TrackingRecord record)
        {
            if (listener == null)
                return;
            string message;
            ActivityTrackingRecord activityRecord = record as ActivityTrackingRecord;
            WorkflowTrackingRecord workflowRecord = record as WorkflowTrackingRecord;
            UserTrackingRecord userRecord = record as UserTrackingRecord;
            // The text depends on the record kind: "copy1: Executing" for an activity, the event
            // name such as "Completed" for the workflow, the name and user data for a user record,
            // else the record's own ToString.
            if (activityRecord != null)
                message = activityRecord.QualifiedName + ": " + activityRecord.ExecutionStatus;
            else if (workflowRecord != null)
                message = workflowRecord.TrackingWorkflowEvent.ToString();
            else if (userRecord != null)
                message = userRecord.QualifiedName + ": " + userRecord.UserData;
            else
                message = record.ToString();
            TrackingEventArgs e = new TrackingEventArgs(message);
            // The record goes along too, so the listener can read fields the text leaves out.
            e.TrackingRecord = record;
            listener(this, e);
        }

        protected override void InstanceCompletedOrTerminated()
        {
        }
    }
}
