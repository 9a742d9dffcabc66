using System.Drawing;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    /// <summary>
    /// A tab of the activities toolbox: its name, tooltip and image (an image in memory, else a
    /// manifest resource path relative to the activity's assembly name).
    /// </summary>
    public class MapToolboxCategory
    {
        public string Name { get; set; }
        public string Tooltip { get; set; }
        public string CategoryImagePath { get; set; }
        public Image CategoryImage { get; set; }

        public MapToolboxCategory()
            : this(string.Empty, string.Empty, string.Empty)
        {
        }

        public MapToolboxCategory(string name, string tooltip, string categoryImagePath)
        {
            this.Name = name;
            this.Tooltip = tooltip;
            this.CategoryImagePath = categoryImagePath;
        }
    }
}
