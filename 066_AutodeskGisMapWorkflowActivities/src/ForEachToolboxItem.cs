/*
 * Supplies the toolbox entry for the ForEach activity. It gives the entry a localized name and
 * places one SequenceActivity inside each new ForEach created on the designer.
 */
using System.ComponentModel;
using System.Windows.Controls;
using System.Workflow.Activities;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Compiler;
using System.ComponentModel.Design;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Resource;
using System;
using Autodesk.Gis.Map.Workflow.Services;
using System.Windows;
using Autodesk.Gis.Map.Platform;
using OSGeo.MapGuide;
using System.Runtime.Serialization;
using System.Workflow.ComponentModel.Design;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// Toolbox items are serialized; this attribute pairs with the deserialization constructor
    /// below.
    /// </summary>
    [Serializable]
    public class ForEachToolboxItem : ActivityToolboxItem
    {
        public ForEachToolboxItem(Type type)
            : base(type)
        {
            DisplayName = LocalizedStrings.GetString("ForEachLoop");
        }

        public ForEachToolboxItem(SerializationInfo info, StreamingContext context)
            : base(info, context) { }

        /// <summary>
        /// The break means only the first ForEach among the created components gets a child. The
        /// added sequence gives the new loop the single enabled child that MapForEachValidator
        /// requires.
        /// </summary>
        protected override IComponent[] CreateComponentsCore(IDesignerHost host)
        {
            // For for-each activity, there should be at least one SequenceActivity.
            // Add a SequenceActivity to ForEach activity.
            IComponent[] components = base.CreateComponentsCore(host);

            foreach (IComponent item in components)
            {
                if (item is ForEach)
                {
                    ForEach forEachActivity = item as ForEach;
                    SequenceActivity sequenceActivity = new SequenceActivity();
                    forEachActivity.Activities.Add(sequenceActivity);
                    break;
                }
            }

            return components;
        }
    }
}
