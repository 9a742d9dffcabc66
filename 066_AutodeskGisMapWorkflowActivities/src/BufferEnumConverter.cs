/*
 * Two enum type converters, BufferEnumConverter and MapActivityEnumConverter, that add nothing to
 * EnumTypeConverter beyond passing the given enum type and the LocalizedStrings resource manager
 * to its constructor.
 */
using System;
using System.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Services.Utilities;
using Autodesk.Gis.Map.Workflow.Resource;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    public class BufferEnumConverter : EnumTypeConverter
    {
        public BufferEnumConverter(Type type) : base(type, LocalizedStrings.ResourceManager) { }
    }

    public class MapActivityEnumConverter : Autodesk.Gis.Map.Workflow.Services.Utilities.EnumTypeConverter
    {
        public MapActivityEnumConverter(Type type)
            : base(type, LocalizedStrings.ResourceManager)
        {
        }
    }
}  
