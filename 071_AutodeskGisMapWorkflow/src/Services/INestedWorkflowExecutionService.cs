/*
 * Data-exchange contract for nested workflows. A caller registers a workflow file name and a token
 * through a Monitor method, and the resulting completed, terminated or aborted event is routed
 * only to the workflow whose token matches e.Token.
 */
using System;
using System.Workflow.ComponentModel;
using System.Workflow.Activities;
using System.Workflow.Runtime;

namespace Autodesk.Gis.Map.Workflow.Services
{
    [ExternalDataExchange]
    [CorrelationParameter("token")]
    public interface INestedWorkflowExecutionService
    {
        [CorrelationInitializer]
        void MonitorWorkflowCompleted(string workflowFileName, string token);

        [CorrelationInitializer]
        void MonitorWorkflowTerminated(string workflowFileName, string token);

        [CorrelationInitializer]
        void MonitorWorkflowAborted(string workflowFileName, string token);

        /// <summary>
        /// The events carry no token parameter, so e.Token takes its place when events are matched
        /// to waiting workflows.
        /// </summary>
        [CorrelationAlias("token", "e.Token")]
        event EventHandler<NestedWorkflowEventArgs> WorkflowCompleted;

        [CorrelationAlias("token", "e.Token")]
        event EventHandler<NestedWorkflowEventArgs> WorkflowTerminated;

        [CorrelationAlias("token", "e.Token")]
        event EventHandler<NestedWorkflowEventArgs> WorkflowAborted;
    }
}
