/*
 * Hosts a filterable list of command and control entries for a customization editor. The entries
 * live in the drag-and-drop list view, and UpdateGrid rebuilds the visible rows from the category
 * selector's filter whenever the category, the search text or the entries change. Toolbar clicks,
 * in-place renames, drops and the public Command* methods each become a CommandListEventArgs
 * raised through the single EventHandler event, and subscribers carry out the actual edits. While
 * the search box is empty and unfocused it shows a hint text, and FilterString treats that hint as
 * no filter. Lookups by UidPair find nothing until SetEntries has supplied an entry collection.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Collections;
using System.Text.RegularExpressions;
using System.ComponentModel;
using System.Resources;

using Autodesk.AutoCAD.Interop;
using Autodesk.AutoCAD.Interop.Common;

using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Customization;
using Autodesk.AutoCAD.Interop.Customization;

namespace Autodesk.AutoCAD.Customization
{
	public class CommandListControl : System.Windows.Forms.UserControl
	{
		/// <summary>
		/// Suffix handed to the list view when its settings are saved to or restored from the
		/// registry.
		/// </summary>
		private const string kRegistrySubKeySuffix = "CommandListControl";


		private System.ComponentModel.IContainer components;


		private Autodesk.Internal.Windows.ControlToolTip toolTip1 = new Autodesk.Internal.Windows.ControlToolTip();


		public CommandListControl()
		{
			// InitializeComponent creates listView1 and the other child controls, so every later
			// step in this constructor depends on it running first.
			InitializeComponent();

			//must be later than InitializeComponent()
			LoadFromRegistry();

			ResourceManager resources = new ResourceManager(typeof(CommandListControl));
			listView1.defineColumns(resources);

			//set tool tip for search button
			searchButton.ToolTipText = LocalResources.GetString("TT_CommandList_SearchButton");

			//init search box (must be later than LoadFromRegistry()
			searchBox.Text = LocalResources.GetString("MSG_CommandList_Search");
			// These two handlers swap the hint text in and out, so the search box never filters on
			// the hint.
			searchBox.LostFocus += new EventHandler(this.searchBox_LostFocus);
			searchBox.GotFocus  += new EventHandler(this.searchBox_GotFocus);
			// Clear is offered only once the box holds real search text, and searchBox_TextChanged
			// keeps the two buttons mutually exclusive.
			clearButton.Visible = false;
			searchButton.Visible = true;

			// Keeps the selected row highlighted after focus moves elsewhere, such as to the
			// property grid in OnNewCommand.
			listView1.HideSelection = false;
			listView1.SubItemEndEditing += new SubItemEndEditingEventHandler(this.listView1_SubItemEndEditing);

			toolTip1.SetToolTip(this.categorySelector, resources.GetString("categorySelector.ToolTip"));
			toolTip1.SetToolTipForChildItems(CommandListToolBarSearch);
			toolTip1.SetToolTipForChildItems(CommandListToolBar);
		}

		protected override void OnLoad(EventArgs e)
		{
			base.OnLoad(e);
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private System.Windows.Forms.ImageList CommandListButtonsImageList;
		private System.Windows.Forms.TextBox searchBox;
		private CategorySelector categorySelector;
		private CommandListViewDragDrop listView1;
		private System.Windows.Forms.ToolBar CommandListToolBar;
		private System.Windows.Forms.ToolBarButton NewButton;
		private System.Windows.Forms.ToolBarButton FindButton;
		private System.Windows.Forms.ToolBar CommandListToolBarSearch;
		private System.Windows.Forms.ToolBarButton searchButton;
		private System.Windows.Forms.ToolBarButton clearButton;

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CommandListControl));
			this.categorySelector = new CategorySelector();
			this.CommandListToolBar = new System.Windows.Forms.ToolBar();
			this.FindButton = new System.Windows.Forms.ToolBarButton();
			this.NewButton = new System.Windows.Forms.ToolBarButton();
			this.CommandListButtonsImageList = new System.Windows.Forms.ImageList(this.components);
			this.searchBox = new System.Windows.Forms.TextBox();
			this.listView1 = new CommandListViewDragDrop();
			this.CommandListToolBarSearch = new System.Windows.Forms.ToolBar();
			this.searchButton = new System.Windows.Forms.ToolBarButton();
			this.clearButton = new System.Windows.Forms.ToolBarButton();
			this._controlsAddedToCommandList = false;
			this.SuspendLayout();
			// 
			// categorySelector
			// 
			resources.ApplyResources(this.categorySelector, "categorySelector");
			this.categorySelector.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
			this.categorySelector.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.categorySelector.Items.AddRange(new object[] {
            resources.GetString("categorySelector.AllCommands"),
            resources.GetString("categorySelector.AllCommandsAndControls"),
            resources.GetString("categorySelector.Custom"),
            resources.GetString("categorySelector.ToolbarControls"),
            resources.GetString("categorySelector.RibbonControls"),
            resources.GetString("categorySelector.Items3"),
            resources.GetString("categorySelector.Items4"),
            resources.GetString("categorySelector.Items5"),
            resources.GetString("categorySelector.Items6"),
            resources.GetString("categorySelector.Items7"),
            resources.GetString("categorySelector.Items8"),
            resources.GetString("categorySelector.Items9"),
            resources.GetString("categorySelector.Items10"),
            resources.GetString("categorySelector.Items11"),
            resources.GetString("categorySelector.Items12"),
            resources.GetString("categorySelector.Items13"),
            resources.GetString("categorySelector.Items14")});
			this.categorySelector.Name = "categorySelector";
			this.categorySelector.SelectedIndexChanged += new System.EventHandler(this.comboBox1_SelectedIndexChanged);
			// 
			// CommandListToolBar
			// 
			resources.ApplyResources(this.CommandListToolBar, "CommandListToolBar");
			this.CommandListToolBar.Buttons.AddRange(new System.Windows.Forms.ToolBarButton[] {
            this.FindButton,
            this.NewButton});
			this.CommandListToolBar.Divider = false;
			this.CommandListToolBar.ImageList = this.CommandListButtonsImageList;
			this.CommandListToolBar.Name = "CommandListToolBar";
			this.CommandListToolBar.ButtonClick += new System.Windows.Forms.ToolBarButtonClickEventHandler(this.CommandListToolBar_ButtonClick);
			// 
			// FindButton
			// 
			resources.ApplyResources(this.FindButton, "FindButton");
			this.FindButton.Name = "FindButton";
			// 
			// NewButton
			// 
			resources.ApplyResources(this.NewButton, "NewButton");
			this.NewButton.Name = "NewButton";
			// 
			// CommandListButtonsImageList
			// 
			this.CommandListButtonsImageList.TransparentColor = System.Drawing.Color.Transparent;
			this.CommandListButtonsImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
			AddGlobalIcon(CommandListButtonsImageList, "CreateNewCommand_16");
			AddGlobalIcon(CommandListButtonsImageList, "FindCommandOrText_16");
			AddGlobalIcon(CommandListButtonsImageList, "FilterCommands_16");
			AddGlobalIcon(CommandListButtonsImageList, "CancelSearch_16");
			// 
			// searchBox
			// 
			resources.ApplyResources(this.searchBox, "searchBox");
			this.searchBox.ForeColor = System.Drawing.SystemColors.InactiveCaption;
			this.searchBox.Name = "searchBox";
			this.searchBox.TextChanged += new System.EventHandler(this.searchBox_TextChanged);
			// 
			// listView1
			// 
			this.listView1.AllowDrop = true;
			resources.ApplyResources(this.listView1, "listView1");
			this.listView1.AutoArrange = false;
			this.listView1.DoubleClickActivation = false;
			this.listView1.FullRowSelect = true;
			this.listView1.Name = "listView1";
			this.listView1.UseCompatibleStateImageBehavior = false;
			this.listView1.View = System.Windows.Forms.View.Details;
			this.listView1.VirtualMode = true;
			// 
			// CommandListToolBarSearch
			// 
			resources.ApplyResources(this.CommandListToolBarSearch, "CommandListToolBarSearch");
			this.CommandListToolBarSearch.Buttons.AddRange(new System.Windows.Forms.ToolBarButton[] {
            this.searchButton,
            this.clearButton});
			this.CommandListToolBarSearch.Divider = false;
			this.CommandListToolBarSearch.ImageList = this.CommandListButtonsImageList;
			this.CommandListToolBarSearch.Name = "CommandListToolBarSearch";
			this.CommandListToolBarSearch.ButtonClick += new System.Windows.Forms.ToolBarButtonClickEventHandler(this.CommandListToolBarSearch_ButtonClick);
			// 
			// searchButton
			// 
			resources.ApplyResources(this.searchButton, "searchButton");
			this.searchButton.Name = "searchButton";
			// 
			// clearButton
			// 
			resources.ApplyResources(this.clearButton, "clearButton");
			this.clearButton.Name = "clearButton";
			// 
			// CommandListControl
			// 
			this.Controls.Add(this.CommandListToolBarSearch);
			this.Controls.Add(this.searchBox);
			this.Controls.Add(this.CommandListToolBar);
			this.Controls.Add(this.listView1);
			this.Controls.Add(this.categorySelector);
			this.Name = "CommandListControl";
			resources.ApplyResources(this, "$this");
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion

		/// <summary>
		/// Appends the named icon from GlobalResources to the image list and then disposes it. A
		/// missing icon is skipped, and because images are added in call order, any later images
		/// sit one position earlier.
		/// </summary>
		private void AddGlobalIcon(ImageList im, string rcname)
		{
			Icon icon = (Icon)(GlobalResources.GetObject(rcname));
			if (icon != null)
			{
				im.Images.Add(icon);
				icon.Dispose();
			}
		}

		#region events

		public delegate void EventDelegate(
			object from, CommandListEventArgs args);
		public event EventDelegate EventHandler;
		/// <summary>
		/// Every notification of this control goes through here, and with no subscribers the event
		/// is dropped silently.
		/// </summary>
		protected virtual void OnEvent(CommandListEventArgs args)
		{
			if (EventHandler != null)
				EventHandler(this, args);
		}

		#endregion

		#region external api

		public void CommandEdit(UidPair uidPair)
		{
			OnEvent(new CommandListEventArgs(EventAction.Edit, uidPair));
		}

		public void CommandReset(UidPair uidPair)
		{
			OnEvent(new CommandListEventArgs(EventAction.Reset, uidPair));
		}

		public void CommandNew()
		{
			OnEvent(new CommandListEventArgs(EventAction.New));
		}

		/// <summary>
		/// Opens a text box editor over column 1 of the entry's row, which updateEntryHelper also
		/// treats as the name cell. The new name is applied later in listView1_SubItemEndEditing,
		/// so this method returns true regardless.
		/// </summary>
		public bool CommandRename(UidPair uidPair)
		{
			// Sets up in place editing using a text box editor

			TextBox tb = new TextBox();
			tb.Parent = this;

			listView1.StartEditing(tb,
				listView1.getItem(uidPair), 1);

			return true;
		}

		/// <summary>
		/// Only raises Delete; the rows themselves are removed separately by Remove.
		/// </summary>
		public bool CommandDelete(SelectedUidList commandUids)
		{
			OnEvent(new CommandListEventArgs(EventAction.Delete, commandUids));
			return true;
		}

		/// <summary>
		/// Entries already present are skipped, and each new one is appended to Entries before the
		/// next is checked, so a UidPair repeated within the drop is added only once. Example:
		/// dropping A and B when A is already listed raises Dropped with just B. If nothing is new,
		/// neither the event nor a refresh happens.
		/// </summary>
		public void CommandDropped(CommandList commandList)
		{
			//- only fire dropped event for those commands that we didn't already have
			//  in the command list
			SelectedUidList selected = new SelectedUidList();

			foreach(CommandListEntry elem in commandList)
			{
				if (indexOfUid(elem.UidPair, false) == -1)
				{
					selected.Add(elem.UidPair);
					Entries.Add(elem);
				}
			}

			if (selected.Count > 0)
			{
				OnEvent(new CommandListEventArgs(EventAction.Dropped, selected));
				UpdateGrid();
			}
		}

		public void CommandSelected()
		{
			OnEvent(new CommandListEventArgs(EventAction.Selected, listView1.SelectedUids));
		}

		public void FireCommandDoubleClicked()
		{
			OnEvent(new CommandListEventArgs(EventAction.DoubleClick, listView1.SelectedUids));
		}

	    public void CommandFind(UidPair uidPair)
    	{
			// A null uidPair yields event args whose Selected is null, which is what the Find
			// button passes when several rows are selected.
			OnEvent(new CommandListEventArgs(EventAction.Find, uidPair));
	    }

    	public void CommandReplace(UidPair uidPair)
    	{
			OnEvent(new CommandListEventArgs(EventAction.Replace, uidPair));
    	}

    	#endregion

		#region internal api

		/// <summary>
		/// Uses two Hashtables as sets of Uids and CommandNames and returns true only when both set
		/// sizes equal the entry count, so no Uid and no name may repeat. Example: three entries
		/// where two share a name give 2 names against 3 entries, so the result is false. The loop
		/// stops at the first entry whose Source is none of three fixed names and doesn't match
		/// "Partial (...)", so entries after it go uncounted.
		/// </summary>
		private bool allRecordsAreValid(CommandList entries)
		{
			Hashtable ids = new Hashtable();
			Hashtable names = new Hashtable();

			foreach (CommandListEntry entry in entries)
			{
				string id = entry.Uid;
				if (!ids.ContainsKey(id))
				{
					ids.Add(id, 1);
				}

				string name = entry.CommandName;
				if (!names.ContainsKey(name))
				{
					names.Add(name, 1);
				}

				//validate if source is
				//Built-in or Enterprise or Custom

				string menuGroupName = entry.Source;
				if(("QUADATOR" != menuGroupName) &&
					("Enterprise" != menuGroupName) &&
					("Custom" != menuGroupName))
				{
					Regex partialFile = new Regex("Partial ([^)]+)");
					Match m = partialFile.Match(menuGroupName);
					if(!m.Success)
					{
						break; //not supported
					}
				}
			}

			return ((ids.Keys.Count == entries.Count) &&
				(names.Keys.Count == entries.Count));
		}

		//return zero-based index of uidPair in the Entries collection
		//else -1.
		//Note: The indices in the .NET Entries collection do not necessarily
		//     correspond with the index of a ListViewItem in our m_cl array/grid.
		private int indexOfUid(UidPair uidPairToFind, bool required)
		{
			// Linear scan that returns the first match. With no entry collection at all, n is 0
			// and the result is -1.
			int i = 0;
			int n = (listView1.AllEntries == null) ?
				0 : Entries.Count;

			while (i < n)
			{
                if (Entries[i].UidPair == uidPairToFind)
                {
                    return i;
                }

                ++i;
            }

			return -1;
 		}

		public void StoreToRegistry()
		{
			listView1.StoreToRegistry(kRegistrySubKeySuffix);
		}

		private void LoadFromRegistry()
		{
			listView1.LoadFromRegistry(kRegistrySubKeySuffix);
		}

		public void ExitEmptyMode()
		{
			categorySelector.Enabled = true;
		}

		public void EnterEmptyMode()
		{
			categorySelector.Enabled = false;
		}

		public void UpdateGrid()
		{
			// The list view is rebuilt from scratch using the filter for the current combo box
			// selection.
			CommandListFilter filter = categorySelector.filter();
			listView1.repopulate(filter);
		}

		internal void EnableNewButton(bool enable)
		{
		    NewButton.Enabled = enable;
		}

		public CommandListEntry entryForUid(UidPair uidPair)
		{
			// Precondition: uidPair must be in Entries, because a -1 from indexOfUid is used
			// directly as an index.
			return Entries[indexOfUid(uidPair, true)];
		}

		public CommandList entriesForUids(SelectedUidList selectedUids)
		{
			CommandList entries = new CommandList();

			foreach (UidPair uidPair in selectedUids)
			{
				entries.Add(entryForUid(uidPair));
			}

			return entries;
		}

		private MenuGroup m_menuGroup;
		public MenuGroup menuGroup
		{
			get { return m_menuGroup; }
			set { m_menuGroup = value; }
		}

		/// <summary>
		/// True while EndAdding or comboBox1_SelectedIndexChanged is changing the selection or the
		/// entry set. While it is set, the combo box handler skips its own UpdateGrid, so the grid
		/// is rebuilt only once.
		/// </summary>
		bool mAdding = false;
		public void EndAdding()
		{
			mAdding = true;
			// If resetting the selector raises SelectedIndexChanged, mAdding set above makes that
			// handler skip its refresh.
			categorySelector.Reset();
			ExitEmptyMode();
			UpdateGrid();
			mAdding = false;
		}

		public void SetEntries( CommandList entries )
		{
			// The list view holds the entry collection, and Entries simply returns it.
			listView1.AllEntries = entries;
			EndAdding();
		}

		public void Remove(SelectedUidList commandUids)
		{
			foreach(UidPair uidPair in commandUids)
			{
				// The index is looked up again for each uid because every removal shifts the
				// entries after it. Each uid must be present.
				Entries.RemoveAt(indexOfUid(uidPair, true));
			}

			UpdateGrid();
		}

		public CommandList Entries
		{
		    get
		    {
		        return listView1.AllEntries;
		    }
		}

        /// <summary>
        /// Update QuadatorButton with new name
        /// </summary>
        public void updateEntry(object sender, MacroNameChangedEventArgs e)
        {
            // Builds the key from the changed macro's customization section and its parent
            // element's ID, the same pair form used to find the entry.
            UidPair uidPair = new UidPair(((ElementBase)e.MacroChanged).CustomizationSection, ((CustomizationElement)e.MacroChanged.Parent).ElementID);
            updateEntryHelper(uidPair, e.MacroChanged.Name);
        }

        public void updateEntry(Macro macro)
        {
            UidPair uidPair = new UidPair(((ElementBase)macro.Parent).CustomizationSection, ((CustomizationElement)macro.Parent).ElementID);
            updateEntryHelper(uidPair, macro.Name);
        }

        private void updateEntryHelper(UidPair uidPair, string name)
        {
            int i = indexOfUid(uidPair, false);//-1 if the UID wasn't in the list
            if (i > -1)
            {
                CommandListEntry cle = Entries[i];
                cle.CommandName = name;

                //fix the list view item

                ListViewItem react = listView1.getItem(uidPair);

                if (null != react)
                {
                    // fix the name in the list view
                    react.SubItems[1].Text = name;

                    // fix the icon in the list view
                    react.ImageIndex = BitmapCache.resourceIndex(cle.Icon);

                    UpdateGrid();
                    this.Invalidate(true); // force redraw
                    this.Update();
                }

                ScrollToSingleUid(uidPair);
            }
        }

		/// <summary>
		/// scroll to uidPair with current filtering; if it is not shown,
		/// reset the filter and try again
		/// </summary>
		/// <param name="uidPair"></param>
		/// <returns></returns>
		public bool ScrollToSingleUid(UidPair uidPair)
		{
			// A null pair returns false at once. If the first scroll fails, the current filter
			// hides the entry, so the filter is reset, the list repopulated and the scroll tried
			// once more, and that result is returned.
			if (null == uidPair)
				return false;

			if (!listView1.ScrollToSingleUid(uidPair))
			{
				categorySelector.Reset();
				listView1.repopulate(categorySelector.filter());
				return listView1.ScrollToSingleUid(uidPair);
			}

			return true;
		}

		/// <summary>
		/// scroll to uidPair and, if necessary, switch filters to show it
		/// </summary>
		/// <param name="uidPair"></param>
		/// <returns></returns>
		public bool ScrollToSingleUid2(UidPair uidPair, bool isLegacy)
		{
			if (null == uidPair)
				return false;

			// Legacy entries are matched by the MenuBarMenu filter and others by AnyMacro.
			// Example: with the current filter at AnyMacro and isLegacy true, the selector
			// switches to legacy and the list repopulates. If the macro types already match, no
			// repopulate happens.
			MacroType uidMacroType = isLegacy ? MacroType.MenuBarMenu : MacroType.AnyMacro;
			CommandListFilter filter = categorySelector.filter();
			if (filter.MacroType != uidMacroType)
			{
				if (isLegacy) // change to legacy filter
					categorySelector.SetToLegacy();
				else // change to regular filter
					categorySelector.Reset();

				listView1.repopulate(categorySelector.filter());
			}

			return listView1.ScrollToSingleUid(uidPair);
		}

		public CommandListFilter.CommandGroup addCommandGroup(string verticalName)
		{
			CommandListFilter.CommandGroup addedIndex = categorySelector.addCommandGroup(verticalName);
			return addedIndex;
		}

		/// <summary>
		/// Order matters here. The search text and category are cleared first so the new command
		/// isn't filtered out, then New is raised, and only after that is the Name row of the
		/// property grid selected by its localized label.
		/// </summary>
		private void OnNewCommand()
		{
			// Clear any search query, or the new button might not have an effect on the list
			clearButton_Click(null, null);

			// set the filter categories to the base combo box item "All Commands"
			categorySelector.Reset();

			// create a command
			CommandNew();

			// Focus to the Name property. Select the text inside the Name property value
			System.Windows.Forms.GridItem propertyGridRoot = MainForm.mainTab.CustPagePropertyControl.PropertyGrid.SelectedGridItem;
			if (propertyGridRoot != null)
			{
				string nameKey = LocalResources.GetString("PROP_Name_Name");
				foreach (System.Windows.Forms.GridItem property in propertyGridRoot.GridItems)
				{
					if (property.Label == nameKey)
					{
						property.Select();
						break;
					}
				}
				MainForm.mainTab.CustPagePropertyControl.PropertyGrid.Focus();
			}
		}

		#endregion

		#region "search box"

		//user finished editing the text in list view

		private void listView1_SubItemEndEditing(object sender, SubItemEndEditingEventArgs e)
		{
			// Cancelled edits, whitespace-only names and unchanged names are ignored; otherwise
			// the trimmed text becomes the name. Example: "  Foo " becomes "Foo", then Rename is
			// raised, the grid rebuilt and the row scrolled back into view.
			if (false == e.Cancel)
			{
				CommandListEntry cle = listView1.EntryFor(e.Item.Index);

				string newName = e.DisplayText.Trim();
				if ((newName.Length > 0) &&
					(cle.CommandName != newName))
				{
					cle.CommandName = newName;

					OnEvent(new CommandListEventArgs(EventAction.Rename, cle.UidPair));

					UpdateGrid();

			        ScrollToSingleUid(cle.UidPair);
				}
			}
		}

		//focus has moved to the search box

		private void searchBox_GotFocus(object sender, System.EventArgs e)
		{
			base.OnGotFocus(e);
			// The hint is recognized by an italic font plus the exact hint text, so typed text
			// that matches the hint in a regular font is kept.
			if (true == searchBox.Font.Italic)
			{
				// Stop the default search for a hint first
				if (searchBox.Text.Equals(LocalResources.GetString("MSG_CommandList_Search")))
				{
					// Detaching the handler keeps the clearing of the hint from triggering a grid
					// rebuild and the button swap.
					searchBox.TextChanged -= new EventHandler(this.searchBox_TextChanged);
					searchBox.Text = "";
					searchBox.Font = new Font(searchBox.Font, FontStyle.Regular);
					searchBox.ForeColor = System.Drawing.SystemColors.WindowText;
					searchBox.TextChanged += new EventHandler(this.searchBox_TextChanged);
				}
			}
		}

		private void searchBox_LostFocus(object sender, System.EventArgs e)
		{
			// Only an empty box gets the hint back, in grey italic, again with TextChanged
			// detached so no refresh runs.
			if (Util.IsEmpty(searchBox.Text))
			{
				// Show the default search for a hint
				searchBox.TextChanged -= new EventHandler(this.searchBox_TextChanged );
				searchBox.Text = LocalResources.GetString("MSG_CommandList_Search");
				searchBox.ForeColor = System.Drawing.SystemColors.InactiveCaption;
				searchBox.Font = new Font(searchBox.Font, FontStyle.Italic);
				searchBox.TextChanged += new EventHandler(this.searchBox_TextChanged );
			}
		}

		private void searchBox_TextChanged(object sender, System.EventArgs e)
		{
			// Rebuilds the grid for the new text and records the resulting filter string. It then
			// shows Clear instead of Search while any text is present.
			UpdateGrid();
			m_prevFilterStr = FilterString;
			if (false == Util.IsEmpty(searchBox.Text))
			{
				searchButton.Visible = false;
				clearButton.Visible = true;
			}
			else
			{
				searchButton.Visible = true;
				clearButton.Visible = false;
			}
		}

		private void clearButton_Click(object sender, System.EventArgs e)
		{
			// Setting the text fires searchBox_TextChanged, which refreshes the grid and swaps the
			// buttons back. Focusing the box afterward leaves it empty rather than hinted.
			searchBox.Text="";
			searchBox.Focus();
		}

		#endregion

		#region "category selector/command source"

		/// <summary>
		/// Control elements are loaded into the entry collection lazily and only once, the first
		/// time a selection includes controls, and then they stay.
		/// </summary>
		bool _controlsAddedToCommandList = false;
		private void comboBox1_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (false == _controlsAddedToCommandList)
			{
				// Only add controls when absolutely necessary
				// so that the typical case (list of commands) remains as small as possible.
				if (categorySelector.ControlsIncludedInFilter)
				{
					mAdding = true;
					// mAdding is set around the load, as in EndAdding, and the UpdateGrid below
					// then runs once.
					listView1.AllEntries.populateControlElements( menuGroup );
					mAdding = false;

					_controlsAddedToCommandList = true;
				}
			}

			if (false == mAdding)
				UpdateGrid();
		}

		#endregion

		#region toolbar api

		private void CommandListToolBar_ButtonClick(object sender,
			System.Windows.Forms.ToolBarButtonClickEventArgs e)
		{
			if (e.Button == FindButton)
			{
				// With several rows selected no single uid applies, so Find is raised with null.
				CommandFind(
				    listView1.MultipleSelection ? null : listView1.SelectedUid);
			}
			else if (e.Button == NewButton)
			{
				OnNewCommand();
			}
		}

		#endregion

		internal UidPair SelectedSingleUid
		{
		    get
		    {
		        return listView1.MultipleSelection ?
		            null : listView1.SelectedUid;
		    }
		}

	    public CommandListViewDragDrop ListView
	    {
		    get { return listView1; }
	    }

	    public TextBox SearchBox
	    {
		    get { return searchBox; }
	    }

		string m_prevFilterStr = "";
		internal string FilterString
		{
			// Returns "" while the hint is showing; otherwise it returns the text trimmed and
			// lowercased. Example: "  LINE " gives "line".
			get
			{
				// clear out the italicized hint text before going further
				if ((null == searchBox.Text) ||
					((true == searchBox.Font.Italic) &&
					 searchBox.Text.Equals(LocalResources.GetString("MSG_CommandList_Search"))))
				{
					return "";
				}

				// remove leading and trailing whitespace
				// from the guts of the filter string
				string s = searchBox.Text.Trim();

				// make the filter as generic as possible, so the following code
				// can make assumptions about the filter contents
				s = s.ToLower();

				return s;
			}
		}

		private void CommandListToolBarSearch_ButtonClick(object sender, System.Windows.Forms.ToolBarButtonClickEventArgs e)
		{
			// Moving focus to the toolbar takes it off the search box. The search button then runs
			// the lost-focus logic directly, which restores the hint if the box is empty.
			CommandListToolBarSearch.Focus();

			if (e.Button == clearButton)
			{
				clearButton_Click(sender, e);
			}
			else if (e.Button == searchButton)
			{
				searchBox_LostFocus(sender, e);
			}
		}
	}
}
