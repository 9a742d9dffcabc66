/*
 * Toolbox entry for a workflow activity, shown under the localized SelectGisFeatures name. The
 * second constructor lets the item be rebuilt from serialized data.
 */
using System;
using System.Text;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    public class SelectFeaturesToolboxItem : System.Workflow.ComponentModel.Design.ActivityToolboxItem
    {
        public SelectFeaturesToolboxItem(Type type)
            : base(type)
        {
            DisplayName = Autodesk.Gis.Map.Workflow.Resource.LocalizedStrings.GetString("SelectGisFeatures");
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="info">Serialized info.</param>
        /// <param name="context">Serialized context.</param>
        public SelectFeaturesToolboxItem(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {
        }
    }
}
