/*
 * Toolbox entry for ZoomToExtents: the type constructor sets the localized display name, and the
 * serialization constructor only passes its data on to ActivityToolboxItem.
 */
using System.ComponentModel;
using System.Workflow.ComponentModel.Design;
using Autodesk.Gis.Map.Workflow.Resource;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    public class ZoomToExtentsToolboxItem : ActivityToolboxItem

    {
        public ZoomToExtentsToolboxItem(System.Type type)
            : base(type)
        {
            this.DisplayName = LocalizedStrings.GetString("ZoomToExtent");
        }

        public ZoomToExtentsToolboxItem(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            :
            base(info, context)
        {
        }
    }
}
