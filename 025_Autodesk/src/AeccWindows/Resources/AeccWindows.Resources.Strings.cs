using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Globalization;
using System.Resources;

namespace AeccWindows.Resources
{
    [GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    [DebuggerNonUserCode]
    internal class Strings
    {
        private static ResourceManager resourceMan;

        private static CultureInfo resourceCulture;

        internal Strings()
        {
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static ResourceManager ResourceManager
        {
            get
            {
                if (object.ReferenceEquals(resourceMan, null))
                {
                    ResourceManager resourceManager = (resourceMan = new ResourceManager("AeccWindows.Resources.Strings", typeof(Strings).Assembly));
                }
                return resourceMan;
            }
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static CultureInfo Culture
        {
            get
            {
                return resourceCulture;
            }
            set
            {
                resourceCulture = value;
            }
        }

        internal static string TAB_TITLE_ALIGNMENT => ResourceManager.GetString("TAB_TITLE_ALIGNMENT", resourceCulture);

        internal static string TAB_TITLE_ASSEMBLY => ResourceManager.GetString("TAB_TITLE_ASSEMBLY", resourceCulture);

        internal static string TAB_TITLE_CORRIDOR => ResourceManager.GetString("TAB_TITLE_CORRIDOR", resourceCulture);

        internal static string TAB_TITLE_FEATURE_LINE => ResourceManager.GetString("TAB_TITLE_FEATURE_LINE", resourceCulture);

        internal static string TAB_TITLE_OFFSET_ALIGNMENT => ResourceManager.GetString("TAB_TITLE_OFFSET_ALIGNMENT", resourceCulture);

        internal static string TAB_TITLE_CURBRETURN_ALIGNMENT => ResourceManager.GetString("TAB_TITLE_CURBRETURN_ALIGNMENT", resourceCulture);

        internal static string TAB_TITLE_PARCEL => ResourceManager.GetString("TAB_TITLE_PARCEL", resourceCulture);

        internal static string TAB_TITLE_PROFILE => ResourceManager.GetString("TAB_TITLE_PROFILE", resourceCulture);

        internal static string TAB_TITLE_PROFILE_VIEW => ResourceManager.GetString("TAB_TITLE_PROFILE_VIEW", resourceCulture);

        internal static string TAB_TITLE_PIPENETWORKS => ResourceManager.GetString("TAB_TITLE_PIPENETWORKS", resourceCulture);

        internal static string TAB_TITLE_SUBASSEMBLY => ResourceManager.GetString("TAB_TITLE_SUBASSEMBLY", resourceCulture);

        internal static string TAB_TITLE_SURFACE_GRID => ResourceManager.GetString("TAB_TITLE_SURFACE_GRID", resourceCulture);

        internal static string TAB_TITLE_SURFACE_GRID_VOL => ResourceManager.GetString("TAB_TITLE_SURFACE_GRID_VOL", resourceCulture);

        internal static string TAB_TITLE_SURFACE_TIN => ResourceManager.GetString("TAB_TITLE_SURFACE_TIN", resourceCulture);

        internal static string TAB_TITLE_SURFACE_TIN_VOL => ResourceManager.GetString("TAB_TITLE_SURFACE_TIN_VOL", resourceCulture);

        internal static string TAB_TITLE_SURFACE_DATA_REFERENCE => ResourceManager.GetString("TAB_TITLE_SURFACE_DATA_REFERENCE", resourceCulture);

        internal static string TAB_TITLE_SURVEY_FIGURE => ResourceManager.GetString("TAB_TITLE_SURVEY_FIGURE", resourceCulture);

        internal static string TAB_TITLE_SURVEY_NETWORK => ResourceManager.GetString("TAB_TITLE_SURVEY_NETWORK", resourceCulture);

        internal static string TAB_TITLE_MASS_HAUL_LINE => ResourceManager.GetString("TAB_TITLE_MASS_HAUL_LINE", resourceCulture);

        internal static string TAB_TITLE_MASS_HAUL_VIEW => ResourceManager.GetString("TAB_TITLE_MASS_HAUL_VIEW", resourceCulture);

        internal static string TAB_TITLE_VIEW_FRAME => ResourceManager.GetString("TAB_TITLE_VIEW_FRAME", resourceCulture);

        internal static string TAB_TITLE_VIEW_FRAME_GROUP => ResourceManager.GetString("TAB_TITLE_VIEW_FRAME_GROUP", resourceCulture);

        internal static string TAB_TITLE_MATCH_LINE => ResourceManager.GetString("TAB_TITLE_MATCH_LINE", resourceCulture);

        internal static string TAB_TITLE_SAMPLE_LINE => ResourceManager.GetString("TAB_TITLE_SAMPLE_LINE", resourceCulture);

        internal static string TAB_TITLE_SAMPLE_LINE_GROUP => ResourceManager.GetString("TAB_TITLE_SAMPLE_LINE_GROUP", resourceCulture);

        internal static string TAB_TITLE_INTERSECTION => ResourceManager.GetString("TAB_TITLE_INTERSECTION", resourceCulture);

        internal static string TAB_TITLE_SECTION => ResourceManager.GetString("TAB_TITLE_SECTION", resourceCulture);

        internal static string TAB_TITLE_CORRIDOR_SECTION => ResourceManager.GetString("TAB_TITLE_CORRIDOR_SECTION", resourceCulture);

        internal static string TAB_TITLE_MATERIAL_SECTION => ResourceManager.GetString("TAB_TITLE_MATERIAL_SECTION", resourceCulture);

        internal static string TAB_TITLE_PIPE_NETWORK_SECTION => ResourceManager.GetString("TAB_TITLE_PIPE_NETWORK_SECTION", resourceCulture);

        internal static string TAB_TITLE_SECTION_SHEET => ResourceManager.GetString("TAB_TITLE_SECTION_SHEET", resourceCulture);

        internal static string TAB_TITLE_SECTION_VIEW => ResourceManager.GetString("TAB_TITLE_SECTION_VIEW", resourceCulture);

        internal static string TAB_TITLE_COGO_POINT => ResourceManager.GetString("TAB_TITLE_COGO_POINT", resourceCulture);

        internal static string TAB_TITLE_SURVEY_POINT => ResourceManager.GetString("TAB_TITLE_SURVEY_POINT", resourceCulture);

        internal static string TAB_TITLE_LABELS => ResourceManager.GetString("TAB_TITLE_LABELS", resourceCulture);
    }
}
