/*
 * Declares three selection option sets tagged with MapActivityEnumConverter: how objects are
 * picked, the location test mode, and a three-way yes/no flag.
 */
using System;
using System.ComponentModel;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// Enum for Select by type
    /// </summary>
    [TypeConverter(typeof(MapActivityEnumConverter))]
    public enum SelectTypeEnum
    {
        [Description("SelectByPrompt")]
        SelectByPrompt = 0,

        /// <summary>
        /// The name and the Description both read SelectyByLayer, so references must use that exact
        /// spelling.
        /// </summary>
        [Description("SelectyByLayer")]
        SelectyByLayer = 1,

        [Description("SelectByLocation")]
        SelectByLocation = 2
    }
    /// <summary>
    /// Enum for Select By Location, Select mode
    /// </summary>
    [TypeConverter(typeof(MapActivityEnumConverter))]
    public enum SelectModeEnum
    {
        [Description("Crossing")]
        Crossing = 0,

        [Description("Contains")]
        Contains = 1,
    }

    [TypeConverter(typeof(MapActivityEnumConverter))]
    public enum YesNoEnum
    {
        /// <summary>
        /// NoChange is zero, so default(YesNoEnum) means neither Yes nor No.
        /// </summary>
        [Description("NoChange")]
        NoChange = 0,
        [Description("Yes")]
        Yes = 1,
        [Description("No")]
        No = 2
    }
}
