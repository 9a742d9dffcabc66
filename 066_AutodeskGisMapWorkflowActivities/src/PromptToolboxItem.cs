/*
 * Supplies the designer toolbox entry for the Prompt activity. The type constructor sets a
 * localized display name, and the serialization constructor lets the base class rebuild the item
 * from stored state.
 */
using System;
using System.Text;
using System.Drawing.Design;
using System.Workflow.ComponentModel;
using System.Workflow.Activities;
using System.Workflow.Runtime;
using System.Workflow.ComponentModel.Serialization;
using System.Workflow.ComponentModel.Compiler;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.Services.Utilities;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    public class PromptToolboxItem : System.Workflow.ComponentModel.Design.ActivityToolboxItem
    {
        public PromptToolboxItem(Type type) : base(type)
        {
            this.DisplayName = LocalizedStrings.GetString("PromptUser");
        }
        /// <summary>
        /// Deserialization path: the base class restores the item's properties, so the string table
        /// is not consulted here.
        /// </summary>
        public PromptToolboxItem(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context)
        {
        }
    }
}
