using System.Collections.Generic;
using System.Windows;
using Autodesk.Gis.Map.Workflow;
using Autodesk.Gis.Map.Workflow.Designer;

namespace Autodesk.Gis.Map.Workflow.HostService
{
    /// <summary>
    /// This service is used by the map product to access the designer and simulator workflow
    /// functionality.
    /// </summary>
    public interface IMapWorkflowHostService
    {
        void DisplayWorkflow(Window window, string fileName);

        void PreviewWorkflow(Window window, string fileName);

        /// <summary>
        /// Parameters pass by name to the workflow loaded from fileName, shown over the given
        /// window.
        /// </summary>
        void RunWorkflow(Window window, string fileName, 
            Dictionary<string, object> parameters);
    }
}
