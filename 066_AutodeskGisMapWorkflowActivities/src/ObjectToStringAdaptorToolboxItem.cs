/*
 * Toolbox entry for the object-to-string adaptor activity; the type constructor sets the display
 * name from the localized "ConvertObjectToString" string.
 */
using System;
using System.Workflow.ComponentModel.Design;
using System.Runtime.Serialization;
using System.Security.Permissions;
using Autodesk.Gis.Map.Workflow.Resource;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    public class ObjectToStringAdaptorToolboxItem : ActivityToolboxItem
    {
        public ObjectToStringAdaptorToolboxItem(Type type)
            : base(type)
        {
            DisplayName = LocalizedStrings.GetString("ConvertObjectToString");
        }

        /// <summary>
        /// Restores the item from serialized state through the base class without looking up the
        /// display name again.
        /// </summary>
        public ObjectToStringAdaptorToolboxItem(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {

        }
    }
}
