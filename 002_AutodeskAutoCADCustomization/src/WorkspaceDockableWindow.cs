/*
 * Holds one dockable window's saved layout inside a workspace: shown state, docked or floating
 * orientation, docking and auto-hide flags, transparency, floating position and size, and dock
 * position and size. Each public constructor fills in values and, as its last step, appends the
 * object to the parent Workspace's DockableWindows list. Apart from SerializedName and Parent,
 * every setter calls UpdateRevision only when the value actually changes, so assigning the same
 * value leaves the element unmodified. FillPropertyBag exposes a subset of these settings to a
 * property editor, choosing converters, flags and extra entries by comparing ClassName with fixed
 * ID strings.
 */
using System;
using System.Xml.Serialization;

using System.Windows.Forms;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.Customization
{
    /// <domain>Customization: AcCui.CuiWorkspaces</domain>
    /// <summary>
	/// Manages the representation of a workspace dockable window
	/// </summary>
	[XmlType, XmlRoot(IsNullable = false)]
	public class WorkspaceDockableWindow : CustomizationElement
	{
        //Information stored in the .cuix file
        private XlateString _name;
        /// <summary>
        /// Backing fields for the public properties below; in this class the m_ fields are written
        /// only inside their property setters, so every change passes through the UpdateRevision
        /// check.
        /// </summary>
        private YesNoIgnoreToggle m_display;
        private DockedFloatingIgnoreToggle m_dockFloat;
        [XmlAttribute]
        private DockableWindowOrient m_orientation;
        [XmlAttribute]
        private YesNoIgnoreToggle m_allowDock;
        [XmlAttribute]
        private OnOffIgnoreToggle m_autoHide;
        [XmlAttribute]
        private YesNoIgnoreToggle m_useTransparency;
        [XmlAttribute]
        private int m_transparencyAmount;
        /// <summary>
        /// Floating position, exposed as XCoordinate and YCoordinate; the four-argument constructor
        /// starts both at int.MinValue rather than 0.
        /// </summary>
        [XmlAttribute]
        private int m_xval;
        [XmlAttribute]
        private int m_yval;
        /// <summary>
        /// Floating size; the Height and Width setters compare new values against the current
        /// screen size.
        /// </summary>
        [XmlAttribute]
        private int  m_height;
        [XmlAttribute]
        private int m_width;
        /// <summary>
        /// Dock position, exposed as DockColumn and DockRow; the four-argument constructor starts
        /// both at int.MinValue.
        /// </summary>
        [XmlAttribute]
        private int m_dockxval;
        [XmlAttribute]
        private int m_dockyval;
        private int m_dockwidth;
        [XmlAttribute]
        private int m_dockheight;
        [XmlAttribute]
        private string m_defaultGroup;
        [XmlAttribute]
        private string m_className;
        [XmlAttribute]
        private string m_commandName;
        [XmlAttribute]
        private int m_commandPosition;

		//constructors
        internal WorkspaceDockableWindow() : base (null){}
        
		/// <summary>
		/// Constructor, constructs new WorkspaceDockableWindow
		/// </summary>

		public WorkspaceDockableWindow(Workspace parent, string className) : base(parent)
		{           
            // Only the class and a null name are set; every other setting keeps its zero default.
            ClassName = className;
            Name =  null;

		    // Registration comes after the values are assigned, so the window enters the workspace
		    // list already filled in.
		    Parent.DockableWindows.Add(this);
		}
		/// <summary>
		/// Constructor, constructs new WorkspaceDockableWindow
		/// </summary>
		public WorkspaceDockableWindow(Workspace parent, string className, string name, string command) : base(parent)
		{
		    // Name goes through the Name property, so it is stored by XlateString.Assign just like
		    // any later rename.
		    ClassName = className;
		    Name = name;
            CommandName = command;
            //Initialize the defaults

            Display = YesNoIgnoreToggle.no;

            // Every toggle starts at ignore.
            Orientation = DockableWindowOrient.ignore;
            DockFloat = DockedFloatingIgnoreToggle.ignore;
            AllowDock = YesNoIgnoreToggle.ignore;
            AutoHide = OnOffIgnoreToggle.ignore;
            UseTransparency = YesNoIgnoreToggle.ignore;

            Display = YesNoIgnoreToggle.ignore;
            // Positions start at int.MinValue and sizes at 0; because both sizes are 0, they never
            // reach the screen-size check in the Height and Width setters.
            XCoordinate = int.MinValue;
            YCoordinate = int.MinValue;
            Height = 0;
            Width    = 0;
            DockColumn = int.MinValue;
            DockRow = int.MinValue;
            DockWidth = 0;
            DockHeight = 0;
            DefaultGroup = "";
            CommandPosition = 0;

            Parent.DockableWindows.Add(this);
		}

       /// <summary>
		/// Copy Constructor, constructs new WorkspaceDockableWindow based on another
		/// </summary>
		public WorkspaceDockableWindow(Workspace parent, WorkspaceDockableWindow from ) : base(parent)
            {
		    // Copies every setting from another window; the source's Parent is never read, so a
		    // window can be copied into a different workspace.
		    ClassName = from.ClassName;
		    Name = from.Name;			    
            CommandName = from.CommandName;			    
		    Display = from.Display;
            Orientation= from.Orientation;
            AllowDock= from.AllowDock;
            AutoHide = from.AutoHide;
            DockFloat = from.DockFloat;
            UseTransparency = from.UseTransparency;
            TransparencyAmount = from.TransparencyAmount;
            XCoordinate= from.XCoordinate;
            YCoordinate= from.YCoordinate;
		    // Height and Width are clamped to the current screen size before assignment, because
		    // their setters throw ArgumentOutOfRangeException for values larger than the screen
		    // outside parsing. Example: copying a window 1400 high onto a screen 1080 high gives
		    // Height 1080, while a window 600 high keeps 600.
		    if(from.Height > Util.ScreenHeight())
                {
                    Height =Util.ScreenHeight();
			    }
		    else
                {
                Height = from.Height;
                }
		    if(from.Width > Util.ScreenWidth())
                {
                Width = Util.ScreenWidth();
                }
            else
                {
                Width= from.Width;
                }
		    DockColumn= from.DockColumn;
		    DockRow= from.DockRow;
		    DockWidth= from.DockWidth;
		    DockHeight= from.DockHeight;
		    DefaultGroup= from.DefaultGroup;
            CommandPosition = from.CommandPosition;
  
            Parent.DockableWindows.Add(this);
            }   

        /// <summary>
        /// Raw XlateString behind Name, read and written with no comparison or revision update;
        /// PostProcess passes this same object to the UID table.
        /// </summary>
        internal XlateString SerializedName
        {
            get
            {
                return _name;
            }

            set
            {
                _name = value;
            }
        }

        [XmlIgnore]
        public string Name
        {
            // The getter converts the stored XlateString to text; the setter compares against that
            // converted text, so assigning the same name leaves _name and the revision untouched.
            get {return XlateString.ToString(_name); }
            set
            {
                if (Name != value)
                {
                    // Assign receives this element and the current XlateString and returns the
                    // object to keep.
                    _name = XlateString.Assign(this, _name, value);
                    UpdateRevision();
                }
            }
        }

        [XmlAttribute]
		public YesNoIgnoreToggle Display
		{
			get { return m_display; }
			set {
			    if(m_display != value)
			    {
			        m_display = value;
			        UpdateRevision();
			    }
			}
		}

        [XmlAttribute]
        public DockedFloatingIgnoreToggle DockFloat
        {
		    get { return m_dockFloat; }
		    set {
                if(m_dockFloat != value)
                {
                    m_dockFloat = value;
                    UpdateRevision();
                }
		    }
		}

		/// <summary>
		///  Value is one of DockableWindowOrient
		/// </summary>
		public DockableWindowOrient Orientation
		{
			get { return m_orientation; }
			set {
                if(m_orientation != value)
                {
			        m_orientation=value;
                    UpdateRevision();
			    }
		    }
        }

		/// <summary>
		///  Value is yes, no or ignore
		/// </summary>
		public YesNoIgnoreToggle AllowDock
		{
			get { return m_allowDock; }
			set
			{
                if(m_allowDock != value)
                {
			        m_allowDock = value;
                    UpdateRevision();
			    }
            }
        }

		/// <summary>
		///  Value is on, off or ignore
		/// </summary>
		public OnOffIgnoreToggle AutoHide
		{
			get { return m_autoHide; }
			set
			{
                if(m_autoHide != value)
                {
			        m_autoHide = value;
                    UpdateRevision();
			    }
            }
        }

		/// <summary>
		///  Value is yes, no or ignore
		/// </summary>
		public YesNoIgnoreToggle UseTransparency
		{
			get { return m_useTransparency; }
			set
			{
                if(m_useTransparency != value)
                {
			        m_useTransparency = value;
                    UpdateRevision();
			    }
            }
        }

		/// <summary>
		/// The setter applies no range check; any int is stored.
		/// </summary>
		public int TransparencyAmount
		{
			get { return m_transparencyAmount; }
			set
			{

                if (m_transparencyAmount != value)
                {
			        m_transparencyAmount = value;
                    UpdateRevision();
			    }
            }
        }

		public int XCoordinate
		{
			get { return m_xval; }
			set
			{
                if(m_xval != value)
                {
			        m_xval = value;
                    UpdateRevision();
			    }
            }
        }

		public int YCoordinate
		{
			get { return m_yval; }
			set
			{
                if(m_yval != value)
                {
			        m_yval = value;
                    UpdateRevision();
			    }
            }
        }

		public int Height
		{
			get { return m_height; }
			set
			{				
				if(m_height != value)
                {
                    // The screen-size check runs only when Parent is non-null and
                    // CustomizationSection.IsParsing is false, so heights read from a file are
                    // stored as they are even if larger than the current screen. Example: on a
                    // screen 1080 high, setting 1200 outside parsing throws, and 1080 is accepted.
                    if(Parent != null && !CustomizationSection.IsParsing && Util.ScreenHeight() < value)
                    {
                        // The localized message is a format string filled with the allowed range 0
                        // and the screen height.
                        string message = LocalAPIResources.GetString("MSG_InvalidValue");                    
                        throw new ArgumentOutOfRangeException("Height", value, string.Format(message, 0 ,Util.ScreenHeight()));
                    }
			        m_height = value;
                    UpdateRevision();
			    }
            }
        }
		/// <summary>
		///  Value 0 to screen width
		/// </summary>
		public int Width
		{
			get { return m_width; }
            set
            {
                if(m_width != value)
                {
                    // Same rule as Height, measured against the screen width.
                    if (Parent != null && !CustomizationSection.IsParsing && Util.ScreenWidth() < value)
                    {
                        string message = LocalAPIResources.GetString("MSG_InvalidValue");                    
                        throw new ArgumentOutOfRangeException("Width", value, string.Format(message, 0, Util.ScreenWidth()));
                    }
			        m_width = value;
                    UpdateRevision();
                }
            }
        }

		/// <summary>
		/// DockColumn and DockRow are stored in m_dockxval and m_dockyval.
		/// </summary>
		public int DockColumn
		{
			get { return m_dockxval; }
            set
            {
                if(m_dockxval != value)
                {
			        m_dockxval=value;
                    UpdateRevision();
			    }
            }
        }

		public int DockRow
		{
			get { return m_dockyval; }
			set {
			    if(m_dockyval != value)
			    {
			        m_dockyval=value;
                    UpdateRevision();
			    }
            }
        }

        [XmlAttribute]
		public int DockWidth
		{
			get { return m_dockwidth; }
			set
			{
                if(m_dockwidth != value)
                {
			        m_dockwidth=value;
                    UpdateRevision();
			    }
            }
        }

		public int DockHeight
		{
			get { return m_dockheight; }
			set
			{
                if(m_dockheight != value)
                {
			        m_dockheight= value;
                    UpdateRevision();
			    }
            }
        }

		public string DefaultGroup
		{
			get { return m_defaultGroup; }
			set
			{
                if(m_defaultGroup != value)
                {
			        m_defaultGroup = value;
                    UpdateRevision();
			    }
            }
        }

        public string ClassName
		{
			get { return m_className; }
			set
			{
                if(m_className != value)
                {
				   m_className = value;
                    UpdateRevision();
				}
            }
        }

        internal string CommandName
		{
			get { return m_commandName; }
			set
			{
                if(m_commandName != value)
                {
			        m_commandName = value;
                    UpdateRevision();
			    }
            }
        }
	

		internal int CommandPosition
		{
			get { return m_commandPosition; }
			set
			{
                if(m_commandPosition != value)
                {
			        m_commandPosition = value;
                    UpdateRevision();
			    }
            }
        }

        [XmlIgnore]
		public new Workspace Parent
		{
		    get {return (Workspace)base.Parent;}
		    set {base.Parent = value;}
		}

		/// <summary>
		/// The prefix WSE plus the base class's user prefix keeps these IDs apart from the WST, WSP
		/// and WSQAT prefixes of the other workspace elements.
		/// </summary>
		internal override string GetUIDPrefix()
		{
			return "WSE" + UserPrefix();
		}

		/// <summary>
		/// Orders two windows by ClassName with string.CompareTo; both arguments must be
		/// WorkspaceDockableWindow and the first must have a non-null ClassName, or the cast or
		/// call throws.
		/// </summary>
		internal int Compare(object obj1, object obj2)
		{
			WorkspaceDockableWindow ws1 = (WorkspaceDockableWindow)obj1;
			WorkspaceDockableWindow ws2 = (WorkspaceDockableWindow)obj2;
			return ws1.ClassName.CompareTo(ws2.ClassName);
		}


		
		/// <summary>
		/// The incoming element must be a Workspace for the cast; after base processing, the raw
		/// name XlateString is handed to the section's UID table.
		/// </summary>
		internal override void PostProcess(ElementBase workspace) 
		{
            base.PostProcess((Workspace)workspace);
            UIDTable uidTable = CustomizationSection.UIDTable;
            uidTable.PostProcessXlateString(_name);
		}
        
        
		/// <summary>
		/// Merges DockFloat and Orientation into one editor value. Reading: a floating DockFloat
		/// gives floating, docked gives the stored Orientation, and anything else gives ignore.
		/// Writing: the value is stored in Orientation and DockFloat is derived from it. Example:
		/// after setting any value other than floating or ignore, DockFloat becomes docked and
		/// reading returns that same value.
		/// </summary>
		[XmlIgnore]
		internal DockableWindowOrient OrientationProperty
		{  			
			get
			{
			    if (DockFloat == DockedFloatingIgnoreToggle.floating)
			        return DockableWindowOrient.floating;
			    else if (DockFloat == DockedFloatingIgnoreToggle.docked)
			        return Orientation;
			    return DockableWindowOrient.ignore;
            }

			set
			{				
			    // Orientation is always written first, so it also holds floating or ignore when
			    // either of those is chosen.
			    Orientation = value;
			    if(value == DockableWindowOrient.floating)
                    DockFloat = DockedFloatingIgnoreToggle.floating;
			    else if(value == DockableWindowOrient.ignore)
                    DockFloat = DockedFloatingIgnoreToggle.ignore;
                else
                    DockFloat = DockedFloatingIgnoreToggle.docked;
			}

		}

		/// <summary>
		/// True for one fixed class ID string; FillPropertyBag uses it, together with isRibbon, to
		/// choose the orientation converter.
		/// </summary>
		private bool isCommandLine()
		{
            return ClassName == "{D5CF410D-3E11-4D0C-AE69-A75C9B788C47}";
        }

		private bool isRibbon()
		{
            // An exact, case-sensitive match on the command name.
            return (CommandName == "_RIBBON");
        }

        /// <summary>
        /// Adds editor entries in a fixed order: Display, OrientationProperty, AllowDock, AutoHide,
        /// UseTransparency, TransparencyAmount, Height and Width, then the optional DefaultGroup
        /// entry and the per-modification entries. Each call passes the property name, a localized
        /// label and description, the type, a category, the current value and a converter; only the
        /// transparency entries get a trailing bool.
        /// </summary>
        public override void FillPropertyBag(IPropertyBag bag)
        {
            bag.AddProperty(this, "Display", LocalAPIResources.GetString("PROP_Name_Show"),
                typeof(YesNoIgnoreToggle),
                Util.PROP_CAT_Appearance,
                LocalAPIResources.GetString("PROP_Description_Show"), Display, "",
                PropertyConverters.EnumDescConverter);
            // The command-line class ID or a ribbon command gets DockedOrientationConverter; every
            // other window gets DockableOrientationConverter.
            bag.AddProperty(this, "OrientationProperty", LocalAPIResources.GetString("PROP_Name_Orientation"),
                typeof(DockableWindowOrient),
                Util.PROP_CAT_Appearance,
                LocalAPIResources.GetString("PROP_Description_WS_Dockable_Orientation"),
                OrientationProperty, "", (isCommandLine() || isRibbon()) ? PropertyConverters.DockedOrientationConverter : PropertyConverters.DockableOrientationConverter);
            bag.AddProperty(this, "AllowDock", LocalAPIResources.GetString("PROP_Name_AllowDock"),
                typeof(YesNoIgnoreToggle), Util.PROP_CAT_Appearance,
                LocalAPIResources.GetString("PROP_Description_AllowDock"), AllowDock, "", PropertyConverters.EnumDescConverter);
            bag.AddProperty(this, "AutoHide", LocalAPIResources.GetString("PROP_Name_AutoHide"),
                typeof(OnOffIgnoreToggle),
                Util.PROP_CAT_Appearance,
                LocalAPIResources.GetString("PROP_Description_AutoHide"), AutoHide, "", PropertyConverters.EnumDescConverter);

            // For the four listed class IDs, filling the bag first writes UseTransparency no and
            // TransparencyAmount 0. Through the setters this calls UpdateRevision if other values
            // were stored, so filling the editor for such a window can change the element.
            bool initialReadOnly = ClassName == "{6D32A2D9-832E-11D2-A83C-0060B0872C0B}" /*Properties Palette*/ ||
                ClassName == "{B371F8AA-7FF7-11D2-BA58-0060B0B5E151}" /*Design Center*/ ||
                ClassName == "{B6BCB9F4-84B2-11D2-A127-0060B0CE2DA0}" /*Tool Palette*/ ||
                ClassName == "{BEBBB318-2898-4C03-ADA2-360DC6B7AA69}" /*Action Recorder*/;
            if (initialReadOnly)
            {
                UseTransparency = YesNoIgnoreToggle.no;
                TransparencyAmount = 0;
            }
            bag.AddProperty(this, "UseTransparency", LocalAPIResources.GetString("PROP_Name_UseTransparency"),
                typeof(YesNoIgnoreToggle), Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_Description_UseTransparency"),
                UseTransparency, "", PropertyConverters.EnumDescConverter, initialReadOnly);
            // TransparencyAmount's trailing flag is also true whenever UseTransparency is no, so
            // it follows the transparency switch as well as the class ID.
            bag.AddProperty(this, "TransparencyAmount", LocalAPIResources.GetString("PROP_Name_TransparencyAmount"),
                typeof(int),
                Util.PROP_CAT_Appearance,
                LocalAPIResources.GetString("PROP_Description_TransparencyAmount"), TransparencyAmount, "", PropertyConverters.NumberErrorReflector,
                (initialReadOnly || (UseTransparency == YesNoIgnoreToggle.no)));

            bag.AddProperty(this, "Height", LocalAPIResources.GetString("PROP_Name_Height"),
                typeof(int),
                Util.PROP_CAT_Size,
                LocalAPIResources.GetString("PROP_Description_Height"), Height, "", PropertyConverters.NumberErrorReflector);
            bag.AddProperty(this, "Width", LocalAPIResources.GetString("PROP_Name_Width"),
                typeof(int),
                Util.PROP_CAT_Size,
                LocalAPIResources.GetString("PROP_Description_Width"), Width, "", PropertyConverters.NumberErrorReflector);
            // DefaultGroup is listed only for this one class ID, with its editor given by type
            // name as a string.
            if ("{B17B40A6-2761-4BCC-BC48-2B8A465AA5EB}" == ClassName /* ACET DC Tree */)
            {
                bag.AddProperty(this, "DefaultGroup", LocalAPIResources.GetString("PROP_Name_DefaultGroup"),
                    typeof(string), Util.PROP_CAT_DefaultGroup, LocalAPIResources.GetString("PROP_Description_DefaultGroup"),
                    DefaultGroup, "Autodesk.AutoCAD.Customization.DefaultGroupEditor", PropertyConverters.DefaultGroupConverter);
            }
			// One extra boolean entry per recorded modification is added only when
			// IsQuadatorBldEnv returns true and mDiffs is non-null; each entry has an empty
			// property name and the constant value true.
			if (CustomizationSection.IsQuadatorBldEnv() && (null != CustomizationSection.mDiffs ))
			{
                foreach (CustomizationModification diff in CustomizationSection.mDiffs)
                {
                    bag.AddProperty(this, "", diff.MenuGroupDisplayName, typeof(bool),
                        Util.PROP_CAT_Internal, "Is this Workspace Dockable Window available in " + diff.MenuGroupName + " products?",
                        true, "", PropertyConverters.LocalizedBooleanConverter);
                }
			}
        }
       
    }

}
