/*
 * Exposes a WorkflowRuntime together with calls that start and stop it. It also reports whether
 * the runtime is started and how many workflows are running. A workflow can be run from a file
 * with named parameters, and the created, completed, terminated, aborted and tracking events are
 * passed on.
 */
using System;
using System.Collections.Generic;
using System.Workflow.Runtime;

namespace Autodesk.Gis.Map.Workflow.Services.Runtime
{
    public interface IMapWorkflowRuntimeService
    {
        event EventHandler<WorkflowEventArgs> WorkflowCreated;

        event EventHandler<WorkflowCompletedEventArgs> WorkflowCompleted;

        event EventHandler<WorkflowTerminatedEventArgs> WorkflowTerminated;

        event EventHandler<WorkflowEventArgs> WorkflowAborted;

        event EventHandler<TrackingEventArgs> TrackingEvent;

        WorkflowRuntime Runtime { get; }

        int RunningWorkflowCount { get; }

        bool IsStarted { get; }

        void StartRuntime();

        void StopRuntime();

        bool RunWorkflow(string fileName, Dictionary<string, object> parameters);
    }
}
