using Renritor.Forms;
using Renritor.Plot.Web.Components.PlotLibrary.Command;
using Renritor.Plot.Web.Properties;

namespace Renritor.Plot.Web.Components.PlotLibrary.ContextMenu
{
    /// <summary>
    /// Context menu of a plot template
    /// </summary>
    public class PltTemplateContextMenu : PltCommonContextMenuStrip
    {
        /// <summary>
        /// Creates and initializes a plot template context menu
        /// </summary>
        /// <param name="library">Library containing the node</param>
        /// <param name="pltTreeNode">Tree node</param>
        public PltTemplateContextMenu(PltPlotLibrary library, TreeNode pltTreeNode)
            : base(library, pltTreeNode)
        { }

        /// <summary>
        /// Add a menu item
        /// </summary>
        public override void AddMenuItems()
        {
            // Base items are added first, so the shared commands come before the template-specific
            // ones.
            base.AddMenuItems();

            // The form and new-plot commands get only the library, not this node, so they depend
            // on the library's current selection.
            this.AddMenuItem(new PltShowFormCommand(this.Library, Resources.ShowFormCommandKey, Resources.ShowFormCommandText));
            this.AddMenuItem(new PltCreateNewPlotCommand(this.Library, Resources.CreateNewPlotWithTemplateKey, Resources.CreateNewPlotWithTemplateText));
        }
    }
}
