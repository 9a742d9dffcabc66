using System;
using System.Workflow.ComponentModel.Design;
using System.Runtime.Serialization;
using Autodesk.Gis.Map.Workflow.Resource;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// Inherits ActivityToolboxItem. It provides serialization of information about the activity 
    /// when the activity is dropped onto the workflow from the toolbox
    /// </summary>
    public class BufferToolboxItem : ActivityToolboxItem
    {
        public BufferToolboxItem(Type type)
            : base(type)
        {
            DisplayName = LocalizedStrings.GetString("CreateBuffer");            
        }

        public BufferToolboxItem(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
