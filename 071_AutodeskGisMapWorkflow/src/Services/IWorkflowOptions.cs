/*
 * Settable options: a workflow Type and file names for application activities, workflow services
 * and data exchange services.
 */
using System;

namespace Autodesk.Gis.Map.Workflow.Services
{
    public interface IWorkflowOptions
    {
        Type WorkflowType { get; set; }

        String ApplicationActivitiesFile { get; set; }

        String WorkflowServicesFile { get; set; }

        String ExternalDataExchangeServicesFile { get; set; }
    }
}
