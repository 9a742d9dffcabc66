/*
 * Shows a workflow inside a WPF window that the caller supplies. The shared instance has three
 * public entry points, and each one passes different flags to show. Those flags decide whether the
 * workflow is only opened or is run with parameters, and whether the toolbox buttons are turned
 * off for preview.
 */
using System.Collections.Generic;
using Autodesk.Gis.Map.Workflow;
using System.Windows;
using System.Windows.Controls;
using Autodesk.Gis.Map.Workflow;

namespace Autodesk.Gis.Map.Workflow.HostService
{
    public sealed class WorkflowHostService:IMapWorkflowHostService
    {
        private static WorkflowHostService _service = null;
       
        /// <summary>
        /// Creates the instance on the first call. Every later call returns that same object.
        /// </summary>
        public static WorkflowHostService GetInstance()
        {
            if (_service == null)
            {
                _service = new WorkflowHostService();
            }

            return _service;
        }

        #region IMapWorkflowHostService Members
        public void DisplayWorkflow(Window window, string fileName)
        {
            show(window, fileName,false,null,false);
            
        }

        public void PreviewWorkflow(Window window, string fileName)
        {
            show(window, fileName, false, null, true);
        }

        public void RunWorkflow(Window window, string fileName, Dictionary<string, object> parameters)
        {
            show(window, fileName, true, parameters, false);
        }

        #endregion


        /// <summary>
        /// Each call builds a new WorkflowHost and replaces the window's whole Content with it, so
        /// anything the window showed before is dropped.
        /// </summary>
        private void show(Window window, string fileName,bool run,Dictionary<string, object> parameters,bool preview)
        {
            WorkflowHost workflowHost = new WorkflowHost();
            DockPanel dockPanel = new DockPanel();
            dockPanel.Children.Add(workflowHost);
            window.Content = dockPanel;
            if (preview)
            {
                workflowHost.EnableToolBoxButtons(false);
            }
            // When run is false, the file is opened for preview before the window is shown. The
            // run path skips this step.
            if (!run)
            {
                workflowHost.OpenWorkflowForPreview(fileName);
            }
            window.Show();
            // In run mode, RunWorkflow starts only after window.Show, so the window is already
            // visible while the workflow runs.
            if (run)
            {
                workflowHost.RunWorkflow(fileName, parameters);
            }
        }
    }
}
