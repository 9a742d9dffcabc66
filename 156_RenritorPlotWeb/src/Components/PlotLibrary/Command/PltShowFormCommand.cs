using Renritor.Forms;
using Renritor.Plot.Data;
using Renritor.Plot.Web.Components.PlotLibrary;

namespace Renritor.Plot.Web.Components.PlotLibrary.Command
{
  public class PltShowFormCommand : PltCommand
  {
    public PltShowFormCommand(PltPlotLibrary library, string resourceKey, string resourceText)
      : base(library, resourceKey, resourceText)
    { }

    /// <summary>
    /// Will call show form for the selected element in the Plot Library
    /// </summary>
    protected override void ExecuteCommand()
    {
      TreeNode selectedNode = library.PlotTree.SelectedNode;
      if (selectedNode == null)
      {
        //no element selected, exit
        return;
      }

      PltTreeNodeTag nodeTag = selectedNode.Tag as PltTreeNodeTag;
      if (nodeTag == null)
      {
        //not a valid node, exit
        return;
      }

      // Only library items carry a feature whose dialog can be opened.
      IPlotLibraryItem plotElement = nodeTag.NodeItem as IPlotLibraryItem;
      if (plotElement == null)
      {
        //no element found, exit
        return;
      }

      // Opening a form for a feature class without dialogs is skipped silently.
      if (library.Connection.Document.Dialogs.Item(plotElement.Feature.FeatureClass) == null)
      {
        //this feature class has no defined dialogs, exit
        return;
      }

      // Opens the dialog for this one feature, found by its class name and FID.
      library.Connection.Document.OpenDialog(plotElement.Feature.FeatureClass.Name,
        new long[] { plotElement.Feature.FID },
        true);
    }
  }
}
