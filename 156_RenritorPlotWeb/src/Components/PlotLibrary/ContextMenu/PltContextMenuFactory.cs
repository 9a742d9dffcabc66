/*
 * Chooses the context menu for a plot tree node by the type of the item in its tag.
 */
using Renritor.Forms;
using Renritor.Plot.Web.Components.PlotLibrary.Widgets;

namespace Renritor.Plot.Web.Components.PlotLibrary.ContextMenu
{
	public class PltContextMenuFactory
	{
		private PltPlotLibrary library;

		public PltContextMenuFactory(PltPlotLibrary library)
		{
			this.library = library;
		}

		/// <summary>
		/// An untagged node gets an empty menu. Menus are built with the library passed to this
		/// call, not the one given to the constructor.
		/// </summary>
		public Menu GetMenuForNode(TreeNode pltTreeNode, PltPlotLibrary library)
		{
			Menu menu = new Menu();
			PltTreeNodeTag tag = pltTreeNode.Tag as PltTreeNodeTag;
			if (tag != null)
			{
				menu = CreateMenuStrip(library, pltTreeNode);
			}
			return menu;
		}

		/// <summary>
		/// Dependent on the node associated, there will be another context menu to display.
		/// </summary>
		private Menu CreateMenuStrip(PltPlotLibrary library, TreeNode node)
		{
			Menu menuStrip = null;
			PltTreeNodeTag tag = node.Tag as PltTreeNodeTag;
			object obj = tag.NodeItem;
			// The checks run in this order, so an item that matches several interfaces gets the
			// first matching menu; an unmatched item gets an empty one.
			if (obj is Data.IPlot)
			{
				menuStrip = new PltPlotContextMenu(library, node);
			}
			else if (obj is Data.IPlotGroup)
			{
				menuStrip = new PltPlotGroupContextMenu(library, node);
			}
			else if (obj is Data.IPlotTemplate)
			{
				menuStrip = new PltTemplateContextMenu(library, node);
			}
			else if (obj is Data.IPlotTemplateGroup)
			{
				menuStrip = new PltTemplateGroupContextMenu(library, node);
			}
			else //just to be sure
			{
				menuStrip = new Menu();
			}
			return menuStrip;
		}
	}
}
