/*
 * Links a workspace to a single quick access toolbar by toolbar element ID and menu group name,
 * and stores its orientation. Unlike the list-based workspace elements, each parent constructor
 * assigns the new object to Parent.WorkspaceQuickAccessToolbar, replacing whatever was there. The
 * value setters call UpdateRevision only on a real change; WSQuickAccessToolbarChangedEventArgs
 * simply carries one WorkspaceQuickAccessToolbar.
 */
using System.Xml.Serialization;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.Customization
{
    /// <domain>Customization: AcCui.CuiWorkspaces</domain>
    public sealed class WSQuickAccessToolbarChangedEventArgs
    {
        private readonly WorkspaceQuickAccessToolbar _workspaceQATToolbarChanged;

        public WSQuickAccessToolbarChangedEventArgs(WorkspaceQuickAccessToolbar wsqattoolbar)
        {
            _workspaceQATToolbarChanged = wsqattoolbar;
        }

        public WorkspaceQuickAccessToolbar WorkspaceQATToolbarChanged
        {
            get { return _workspaceQATToolbarChanged; }
        }
    }

	[XmlType, XmlRoot(IsNullable = false)]
	public class WorkspaceQuickAccessToolbar : CustomizationElement
    {
        [XmlAttribute]
        private string _menuGroupName;
        private string m_pUID;
        private string m_revisionLabel;
        private QuickAccessToolbarOrientation mOrientation;

		[System.Obsolete("This constructor is for internal use only and may not be available in a later release.")]
		public WorkspaceQuickAccessToolbar() : base(null){}

        public WorkspaceQuickAccessToolbar(Workspace parent, string puid) : base (parent)
		{
            ToolbarId = puid;
            Parent.WorkspaceQuickAccessToolbar = this;
		}

		/// <summary>
		/// A null qatToolbar, or one with no CustomizationSection, still installs this object in
		/// the workspace but leaves ToolbarId or MenuGroup null.
		/// </summary>
		public WorkspaceQuickAccessToolbar(Workspace parent, QuickAccessToolbar qatToolbar) : base(parent)
		{
            if (qatToolbar != null)
            {
                ToolbarId = qatToolbar.ElementID;
				if (qatToolbar.CustomizationSection != null)
				{
					MenuGroup = qatToolbar.CustomizationSection.MenuGroupName;
				}
            }
            Parent.WorkspaceQuickAccessToolbar = this;
		}
		
		/// <summary>
		/// Copies only ToolbarId and MenuGroup, so Orientation and RevisionLabel keep their
		/// defaults; a null source still gives an empty element that replaces the workspace's
		/// toolbar.
		/// </summary>
		public WorkspaceQuickAccessToolbar(Workspace parent, WorkspaceQuickAccessToolbar fromWQAT) : base(parent)
		{
            if(fromWQAT != null)
            {
                ToolbarId = fromWQAT.ToolbarId;
                MenuGroup = fromWQAT.MenuGroup;
            }
            Parent.WorkspaceQuickAccessToolbar = this;
        }

        #region Properties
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

        [XmlIgnore]
        public new Workspace Parent
		{
		    get {return (Workspace)base.Parent;}
		    set {base.Parent = value;}
		}

		public QuickAccessToolbarOrientation Orientation
		{
			get { return mOrientation; }
			set
			{
				if (Orientation != value)
				{
					mOrientation = value;
					UpdateRevision();
				}
			}
		}
		#endregion
        internal override void PostProcess(ElementBase workspace)
        {
            base.PostProcess(workspace);
            // XlateStrings are no longer required to process.
        }

		internal override string GetUIDPrefix()
		{
			return "WSQAT" + UserPrefix();
		}

		/// <summary>
		/// Orientation is the only setting offered to the property editor.
		/// </summary>
		public override void FillPropertyBag(IPropertyBag bag)
		{
			bag.AddProperty(this, "Orientation",
				LocalAPIResources.GetString("PROP_Name_Orientation"),
				typeof(QuickAccessToolbarOrientation),
				Util.PROP_CAT_Appearance,
				LocalAPIResources.GetString("PROP_DESC_QAT_Orientation"),
				Orientation, "", PropertyConverters.EnumDescConverter);
		}

		/// <summary>
		/// Builds the copy through the parameterless constructor, so it has no parent and is not
		/// assigned to any workspace; only MenuGroup and ToolbarId are carried over, not
		/// Orientation.
		/// </summary>
		public WorkspaceQuickAccessToolbar Clone()
		{
			var wsqat = new WorkspaceQuickAccessToolbar();

			wsqat.MenuGroup = MenuGroup;
			wsqat.ToolbarId = ToolbarId;

			return wsqat;
		}

	}
}
