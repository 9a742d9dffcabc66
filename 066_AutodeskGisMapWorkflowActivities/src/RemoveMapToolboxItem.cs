/*
 * Toolbox entry for the map-removal activity type, with a localized display name. The
 * serialization constructor rebuilds the entry from stored data.
 */
using System;
using System.Workflow.ComponentModel.Design;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    public class RemoveMapToolboxItem : ActivityToolboxItem
    {
        public RemoveMapToolboxItem(System.Type type)
            : base(type) 
        { 
            DisplayName = Autodesk.Gis.Map.Workflow.Resource.LocalizedStrings.GetString("RemoveMap");
        }

        public RemoveMapToolboxItem(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
    }
}
