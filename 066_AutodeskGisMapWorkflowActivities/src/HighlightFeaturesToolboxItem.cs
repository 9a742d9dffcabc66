/*
 * Toolbox entry for the feature highlighting activity; the type constructor sets the display name
 * from the localized "HighlightFeatures" string.
 */
using System;
using System.Workflow.ComponentModel.Design;
using System.Runtime.Serialization;
using System.Security.Permissions;
using Autodesk.Gis.Map.Workflow.Resource;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    public class HighlightFeaturesToolboxItem : ActivityToolboxItem
    {
        public HighlightFeaturesToolboxItem(Type type)
            : base(type)
        {
            DisplayName = LocalizedStrings.GetString("HighlightFeatures");
        }

        /// <summary>
        /// Restores the item from serialized state through the base class without looking up the
        /// display name again.
        /// </summary>
        public HighlightFeaturesToolboxItem(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
