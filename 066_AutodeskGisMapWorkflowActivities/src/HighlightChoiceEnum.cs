/*
 * Declares the two highlight states, tagged with MapActivityEnumConverter, with Highlight at zero
 * and so the default value.
 */
using System;
using System.ComponentModel;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// Enum for HighLight object condition
    /// </summary>
    [TypeConverter(typeof(MapActivityEnumConverter))]
    public enum HighlightChoiceEnum
    {
        [Description("Highlight")]
        Highlight = 0,

        [Description("Unhighlight")]
        Unhighlight = 1,
    }
}
