/*
 * Converts enum values to and from text using the shared localized resource manager, which is
 * passed to the EnumTypeConverter base class.
 */
using System;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.Services.Utilities;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    public class PromptEnumConverter : EnumTypeConverter
    {
        public PromptEnumConverter(Type type) : base(type, LocalizedStrings.ResourceManager)
        {

        }
    }
}
