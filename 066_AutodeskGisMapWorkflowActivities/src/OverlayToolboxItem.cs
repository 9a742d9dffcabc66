using System;
using System.Text;
using System.Runtime.Serialization;
using Autodesk.Gis.Map.Workflow.Resource;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    #region OverlayToolboxItem
    /// <summary>
    /// A custom toolbox item which displays the display name based on the resource file
    /// </summary>
    public class OverlayToolboxItem : System.Workflow.ComponentModel.Design.ActivityToolboxItem
    {

        /// <summary>
        /// Initializes a new instance of the OverlayToolboxItem
        /// </summary>
        /// <param name="type">The type to use</param>
        public OverlayToolboxItem(Type type)
            : base(type)
        {
            // The toolbox label comes from the resource file rather than the type name, so it
            // follows the user's language. It uses the same key as the overlay verb on the buffer
            // activity, so both show the same text.
            this.DisplayName = LocalizedStrings.GetString("PerformAnOverlay");
        }

        /// <summary>
        /// Initializes a new instance of the OverlayToolboxItem
        /// </summary>
        /// <param name="info">The serialization info</param>
        /// <param name="context">The serialization context</param>
        public OverlayToolboxItem(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
    #endregion
}
