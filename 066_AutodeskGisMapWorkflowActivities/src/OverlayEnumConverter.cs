using System;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.Services.Utilities;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    #region OverlayEnumConverter Class
    /// <summary>
    /// A custom enumeration converter that allows us to use languages other than English (US) in overlay activity
    /// </summary>
    public class OverlayEnumConverter : EnumTypeConverter
    {
        /// <summary>
        /// Initializes a new instance of the OverlayEnumConverter class
        /// </summary>
        /// <param name="type">The type to use</param>
        public OverlayEnumConverter(Type type) :base(type, LocalizedStrings.ResourceManager){}
    }
    #endregion
}
