using System;
using System.Resources;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// An strongly typed resource class, for looking up localized strings, etc.
    /// </summary>
    public class LocalizedStrings
    {
        #region Class fields
        /// <summary>
        /// The type is looked up by its full name. If the name does not match, GetType returns null
        /// and the type initializer fails.
        /// </summary>
        static System.Resources.ResourceManager rm =
            new System.Resources.ResourceManager(
                "Autodesk.GeoSpatialManager.GMSchemaEditor.LocalizedStrings",
                System.Type.GetType("Autodesk.GeoSpatialManager.GMSchemaEditor.LocalizedStrings").Assembly
            );
        #endregion

        /// <summary>
        /// Constructor
        /// </summary>
        private LocalizedStrings()
        {
        }

        /// <summary>
        /// Returns the correct value for the specified property.
        /// </summary>
        /// <param name="id">Property id as a string</param>
        /// <returns>Value of the specified property for this specific language</returns>
        public static string GetString(string id) {

            string rm_string = null;

            // The editor's culture, when set, overrides the thread's UI culture.
            if (SchemaEditorForm.CurrentCulture != null) {
                rm_string = rm.GetString(id, SchemaEditorForm.CurrentCulture);
            } else {
                rm_string = rm.GetString(id);
            }

            // A missing key yields an empty string rather than null, so callers never see null.
            if (rm_string == null)
                return "";
            else
                return rm_string;
        }
    }
}
