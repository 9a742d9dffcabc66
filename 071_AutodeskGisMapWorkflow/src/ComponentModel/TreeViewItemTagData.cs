/*
 * Holds the payload attached to a tree view item, together with a flag saying whether that item is
 * bindable.
 */
using System.Drawing.Design;
using System.Workflow.ComponentModel.Design;
using Autodesk.Gis.Map.Workflow.Services;
using System.Workflow.ComponentModel;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    internal class TreeViewItemTagData
    {
        public object data;
        public bool isBindable;

        internal TreeViewItemTagData(object data, bool isBindable)
        {
            this.data = data;
            this.isBindable = isBindable;
        }
    }
}
