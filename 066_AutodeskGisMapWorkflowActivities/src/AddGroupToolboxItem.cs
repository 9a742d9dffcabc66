using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Runtime.Serialization;
using System.Windows.Forms;
using System.Workflow.ComponentModel.Compiler;
using System.Workflow.ComponentModel.Serialization;
using System.Workflow.ComponentModel;
using System.Workflow.Activities;
using System.Workflow.ComponentModel.Design;

using Autodesk.AutoCAD.Interop;
using Maestro = OSGeo.MapGuide;

using Autodesk.Gis.Map.Workflow;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.AutoCAD.Internal.WindowsLoader;
using Contexts = Autodesk.Gis.Map.Workflow.Services.Utilities.Contexts;
using Autodesk.AutoCAD.LayerFilters;
using Autodesk.AutoCAD.Customization;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Services.Utilities;
using Autodesk.Gis.Map.WorkflowDesigner;
using Autodesk.Gis.Map.Platform;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;

using StudioCore = Autodesk.Gis.Map.Studio.Core;
using StudioFdo = Autodesk.Gis.Map.Studio.Fdo;
using Autodesk.Gis.Map.Constants;

using Autodesk.Gis.Map.Workflow.Activities;
namespace Autodesk.Gis.Map.Workflow.Activities
{    
    /// <summary>
    /// This is the ToolboxItem class for the AddGroup activity
    /// </summary>
    /// <see cref="System.Workflow.ComponentModel.Design.ActivityToolboxItem"/>
    public class AddGroupToolboxItem : ActivityToolboxItem
    
    {
        // This ctor is required for Workflow toolbox support.
        /// <summary>
        /// Constructor with 1 parameter
        /// </summary>
        /// <param name="type"></param>
        public AddGroupToolboxItem(System.Type type)
            : base(type)
        {
            // The toolbox shows the same localized name the activity uses as its display name, so
            // both read alike in the designer.
            this.DisplayName = LocalizedStrings.GetString("AddGroup");
        }
        
        /// <summary>
        /// Constructor for ToolboxItem serialization. This constructor is required for toolbox support.
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        public AddGroupToolboxItem(SerializationInfo info, StreamingContext context): base(info, context)
        {
        }
        
    }
}
#pragma warning restore 1591 // restore warnings
