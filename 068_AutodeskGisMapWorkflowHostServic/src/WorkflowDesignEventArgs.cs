/*
 * Event argument types that carry a workflow's file name and title, a last used path, or a log
 * file path. Each value is set once in the constructor and exposed only through a read-only
 * property.
 */
using System;

namespace Autodesk.Gis.Map.Workflow.HostService
{
    public class WorkflowDesignEventArgs : EventArgs
    {
        private string _fileName;
        private string _title;

        public string FileName
        {
            get { return _fileName; }
        }

        public string Title
        {
            get { return _title; }
        }

        /// <summary>
        /// Arguments are stored as given, with no check for null or empty values.
        /// </summary>
        public WorkflowDesignEventArgs(string fileName, string title)
        {
            _fileName = fileName;
            _title = title;
        }
    }


    /// <summary>
    /// This class is used to keep track of the last used path for the
    /// creation new MapWorkflowViews.
    /// </summary>
    public class LastUsedPathEventArgs : EventArgs
    {
        private string lastUsedPath;

        public string LastUsedPath
        {
            get
            {
                return lastUsedPath;
            }
        }
        /// <summary>
        /// The path is kept exactly as passed, so any trailing separator is the caller's concern.
        /// </summary>
        public LastUsedPathEventArgs(string path)
        {
            lastUsedPath = path;
        }
    }
    public class DisplayLogFileEventArgs : EventArgs
    {
        private string _logFilePath;

        public string LogFilePath  
        {
            get { return _logFilePath; }
        }
        public DisplayLogFileEventArgs(string logFilePath)
        {
            _logFilePath = logFilePath;
        }
    }
}
