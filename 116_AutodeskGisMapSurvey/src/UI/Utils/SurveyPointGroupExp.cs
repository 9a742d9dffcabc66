/*
 * Presents a survey point group's shared attributes as property-grid entries, using the same
 * pattern as the point wrapper: an untyped stored object, a localized ToString, and properties
 * that read and write SurveyProperty values through the base class indexer by literal key. The
 * class-level PropertySorterConverter works with PropertyOrderAttribute values that give Name 0,
 * Description 1 and State 2; the other three properties have no order value. The Name setter is
 * the only member that calls the base class's CheckKeyValue before storing.
 */
using Autodesk.Gis.Map.Survey;
using Autodesk.Gis.Map.Survey.Resources;
using Autodesk.Gis.Map.Survey.UI.Utils;

namespace Autodesk.Gis.Map.Survey.UI.Utils
{
    /// <summary>
    /// SurveyPointGroupExp
    /// </summary>
    [System.ComponentModel.TypeConverter(typeof(Autodesk.Gis.Map.Survey.UI.Utils.PropertySorterConverter))]
    public class SurveyPointGroupExp : SurveyBaseExp
    {
        /// <summary>
        /// Untyped and unchecked; null is accepted.
        /// </summary>
        private object objToExp = null;
        /// <summary>
        /// SurveyPointGroupExp Constructor
        /// </summary>
        public SurveyPointGroupExp(object baseObject)
        {
            objToExp = baseObject;
        }
        /// <summary>
        /// SurveyObject
        /// </summary>
        public override object SurveyObject
        {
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
            // A localized label shared by every group; nothing from the wrapped object goes into
            // it.
            return LocalizedStrings.GetString("SurveyPointGroupName");
        }
        #region Properties
        /// <summary>
        /// ZoneNumber
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyPointGroupZoneNumberDesc"), GlobalizedCategoryAttribute("SurveyPointGroupCat", 0), System.ComponentModel.ReadOnly(false), System.ComponentModel.TypeConverter(typeof(Autodesk.Gis.Map.Survey.UI.Utils.ShortDataConverter))]
        public SurveyProperty ZoneNumber
        {
            // ZoneNumber's category attribute takes an extra 0 argument, as do those of
            // DTMAttribute and Code; Name, Description and State use the one-argument form plus an
            // order value.
            get
            {
                return (SurveyProperty)(this["ZoneNumber"]);
            }
            set
            {
                this["ZoneNumber"] = value;
            }
        }
        /// <summary>
        /// State
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyPointGroupStateDesc"), GlobalizedCategoryAttribute("SurveyPointGroupCat"), PropertyOrderAttribute(2), System.ComponentModel.ReadOnly(false), System.ComponentModel.TypeConverter(typeof(Autodesk.Gis.Map.Survey.UI.Utils.EnumStringConverter))]
        [CollectionString("abandoned, destroyed, existing, proposed")]
        public SurveyProperty State
        {
            get
            {
                return (SurveyProperty)(this["State"]);
            }
            set
            {
                this["State"] = value;
            }
        }
        /// <summary>
        /// Name
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyPointGroupNameDesc"), GlobalizedCategoryAttribute("SurveyPointGroupCat"), PropertyOrderAttribute(0), System.ComponentModel.ReadOnly(false), System.ComponentModel.TypeConverter(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringDataConverter))]
        public SurveyProperty Name
        {
            get
            {
                // The cast accepts null but throws InvalidCastException for any other value that
                // is not a SurveyProperty.
                return (SurveyProperty)(this["Name"]);
            }
            set
            {
                // Runs before the indexer write, so if the check throws, the previous name stays
                // in place.
                base.CheckKeyValue(value);
                this["Name"] = value;
            }
        }
        /// <summary>
        /// Description
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyPointGroupDescriptionDesc"), GlobalizedCategoryAttribute("SurveyPointGroupCat"), PropertyOrderAttribute(1), System.ComponentModel.ReadOnly(false), System.ComponentModel.TypeConverter(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringDataConverter))]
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
        [GlobalizedDescriptionAttribute("SurveyPointGroupDTMAttributeDesc"), GlobalizedCategoryAttribute("SurveyPointGroupCat", 0), System.ComponentModel.ReadOnly(false), System.ComponentModel.TypeConverter(typeof(Autodesk.Gis.Map.Survey.UI.Utils.EnumStringConverter))]
        [CollectionString("determinebyfeature, donotinclude, spot, spotandbreak, void, drapevoid, breakvoid, island, boundary, contour, feature, ground, xsection, user")]
        public SurveyProperty DTMAttribute
        {
            get
            {
                // Uses the same fourteen-entry list as the point class's DTMAttribute.
                return (SurveyProperty)(this["DTMAttribute"]);
            }
            set
            {
                this["DTMAttribute"] = value;
            }
        }
        /// <summary>
        /// Code
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyPointGroupCodeDesc"), GlobalizedCategoryAttribute("SurveyPointGroupCat", 0), System.ComponentModel.ReadOnly(false), System.ComponentModel.TypeConverter(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringDataConverter))]
        public SurveyProperty Code
        {
            get
            {
                return (SurveyProperty)(this["Code"]);
            }
            set
            {
                // No key check here; only Name is passed to CheckKeyValue.
                this["Code"] = value;
            }
        }
        #endregion
    }
}
