using Autodesk.AutoCAD.ApplicationServices;

namespace Autodesk.Spatial.Studio.UI
{
    /// <summary>What the ribbon tells the map add-on.</summary>
    public static class RibbonAccessor
    {
        /// <summary>The arc tessellation option changed: the active drawing is regenerated to draw arcs anew.</summary>
        public static void NotifyTessellateOptionChanged()
        {
            Document document = Application.DocumentManager.MdiActiveDocument;
            if (document != null)
                document.Editor.Regen();
        }
    }
}
