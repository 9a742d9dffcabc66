/*
 * Declares length and area unit sets tagged with OverlayEnumConverter, each numbered consecutively
 * from zero in declaration order.
 */
using System;
using System.ComponentModel;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    #region Enumeration

    /// <summary>
    /// Enum for Units
    /// </summary>
    [TypeConverter(typeof(OverlayEnumConverter))]
    public enum LengthUnitType
    {
        /// <summary>
        /// The numbers differ from DistanceUnitType for the same names, so casting
        /// DistanceUnitType.meters (6) to LengthUnitType yields yards rather than meters. Only
        /// kilometers (7) lines up.
        /// </summary>
        [Description("degrees")]
        degrees = 0,
        [Description("millimeters")]
        millimeters = 1,
        [Description("centimeters")]
        centimeters = 2,
        [Description("inches")]
        inches = 3,
        [Description("feet")]
        feet = 4,
        [Description("meters")]
        meters = 5,
        [Description("yards")]
        yards = 6,
        [Description("kilometers")]
        kilometers = 7,
        [Description("miles")]
        miles = 8
    }

    [TypeConverter(typeof(OverlayEnumConverter))]
    public enum AreaUnitType
    {
        /// <summary>
        /// Member names use underscores where the Description text uses spaces, so the name and the
        /// description differ here, unlike the length units.
        /// </summary>
        [Description("square millimeters")]
        square_millimeters = 0,
        [Description("square centimeters")]
        square_centimeters = 1,
        [Description("square inches")]
        square_inches = 2,
        [Description("square feet")]
        square_feet = 3,
        [Description("square meters")]
        square_meters = 4,

        [Description("square yards")]
        square_yards = 5,
        [Description("square kilometers")]
        square_kilometers = 6,

        [Description("square miles")]
        square_miles = 7
    }

    #endregion 
}
