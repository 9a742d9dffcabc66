// The print-layout commands of the map workflow (managemapsinvps, creategrids, createlegend) and the
// display manager's map list the maps-in-viewports window reads. Managing maps in viewports runs
// the workflow the window writes; grids, graticules and legends are drawn by the add-on's native
// print-layout engine, which is not here.
using System;
using System.Windows.Media.Imaging;
using Autodesk.Gis.Map.Workflow.Services.Runtime;
using Application = Autodesk.AutoCAD.ApplicationServices.Application;

namespace Autodesk.Gis.Map.Workflow.Manager.PrintLayout
{
    public static class PrintLayoutCommands
    {
        /// <summary>Asks which map goes into which viewport and runs the workflow that does it.</summary>
        public static void ManageMapsInVPs()
        {
            ManageMapsInVPsWindow window = new ManageMapsInVPsWindow();
            if (Application.ShowModalWindow(window) == true)
                MapWorkflowRuntimeService.GetInstance().RunWorkflow(window.FinalWorkflow, null);
        }

        public static void CreateGridsAndGraticules()
        {
            throw new NotSupportedException("Grids and graticules are made by the map add-on's native print-layout engine, which is not installed.");
        }

        public static void CreateLegend()
        {
            throw new NotSupportedException("Legends are made by the map add-on's native print-layout engine, which is not installed.");
        }
    }

    /// <summary>A map or layer as the window lists it: its name and whether it is checked.</summary>
    public class DMElement
    {
        public string Name { get; set; }
        public bool Visible { get; set; }
    }

    /// <summary>The display manager's maps as the window shows them.</summary>
    public class DMMapManager
    {
        private static readonly DMMapManager instance = new DMMapManager();

        public static DMMapManager Instance { get { return instance; } }

        /// <summary>The map's thumbnail; null when none is kept: the display manager draws them
        /// natively, so no map has one here.</summary>
        public BitmapImage GetThumbnailForMap(string mapName)
        {
            return null;
        }
    }
}
