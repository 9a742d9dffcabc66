/*
 * Serializable argument types for events delivered to workflow instances through external data
 * exchange. Each passes the target instance id to its base. AutoCADCommandEventArgs carries a
 * command and its token. NestedWorkflowEventArgs carries a workflow file name and token, and
 * EventData is assigned separately after construction.
 */
using System;
using System.Workflow.Activities;

namespace Autodesk.Gis.Map.Workflow.Services
{
    /// <summary>
    /// The workflow runtime requires ExternalDataEventArgs subclasses to be serializable, so any
    /// field added here must be serializable too.
    /// </summary>
    [Serializable]
    public class AutoCADCommandEventArgs : ExternalDataEventArgs
    {
        public string CommandToken
        {
            get { return commandToken; }
            set { commandToken = value; }
        }
        public string Command
        {
            get { return command; }
            set { command = value; }
        }

        private string commandToken;
        private string command;

        public AutoCADCommandEventArgs(Guid instanceId, string command, string commandToken)
            : base(instanceId)
        {
            this.Command = command;
            this.CommandToken = commandToken;
        }
    }

    [Serializable]
    public class NestedWorkflowEventArgs : ExternalDataEventArgs
    {
        public string WorkflowFileName
        {
            get { return workflowFileName; }
            set { workflowFileName = value; }
        }
        public string Token
        {
            get { return token; }
            set { token = value; }
        }
        public object EventData
        {
            get { return eventData; }
            set { eventData = value; }
        }

        private string workflowFileName;
        private string token;
        private object eventData;

        /// <summary>
        /// EventData is not set here and stays null until assigned.
        /// </summary>
        public NestedWorkflowEventArgs(Guid instanceId, string workflowFileName, string token)
            : base(instanceId)
        {
            this.workflowFileName = workflowFileName;
            this.token = token;
        }
    }
}
