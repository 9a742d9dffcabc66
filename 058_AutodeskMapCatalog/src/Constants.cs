/*
 * Holds the string identifiers for the catalog's folder, metadata and resource commands as static
 * fields of one struct, so callers compare or pass these names instead of repeating literal
 * strings.
 */
using System.Windows.Forms;
using Autodesk.Map.Metadata;

namespace Autodesk.Map.Catalog
{
    /// <summary>
    /// Only static members are declared, so an instance of this struct carries no data; the names
    /// are read through the type itself.
    /// </summary>
    public struct Constants
    {
        /// <summary>
        /// These are static fields, not const, so each value is set when the type initializes and
        /// can still be reassigned at run time.
        /// </summary>
        public static string COMMAND_FOLDER_CONNECT = "Folder_Connect";
        public static string COMMAND_FOLDER_DISCONNECT = "Folder_Disconnect";
        public static string COMMAND_EDIT_METADATA = "Edit_Metadata";
        public static string COMMAND_COPY_METADATA = "Copy_Metadata";
        public static string COMMAND_PASTE_METADATA = "Paste_Metadata";
        public static string COMMAND_MAKE_TEMPLATE = "Make_Template";
        public static string COMMAND_UPDATE_AUTOFIELD = "Update_AutoField";
        public static string COMMAND_UPDATE_METADATA = "Update_Metadata";
        public static string COMMAND_CRAETE_METADATA_FROM_TEMPLATE = "Create_Metadata_From_Tempalte";
        public static string COMMAND_EXPORT_METADATA = "Export_Metadata";
        public static string COMMAND_IMPORT_METADATA = "Import_Metadata";
        public static string COMMAND_REFRESH_RESOURCE = "Refresh_Resource";
        public static string COMMAND_PUBLISH_METADATA = "Publish_Metadata";
        public static string COMMAND_PRINT_METADATA = "Print_Metadata";
        public static string COMMAND_MORE_METADATA = "More_Metadata";
    }
}
