using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.Gis.Map.Platform;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.ComponentModel.UITypeEditors;
using Autodesk.Gis.Map.Workflow.Services;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Compiler;
using System.Workflow.ComponentModel.Serialization;
using System.Workflow.Runtime;
using System.Workflow.Activities;
using System.Workflow.ComponentModel.Design;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// Workflow activity which allows us to rename a map.
    /// </summary>
    [ToolboxItem(typeof(RenameMapToolboxItem))]
    [ToolboxBitmap(typeof(RenameMap), "Resources.rename_map.ico")]
    [Description(@"Rename to a Map")]
    public class RenameMap : MapSequence
    {
        #region design time constructs
        [MapCategory("Required Input Parameters")]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [BindingRules(typeof(string), "Map")]
        [MapWorkflowDisplayNameAttribute("Map")]
        [MapWorkflowDescriptionAttribute("Map")]
        [BindEditorProperty(true, false, true)]
        public string Map
        {
            get
            {
                return (string)this.GetValue(MapProperty);
            }
            set
            {
                this.SetValue(MapProperty, value);
            }
        }


        [MapCategory("Required Input/Output Parameters")]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [BindingRules(typeof(string), "Map")]
        [MapWorkflowDisplayNameAttribute("NewName")]
        [MapWorkflowDescriptionAttribute("NewName")]
        [BindEditorProperty(true, false, true)]
        public string NewMapName
        {
            get
            {
                return (string)this.GetValue(NewMapNameProperty);
            }
            set
            {
                this.SetValue(NewMapNameProperty, value);
            }
        }

        #endregion

        public static DependencyProperty MapProperty =
            DependencyProperty.Register("Map", typeof(String), typeof(RenameMap));
        public static DependencyProperty NewMapNameProperty =
            DependencyProperty.Register("NewMapName", typeof(String), typeof(RenameMap));

        /// <summary>
        /// Creates a new instance of the RenameMap class
        /// </summary>
        public RenameMap()
        {
            this.InitializeComponent();


            this.DisplayName = LocalizedStrings.GetString("RenameMap");
        }

        [System.Diagnostics.DebuggerNonUserCode]
        private void InitializeComponent()
        {
            this.Name = "RenameMap";
        }

        /// <summary>
        /// Initializes validation for this activity
        /// </summary>
        protected override void InitializeValidation()
        {
            ActivityValidationItems items = new ActivityValidationItems();
            items.Items.Add(new ActivityValidationItem(MapProperty.Name, typeof(string), LocalizedStrings.GetString("MapNameNotSet")));
            items.Items.Add(new ActivityValidationItem(NewMapNameProperty.Name, typeof(string), LocalizedStrings.GetString("NewMapNameNotSet")));

            this.validationInfo.RequiredProperties.Add(items);

            base.InitializeValidation();
        }

        /// <summary>
        /// Performs map rename
        /// </summary>
        /// <param name="executionContext">The activity execution context</param>
        protected override void SubExecute(System.Workflow.ComponentModel.ActivityExecutionContext executionContext)
        {
            base.SubExecute(executionContext);

            Document document = Application.DocumentManager.MdiActiveDocument;
            Database db = document.Database;

            AcMapMapManagementService mapManager = AcMapMapManagementService.GetInstance(db);
            AcMapMapCollection maps = mapManager.GetMaps();
            if(!maps.Contains(this.Map))
            {
                throw(new ApplicationException(LocalizedStrings.GetString("MapDoesNotExist")));
            }

            WriteTrace("Renaming " + this.Map + " to " + NewMapName);

            using (Application.DocumentManager.MdiActiveDocument.LockDocument())
            {
                
                AcMapMap mapToRename = maps.GetItem(this.Map) as AcMapMap;
                mapToRename.Name = NewMapName;
            }

            WriteTrace("Renamed " + this.Map + " to " + NewMapName);
            
        }

    }
}
