using System;
using System.Text;
using System.Runtime.Serialization;
using Autodesk.Gis.Map.Workflow.Resource;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    #region RenameMapToolboxItem
    /// <summary>
    /// A custom toolbox item which displays the display name based on the resource file
    /// </summary>
    public class RenameMapToolboxItem : System.Workflow.ComponentModel.Design.ActivityToolboxItem
    {

        /// <summary>
        /// Initializes a new instance of the RenameMapToolboxItem
        /// </summary>
        /// <param name="type">The type to use</param>
        public RenameMapToolboxItem(Type type)
            : base(type)
        {
            // The key matches the one used in the rename activity's constructor, so the toolbox
            // entry and the placed activity show the same localized name. The deserializing
            // constructor does not set it, and relies on the stored display name instead.
            this.DisplayName = LocalizedStrings.GetString("RenameMap");
        }

        /// <summary>
        /// Initializes a new instance of the RenameMapToolboxItem
        /// </summary>
        /// <param name="info">The serialization info</param>
        /// <param name="context">The serialization context</param>
        public RenameMapToolboxItem(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
    #endregion
}
