/*
 * Nests tooltip content sources as plain holders: FileReferences holds a ToolTipFileReferences,
 * which holds a ToolTipDefaultContentSources wrapping a string list.
 */
using System.Collections.Generic;

namespace Autodesk.AutoCAD.Customization
{
  internal class FileReferences
    {
        public ToolTipFileReferences ToolTipFileReferences
        {
            get { return mToolTipFileReferences; }
            set { mToolTipFileReferences = value; }
        } 
        
        private ToolTipFileReferences mToolTipFileReferences;
    }
    internal class ToolTipFileReferences
    {
        public ToolTipDefaultContentSources ContentSources
        {
            get
            { return mContentSources; }
            set
            { mContentSources = value; }
        } 
        private ToolTipDefaultContentSources mContentSources;
    }
    internal class ToolTipDefaultContentSources
    {
        /// <summary>
        /// The list is created with its owner and has no setter, so it is never null and callers
        /// edit it in place.
        /// </summary>
        private List<string> msContentSources = new List<string>();
        public List<string> ContentSources
        {
            get { return msContentSources; }
        }
    }
}
