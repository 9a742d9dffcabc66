/*
 * Builds numbered titles and .xoml file names for new workflows from a localized format string.
 * Next advances a shared counter, starting at zero, that both GetTitle and GetFileName read.
 */
using System.Text;
using Autodesk.Gis.Map.Workflow.Resource;

namespace Autodesk.Gis.Map.Workflow.HostService
{
    class NewWorkflowTitleUtil
    {
        private int countOfNewWorkflows;

        private string format;

        public NewWorkflowTitleUtil()
        {
            countOfNewWorkflows = 0;
            format = LocalizedStrings.GetString("Untitled");
        }

        public void Next()
        {
            ++countOfNewWorkflows;
        }

        public string GetTitle()
        {
            string title = string.Format(format, countOfNewWorkflows);
            return title;
        }

        public string GetFileName(string lastUsedPath)
        {
            // lastUsedPath is prefixed with no separator added, so it must already end with one.
            string filename = lastUsedPath + GetTitle() + ".xoml";
            return filename;
        }
    }
}
