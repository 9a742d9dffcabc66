// Stand-in for the CAD program's LAYER command: opens the Layer Manager palette; LAYERCLICK clicks on it
// as a user would.
using Autodesk.AutoCAD.LayerManager;
using Autodesk.AutoCAD.Runtime;

namespace CadHost
{
    internal partial class HostCommands
    {
        /// <summary>Shows the Layer Manager palette (FirstRunESW the first time in a run).</summary>
        [CommandMethod("CADHOST", "LAYER", CommandFlags.Modal)]
        public void Layer()
        {
            PaletteHost.Open();
        }

        /// <summary>Clicks a button, menu item or layer row of the open palette by its name (see
        /// LayerManagerControl.ClickItem); the palette then lists the layers again.</summary>
        [CommandMethod("CADHOST", "LAYERCLICK", CommandFlags.Modal)]
        public void LayerClick()
        {
            LayerManagerControl control = PaletteHost.OpenControl;
            string name = Host.Ask("Button, menu item or layer: ");
            if (control == null)
                Host.Show("The Layer Manager is not open.");
            else if (name != null && !control.ClickItem(name))
                Host.Show("Nothing enabled named " + name + " on the Layer Manager.");
            else if (name != null)
                PaletteHost.Raise(() => control.UpdateLayerManagerRequest(LayerManagerControl.RestoreType.Filter, false));
        }
    }
}
