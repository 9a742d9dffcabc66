/*
 * Adds a named map to the drawing that is active when the workflow runs, and optionally makes it
 * the current map. AddMap takes the name through the NewMapName input, copies it to the Map
 * output, and then, while holding the active document's lock, creates the map, adds it to the
 * drawing's map collection and, if SwitchToNewMap is set, switches to it. Designer verbs let a
 * user append a SwitchMap or ZoomToExtents step that is wired to the Map output. The remaining
 * classes are toolbox entries that only set a localized display name.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Text;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Compiler;
using System.Workflow.ComponentModel.Serialization;
using System.Workflow.ComponentModel.Design;
using System.Drawing;
using Autodesk.Gis.Map.Platform;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Resource;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// Workflow activity that creates a map named by NewMapName and publishes that name as Map for
    /// later activities to bind to.
    /// </summary>
    [Description("Add a Map")]
    [global::System.Drawing.ToolboxBitmap(typeof(AddMap), "Resources.Add_Map.ico")]
    [ToolboxItem(typeof(AddMapToolboxItem))]
    public class AddMap : MapSequence
    {
        /// <summary>
        /// Backing store for NewMapName, so the value can be bound to another activity's string
        /// output tagged "Map".
        /// </summary>
        public static DependencyProperty NewMapNameProperty = DependencyProperty.Register("NewMapName", typeof(string), typeof(AddMap));

        [BindEditorProperty(true, false, true)]
        [BindingRules(typeof(string), "Map")]
        [MapCategory("Required Input Parameters")]
        [MapWorkflowDescription("NewMapName")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(false)]
        [MapWorkflowDisplayName("NewMapName")]
        public string NewMapName
        {
            get
            {
                return ((string)(base.GetValue(AddMap.NewMapNameProperty)));
            }
            set
            {
                base.SetValue(AddMap.NewMapNameProperty, value);
            }
        }

        /// <summary>
        /// Plain field rather than a dependency property, so SwitchToNewMap is set at design time
        /// and cannot be bound to another activity's output.
        /// </summary>
        private bool switchToNewMap;
        [MapCategory("Required Input Parameters")]
        [MapWorkflowDescription("SwitchToNewMap")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(false)]
        [MapWorkflowDisplayName("SwitchToNewMap")]
        public bool SwitchToNewMap
        {
            get
            {
                return this.switchToNewMap;
            }
            set
            {
                this.switchToNewMap = value;
            }
        }

        /// <summary>
        /// Output property that receives NewMapName during execution, so downstream activities can
        /// bind to the name of the map this step created.
        /// </summary>
        public static DependencyProperty MapProperty = DependencyProperty.Register("Map", typeof(string), typeof(AddMap));
        [BindEditorProperty(true, false, true)]
        [BindingRules(typeof(string), "Map")]
        [MapCategory("OutputParameters")]
        [MapWorkflowDescription("NewMapName")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [Browsable(false)]
        [MapWorkflowDisplayName("NewMapName")]
        [MapWorkflowOutputDisplayName("Map")]
        public string Map
        {
            get
            {
                return ((string)(base.GetValue(AddMap.MapProperty)));
            }
            set
            {
                base.SetValue(AddMap.MapProperty, value);
            }
        }

        [System.Diagnostics.DebuggerNonUserCode()]
        private void InitializeComponent()
        {
            this.Name = "AddMap";
        }

        /// <summary>
        /// InitializeComponent runs first so Name is set before the display name is localized;
        /// SwitchToNewMap starts off, which leaves the current map unchanged unless the user opts
        /// in.
        /// </summary>
        public AddMap()
        {
            InitializeComponent();

            DisplayName = LocalizedStrings.GetString("AddMap");
            this.SwitchToNewMap = false;
        }

        /// <summary>
        /// Adds NewMapName, with the MapNameNotSet message, to the required-property list before
        /// the base class completes its validation setup.
        /// </summary>
        protected override void InitializeValidation()
        {
            ActivityValidationItems items = new ActivityValidationItems();
            items.Items.Add(new ActivityValidationItem("NewMapName", typeof(string), LocalizedStrings.GetString("MapNameNotSet")));

            this.validationInfo.RequiredProperties.Add(items);
            base.InitializeValidation();
        }

        /// <summary>
        /// Base work runs first, then the map is built and registered under one document lock so no
        /// other command changes the drawing between creating, adding and switching.
        /// </summary>
        protected override void SubExecute(ActivityExecutionContext executionContext)
        {
            base.SubExecute(executionContext);
            // Map is assigned before any map work, so it carries the requested name even if a
            // later step throws.
            this.Map = this.NewMapName;
            using (Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.LockDocument())
            {
                Autodesk.AutoCAD.ApplicationServices.Document currentDwg = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
                Autodesk.AutoCAD.DatabaseServices.Database dwg = currentDwg.Database;

                // The management service is fetched for the active drawing's database;
                // CreateNewMap gives a map object that belongs to that drawing but is only listed
                // once it is added to the collection below.
                AcMapMapManagementService contentService = AcMapMapManagementService.GetInstance(dwg);
                AcMapMap newMap = contentService.CreateNewMap(this.Map);

                WriteTrace("Adding a new map named " + this.Map);
                Autodesk.Gis.Map.Platform.AcMapMapCollection contents = contentService.GetMaps();
                contents.Add(newMap);
                WriteTrace("Added a new map named " + this.Map);

                // Switching happens only after the add, so SetCurrentMap receives a map that is
                // already in the drawing's collection.
                if (this.SwitchToNewMap)
                {
                    WriteTrace("Switching to " + this.Map + " to make it the current map");
                    contentService.SetCurrentMap(newMap);
                    WriteTrace("Switched to " + this.Map + " successfully as the current map");
                }
            }
        }

        /// <summary>
        /// Extends the base verbs with two entries; each inserts a follow-up activity whose map
        /// input is bound to this activity's Map output.
        /// </summary>
        public override List<ActivityDesignerVerb> GetVerbs()
        {
            List<ActivityDesignerVerb> verbs = base.GetVerbs();
            base.AddVerbsHelper(verbs, LocalizedStrings.GetString("SwitchMap"), typeof(SwitchMap), OnSwitchMap);
            base.AddVerbsHelper(verbs, LocalizedStrings.GetString("ZoomToExtent"), typeof(ZoomToExtents), OnZoomToExtent);
            return verbs;
        }

        /// <summary>
        /// Passes the name of MapProperty as the source and SwitchMap.NewMapNameProperty as the
        /// target, so the inserted SwitchMap step switches to the map this activity created.
        /// </summary>
        private void OnSwitchMap(object sender, EventArgs e)
        {
            base.AddAndBindMapActivity<SwitchMap>(LocalizedStrings.GetString("SwitchMap"), MapProperty.ToString(), SwitchMap.NewMapNameProperty);
        }

        private void OnZoomToExtent(object sender, EventArgs e)
        {
            base.AddAndBindMapActivity<ZoomToExtents>(LocalizedStrings.GetString("ZoomToExtent"), MapProperty.ToString(), ZoomToExtents.MapProperty);
        }
    }

    /// <summary>
    /// Toolbox entry for AddMap that shows the localized "AddMap" label instead of the type name.
    /// </summary>
    public class AddMapToolboxItem : ActivityToolboxItem
    {
        public AddMapToolboxItem(Type type)
            : base(type)
        {
            this.DisplayName = LocalizedStrings.GetString("AddMap");
        }

        /// <summary>
        /// Deserialization constructor; it restores state through the base class and leaves the
        /// display name as serialized.
        /// </summary>
        public AddMapToolboxItem(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {
        }
    }

    /// <summary>
    /// Toolbox entry whose only behaviour is the localized "SaveLayerFile" label; the pattern
    /// matches AddMapToolboxItem.
    /// </summary>
    public class SaveLayerToolboxItem : ActivityToolboxItem
    {
        public SaveLayerToolboxItem(Type type)
            : base(type)
        {
            this.DisplayName = LocalizedStrings.GetString("SaveLayerFile");
        }

        public SaveLayerToolboxItem(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {
        }
    }

    /// <summary>
    /// Toolbox entry that sets the localized "LoadLayerFile" label and otherwise relies on
    /// ActivityToolboxItem.
    /// </summary>
    public class LoadLayerFileToolboxItem : ActivityToolboxItem
    {
        public LoadLayerFileToolboxItem(Type type)
            : base(type)
        {
            this.DisplayName = LocalizedStrings.GetString("LoadLayerFile");
        }

        public LoadLayerFileToolboxItem(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {
        }
    }
}
