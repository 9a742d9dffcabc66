/*
 * Declares two option sets tagged with MapActivityEnumConverter, one choosing between a selection
 * set and a feature class, the other choosing the label scope.
 */
using System;
using System.ComponentModel;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// Enum for Source type
    /// </summary>
    [TypeConverter(typeof(MapActivityEnumConverter))]
    public enum SourceTypeEnum
    {
        /// <summary>
        /// Zero value, so an unset SourceTypeEnum field defaults to SelectionSet.
        /// </summary>
        [Description("SelectionSet")]
        SelectionSet = 0,

        [Description("FeatureClass")]
        FeatureClass = 1
    }

    [TypeConverter(typeof(MapActivityEnumConverter))]
    public enum SelectionScopeEnum
    {
        [Description("AllLabels")]
        AllLabels = 0,

        [Description("LabelsWithinView")]
        LabelsWithinView = 1
    }

}
