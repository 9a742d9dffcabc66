using System;
using System.Xml.Serialization;
using System.Text;
namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// A saved workspace: display toggles written as workspace-command tags, plus its own menu,
    /// toolbar, palette and ribbon lists. Each setter fires the modified event and updates the
    /// revision only when the value really changes, so assigning the same value causes no churn.
    /// </summary>
    [XmlType(TypeName="Workspace")]
    public class Workspace : CustomizationElement
    {
        #region Workspace Data Values
        //  WorkspaceName
        private XlateString _name;

        //  Description
        private XlateString m_description;
        
        //associated lists
        private WorkspacePopMenuCollection _workspacePopMenus;
        private WorkspaceToolbarCollection _workspaceToolbars;
        private WorkspaceQuickAccessToolbar _workspaceQATToolbar;
        private WorkspaceDockableWindowCollection _dockableWindows;

        private WSRibbonRoot _workspaceRibbonRoot;

        //Display
        //  Start on 
        //        ------------tag
        // *START_ON*SAVEDPERS**LAST**
        //              --->value
        [XmlAttribute]
        private ModelLayoutIgnoreToggle m_startOn;

        //  Scroll Bars
        //        ------------tag
        // *SCROLLBAR* ON*
        //             ---->value
        private OnOffIgnoreToggle m_scrollbars;

        //if value is IGNORE, then tag is removed
        //  Screen Menus
        //        ------------tag
        // *TOOLBAR* ON*
        //            ---->value
        private OnOffIgnoreToggle m_screenMenus;

        //  Layout And Model Tabs
        //        ------------tag
        // *LAYOUTTAB* ON*
        //             ---->value
        private OnOffIgnoreToggle m_layoutModelTabs;

        //  App/Drawing Status Bars
        //        ------------tag
        // *BAR*APP&DWG*ON*
        //           ---->value
        private ApplicationAndDrawingStatusBarsToggle m_StatusBars;

        //  Navigation bars
        //        ------------tag
        // *NAV_BAR* ON*

        // 3d tools off and on are only valid in 3d
        // workspaces.
        // *NAV_BAR* 2D_ON*

        //  default navigation off
        // *NAV_BAR*
        //          ---->value
        private OnOffIgnoreToggle m_navigationBars;

        //  Menu Bar
        //        ------------tag
        private MenuBarToggle m_MenuBar;

        // bug 76324
        // This is a read-only property that governs whether or not the option to return to 
        // the default workspace option is available or not.
        private bool m_defaultWorkspace;

        private string m_script;

        //ignore if value is <Not Applicable>
        // Application Script
        //       ------------tag
        // *APPSCRIPT [$($getvar,APPSCRIPT)]*
        //             ---->value

        #endregion Workspace Data Values

        internal Workspace() : base(null)
        {
            // This constructor does not register with a parent and leaves the name, description
            // and toggles at their field defaults; only the navigation bar is set to ignore here.
            _workspacePopMenus = new WorkspacePopMenuCollection(this);
            _workspaceToolbars = new WorkspaceToolbarCollection(this);
            _dockableWindows = new WorkspaceDockableWindowCollection(this);
            // Unlike ConstructorGuts, the ribbon root is built without an owning workspace.
            _workspaceRibbonRoot = new WSRibbonRoot();
            m_navigationBars = OnOffIgnoreToggle.ignore;
        }

        internal Workspace(CustomizationSection parent) : base(parent)
        {
            ConstructorGuts(parent);
        }

        public Workspace(CustomizationSection parent, string name) : base(parent)
        {
            // Both null and "" are rejected before anything is built or added to the section.
            if (name == null || name.Length < 1) 
            {
                throw new System.ArgumentNullException("name", "Cannot create a workspace with null or empty name.");
            }
            // Parent is already set by the base constructor, so this is the same section as the
            // parent argument.
            ConstructorGuts(Parent);
            // A clashing name gets the first free numeric suffix. If "Drafting" exists, it becomes
            // "Drafting1", and then "Drafting2" if "Drafting1" is also taken.
            if (parent.Workspaces.IndexOfWorkspaceName(name) >= 0)
            {
                string baseName = name;
                bool done = false;
                int suffixNumber = 1;
                while (!done)
                {
			        // The compare uses IndexOfWorkspaceName, so whether "drafting" clashes with
			        // "Drafting" depends on that method.
			        name = baseName + suffixNumber.ToString();
			        if (parent.Workspaces.IndexOfWorkspaceName(name) == -1)
				        done = true;
			        suffixNumber++;
                }
            }
            // The name is set last, after this workspace has already been added to the section's
            // list.
            Name = name; //cannot be copied
        }

        /// <summary>
        /// Copy constructor.
        /// </summary>
        public Workspace (CustomizationSection parent, Workspace source) : base(parent)
        {
            //most items can be copied
            ConstructorGuts (Parent);
            // The name is copied as is, with no suffix, so the copy can share its source's name.
            Name = source.Name;
            // The element ID is only assigned when it differs ignoring case, so an equal ID is not
            // reassigned.
            if (!Util.IsEqualNoCase(ElementID, source.ElementID))
                ElementID = source.ElementID;
            Description = source.Description;
            // The menu, toolbar, ribbon and palette lists are not copied; the copy keeps the empty
            // lists from ConstructorGuts.
            ScreenMenus = source.ScreenMenus;
            ScrollBars = source.ScrollBars;
            LayoutModelTabs = source.LayoutModelTabs;
            StartOn = source.StartOn;
            StatusBar = source.StatusBar;
            NavigationBar = source.NavigationBar;
            MenuBar = source.MenuBar;        
			Script = source.Script;
            }

        /// <summary>
        /// Shared set-up: fresh lists, every display toggle at its default, then registration with
        /// the section. The parent must not be null, since its Workspaces list is used directly.
        /// </summary>
        private void ConstructorGuts (CustomizationSection parent)
        {
            _workspacePopMenus = new WorkspacePopMenuCollection(this);
            _workspaceToolbars = new WorkspaceToolbarCollection(this);
            _dockableWindows = new WorkspaceDockableWindowCollection(this);
            _workspaceRibbonRoot = new WSRibbonRoot(this);
            Name = null;
            Description = null;
            // Ignore means the tag is left out of the workspace command; the status bar and menu
            // bar defaults are real values instead.
            ScreenMenus = OnOffIgnoreToggle.ignore;
            ScrollBars = OnOffIgnoreToggle.ignore;
            LayoutModelTabs = OnOffIgnoreToggle.ignore;
            StartOn = ModelLayoutIgnoreToggle.ignore;
            StatusBar = ApplicationAndDrawingStatusBarsToggle.ApplicationOnly;
            NavigationBar = OnOffIgnoreToggle.ignore;
            MenuBar = MenuBarToggle.off;
            Script = null;

            //Add the workspace to the parent
            parent.Workspaces.Add(this);
            // Palette entries come from the registry, so a new workspace starts with the palettes
            // found there, not an empty list.
            DockableWindows.PopulateFromRegistry();
			// This runs on every construction, including copies, so the section is marked changed
			// as soon as a workspace is made.
			this.CustomizationSection.SetWorkspacesAreModified();
        }

        //Design Note:  Need this accessor because special cased XlateString's
        //              can not be accessed from a View.
        internal XlateString SerializedName
        {
            get { return _name; }
            set { _name = value; }
        }

        [XmlIgnore]
        public string Name
        {
            get { return XlateString.ToString(_name); }
            set
            {
                // The comparison uses the displayed text, so setting the same text again does not
                // reissue the translatable string or raise events.
                if (Name != value)
                {
                    _name = XlateString.Assign(this, _name, value);
                    FireModifiedEvent();
                    UpdateRevision();
                }   
            }
        }

        [XmlIgnore]        
        public string Description
        {
            get { return XlateString.ToString(m_description); }
            set
            {
                // Unlike Name, a description change updates the revision but fires no modified
                // event.
                if ( Description != value) 
                {
                    m_description = XlateString.Assign(this, m_description, value);
                    UpdateRevision();
                }
            }
        }

        //Design Note:  Needed for PostProcess.  Sorry XmlIgnored does not fix so we will 
        // use this backdoor.
        [XmlElement("Description")]
        internal XlateString SerializedDescription 
        {
            get { return m_description; }
            set { m_description = value; }
        }



        #region Associated Collections

        public WorkspacePopMenuCollection WorkspacePopMenus
        {
            get { return _workspacePopMenus; }
        }
        
        public WorkspaceToolbarCollection WorkspaceToolbars
        {
            get { return _workspaceToolbars; }
        }

        public WorkspaceQuickAccessToolbar WorkspaceQuickAccessToolbar
        {
            get { return _workspaceQATToolbar; }
            set 
            { 
                _workspaceQATToolbar = value; 
                // Null may be stored to drop the toolbar; in that case there is no parent to set
                // and no revision update.
                if( value != null) 
                {
                    value.Parent = this;
                    UpdateRevision();
                }
            }
        }
         
        public WorkspaceDockableWindowCollection DockableWindows
        {
            get { return _dockableWindows; }
        }

        public WSRibbonRoot WorkspaceRibbonRoot
        {
 	        get { return _workspaceRibbonRoot; }
            set 
            {
                if (value == null)
                    throw new ArgumentNullException("WorkspaceRibbonRoot cannot be set to null.");
                // A root already owned by this workspace is kept with its identifiers. Any other
                // root is treated as foreign and rebuilt through PrivateSetWorkspaceRibbonRoot.
                if (value.Parent == this)
                    _workspaceRibbonRoot = value;
                else
                    PrivateSetWorkspaceRibbonRoot(value);
                UpdateRevision();
            }
        }


        /// <summary>
        /// When setting the RibbonRootElement we have to remove the UIDs from the SourceReferences 
        /// which point to Tabs and Panels in TabSource section, because they may have come from
        /// another file.   The new RibbonRootElement will need fresh UIDs to match the new
        /// context.
        /// </summary>
        private void PrivateSetWorkspaceRibbonRoot ( WSRibbonRoot value )
        {
			if (value == null)
                throw new ArgumentNullException ("WorkspaceRibbonRoot cannot be set to null.");

			WSRibbonRoot wsRibbonRoot = value;

			// Panel identifiers are cleared before their tab's, and all of them before
			// PostProcess, so PostProcess assigns new identifiers in this section.
			foreach (WSRibbonTabSourceReference wsRibbonTabSourceReference in wsRibbonRoot.WorkspaceTabs )
			{
				foreach (WSRibbonPanelSourceReference wsRibbonPanelSourceReference in wsRibbonTabSourceReference.Panels)
				{
					wsRibbonPanelSourceReference.NullifyUID ();
				}

				wsRibbonTabSourceReference.NullifyUID ();
			}
			//Set the workspace, and trigger PostProcessing
			_workspaceRibbonRoot = wsRibbonRoot;
			_workspaceRibbonRoot.PostProcess (this);

        }
        #endregion Associated Collections


        #region Variables saved in the workspace command

        //Note: All variable save in the workspace command spanned
        //      when XmlIgnored, so to test if a variable need saving
        //      you must check to see if it's value not ignore
        
        //the setting  Navigation Bars can have
        //*NAV_BAR* 2D_OFF*
        //*NAV_BAR* 2D_ON*
        //*NAV_BAR* OFF*
        //*NAV_BAR* ON*

        public ModelLayoutIgnoreToggle StartOn
        {
            get { return m_startOn; }
            set
            {
                // Unlike the other display toggles, a change here updates the revision but fires
                // no modified event.
                if(m_startOn != value)
                {
                    m_startOn = value;
                    UpdateRevision();
                }
            }
        }
        [XmlAttribute]
        public OnOffIgnoreToggle ScrollBars
        {
            get { return m_scrollbars; }
            set
            {
                if(m_scrollbars != value)
                {
                    m_scrollbars = value;
                    FireModifiedEvent();
                    UpdateRevision();
                }
            }
        }
        [XmlAttribute]
        public OnOffIgnoreToggle ScreenMenus
        {
            get { return m_screenMenus; }
            set
            {
                if(m_screenMenus != value)
                {
                    m_screenMenus = value;
                    FireModifiedEvent();
                    UpdateRevision();
                }
            }
        }
        [XmlAttribute]
        public OnOffIgnoreToggle LayoutModelTabs
        {
            get { return m_layoutModelTabs; }
            set
            {
                if( m_layoutModelTabs != value)
                {
                    m_layoutModelTabs = value;
                    FireModifiedEvent();
                    UpdateRevision();
                }
            }
        }

        [XmlAttribute]
        public ApplicationAndDrawingStatusBarsToggle StatusBar
        {
            get { return m_StatusBars; }
            set
            {
                if(m_StatusBars != value)
                {
                    m_StatusBars = value;
                    FireModifiedEvent();
                    UpdateRevision();
                }
            }
        }

        [XmlAttribute]
        public OnOffIgnoreToggle NavigationBar
        {
            get { return m_navigationBars; }
            set 
            {
                if (m_navigationBars != value)
                {
                    m_navigationBars = value;
                    FireModifiedEvent();
                    UpdateRevision();
                }
            }
        }

        [XmlAttribute]
        public MenuBarToggle MenuBar
        {
            get { return m_MenuBar; }
            set
            {
                if(m_MenuBar != value)
                {
                    m_MenuBar = value;
                    FireModifiedEvent();
                    UpdateRevision();
                }
            }
        }

        [XmlAttribute]
        public bool DefaultWorkspace
        {
            // Read-only to callers. Loading and internal code set it through
            // SerializedDefaultWorkspace.
            get { return m_defaultWorkspace; }
        }

        // Deserialization backdoor
        //  deserialize directly into Modified member variable, 
        //  preventing it from being set twice.
        internal bool SerializedDefaultWorkspace
        {
            get { return m_defaultWorkspace; }
            set 
            {
                if (m_defaultWorkspace != value)
                {
                    m_defaultWorkspace = value;
                    UpdateRevision();
                }
            }
        }

        [XmlAttribute]
        public string Script
        {
            get { return m_script; }
            set
            {
                if (m_script != value)
                {
                    m_script = value;
                    FireModifiedEvent();
                    UpdateRevision();
                }
            }
        }
        #endregion Variables saved in the workspace command
        #region Parent
        [XmlIgnore]
        public new CustomizationSection Parent
        {
            get { return (CustomizationSection)base.Parent; }
            set { base.Parent = value; }
        }
        #endregion Parent

        /// <summary>
        /// A workspace does not track its own modified state; it marks the parent's workspace set
        /// as changed, and does nothing without a parent.
        /// </summary>
        public override void SetIsModified() 
        {
            if (Parent != null)
                Parent.SetWorkspacesAreModified();
        }

        public override void Replace(CustomizationElement element)
        {
            Workspace ws = element as Workspace;
            // Any element that is not a Workspace, including null, throws before anything is
            // cleared.
            if (ws == null)
                throw (new System.InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type")));
			
            // The old lists are emptied first, and the quick access toolbar is dropped. Only the
            // ribbon is rebuilt from the source; menus, toolbars and palettes stay empty.
            _workspacePopMenus.Clear();
            _workspaceToolbars.Clear();
            _workspaceQATToolbar = null;
            _dockableWindows.Clear();
            
            _workspaceRibbonRoot.Clear();
            // The ribbon is rebuilt as a new root owned by this workspace, not shared with the
            // source.
            _workspaceRibbonRoot = new WSRibbonRoot(this, ws.WorkspaceRibbonRoot);

            Name = ws.Name;
            if (!Util.IsEqualNoCase(ElementID, ws.ElementID))
                ElementID = ws.ElementID;
            Description = ws.Description;
            ScreenMenus = ws.ScreenMenus;
            ScrollBars = ws.ScrollBars;
            LayoutModelTabs = ws.LayoutModelTabs;
            StartOn = ws.StartOn;
            StatusBar = ws.StatusBar;
            NavigationBar = ws.NavigationBar;
            MenuBar = ws.MenuBar;
			Script = ws.Script;
        }

        internal override void PostProcess(ElementBase customizationSection)
        {
            base.PostProcess(((CustomizationSection)customizationSection));

            WorkspacePopMenus.PostProcessCollection(this);
            WorkspaceToolbars.PostProcessCollection(this);
            DockableWindows.PostProcessCollection(this);
            //Process WorkspaceRibbonRoot after the other stuff is processed because of source references
            WorkspaceRibbonRoot.PostProcess (this);

            //Handle any orphaned XlateStrings - serialization may set a value directly
            UIDTable uidTable = this.CustomizationSection.UIDTable;
            // Loading can fill these fields directly, bypassing Assign, so they are registered
            // with the identifier table here.
            uidTable.PostProcessXlateString(m_description);
            uidTable.PostProcessXlateString(_name);
        }

        internal override string GetUIDPrefix()
        {
            return "WS" + UserPrefix();
        }

        public override void FillPropertyBag(IPropertyBag bag)
        {
            bag.AddProperty( //-->"Name"
                this,
                "Name",
                LocalAPIResources.GetString("PROP_Name_Name"), //Name
                typeof(string),
                Util.PROP_CAT_General, //General
                LocalAPIResources.GetString("PROP_Description_Workspace_Name"), //Workspace Name
                Name);

            #region Description
            string descriptionStr =
                string.Format(LocalAPIResources.GetString("PROP_DESC_Description"), //Short text string describing this %1
                LocalAPIResources.GetString("NAME_Workspace") //Workspace
                );
            bag.AddProperty(//--> "Description"
                this,
                "Description",
                LocalAPIResources.GetString("PROP_Name_Description"), //Description
                typeof(string),
                Util.PROP_CAT_General, //General
                descriptionStr,//Short text string describing this Workspace
                Description);
            #endregion
            #region Start On
            bag.AddProperty( //->"Start On"
                this,
                "StartOn",
                LocalAPIResources.GetString("PROP_Name_StartOn"), //Start Up
                typeof(ModelLayoutIgnoreToggle),
                Util.PROP_CAT_Display, //Display
                LocalAPIResources.GetString("PROP_Description_Display_StartOn"), //Opening work space
                StartOn,
                "", //converter says "ALLOW NON-ELEMENT PROPERTIES!"
                PropertyConverters.EnumDescConverter);
            #endregion
            bag.AddProperty( //-->"MenuBar"
                    this,
                    "MenuBar",
                    LocalAPIResources.GetString("PROP_Name_Display_menu_bar"), //Menu Bar
                    typeof(MenuBarToggle),
                    Util.PROP_CAT_Display, //Display
                    LocalAPIResources.GetString("PROP_Description_Display_menu_bar"), //Change visibility/save visibility of menu bar.
                    MenuBar,
                    "", //converter says "ALLOW NON-ELEMENT PROPERTIES!"
                    PropertyConverters.EnumDescConverter);
            bag.AddProperty( //-->"StatusBar"
                this,
                "StatusBar",
                LocalAPIResources.GetString("PROP_Name_Display_status_bars"), //Application/Drawing Status Bars
                typeof(ApplicationAndDrawingStatusBarsToggle),
                Util.PROP_CAT_Display, //Display
                LocalAPIResources.GetString("PROP_Description_Display_status_bars"), //Application/Drawing Status Bars On/Off
                StatusBar,
                "", //converter says "ALLOW NON-ELEMENT PROPERTIES!"
                PropertyConverters.EnumDescConverter);
            bag.AddProperty( //-->"NavigationBar"
                this,
                "NavigationBar",
                LocalAPIResources.GetString("PROP_Name_Display_navigation_bars"), //Navigation Bars
                typeof(OnOffIgnoreToggle),
                Util.PROP_CAT_Display, //Display
                LocalAPIResources.GetString("PROP_Description_Display_navigation_bars"), //Show/Hide Navigation Bars
                NavigationBar,
                "", //converter says "ALLOW NON-ELEMENT PROPERTIES!"
                PropertyConverters.EnumDescConverter);
            bag.AddProperty( //-->"LayoutModelTabs"
                this,
                "LayoutModelTabs",
                LocalAPIResources.GetString("PROP_Name_Display_layout_and_model_tabs"), //Layout and Model Tabs
                typeof(OnOffIgnoreToggle),
                Util.PROP_CAT_Display, //Display
                LocalAPIResources.GetString("PROP_Description_Display_layout_and_model_tabs"), //Show/Hide Model/Layout Tabs
                LayoutModelTabs,
                "", //converter says "ALLOW NON-ELEMENT PROPERTIES!"
                PropertyConverters.EnumDescConverter);    
            // Screen Menus is shown only outside OEM hosts, so it cannot be edited there.
            if (false == CustomizationSection.HostServices.IsOEM())
            {   //not avialable in OEM
                bag.AddProperty( //-->"ScreenMenus"
                    this,
                    "ScreenMenus",
                    LocalAPIResources.GetString("PROP_Name_Display_screen_menus"), //Screen Menus
                    typeof(OnOffIgnoreToggle),
                    Util.PROP_CAT_Display, //Display
                    LocalAPIResources.GetString("PROP_Description_Display_screen_menus"), //Show/Hide Screen Menus
                    ScreenMenus,
                    "", //converter says "ALLOW NON-ELEMENT PROPERTIES!"
                    PropertyConverters.EnumDescConverter);
            }
            bag.AddProperty( //-->"ScrollBars"
                this,
                "ScrollBars",
                LocalAPIResources.GetString("PROP_Name_Display_scroll_bars"), //Scroll Bars
                typeof(OnOffIgnoreToggle),
                Util.PROP_CAT_Display, //Display
                LocalAPIResources.GetString("PROP_Description_Display_scroll_bars"), //Show/Hide Scroll Bar
                ScrollBars,
                "", //converter says "ALLOW NON-ELEMENT PROPERTIES!"
                PropertyConverters.EnumDescConverter);

            // 57343: Show which MenuGroups a WS applies to for
            //        ...User Interface, and...
            //        ...Visual LISP IDE
            //  Display
            if (CustomizationSection.IsQuadatorBldEnv () && this.CustomizationSection.mDiffs != null)
            {
                foreach (CustomizationModification cm in this.CustomizationSection.mDiffs)
                {
                    bag.AddProperty (//-->menu group availability
                        this,
						"",//dim this
                        cm.MenuGroupDisplayName,
                        typeof (bool),
                        Util.PROP_CAT_Internal, //Internal Use Only
                        "Is this Workspace available in " + cm.MenuGroupName + " products?",
                        true, //hard coded as per UI guidelines.
                        "", //converter says "ALLOW NON-ELEMENT PROPERTIES!"
                        PropertyConverters.LocalizedBooleanConverter);
                }
            }
        }
    }//end class
}// end namespace
