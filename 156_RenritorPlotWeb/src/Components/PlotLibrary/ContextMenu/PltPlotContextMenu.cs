/*
 * Builds the right-click menu for a plot node. The base class items come first, then commands to
 * show the form, preview as PNG and create a new plot. The PNG preview is enabled only when every
 * map of the plot defines a print capture.
 */
using Renritor.Data;
using Renritor.Plot.Web.Properties;
using Renritor.Plot.Data;
using Renritor.Plot.Data.Model;
using Renritor.Plot.Web.Components.PlotLibrary.Command;


using Renritor.Forms;
using Renritor.Graphic;

namespace Renritor.Plot.Web.Components.PlotLibrary.ContextMenu
{
    /// <summary>
    /// 图面节点上的右键菜单
    /// </summary>
    public class PltPlotContextMenu : PltCommonContextMenuStrip
    {
        /// <summary>
        /// 初始化一个新的 <see cref="PltPlotContextMenu"/>.
        /// </summary>
        /// <param name="library">图面库.</param>
        /// <param name="pltTreeNode">菜单所属树节点.</param>
        public PltPlotContextMenu(PltPlotLibrary library, TreeNode pltTreeNode)
            : base(library, pltTreeNode)
        {
        }

        /// <summary>
        /// 添加菜单项
        /// </summary>
        public override void AddMenuItems()
        {
            base.AddMenuItems();

            // The preview command is built before the map check so its Enabled flag can be set
            // before it is added.
            PltCommand command = new PltPreviewCommand(Library, Resources.PreviewPlotWithPNGCommandKey, Resources.PreviewPlotWithPNGCommandText, PreviewType.PNG);

            // Starts true, so a node whose tag is not a plot, or a plot with no maps, leaves the
            // preview enabled.
            bool isMapHasPrint = true;
            int mapCount = 0;

            PltTreeNodeTag tag = PltTreeNode.Tag as PltTreeNodeTag;
            if (tag != null && tag.NodeItem is IPlot)
            {
                IPlot plot = tag.NodeItem as IPlot;
                foreach (IPlotMap map in ((IPlotBase)plot).Maps)
                {
                    mapCount++;
                    // Stops at the first map without a print capture. For example, with three maps
                    // where the second lacks one, the loop ends there and the preview is disabled.
                    if (!map.IsCaptureDefined(CaptureDefinitions.Print))
                    {
                        isMapHasPrint = false;
                        break;
                    }
                }
            }

            command.Enabled = isMapHasPrint;

            // The order of these calls sets the order of the items after the base ones.
            AddMenuItem(new PltShowFormCommand(Library, Resources.ShowFormCommandKey, Resources.ShowFormCommandText));
            AddMenuItem(command);
            AddMenuItem(new PltCreateNewPlotCommand(Library, Resources.CreateNewPlotCommandKey, Resources.CreateNewPlotCommandText));
        }
    }
}
