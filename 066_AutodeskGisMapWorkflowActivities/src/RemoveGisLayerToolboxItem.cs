/*
 * Workflow designer toolbox entry for an activity type, with its display name read from localized
 * resources. The second constructor restores the entry during deserialization.
 */
using System;
using System.Workflow.ComponentModel.Design;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    public class RemoveGisLayerToolboxItem : ActivityToolboxItem
    {
        public RemoveGisLayerToolboxItem(System.Type type)
            : base(type) 
        { 
            DisplayName = Autodesk.Gis.Map.Workflow.Resource.LocalizedStrings.GetString("RemoveGisLayer");
        }

        public RemoveGisLayerToolboxItem(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
    }
}
