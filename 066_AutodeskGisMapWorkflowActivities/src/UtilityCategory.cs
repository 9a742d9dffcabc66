/*
 * Toolbox category for utility activities. It sets a localized name and tooltip and loads its icon
 * from an embedded resource of the assembly that defines the runtime type.
 */
using System.Reflection;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Resource;
using System.Drawing.Design;
using System.Drawing;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// Catagory for Utility Activities
    /// </summary>
    public class UtilityCategory : MapToolboxCategory
    {
        /// <summary>
        /// Default Constructor
        /// </summary>
        public UtilityCategory()
        {
            this.Name = LocalizedStrings.GetString("Utility");
            this.Tooltip = LocalizedStrings.GetString("ToolBoxForGeneralActivity");
            this.CategoryImagePath = /*NOXLATE*/"Resources.GeneralCategory.ico";

            string resourcePath = "Autodesk.Gis.Map.Workflow.Activities.Resources.GeneralCategory.ico";

            Assembly classAssembly = Assembly.GetAssembly(this.GetType());
            System.IO.Stream stream = classAssembly.GetManifestResourceStream(resourcePath);
            
            // The manifest name must match the full resource name exactly; when no resource is
            // found, CategoryImage is left unset.
            if (stream != null)
            {
                this.CategoryImage = new System.Drawing.Bitmap(stream);
            }
        }
    }
}
