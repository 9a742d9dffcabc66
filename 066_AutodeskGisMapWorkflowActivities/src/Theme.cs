using System;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// Enum to control selection of theme look and feel of application
    /// </summary>
    public enum Theme
    {
        /// <summary>
        /// Non Vista OS theme
        /// </summary>
        NonVista = 0,
        /// <summary>
        /// Vista OS Aero theme
        /// </summary>
        Vista_Aero = 1,
        /// <summary>
        /// Vista OS other theme
        /// </summary>
        Vista_OtherStyle =2
    }
}
