/*
 * Declares the overlay operations and a choice of output properties, both tagged with
 * OverlayEnumConverter, with each Description equal to its member name.
 */
using System;
using System.ComponentModel;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// Enum for Overlay operation type
    /// </summary>
    [TypeConverter(typeof(OverlayEnumConverter))]
    public enum OverlayType
    {
        /// <summary>
        /// The seven operations are numbered 0 to 6 in declaration order, and Intersect, at zero,
        /// is the default.
        /// </summary>
        [Description("Intersect")]
        Intersect = 0,
        [Description("Union")]
        Union = 1,
        [Description("Erase")]
        Erase = 2,
        [Description("Identity")]
        Identity = 3,
        [Description("Clip")]
        Clip = 4,
        [Description("Paste")]
        Paste = 5,
        [Description("SymmetricDifference")]
        SymmetricDifference = 6
    }

    [TypeConverter(typeof(OverlayEnumConverter))]
    public enum OutputPropertiesType
    {
        /// <summary>
        /// All is zero, so it is the value of an unset field.
        /// </summary>
        [Description("All")]
        All = 0,

        [Description("Identifiers")]
        Identifiers = 1,

        [Description("NonIdentifiers")]
        NonIdentifiers = 2
    }
}
