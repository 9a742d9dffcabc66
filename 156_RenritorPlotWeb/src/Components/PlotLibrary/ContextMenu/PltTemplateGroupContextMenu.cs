using Renritor.Forms;
using Renritor.Plot.Web.Components.PlotLibrary.Command;
using Renritor.Plot.Web.Properties;

namespace Renritor.Plot.Web.Components.PlotLibrary.ContextMenu
{
    /// <summary>
    /// Context menu of a plot template group
    /// </summary>
    public class PltTemplateGroupContextMenu : PltCommonContextMenuStrip
    {
        /// <summary>
        /// Creates and initializes a plot template group context menu
        /// </summary>
        /// <param name="library">Library containing the node</param>
        /// <param name="pltTreeNode">Tree node</param>
        public PltTemplateGroupContextMenu(PltPlotLibrary library, TreeNode pltTreeNode)
            : base(library, pltTreeNode)
        { }

        /// <summary>
        /// Add a menu item
        /// </summary>
        public override void AddMenuItems()
        {
            // Base items first, so the shared commands keep their position above the
            // group-specific one.
            base.AddMenuItems();

            // Same command type as the template menu, but with its own key and text resources.
            this.AddMenuItem(new PltCreateNewPlotCommand(this.Library, Resources.CreateNewPlotCommandKey, Resources.CreateNewPlotCommandText));
        }
    }
}
