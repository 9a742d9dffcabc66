using Renritor.Forms;
using Renritor.Forms.Events;
using Renritor.Plot.Web.Components.PlotLibrary.Command;

namespace Renritor.Plot.Web.Components.PlotLibrary
{
    /// <summary>
    /// Event arguments for clicking on a dynamic menu item of the plot library control
    /// </summary>
    public class MenuItemClickedEventArgs : MenuItemClickEventArgs
    {
        // The plot command associated with this event
        private IPltCommand pltCommand;

        // The tree node associated with this event
        private TreeNode pltTreeNode;

        // The menu item that was clicked
        private MenuItem menuItem;

        /// <summary>
        /// The plot command associated with this event
        /// </summary>
        public IPltCommand PltCommand { get { return pltCommand; } set { pltCommand = value; } }

        /// <summary>
        /// The tree node associated with this event
        /// </summary>
        public TreeNode PltTreeNode { get { return pltTreeNode; } set { pltTreeNode = value; } }

        /// <summary>
        /// The menu item that was clicked
        /// </summary>
        public MenuItem MenuItem { get { return menuItem; } set { menuItem = value; } }

        /// <summary>
        /// Constructor for MenuItem click event
        /// </summary>
        /// <param name="menuItem">The menu item that was clicked</param>
        /// <param name="pltCommand">The plot command associated with this event</param>
        /// <param name="pltTreeNode">The tree node associated with this event</param>
        public MenuItemClickedEventArgs(MenuItem menuItem, IPltCommand pltCommand, TreeNode pltTreeNode)
        {
            // Record arguments
            this.menuItem = menuItem;
            // The command and tree node are stored exactly as passed, with no null check, so
            // handlers should expect either to be null when the click has no plot command or node
            // behind it.
            this.pltCommand = pltCommand;
            // All three properties have public setters, so a handler may replace the command, node
            // or menu item before later handlers of the same event read them.
            this.pltTreeNode = pltTreeNode;
        }
    }
}
