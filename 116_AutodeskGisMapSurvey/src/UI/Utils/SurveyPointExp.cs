/*
 * Presents a survey point's attributes as editable entries for a property grid. The wrapped object
 * is stored untyped and returned by SurveyObject. Each property reads and writes through the base
 * class indexer under a literal key and casts the result to SurveyProperty. Attributes on each
 * property set the localized description and category, mark it editable, and choose how its value
 * is shown: numeric converters, a string converter, an enumerated-string converter with a
 * CollectionString list, or a date-time editor for the two time stamps. ToString supplies a
 * localized name for the point as a whole.
 */
using Autodesk.Gis.Map.Survey;
using Autodesk.Gis.Map.Survey.Resources;
using Autodesk.Gis.Map.Survey.UI.Utils;

namespace Autodesk.Gis.Map.Survey.UI.Utils
{
    /// <summary>
    /// SurveyPointExp
    /// </summary>
    public class SurveyPointExp : SurveyBaseExp
    {
        /// <summary>
        /// Any object is accepted, null included; nothing here checks its type.
        /// </summary>
        private object objToExp = null;
        /// <summary>
        /// SurveyPointExp Constructor
        /// </summary>
        public SurveyPointExp(object baseObject)
        {
            // Stored as is; no member of this class reads from it except the SurveyObject getter.
            objToExp = baseObject;
        }
        /// <summary>
        /// SurveyObject
        /// </summary>
        public override object SurveyObject
        {
            // Returns the constructor argument unchanged, or null if null was passed.
            get
            {
                return objToExp;
            }

        }
        /// <summary>
        /// ToString
        /// </summary>
        public override string ToString()
        {
            // Returns a localized label instead of the default type name; every point shows the
            // same label, since nothing from the wrapped object goes into it.
            return LocalizedStrings.GetString("SurveyPointName");
        }
        #region Properties
        /// <summary>
        /// Latitude
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyPointLatitudeDesc"), GlobalizedCategoryAttribute("SurveyPointCat"), System.ComponentModel.ReadOnly(false), System.ComponentModel.TypeConverter(typeof(Autodesk.Gis.Map.Survey.UI.Utils.DoubleDataConverter))]
        public SurveyProperty Latitude
        {
            get
            {
                // The cast is unchecked: a null entry comes back as null, while a stored value of
                // any other type throws InvalidCastException.
                return (SurveyProperty)(this["Latitude"]);
            }
            set
            {
                // The key is a literal string, so renaming this property leaves the lookup on the
                // old key; throughout this class, key and property name are kept identical.
                this["Latitude"] = value;
            }
        }
        /// <summary>
        /// Longitude
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyPointLongitudeDesc"), GlobalizedCategoryAttribute("SurveyPointCat"), System.ComponentModel.ReadOnly(false), System.ComponentModel.TypeConverter(typeof(Autodesk.Gis.Map.Survey.UI.Utils.DoubleDataConverter))]
        public SurveyProperty Longitude
        {
            get
            {
                // Same pattern as Latitude: an indexer read plus a cast, with DoubleDataConverter
                // as the grid's converter.
                return (SurveyProperty)(this["Longitude"]);
            }
            set
            {
                this["Longitude"] = value;
            }
        }
        /// <summary>
        /// ZoneNumber
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyPointZoneNumberDesc"), GlobalizedCategoryAttribute("SurveyPointCat"), System.ComponentModel.ReadOnly(false), System.ComponentModel.TypeConverter(typeof(Autodesk.Gis.Map.Survey.UI.Utils.ShortDataConverter))]
        public SurveyProperty ZoneNumber
        {
            get
            {
                // Shown through ShortDataConverter, unlike the coordinates, which use
                // DoubleDataConverter.
                return (SurveyProperty)(this["ZoneNumber"]);
            }
            set
            {
                this["ZoneNumber"] = value;
            }
        }
        /// <summary>
        /// TimeStamp
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyPointTimeStampDesc"), GlobalizedCategoryAttribute("SurveyPointCat"), System.ComponentModel.ReadOnly(false), System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.DateTimeEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty TimeStamp
        {
            get
            {
                // TimeStamp has no TypeConverter; its Editor attribute attaches DateTimeEditor as
                // the UITypeEditor the grid uses for editing.
                return (SurveyProperty)(this["TimeStamp"]);
            }
            set
            {
                this["TimeStamp"] = value;
            }
        }
        /// <summary>
        /// SurveyVerticalOrder
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyPointSurveyVerticalOrderDesc"), GlobalizedCategoryAttribute("SurveyPointCat"), System.ComponentModel.ReadOnly(false), System.ComponentModel.TypeConverter(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringDataConverter))]
        public SurveyProperty SurveyVerticalOrder
        {
            get
            {
                // SurveyVerticalOrder, SurveyOrder and SurveyHorizontalOrder all use
                // StringDataConverter and carry no CollectionString list, unlike the enumerated
                // properties.
                return (SurveyProperty)(this["SurveyVerticalOrder"]);
            }
            set
            {
                this["SurveyVerticalOrder"] = value;
            }
        }
        /// <summary>
        /// SurveyPointType
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyPointSurveyPointTypeDesc"), GlobalizedCategoryAttribute("SurveyPointCat"), System.ComponentModel.ReadOnly(false), System.ComponentModel.TypeConverter(typeof(Autodesk.Gis.Map.Survey.UI.Utils.EnumStringConverter))]
        [CollectionString("monument, control, sideshot, boundary, \"natural boundary\",  traverse, reference, administrative")]
        public SurveyProperty SurveyPointType
        {
            get
            {
                // The list of choices exists only as the CollectionString attribute text; no enum
                // type backs this property in this class.
                return (SurveyProperty)(this["SurveyPointType"]);
            }
            set
            {
                this["SurveyPointType"] = value;
            }
        }
        /// <summary>
        /// SurveyOrder
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyPointSurveyOrderDesc"), GlobalizedCategoryAttribute("SurveyPointCat"), System.ComponentModel.ReadOnly(false), System.ComponentModel.TypeConverter(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringDataConverter))]
        public SurveyProperty SurveyOrder
        {
            get
            {
                // Read by literal key like the rest; no property in this class has an ordering
                // attribute, unlike the point group class.
                return (SurveyProperty)(this["SurveyOrder"]);
            }
            set
            {
                this["SurveyOrder"] = value;
            }
        }
        /// <summary>
        /// SurveyHorizontalOrder
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyPointSurveyHorizontalOrderDesc"), GlobalizedCategoryAttribute("SurveyPointCat"), System.ComponentModel.ReadOnly(false), System.ComponentModel.TypeConverter(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringDataConverter))]
        public SurveyProperty SurveyHorizontalOrder
        {
            get
            {
                return (SurveyProperty)(this["SurveyHorizontalOrder"]);
            }
            set
            {
                this["SurveyHorizontalOrder"] = value;
            }
        }
        /// <summary>
        /// State
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyPointStateDesc"), GlobalizedCategoryAttribute("SurveyPointCat"), System.ComponentModel.ReadOnly(false), System.ComponentModel.TypeConverter(typeof(Autodesk.Gis.Map.Survey.UI.Utils.EnumStringConverter))]
        [CollectionString("abandoned, destroyed, existing, proposed")]
        public SurveyProperty State
        {
            get
            {
                // The four-entry State list is the same one the point group class uses, so
                // changing one leaves the two lists different.
                return (SurveyProperty)(this["State"]);
            }
            set
            {
                this["State"] = value;
            }
        }
        /// <summary>
        /// RoleType
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyPointRoleTypeDesc"), GlobalizedCategoryAttribute("SurveyPointCat"), System.ComponentModel.ReadOnly(false), System.ComponentModel.TypeConverter(typeof(Autodesk.Gis.Map.Survey.UI.Utils.EnumStringConverter))]
        [CollectionString("measured, \"to stake out\", \"staked out\", calculated, \"assistance point\", \"user entered point\", \"control point\"")]
        public SurveyProperty RoleType
        {
            get
            {
                // RoleType, State, SurveyPointType and DTMAttribute are the four properties here
                // that use EnumStringConverter.
                return (SurveyProperty)(this["RoleType"]);
            }
            set
            {
                this["RoleType"] = value;
            }
        }
        /// <summary>
        /// PositionalUncertainity
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyPointPositionalUncertainityDesc"), GlobalizedCategoryAttribute("SurveyPointCat"), System.ComponentModel.ReadOnly(false), System.ComponentModel.TypeConverter(typeof(Autodesk.Gis.Map.Survey.UI.Utils.DoubleDataConverter))]
        public SurveyProperty PositionalUncertainity
        {
            get
            {
                // The uncertainty and standard-error properties are all doubles shown through
                // DoubleDataConverter.
                return (SurveyProperty)(this["PositionalUncertainity"]);
            }
            set
            {
                this["PositionalUncertainity"] = value;
            }
        }
        /// <summary>
        /// OriginalObjectId
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyPointOriginalObjectIdDesc"), GlobalizedCategoryAttribute("SurveyPointCat"), System.ComponentModel.ReadOnly(false), System.ComponentModel.TypeConverter(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringDataConverter))]
        public SurveyProperty OriginalObjectId
        {
            get
            {
                // OriginalObjectId is marked ReadOnly(false), like every property here, so it is
                // editable in the grid as well.
                return (SurveyProperty)(this["OriginalObjectId"]);
            }
            set
            {
                this["OriginalObjectId"] = value;
            }
        }
        /// <summary>
        /// NorthingStdError
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyPointNorthingStdErrorDesc"), GlobalizedCategoryAttribute("SurveyPointCat"), System.ComponentModel.ReadOnly(false), System.ComponentModel.TypeConverter(typeof(Autodesk.Gis.Map.Survey.UI.Utils.DoubleDataConverter))]
        public SurveyProperty NorthingStdError
        {
            get
            {
                return (SurveyProperty)(this["NorthingStdError"]);
            }
            set
            {
                this["NorthingStdError"] = value;
            }
        }
        /// <summary>
        /// Name
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyPointNameDesc"), GlobalizedCategoryAttribute("SurveyPointCat"), System.ComponentModel.ReadOnly(false), System.ComponentModel.TypeConverter(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringDataConverter))]
        public SurveyProperty Name
        {
            get
            {
                return (SurveyProperty)(this["Name"]);
            }
            set
            {
                // Unlike the Name setter of SurveyPointGroupExp, no key check runs here; a
                // duplicate or empty name is handed to the indexer unchecked.
                this["Name"] = value;
            }
        }
        /// <summary>
        /// LocalUncertainity
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyPointLocalUncertainityDesc"), GlobalizedCategoryAttribute("SurveyPointCat"), System.ComponentModel.ReadOnly(false), System.ComponentModel.TypeConverter(typeof(Autodesk.Gis.Map.Survey.UI.Utils.DoubleDataConverter))]
        public SurveyProperty LocalUncertainity
        {
            // Every property in this class names the same SurveyPointCat category key.
            get
            {
                return (SurveyProperty)(this["LocalUncertainity"]);
            }
            set
            {
                this["LocalUncertainity"] = value;
            }
        }
        /// <summary>
        /// ElevationStdError
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyPointElevationStdErrorDesc"), GlobalizedCategoryAttribute("SurveyPointCat"), System.ComponentModel.ReadOnly(false), System.ComponentModel.TypeConverter(typeof(Autodesk.Gis.Map.Survey.UI.Utils.DoubleDataConverter))]
        public SurveyProperty ElevationStdError
        {
            get
            {
                return (SurveyProperty)(this["ElevationStdError"]);
            }
            set
            {
                this["ElevationStdError"] = value;
            }
        }
        /// <summary>
        /// EastingStdError
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyPointEastingStdErrorDesc"), GlobalizedCategoryAttribute("SurveyPointCat"), System.ComponentModel.ReadOnly(false), System.ComponentModel.TypeConverter(typeof(Autodesk.Gis.Map.Survey.UI.Utils.DoubleDataConverter))]
        public SurveyProperty EastingStdError
        {
            get
            {
                // EastingStdError, NorthingStdError and ElevationStdError are independent entries;
                // nothing here relates them to each other or to the positional uncertainty.
                return (SurveyProperty)(this["EastingStdError"]);
            }
            set
            {
                this["EastingStdError"] = value;
            }
        }
        /// <summary>
        /// DeterminedTimeStamp
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyPointDeterminedTimeStampDesc"), GlobalizedCategoryAttribute("SurveyPointCat"), System.ComponentModel.ReadOnly(false), System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.DateTimeEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty DeterminedTimeStamp
        {
            get
            {
                // DeterminedTimeStamp shares the DateTimeEditor setup of TimeStamp and likewise
                // has no TypeConverter.
                return (SurveyProperty)(this["DeterminedTimeStamp"]);
            }
            set
            {
                this["DeterminedTimeStamp"] = value;
            }
        }
        /// <summary>
        /// Description
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyPointDescriptionDesc"), GlobalizedCategoryAttribute("SurveyPointCat"), System.ComponentModel.ReadOnly(false), System.ComponentModel.TypeConverter(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringDataConverter))]
        public SurveyProperty Description
        {
            get
            {
                return (SurveyProperty)(this["Description"]);
            }
            set
            {
                this["Description"] = value;
            }
        }
        /// <summary>
        /// DTMAttribute
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyPointDTMAttributeDesc"), GlobalizedCategoryAttribute("SurveyPointCat"), System.ComponentModel.ReadOnly(false), System.ComponentModel.TypeConverter(typeof(Autodesk.Gis.Map.Survey.UI.Utils.EnumStringConverter))]
        [CollectionString("determinebyfeature, donotinclude, spot, spotandbreak, void, drapevoid, breakvoid, island, boundary, contour, feature, ground, xsection, user")]
        public SurveyProperty DTMAttribute
        {
            get
            {
                // The fourteen DTMAttribute choices match those of the point group's DTMAttribute
                // exactly.
                return (SurveyProperty)(this["DTMAttribute"]);
            }
            set
            {
                // Writes whatever SurveyProperty is given, null included; any validation is left
                // to the indexer.
                this["DTMAttribute"] = value;
            }
        }
        /// <summary>
        /// Code
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyPointCodeDesc"), GlobalizedCategoryAttribute("SurveyPointCat"), System.ComponentModel.ReadOnly(false), System.ComponentModel.TypeConverter(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringDataConverter))]
        public SurveyProperty Code
        {
            get
            {
                // Code, like Name and Description, uses StringDataConverter with no list of
                // allowed values.
                return (SurveyProperty)(this["Code"]);
            }
            set
            {
                this["Code"] = value;
            }
        }
        #endregion
    }
}
