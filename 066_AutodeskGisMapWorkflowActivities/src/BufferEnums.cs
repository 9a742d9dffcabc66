/*
 * Declares the unit and merge choices for buffering, both tagged with BufferEnumConverter, and
 * gives each member a Description equal to its own name.
 */
using System;
using System.ComponentModel;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// Enumeration for Distance unit type
    /// </summary>
    [TypeConverter(typeof(BufferEnumConverter))]
    public enum DistanceUnitType
    {
        /// <summary>
        /// Values are explicit and out of order, with gaps at 0, 4, 8 and 9, so
        /// default(DistanceUnitType) is 0 and names no member.
        /// </summary>
        [Description("kilometers")]
        kilometers = 7,
        [Description("meters")]
        meters = 6,
        [Description("centimeters")]
        centimeters = 5,
        [Description("miles")]
        miles = 3,
        [Description("yards")]
        yards = 10,
        [Description("feet")]
        feet = 2,
        [Description("inches")]
        inches = 1
    }
    /// <summary>
    /// Enum for merge option type
    /// </summary>
    [TypeConverter(typeof(BufferEnumConverter))]
    public enum MergeOptionType
    {      
        [Description("None")]
        None = 0,
        [Description("Single")]
        Single = 1,
        [Description("Overlapped")]
        Overlapped = 2
    }
}
