/*
 * Builds the right-click menu for a plot group node: the base class items, followed by a single
 * command to create a new plot.
 */
using Renritor.Plot.Web.Components.PlotLibrary.Command;
using Renritor.Plot.Web.Properties;

using Renritor.Forms;

namespace Renritor.Plot.Web.Components.PlotLibrary.ContextMenu
{
    /// <summary>
    /// 图面分组节点上的右键菜单
    /// </summary>
    public class PltPlotGroupContextMenu : PltCommonContextMenuStrip
    {
        /// <summary>
        /// 初始化一个新的 <see cref="PltPlotGroupContextMenu"/>.
        /// </summary>
        /// <param name="library">图面库.</param>
        /// <param name="pltTreeNode">菜单所属树节点.</param>
        public PltPlotGroupContextMenu(PltPlotLibrary library, TreeNode pltTreeNode)
            : base(library, pltTreeNode)
        {
        }

        /// <summary>
        /// 添加菜单项
        /// </summary>
        public override void AddMenuItems()
        {
            base.AddMenuItems();
            
            // Added after base.AddMenuItems, so it follows the base entries. Unlike the plot node
            // menu, there are no show-form or preview entries here.
            AddMenuItem(new PltCreateNewPlotCommand(Library, Resources.CreateNewPlotCommandKey, Resources.CreateNewPlotCommandText));
        }
    }
}
