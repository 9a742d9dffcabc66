// Stand-in for the map add-on's schema constants (Autodesk.Gis.Map.Constants, .Utilities): the names of
// the properties and classes its drawing data stores hold, and their string lengths.
namespace Autodesk.Gis.Map.Constants
{
    public static class MapConstants
    {
        public const int MaxFDOStrLen = 255;
        public const int MaxDictStr = 255;
        public const int MaxFeatureIDStrLen = 64;
        public const int MaxFeatureClassStrLen = 255;
        public const int MaxFeatureThemeStrLen = 255;
        public const int MaxConnectionName = 255;
        public const int MaxFeatureStrLen = 1024;
    }

    public static class GMConstants
    {
        public const string FdoClassDefault = "Default";
        public const string FdoClassDocument = "Document";
        public const string FdoPropIDName = "ID";
        public const string FdoPropShortClassDef = "ShortClassDef";
        public const string FdoPropTheme = "Theme";
        public const string FdoPropClassDef = "ClassDef";
        public const string FdoPropConnectionName = "ConnectionName";
        public const string FdoPropDictionary = "Dictionary";
        public const string FdoPropFeatureClass = "FeatureClass";
        public const string FdoPropObjectDataTable = "ObjectDataTable";
        public const string FdoAuxPropTheme = "AuxTheme";
        public const string FdoAuxPropGTheme = "AuxGTheme";
        public const string FdoAuxPropTable = "AuxTable";
    }
}

namespace Autodesk.Gis.Map.Utilities
{
    public static class Utility
    {
        public const string FDOLocation = "Location";
        public const string FDOGeometricType = "GeometricType";
        public const string FDOLinearReference = "LinearReference";
    }
}
