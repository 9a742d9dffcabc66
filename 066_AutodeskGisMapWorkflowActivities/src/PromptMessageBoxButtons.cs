using System;
using System.ComponentModel;
namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// Enum for prompt message box buttons
    /// </summary>
    [TypeConverter(typeof(PromptEnumConverter))]
    public enum PromptMessageBoxButtons
    {       
        /// <summary>
        /// The only member is YesNo with value 4, matching the Windows Forms
        /// MessageBoxButtons.YesNo number.
        /// </summary>
        YesNo = 4
    }

}
