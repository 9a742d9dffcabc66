/*
 * Base context menu whose items each wrap a plot command. AddMenuItem stores the command in the
 * item's Tag and copies its Enabled state at creation. A click forwards the item, the command and
 * the menu's tree node to the library's ContextMenuHandler.
 */
using Renritor.Plot.Web.Components.PlotLibrary.Command;
using Renritor.Forms;
using Renritor.Forms.Events;

namespace Renritor.Plot.Web.Components.PlotLibrary.ContextMenu
{
	/// <summary>
	/// Convenience class for implementing specific context menu strips.
	/// </summary>
	public class PltCommonContextMenuStrip : Menu
	{
		private PltPlotLibrary library;

		private TreeNode pltTreeNode;

		public PltCommonContextMenuStrip(PltPlotLibrary library, TreeNode pltTreeNode)
		{
			this.library = library;
			this.pltTreeNode = pltTreeNode;
			// AddMenuItems is virtual and called from this base constructor, so an override runs
			// before the subclass's constructor body.
			AddMenuItems();
		}

		public TreeNode PltTreeNode
		{
			get { return pltTreeNode; }
			// Changing the node does not rebuild the items; later clicks simply report the new
			// node.
			set { pltTreeNode = value; }
		}

		public PltPlotLibrary Library
		{
			get { return library; }
			set
			{
				library = value;
				// Setting the library rebuilds the items for the new library.
				base.MenuItems.Clear();
				AddMenuItems();
			}
		}

		public virtual void AddMenuItems()
		{
		}

    protected void AddMenuItem(IPltCommand command)
    {
      MenuItem menuItem = new MenuItem();
      menuItem.Text = command.ResourceText;
      menuItem.Tag = command;
      menuItem.Enabled = command.Enabled;
			menuItem.Click += ItemClicked;
      base.MenuItems.Add(menuItem);
    }
    private void ItemClicked(object sender, MenuItemClickEventArgs e)
    {
      MenuItem menuItem = sender as MenuItem;
      IPltCommand command = menuItem.Tag as IPltCommand;

			// send the event to PltPlotLibrary
			Library.ContextMenuHandler(this, new MenuItemClickedEventArgs(menuItem, command, pltTreeNode));
    }
	}
}
