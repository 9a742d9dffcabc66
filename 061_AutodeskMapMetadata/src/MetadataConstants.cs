/*
 * Holds paths, file extensions, a clipboard format name, a localized hint and autosync key strings
 * used across the metadata code. The static paths are computed once, when the class is first used.
 * Default configuration files live under the application's startup folder, while working
 * configuration files, templates and backups live under the machine-wide common application data
 * folder. Each configuration file has two names, an older and a newer one, in both locations.
 */
using System;
using System.Text;
using System.Windows.Forms;
using System.IO;

namespace Autodesk.Map.Metadata
{
    public class MetadataConstants
    {
        /// <summary>
        /// The trailing separator lets the relative Support paths below be appended by plain string
        /// concatenation.
        /// </summary>
        public static string METADATA_CONFIGURATION_PATH = Application.StartupPath + Path.DirectorySeparatorChar;

        /// <summary>
        /// This relies on METADATA_CONFIGURATION_PATH being declared above it, since static
        /// initializers run in textual order. Moved below, that field would still be null here, and
        /// the result would be only the relative part.
        /// </summary>
        public static string METADATA_DEFAULT_CONFIGURATION_FILE = METADATA_CONFIGURATION_PATH + Path.Combine("Support", "Metadata", "MetadataConfiguration.xml");
        public static string METADATA_DEFAULT_CONFIGURATION_FILE_NEW = METADATA_CONFIGURATION_PATH + Path.Combine("Support", "Metadata", "MetadataConfig.xml");

        public static string METADATA_CONFIGURATION_FILE = Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), "Autodesk", "Runtime", "Metadata", "MetadataConfiguration.xml");
        public static string METADATA_CONFIGURATION_FILE_NEW = Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), "Autodesk", "Runtime", "Metadata", "MetadataConfig.xml");

        /// <summary>
        /// The trailing separator lets callers append a file name directly. The backup directory is
        /// the parent Metadata folder itself, so backups sit beside the configuration files.
        /// </summary>
        public static string METADATA_TEMPLATE_DIRECTORY = Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), "Autodesk", "Runtime", "Metadata", "Template") + Path.DirectorySeparatorChar;
        public static string METADATA_BACKUP_DIRECTORY = Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), "Autodesk", "Runtime", "Metadata") + Path.DirectorySeparatorChar;

        public const string METADATA_FILE_EXTENSION = ".mtd";
        public const string METADATA_TEMPLATE_EXTENSION = ".xml";

        public const string METADATA_CLIPBOARD_FORMAT = "Autodesk.Map.Metadata";

        /// <summary>
        /// This is read from the resource manager during static initialization, so the hint keeps
        /// the culture in effect when the class is first used.
        /// </summary>
        public static string REQUIRED_FIELD_HINT = ResourceMgr.Instance.GetString("Required_Field");

        //AUTOSYNC constants
        public const string AUTOSYNC_GEOSPATIAL_DATA_PRESENTATION_FORM = "AUTOSYNC_GEOSPATIAL_DATA_PRESENTATION_FORM";
        /// <summary>
        /// Each autosync key's string value is identical to its constant name.
        /// </summary>
        public const string AUTOSYNC_ONLINE_LINKAGE = "AUTOSYNC_ONLINE_LINKAGE";
        public const string AUTOSYNC_ABSTRACT = "AUTOSYNC_ABSTRACT";
        public const string AUTOSYNC_NATIVE_DATASET_ENVIRONMENT = "AUTOSYNC_NATIVE_DATASET_ENVIRONMENT";
        public const string AUTOSYNC_FORMAT_NAME = "AUTOSYNC_FORMAT_NAME";
        public const string AUTOSYNC_TRANSFER_SIZE = "AUTOSYNC_TRANSFER_SIZE";
        public const string AUTOSYNC_NETWORK_RESOURCE_NAME = "AUTOSYNC_NETWORK_RESOURCE_NAME";
        public const string AUTOSYNC_METADATA_DATE = "AUTOSYNC_METADATA_DATE";
        public const string AUTOSYNC_METADATA_STANDARD_NAME = "AUTOSYNC_METADATA_STANDARD_NAME";
        public const string AUTOSYNC_METADATA_STANDARD_VERSION = "AUTOSYNC_METADATA_STANDARD_VERSION";
        public const string AUTOSYNC_METADATA_TIME_CONVENTION = "AUTOSYNC_METADATA_TIME_CONVENTION";
        public const string AUTOSYNC_TITLE = "AUTOSYNC_TITLE";
        public const string AUTOSYNC_WEST_BOUNDING_COORDINATE = "AUTOSYNC_WEST_BOUNDING_COORDINATE";
        public const string AUTOSYNC_EAST_BOUNDING_COORDINATE = "AUTOSYNC_EAST_BOUNDING_COORDINATE";
        public const string AUTOSYNC_NORTH_BOUNDING_COORDINATE = "AUTOSYNC_NORTH_BOUNDING_COORDINATE";
        public const string AUTOSYNC_SOUTH_BOUNDING_COORDINATE = "AUTOSYNC_SOUTH_BOUNDING_COORDINATE";
        public const string AUTOSYNC_SPATIAL_DATA_ORGANIZATION = "AUTOSYNC_SPATIAL_DATA_ORGANIZATION";
        public const string AUTOSYNC_ABSCISSA_RESOLUTION = "AUTOSYNC_ABSCISSA_RESOLUTION";
        public const string AUTOSYNC_ORDINATE_RESOLUTION = "AUTOSYNC_ORDINATE_RESOLUTION";
        public const string AUTOSYNC_HORIZONTAL_COORDINATE_SYSTEM = "AUTOSYNC_HORIZONTAL_COORDINATE_SYSTEM";
        public const string AUTOSYNC_ENTITY_AND_ATTRIBUTE = "AUTOSYNC_ENTITY_AND_ATTRIBUTE";
    }
}
