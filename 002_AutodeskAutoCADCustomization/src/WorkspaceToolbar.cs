/*
 * Stores how one toolbar appears in a workspace: toolbar ID and menu group, a numeric Display
 * value, orientation, floating position, row count, and dock row and column. Constructors that
 * take a parent fill in the values and then append the object to the Workspace's WorkspaceToolbars
 * list. The value setters call UpdateRevision only when a value changes, and ToolbarOrient also
 * raises WSToolbarChanged, whose WSToolbarChangedEventArgs carry the toolbar. FillPropertyBag
 * shows orientation, position and rows, replacing some stored values with 0 first.
 */
using System.Xml.Serialization;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.Customization
{
    /// <domain>Customization: AcCui.CuiWorkspaces</domain>
    public sealed class WSToolbarChangedEventArgs
    {
        private readonly WorkspaceToolbar _workspaceToolbarChanged;

        public WSToolbarChangedEventArgs(WorkspaceToolbar wstoolbar)
        {
            _workspaceToolbarChanged = wstoolbar;
        }

        public WorkspaceToolbar WorkspaceToolbarChanged
        {
            get { return _workspaceToolbarChanged; }
        }
    }

	[XmlType, XmlRoot(IsNullable = false)]
	public class WorkspaceToolbar : CustomizationElement
	{
        [XmlAttribute]
        private string _menuGroupName;

        private string m_pUID;
        private string m_revisionLabel;
        private int  m_display;
        private ToolbarOrient m_toolbarOrient;
        private int m_xval;
        private int m_yval;
        private int m_rows;
        private int m_dockrow;
        private int m_dockcolumn;

        /// <summary>
        /// Raised only from the ToolbarOrient setter, and only when the orientation actually
        /// changes.
        /// </summary>
        public event WSToolbarChangedEventHandler WSToolbarChanged;

        internal WorkspaceToolbar() : base(null){}        

	    internal WorkspaceToolbar(Workspace parent, string puid) : base(parent)
		{
            ToolbarId = puid;
            Parent.WorkspaceToolbars.Add(this);
		}

		/// <summary>
		/// Display becomes 1 when the source toolbar's ToolbarVisible is show and 0 otherwise; the
		/// dock row and column always start at 1 here instead of being read from the toolbar.
		/// </summary>
		public WorkspaceToolbar(Workspace parent, Toolbar toolbar) : base(parent)
		{
            ToolbarId = toolbar.ElementID;
            MenuGroup = toolbar.CustomizationSection.MenuGroupName;
            Display = (toolbar.ToolbarVisible == ToolbarVisible.show) ? 1 : 0;
			ToolbarOrient = toolbar.ToolbarOrient;
            XCoordinate = toolbar.XCoordinate;
            YCoordinate = toolbar.YCoordinate;
            Rows = toolbar.Rows;
			DockRow = 1;
			DockColumn = 1;

            Parent.WorkspaceToolbars.Add(this);
		}
		
		/// <summary>
		/// Copies every layout value except RevisionLabel; the source's parent is never read, so
		/// the copy can go to another workspace.
		/// </summary>
		public WorkspaceToolbar(Workspace parent, WorkspaceToolbar from) : base(parent)
		{
            ToolbarId = from.ToolbarId;
            MenuGroup = from.MenuGroup;
            Display = from.Display;
			ToolbarOrient = from.ToolbarOrient;
            XCoordinate = from.XCoordinate;
            YCoordinate = from.YCoordinate;
            Rows = from.Rows;
            DockRow = from.DockRow;
            DockColumn = from.DockColumn;

            Parent.WorkspaceToolbars.Add(this);
		}

        public string MenuGroup
        {
            get { return _menuGroupName; }
            set
            {
                if (_menuGroupName != value)
                {
                    _menuGroupName = value;
                    UpdateRevision();
                }
            }
        }

        [XmlAttribute]
		public string ToolbarId
		{
			get { return m_pUID; }
            set
            {
                if(m_pUID != value)
                {
                	m_pUID=value;
                	UpdateRevision();
                }
            }
        }

        [XmlAttribute]
        internal string RevisionLabel
        {
            get { return m_revisionLabel; }
            set
            {
                if (m_revisionLabel != value)
                {
                    m_revisionLabel = value;
                    UpdateRevision();
                }
            }
        }

        [XmlAttribute]
		public int Display
		{
			get { return m_display; }
            set
            {
                if(m_display != value)
                {
                	m_display = value;
                	UpdateRevision();
                }
            }
        }

        [XmlAttribute]
		public ToolbarOrient ToolbarOrient
		{
			get { return m_toolbarOrient; }
			set
			{
			    // The event fires after the new orientation is stored, so handlers read the new
			    // value, and before UpdateRevision runs.
			    if(m_toolbarOrient != value)
			    {
			        m_toolbarOrient=value;
			        FireWSToolbarChanged(this);
			        UpdateRevision();
			    }
            }
        }

        [XmlAttribute]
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

		[XmlAttribute]
		public int YCoordinate
		{
			get { return m_yval; }
            set
            {
                if (m_yval != value)
                {
                    m_yval = value;
                    UpdateRevision();
                }
            }
        }

        [XmlAttribute]
        public int Rows
		{
			get { return m_rows; }
			set
			{
			    if(m_rows != value)
			    {
			        m_rows = value;
			        UpdateRevision();
			    }
            }
        }

        [XmlAttribute]
		public int DockRow
		{
			get { return m_dockrow; }
            set
            {
                if(m_dockrow != value)
                {
                    m_dockrow = value;
                    UpdateRevision();
                }
            }
        }

        [XmlAttribute]
		public int DockColumn
		{
			get { return m_dockcolumn; }
			set
			{
                if (m_dockcolumn != value)
                {
                    m_dockcolumn = value;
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
        /// Does nothing when no handler is attached; otherwise it passes this element as the sender
        /// and wraps the given toolbar in the event arguments.
        /// </summary>
        private void FireWSToolbarChanged(WorkspaceToolbar wstoolbar)
        {
            if (WSToolbarChanged != null)
            {
                WSToolbarChanged(this, new WSToolbarChangedEventArgs(wstoolbar));
            }
        }


        internal override void PostProcess(ElementBase workspace)
        {
            base.PostProcess(workspace);
            // XlateStrings are no longer required to process.
        }


        internal override string GetUIDPrefix()
		{
			return "WST" + UserPrefix();
		}

		/// <summary>
		/// temp1 is true for any orientation other than floating, and it is passed as the trailing
		/// argument of the position and Rows entries.
		/// </summary>
		public override void FillPropertyBag(IPropertyBag bag)
		{
			bag.AddProperty(this, "ToolbarOrient", LocalAPIResources.GetString("PROP_Name_Orientation"), typeof(ToolbarOrient), Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_Description_WSToolbar_Orientation"), ToolbarOrient, "", PropertyConverters.EnumDescConverter);
		    bool temp1 = ToolbarOrient.floating != ToolbarOrient;
		    // A position of int.MinValue is replaced by 0 through the setter, which also calls
		    // UpdateRevision. Example: X at int.MinValue and Y at 250 are shown as 0 and 250.
		    if(XCoordinate == int.MinValue)
                XCoordinate =0;
		    if(YCoordinate == int.MinValue)
                YCoordinate = 0;
		    // Rows holding exactly this value is likewise set to 0 before it is shown.
		    if(Rows == -842150451)
                Rows = 0;
			bag.AddProperty(this, "XCoordinate", LocalAPIResources.GetString("PROP_Name_Default_X_Location"), typeof(int), Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_Description_Default_X_Location"), XCoordinate, "", PropertyConverters.NumberErrorReflector, temp1);
			bag.AddProperty(this, "YCoordinate", LocalAPIResources.GetString("PROP_Name_Default_Y_Location"), typeof(int), Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_Description_Default_Y_Location"), YCoordinate, "", PropertyConverters.NumberErrorReflector, temp1);
			bag.AddProperty(this, "Rows", LocalAPIResources.GetString("PROP_Name_Rows"), typeof(int), Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_Description_Rows"), Rows, "", PropertyConverters.NumberErrorReflector, temp1);
		}
	}
}
