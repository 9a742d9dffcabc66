using System.Xml.Serialization;

namespace Renritor.Plot.Web.Components.PlotLibrary
{
    /// <summary>
    /// Data stored in each node of the plot library control's tree view
    /// </summary>
    public class PltTreeNodeTag
    {
        // The library item associated with this tree node
        private object nodeItem;

        /// <summary>
        /// The library item associated with this tree node
        /// </summary>
        public object NodeItem { get { return nodeItem; } set { nodeItem = value; } }
    }

}
