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
    /// Workflow activity which allows us to switch between maps.
    /// </summary>
    [ToolboxItem(typeof(SwitchMapToolboxItem))]
    [ToolboxBitmap(typeof(SwitchMap), "Resources.Switch_To_Map.ico")]
    [Description(@"Switch to a Map")]
    public class SwitchMap : MapSequence
    {
        #region design time constructs
        [MapCategory("Required Input Parameters")]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [BindingRules(typeof(string), "Map")]
        [MapWorkflowDisplayNameAttribute("NewMapName")]
        [MapWorkflowDescriptionAttribute("NewMapName")]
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

        public static DependencyProperty NewMapNameProperty =
            DependencyProperty.Register("NewMapName", typeof(String), typeof(SwitchMap));

        /// <summary>
        /// Creates a new instance of the SwitchMap class
        /// </summary>
        public SwitchMap()
        {
            this.InitializeComponent();


            this.DisplayName = LocalizedStrings.GetString("SwitchMap");
        }

        [System.Diagnostics.DebuggerNonUserCode]
        private void InitializeComponent()
        {
            this.Name = "SwitchMap";
        }

        /// <summary>
        /// Initializes validation for this activity
        /// </summary>
        protected override void InitializeValidation()
        {
            ActivityValidationItems items = new ActivityValidationItems();
            items.Items.Add(new ActivityValidationItem(NewMapNameProperty.Name, typeof(string), LocalizedStrings.GetString("MapNameNotSet")));

            this.validationInfo.RequiredProperties.Add(items);

            base.InitializeValidation();
        }

        /// <summary>
        /// Makes the named map the current map
        /// </summary>
        /// <param name="executionContext">The activity execution context</param>
        protected override void SubExecute(System.Workflow.ComponentModel.ActivityExecutionContext executionContext)
        {
            base.SubExecute(executionContext);

            Document document = Application.DocumentManager.MdiActiveDocument;
            using (document.LockDocument())
            {

                document = Application.DocumentManager.MdiActiveDocument;
                Database db = document.Database;

                AcMapMapManagementService mapManager = AcMapMapManagementService.GetInstance(db);
                AcMapMapCollection maps = mapManager.GetMaps();
                if (!maps.Contains(NewMapName))
                {
                    throw (new ApplicationException(LocalizedStrings.GetString("MapDoesNotExist")));
                }

                WriteTrace("Switching to " + NewMapName);

                OSGeo.MapGuide.MgMapBase mapBase = maps.GetItem(NewMapName);
                mapManager.SetCurrentMap(mapBase as AcMapMap);

                WriteTrace("Switched to " + NewMapName);
            }
        }

    }
}
