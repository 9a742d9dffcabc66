/*
 * Supplies a workflow toolbox item whose only behaviour is to show a localized display name
 * instead of the activity's type name.
 */
using System;
using System.Text;
using System.Workflow.Activities;
using System.Workflow.ComponentModel;
using System.CodeDom;
using System.CodeDom.Compiler;
using Microsoft.CSharp;
using System.Workflow.ComponentModel.Design;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Compiler;
using System.Workflow.Runtime;
using Autodesk.Gis.Map.Workflow.Services;
using System.Drawing.Design;
using System.Security.Policy;
using Autodesk.AutoCAD.Interop;
using Autodesk.Gis.Map.Platform;
using Autodesk.AutoCAD.Interop.Common;
using COMException = System.Runtime.InteropServices.COMException;
using Autodesk.Gis.Map.Project;
using System.Runtime.InteropServices;
using OSGeo.MapGuide;
using Autodesk.Gis.Map.ObjectData;
using Autodesk.Gis.Map.Platform.DataConnect;
using Autodesk.Gis.Map.ConnectData;
using Autodesk.Gis.Map.ADElements.TemplateMethods;
using Autodesk.Gis.Map.Platform.Utils;
using OSGeo.MapGuide.MaestroAPI;
using System.Windows.Forms;
using Autodesk.Gis.Map.Connect;
using Autodesk.Gis.Map.Workflow.Resource;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    public class InvokeAutoCADCommandToolboxItem : ActivityToolboxItem
    {
        /// <summary>
        /// Used when the toolbox item is built from the activity type. The display name is looked
        /// up from the localized strings at construction time, so it follows the resource culture
        /// in effect then.
        /// </summary>
        public InvokeAutoCADCommandToolboxItem(Type type)
            : base(type)
        {
            DisplayName = LocalizedStrings.GetString("ExecuteQUADATORCommand");
        }

        /// <summary>
        /// Serialization constructor that restores the item entirely through the base class and
        /// does not repeat the localized lookup.
        /// </summary>
        public InvokeAutoCADCommandToolboxItem(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {

        }
    }
}
