/*
 * Toolbox entry for the ShowAttributes activity, shown under the same localized name that the
 * activity uses as its DisplayName.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Runtime.Serialization;
using System.Workflow.ComponentModel.Design;
using System.Windows;
using Autodesk.Gis.Map.Workflow.Resource;


namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// Class to create the toolbox item for show attributes
    /// </summary>
    [Serializable]
    public class ShowAttributesToolboxItem : ActivityToolboxItem
    {
        /// <summary>
        /// Default constructor
        /// </summary>
        public ShowAttributesToolboxItem(Type type)
            : base(type)
        {
            this.DisplayName = LocalizedStrings.GetString("ShowFeatureAttributes");
        }

        /// <summary>
        /// Used when the toolbox rebuilds the item from serialized data; all state is restored by
        /// the base class.
        /// </summary>
        public ShowAttributesToolboxItem(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
