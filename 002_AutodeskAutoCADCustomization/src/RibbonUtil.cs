using System;
using System.Text;
using System.Windows.Controls;
using System.Collections.ObjectModel;

namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// ribbon workspace data object
	/// </summary>
	[System.Xml.Serialization.XmlRoot(IsNullable = false)]
	[System.Xml.Serialization.XmlType]
	public class WSRibbonTabSourceReference : CustomizationElement
	{
		/// <summary>
		/// A parentless reference builds its panel collection without an owner; PostProcess later
		/// sets the owner.
		/// </summary>
		public WSRibbonTabSourceReference() : base(null)
		{
			mPanels = new WorkspaceRibbonPanelCollection();
		}

		public WSRibbonTabSourceReference(WSRibbonRoot parent) : base(parent)
		{
			mPanels = new WorkspaceRibbonPanelCollection(this);
		}

		/// <summary>
		/// Resolve a {menugroup and tab id } to a ribbon tab source element by searching
		/// thru a list of cui files.
		/// </summary>
		public RibbonTabSource FindTabSource(Collection<CustomizationSection> cuiFiles)
		{
			// Only the first section whose menu group name matches exactly (ordinal,
			// case-sensitive) is searched; later sections with the same name are never consulted.
			foreach (CustomizationSection cs in cuiFiles)
			{
				if (String.CompareOrdinal(cs.MenuGroupName, this.MenuGroup) == 0)
				{
					return cs.MenuGroup.RibbonRoot.FindTab(this.TabId);
				}
			}
			return null;
		}

		/// <summary>
		/// Returns null for a null source. Panels whose reference cannot be created are dropped
		/// instead of failing the whole tab.
		/// </summary>
		public static WSRibbonTabSourceReference Create(RibbonTabSource tabSource)
		{
			if (tabSource == null)
				return null;

			WSRibbonTabSourceReference tabRef = new WSRibbonTabSourceReference();
			// set the {menugroup, tabid}refrence
			tabRef.TabId = tabSource.ElementID;
			// the menu group name could be null
			tabRef.MenuGroup = tabSource.MenuGroup.Name;
			// copy panels if any
			foreach (RibbonPanelSourceReference panelSource in tabSource.Items)
			{
				WSRibbonPanelSourceReference panelRef = WSRibbonPanelSourceReference.Create(panelSource);
				if (panelRef != null)
				{
					panelRef.Parent = tabRef;
					tabRef.Panels.Add(panelRef);
				}
			}
			return tabRef;
		}

		/// <summary>
		/// Activator keeps the runtime type, so a derived reference clones as its own type; that
		/// type needs a public parameterless constructor.
		/// </summary>
		public WSRibbonTabSourceReference Clone()
		{
			WSRibbonTabSourceReference newTabRef = (WSRibbonTabSourceReference)Activator.CreateInstance(GetType());
			newTabRef.CopyFrom(this);
			return newTabRef;
		}

		private void CopyProperties(WSRibbonTabSourceReference item)
		{
			TabId = item.TabId;
			MenuGroup = item.MenuGroup;
			Show = item.Show;
			IsActive = item.IsActive;
			// An empty or null group name on the source leaves this one's current value in place
			// instead of clearing it.
			if (!String.IsNullOrEmpty(item.ToolPaletteGroupName))
			{
				ToolPaletteGroupName = item.ToolPaletteGroupName;
			}
		}

		/// <summary>
		/// Panels are appended, not replaced, so copying into a reference that already has panels
		/// doubles them up.
		/// </summary>
		public virtual void CopyFrom(WSRibbonTabSourceReference item)
		{
			// create panels and add then to the collection
			foreach (WSRibbonPanelSourceReference panel in item.Panels)
			{
				WSRibbonPanelSourceReference newPanelRef = new WSRibbonPanelSourceReference();
				// New panels are parented only when this reference is itself attached; a detached
				// copy yields detached panels.
				if (this.Parent != null)
				{
					newPanelRef.Parent = this;
				}
				newPanelRef.CopyFrom(panel);
				Panels.Add(newPanelRef);
			}
			CopyProperties(item);
		}

		/// <summary>
		/// Replace copies only the scalar settings and then empties the panel list, so panels of
		/// the source are not carried over.
		/// </summary>
		public override void Replace(CustomizationElement element)
		{
			base.Replace(element);

			WSRibbonTabSourceReference item = element as WSRibbonTabSourceReference;
			if (item == null)
			{
				throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
			}
			CopyProperties(item);
			Panels.Clear();
		}

		private WorkspaceRibbonPanelCollection mPanels;

		/// <summary>
		/// MenuGroup
		/// </summary>
		public string MenuGroup
		{
			get
			{
				return msMenuGroupName;
			}
			set
			{
				if (msMenuGroupName != value)
				{
					msMenuGroupName = value;
					UpdateRevision();
				}
			}
		}

		[System.Xml.Serialization.XmlAttribute]
		private String msMenuGroupName = "";

		/// <summary>
		/// TabId
		/// </summary>
		[System.Xml.Serialization.XmlAttribute]
		public String TabId;

		/// <summary>
		/// NOTE: this is only needed for some internal uses. it's not part
		/// of the CUI schema
		/// </summary>
		public String ToolPaletteGroupName
		{
			get
			{
				String result = XlateString.ToString(msToolPaletteGroupName);
				if (String.IsNullOrEmpty(result))
					result = "";
				return result;
			}
			set
			{
				// Comparing against the getter means null and empty count as equal, because the
				// getter turns both into an empty string.
				if (ToolPaletteGroupName != value)
				{
					msToolPaletteGroupName = new XlateString(value);
					// Any string ID on the new value is dropped; a fresh one is issued only when
					// the element is attached to a section with a UID table.
					if (!String.IsNullOrEmpty(msToolPaletteGroupName.UID))
					{
						msToolPaletteGroupName.UID = "";
					}
					if (this.Parent != null && this.CustomizationSection != null)
					{
						msToolPaletteGroupName.UID = this.CustomizationSection.UIDTable.IssueStringID(value);
					}
					UpdateRevision();
				}
			}
		}

		// NOTE: this is only needed for some internal uses. it's not part
		// of the CUI schema.
		private XlateString msToolPaletteGroupName;

		/// <summary>
		/// Raw access for serialization; it skips the UID issuing and revision update that the
		/// public setter does.
		/// </summary>
		internal XlateString SerializedToolPaletteGroupName
		{
			get
			{
				return msToolPaletteGroupName;
			}
			set
			{
				msToolPaletteGroupName = value;
			}
		}

		/// <summary>
		/// PanelRefs element
		/// </summary>
		public WorkspaceRibbonPanelCollection Panels
		{
			get
			{
				return mPanels;
			}
		}

		/// <summary>
		/// Hide or show
		/// </summary>
		public bool Show
		{
			get
			{
				return mbShow;
			}
			set
			{
				if (Show != value)
				{
					mbShow = value;
					UpdateRevision();
				}
			}
		}

		[System.Xml.Serialization.XmlAttribute]
		private bool mbShow = true;

		/// <summary>
		/// Display flag for initializing (or resetting) the Workspace - ribbon set
		/// </summary>
		public bool IsActive
		{
			get
			{
				return mbIsActive;
			}
			set
			{
				if (IsActive != value)
				{
					mbIsActive = value;
					UpdateRevision();
				}
			}
		}

		private bool mbIsActive;

		/// <summary>
		/// internal method used by API to locate a panel row by panel ID reference.
		/// NOTE: The parameter is NOT QUALIFIED by 'MENUGROUP.'
		/// </summary>
		public WSRibbonPanelSourceReference Find(String panelId)
		{
			// Matching ignores case, unlike the ordinal tab lookup in
			// WSRibbonRoot.FindTabReference.
			if (String.IsNullOrEmpty(panelId))
			{
				return null;
			}
			foreach (WSRibbonPanelSourceReference panel in Panels)
			{
				if (String.Compare(panelId, panel.PanelId, true /* ignore case */) == 0)
				{
					return panel;
				}
			}
			return null;
		}

		/// <summary>
		/// Do the post process reference resolve pass.
		/// </summary>
		internal override void PostProcess(ElementBase parent)
		{
			base.PostProcess(parent);
			// The collection owner is set here because the parameterless constructor, used for XML
			// loading, creates it without one.
			mPanels.Owner = this;
			foreach (WSRibbonPanelSourceReference panel in this.Panels)
			{
				panel.PostProcess(this);
			}
		}

		/// <summary>
		/// Element IDs for these references take the form "WSR" + user prefix + "_" + number, as
		/// issued by UIDTable.
		/// </summary>
		internal override string GetUIDPrefix()
		{
			// WSR stands for workspace ribbon
			return "WSR" + UserPrefix();
		}

		/// <summary>
		/// Parenting is calculated first at file load, and then this element has parent 
		/// passed to it any time we construct our own... e.g. adding a new panel to a panel row.
		/// </summary>
		public void SetParent(WSRibbonRoot parent)
		{
			PostProcess(parent);
		}

		/// <summary>
		/// The actual source reference (resolved during the post process step).
		/// NOTE: this is not xml serialized.
		/// </summary>
		public RibbonTabSource TabSource
		{
			get
			{
				return mTabSource;
			}
			set
			{
				mTabSource = value;
			}
		}

		// the resolved (actual) source of this reference
		// NOTE: this is an internal member and does not serve to identify
		// the reference. It is merely the actual tab identified by tabGroupId & tabId combination
		private RibbonTabSource mTabSource;

		/// <summary>
		/// Fill the property bag with properties for this element.
		/// </summary>
		/// <param name="bag">Bag to fill</param>
		public override void FillPropertyBag(IPropertyBag bag)
		{
			bag.AddProperty(this, "Show", LocalAPIResources.GetString("PROP_Name_Show"), typeof(bool),
				Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_Description_RibbonPanel_Show"), Show, "", PropertyConverters.LocalizedBooleanConverter);

			string name = LocalAPIResources.GetString("NAME_RibbonTab");
			string description = String.Format(LocalAPIResources.GetString("PROP_Description_RibbonTabSource_ToolPaletteGroupName"), name);
			bag.AddProperty(this, "ToolPaletteGroupName", LocalAPIResources.GetString("PROP_Name_TOOLPALETTEGROUP"), typeof(String),
				Util.PROP_CAT_Advanced, description , ToolPaletteGroupName, "Autodesk.AutoCAD.Customization.DefaultGroupEditor",PropertyConverters.DefaultGroupConverter
				);
		}
	}

	public class WSRibbonRoot : CustomizationElement
	{
		public WSRibbonRoot() : base(null)
		{
			mWorkspaceTabs = new WorkspaceRibbonTabCollection();
		}

		internal WSRibbonRoot(Workspace parent) : base(parent)
		{
			mWorkspaceTabs = new WorkspaceRibbonTabCollection(this);
		}

		/// <summary>
		/// Each cloned tab is post-processed against this root before it is added, so its panels
		/// point at the new tree; the workspace is then pointed at this root.
		/// </summary>
		internal WSRibbonRoot(Workspace parent, WSRibbonRoot from) : base(parent)
		{
			mWorkspaceTabs = new WorkspaceRibbonTabCollection(this);

			foreach (WSRibbonTabSourceReference tabRef in from.WorkspaceTabs)
			{
				WSRibbonTabSourceReference newTabRef = tabRef.Clone();
				newTabRef.PostProcess(this);
				mWorkspaceTabs.Add(newTabRef);
			}
			parent.WorkspaceRibbonRoot = this;
		}

		// return the cloned copy of this element
		public WSRibbonRoot Clone()
		{
			WSRibbonRoot newWsRibbonRoot = (WSRibbonRoot)Activator.CreateInstance(GetType());
			newWsRibbonRoot.CopyFrom(this);
			return newWsRibbonRoot;
		}

		private void CopyProperties(WSRibbonRoot item)
		{
			AutoHideMode = item.AutoHideMode;
			LockMode = item.LockMode;
			ShowPanelTitleInHorizontalOrientation = item.ShowPanelTitleInHorizontalOrientation;
			ShowPanelTitleInVerticalOrientation = item.ShowPanelTitleInVerticalOrientation;
		}

		// copy this element
		public virtual void CopyFrom(WSRibbonRoot item)
		{
			// create tabs and add them to the collection
			foreach (WSRibbonTabSourceReference tabRef in item.WorkspaceTabs)
			{
				WSRibbonTabSourceReference tabSourceRef = new WSRibbonTabSourceReference();
				tabSourceRef.Parent = this;
				tabSourceRef.CopyFrom(tabRef);
				WorkspaceTabs.Add(tabSourceRef);
			}

			CopyProperties(item);
		}

		// replace current context with another one
		public override void Replace(CustomizationElement element)
		{
			base.Replace(element);
			WSRibbonRoot item = element as WSRibbonRoot;
			if (item == null)
			{
				throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
			}
			CopyProperties(item);
			// This clears the tabs of this root; the tabs of the element passed in are not carried
			// over.
			WorkspaceTabs.Clear();
		}

		/// <summary>
		/// Find a tab reference based on the menu group name + id of ribbon tab
		/// </summary>
		public WSRibbonTabSourceReference FindTabReference(String sMenuGroupName, String id)
		{
			// Both parts are required; matching is ordinal, so "QUADATOR" and "quadator" are different
			// groups.
			if (String.IsNullOrEmpty(sMenuGroupName) || String.IsNullOrEmpty(id))
			{
				return null;
			}
			foreach (WSRibbonTabSourceReference tabref in WorkspaceTabs)
			{
				if (String.CompareOrdinal(sMenuGroupName, tabref.MenuGroup) == 0 && String.CompareOrdinal(id, tabref.TabId) == 0)
				{
					return tabref;
				}
			}
			return null;
		}

		public WorkspaceRibbonTabCollection WorkspaceTabs
		{
			get { return mWorkspaceTabs; }
		}

		private WorkspaceRibbonTabCollection mWorkspaceTabs;

		// autohide setting
		public RibbonAutoHideMode AutoHideMode
		{
			get
			{
				return mAutoHideMode;
			}
			set
			{
				if (AutoHideMode != value)
				{
					mAutoHideMode = value;
					UpdateRevision();
				}
			}
		}

		/// <summary>
		/// This hide mode defines the collapsed or expanded state of ribbon when it is docked and
		/// if autohide is true.
		/// </summary>
		private RibbonAutoHideMode mAutoHideMode;

		public RibbonLockModes LockMode
		{
			get
			{
				return mLockMode;
			}
			set
			{
				if (LockMode != value)
				{
					mLockMode = value;
					UpdateRevision();
				}
			}
		}

		private RibbonLockModes mLockMode;

		public bool ShowPanelTitleInHorizontalOrientation
		{
			get
			{
				return mShowPanelTitleInHorizontalOrientation;
			}
			set
			{
				if (ShowPanelTitleInHorizontalOrientation != value)
				{
					mShowPanelTitleInHorizontalOrientation = value;
					UpdateRevision();
				}
			}
		}
		private bool mShowPanelTitleInHorizontalOrientation = true;

		public bool ShowPanelTitleInVerticalOrientation
		{
			get
			{
				return mShowPanelTitleInVerticalOrientation;
			}
			set
			{
				if (ShowPanelTitleInVerticalOrientation != value)
				{
					mShowPanelTitleInVerticalOrientation = value;
					UpdateRevision();
				}
			}
		}
		private bool mShowPanelTitleInVerticalOrientation = true;

		/// <summary>
		/// Clear all elements
		/// </summary>
		internal void Clear()
		{
			this.WorkspaceTabs.Clear();
		}


		internal override void PostProcess(ElementBase parent)
		{
			base.PostProcess(parent);
			// Loaded XML builds the collection without an owner, so the owner and each tab's
			// parent are fixed up here before use.
			mWorkspaceTabs.Owner = this;
			// process all tabdefs - set the parent ptr on each one
			foreach (WSRibbonTabSourceReference tabref in this.WorkspaceTabs)
			{
				tabref.PostProcess(this);
			}
		}
	}

	/// <summary>
	/// helper class to serialize/de ribbon workspace data
	/// </summary>
	public static class RibbonUtil
	{
		/// <summary>
		/// read ribbon workspace data from a string
		/// </summary>
		public static WSRibbonRoot ReadRibbonWorkspaceData(String sXml)
		{
			RibbonInternalCuiParser parser = new RibbonInternalCuiParser();
			return parser.Read_RibbonWorkspaceData(sXml);
		}

		/// <summary>
		/// write ribbon workspace to a string
		/// </summary>
		public static string WriteRibbonWorkspaceData(WSRibbonRoot wsRibbonRoot)
		{
			RibbonInternalCuiParser parser = new RibbonInternalCuiParser();
			return parser.Write_RibbonWorkspaceData(wsRibbonRoot);
		}

		/// <summary>
		/// Format an id by providing a menu group name
		/// </summary>
		/// <param name="sMenuGroupName">if null or empty the return result is</param>
		public static String FormatId(String sMenuGroupName, String sId)
		{
			// Example: ("QUADATOR", "ID_Tab") gives "QUADATOR.ID_Tab"; a null or empty group gives the
			// bare id, which may itself be null.
			String sResult = sMenuGroupName;
			if (!String.IsNullOrEmpty(sResult))
			{
				sResult += ".";
				sResult += sId;
			}
			else
			{
				sResult = sId;
			}
			return sResult;
		}

		/// <summary>
		/// Split a qualified id into menugroup name and id part
		/// </summary>
		/// <param name="sQualifiedId">can be left null</param>
		/// <param name="sMenuGroupName">null if qualified id is unqualified</param>
		/// <param name="sIdPart">null if qualified id is empty/null</param>
		public static void SplitId(String sQualifiedId, out String sMenuGroupName, out String sIdPart)
		{
			sMenuGroupName = null;
			sIdPart = null;
			if (String.IsNullOrEmpty(sQualifiedId))
			{
				return;
			}
			// find index of '.'. don't allow . in the front
			int idx = sQualifiedId.IndexOf('.');
			if (idx > 0)
			{
				sMenuGroupName = sQualifiedId.Substring(0, idx);
				sIdPart = sQualifiedId.Substring(idx + 1);
			}
			else
			{
				sIdPart = sQualifiedId;
			}
		}

		public static String ExtractId(String sQualifiedId)
		{
			String sMenugroup;
			String sResult;
			SplitId(sQualifiedId, out sMenugroup, out sResult);
			return sResult;
		}

		public static String ExtractMenuGroupName(String sQualifiedId)
		{
			String sMenugroup;
			String sResult;
			SplitId(sQualifiedId, out sMenugroup, out sResult);
			return sMenugroup;
		}

		public static bool HasMenuGroup(String sQualifiedId)
		{
			String sMenugroup;
			String sResult;
			SplitId(sQualifiedId, out sMenugroup, out sResult);
			return !String.IsNullOrEmpty(sMenugroup);
		}

		public static bool IsEqual(AliasCollection aliases, AliasCollection aliases2)
		{
			// Two null or empty lists compare as unequal, as does any list holding a null or empty
			// entry.
			if (aliases == null || aliases2 == null || aliases.Count <= 0)
				return false;

			if (aliases.Count != aliases2.Count)
				return false;

			for (int ii = 0; ii < aliases.Count; ++ii)
			{
				if (String.IsNullOrEmpty(aliases[ii]))
				{
					return false;
				}
				// Entries are compared by position and without regard to case, so the same aliases
				// in another order do not match.
				if (String.Compare(aliases[ii], aliases2[ii], true) != 0)
				{
					return false;
				}
			}
			return true;
		}

		/// <summary>
		/// Determine the split behavior to be used on RibbonSplitButtons.
		/// </summary>
		internal static RibbonSplitButtonBehavior GetSplitButtonBehavior(
			bool isSplit, bool isSynchronizedWithCurrentItem)
		{
			// The default is never kept, because the four branches cover every combination of the
			// two flags.
			RibbonSplitButtonBehavior behavior = RibbonSplitButtonBehavior.DropDownFollow;

			if (!isSplit && isSynchronizedWithCurrentItem)
				behavior = RibbonSplitButtonBehavior.DropDownFollow;
			else if (!isSplit && !isSynchronizedWithCurrentItem)
				behavior = RibbonSplitButtonBehavior.DropDownNoFollow;
			else if (isSplit && isSynchronizedWithCurrentItem)
				behavior = RibbonSplitButtonBehavior.SplitFollow;
			else if (isSplit && !isSynchronizedWithCurrentItem)
				behavior = RibbonSplitButtonBehavior.SplitNoFollow;

			return behavior;
		}

		/// <summary>
		/// Get the appropriate button style to use when creating a button...
		/// </summary>
		internal static RibbonButtonStyle GetButtonStyle(
			bool bShowText, RibbonImageSize size, Orientation orientation)
		{
			RibbonButtonStyle buttonStyle = RibbonButtonStyle.SmallWithoutText;

			// Standard size always gives a large style; any other size gives text only when laid
			// out horizontally.
			if (size == RibbonImageSize.Standard)
			{
				buttonStyle = bShowText ? RibbonButtonStyle.LargeWithText : RibbonButtonStyle.LargeWithoutText;
			}
			else
			{
				buttonStyle = orientation == Orientation.Horizontal ? RibbonButtonStyle.SmallWithText : RibbonButtonStyle.SmallWithoutText;
			}

			return buttonStyle;
		}

		/// <summary>
		/// Get the appropriate button style to use when creating a button...
		/// </summary>
		internal static RibbonButtonStyle GetButtonStyle(
			bool bShowText, RibbonItemSize size, Orientation orientation)
		{
			RibbonButtonStyle buttonStyle = RibbonButtonStyle.SmallWithoutText;

			if (size == RibbonItemSize.Standard)
			{
				buttonStyle = bShowText ? RibbonButtonStyle.LargeWithText : RibbonButtonStyle.LargeWithoutText;
			}
			else
			{
				buttonStyle = orientation == Orientation.Horizontal ? RibbonButtonStyle.SmallWithText : RibbonButtonStyle.SmallWithoutText;
			}

			return buttonStyle;
		}

        /// <summary>
        /// To be used for elements which have been created "quietly" and then loaded (e.g. by CreateNew)
        /// </summary>
		public static void IssueElementID(CustomizationSection cs, CustomizationElement parent, CustomizationElement child, string sID)
		{
			// The child gets its ID before its children, and every descendant uses the same prefix
			// passed in.
			IssueUIDFromCustomizationSection(cs, child, sID);
			if (child is ICustomizationContainer)
			{
				foreach (RibbonItem ritem in (child as ICustomizationContainer).ContainerCollection)
				{
					IssueElementID(cs, child, ritem, sID);
				}
			}
		}

        /// <summary>
        /// To be used for UIelements which have been created "quietly" and then loaded (e.g. by CreateNew)
        /// </summary>
		public static void IssueUIDFromCustomizationSection(CustomizationSection custSection, CustomizationElement item, string sPrefix)
		{
			// An empty proposed UID always makes the table generate a new number for this prefix.
			item.ElementID = custSection.UIDTable.IssueUID("", sPrefix, item);
		}
	}
}
