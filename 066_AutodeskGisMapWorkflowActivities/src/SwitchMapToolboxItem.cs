using System;
using System.Text;
using System.Runtime.Serialization;
using Autodesk.Gis.Map.Workflow.Resource;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    #region SwitchMapToolboxItem
    /// <summary>
    /// A custom toolbox item which displays the display name based on the resource file
    /// </summary>
    public class SwitchMapToolboxItem : System.Workflow.ComponentModel.Design.ActivityToolboxItem
    {

        /// <summary>
        /// Initializes a new instance of the SwitchMapToolboxItem
        /// </summary>
        /// <param name="type">The type to use</param>
        public SwitchMapToolboxItem(Type type)
            : base(type)
        {
            // The label is looked up under the same key the activity's constructor uses for its
            // DisplayName. The toolbox entry and the dropped activity therefore read alike, and
            // changing one key without the other would make them differ.
            this.DisplayName = LocalizedStrings.GetString("SwitchMap");
        }

        /// <summary>
        /// Initializes a new instance of the SwitchMapToolboxItem
        /// </summary>
        /// <param name="info">The serialization info</param>
        /// <param name="context">The serialization context</param>
        public SwitchMapToolboxItem(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
    #endregion
}
