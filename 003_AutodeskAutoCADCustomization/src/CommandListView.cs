using System;
using System.Collections;
using System.Collections.Specialized;
using System.IO;
using System.Text;
using System.Drawing;
using System.Windows.Forms;
using System.Resources;

using Autodesk.AutoCAD.Internal;
using System.Collections.Generic;
using Autodesk.Internal.Windows;

namespace Autodesk.AutoCAD.Customization
{
	public class CommandListView : ListViewEx
	{
		private ControlToolTip toolTip1 = new ControlToolTip();
        private CommandListEntry lastToolTipShowItem_;

		private CommandList _allEntries;
		private CommandList _filteredEntries;

		//
		// Construction

		public CommandListView()
		{
			//
			// Configure the inherited properties of the base class.

			this.SmallImageList = BitmapCache.ImageList;
			this.SelectedIndexChanged += new EventHandler(CommandListView_SelectedIndexChanged);

			// Implement virtual list mode
			this.VirtualMode = true;
			this.RetrieveVirtualItem += new RetrieveVirtualItemEventHandler(CommandListView_RetrieveVirtualItem);

			_allEntries = new CommandList();
			_filteredEntries = new CommandList();

			//
			// Set Tooltip string for empty space on the Command List View.
			toolTip1.SetToolTip(this, LocalResources.GetString("TT_NoCommandPointed_Tooltips"));
		}


		//
		// Properties

		bool isSingleItemSelected
		{
			get { return 1 == this.SelectedIndices.Count; }
		}

		protected int currentIndex()
		{
			int count = this.SelectedIndices.Count;
			// Returns -1 when nothing is selected, and otherwise the first selected index.
			return 0 >= count ? -1 : this.SelectedIndices[0];//only can select one item.
		}

		protected ListViewItem currentItem()
		{
			int index = this.currentIndex();
			return -1 >= index ? null : this.Items[index];
		}

		protected CommandListEntry currentEntry()
		{
			int index = this.currentIndex();
			return -1 >= index ? null : this._filteredEntries[index];
		}

		protected MenuMacro currentMenuMacro()
		{
			CommandListEntry entry = this.currentEntry();
			return null == entry ? null : entry.MenuMacro;
		}

		protected UidPair currentUidPair()
		{
			CommandListEntry entry = this.currentEntry();
			return null == entry ? null : entry.UidPair;
		}

		protected UidPair uidPairFor(int i)
		{
			CommandListEntry entry = this.EntryFor(i);
			return null == entry ? null : entry.UidPair;
		}

		protected MenuMacro menuMacroFor(int i)
		{
			return this.EntryFor(i).MenuMacro;
		}

		//
		// Implementation
		protected int	getItemIndexAt(int x, int y)
		{
			ListViewItem i = this.GetItemAt(x, y);
			return null == i ? -1 : i.Index;
		}

		// Select a single item if it exists at the point p (client coordinates).
		// Return false only if no item is at the point and nothing was selected.
		protected bool	selectSingleItemAt(Point p)
		{
			bool fireSelectionEvt = true;
			int currIndex = this.getItemIndexAt(p.X, p.Y);
			int prevIndex = this.currentIndex();
			if (-1 == currIndex)
			{
				//
				// No item was at the point p, so report a selection only if
				// something was already selected.

				fireSelectionEvt = -1 != prevIndex;
			}
			else
			if (currIndex != prevIndex)
			{
				//
				// The item at point p was not selected, so we deselect the currently
				// selected item (if one is selected) and select the only the new item.

				if ( -1 != prevIndex )
					this.Items[prevIndex].Selected = false;

				this.Items[currIndex].Selected = true;
			}

			return fireSelectionEvt;
		}

		bool	deleteCommands()
		{
			// The row to select afterwards is turned into a UidPair before deleting, because
			// deletion shifts the row indices.
			int i = this.indexToSelectAfterDelete();
			UidPair uidPair = (0 <= i) ? this.uidPairFor(i) : null;

			if (this.Parent.CommandDelete(SelectedUids))
			{
				if (null != uidPair)
					this.ScrollToSingleUid(uidPair);

				return true;
			}
			else
				return false;
		}

		private bool isSelectedDeletable
		{
			get
			{
				bool isDeletable = true;

				foreach (int i in this.SelectedIndices)
				{
					MenuMacro macroToDelete = this.menuMacroFor(i);
					// Outside the build environment only user-sourced macros are deletable. One
					// non-deletable row makes the whole selection non-deletable.
					if (null == macroToDelete || (!MainForm.IsBldEnv()  && ! macroToDelete.isUserSource()))
					{
						isDeletable = false;
						break;
					}
				}

				return isDeletable;
			}
		}

		private	void	copyCommand()
		{
			if (this.SelectedIndices.Count < 1)
				return;

			// clear previous copy
			MainForm.mainTab.mCopiedItems.Clear();

			foreach (int index in this.SelectedIndices)
				MainForm.mainTab.mCopiedItems.Add(this._filteredEntries[index]);
		}

		private void	duplicateCommand()
		{
			//
			// For now, only support duplicating single item selections.

			if (SelectedIndices.Count != 1)
				return;

			//
			// Return if the user selected something other than a menu macro.

			if (null == this.currentMenuMacro())
				return;

			//
			// Cache the currently selected menu item to duplicate

			CommandListEntry oldEntry = this.currentEntry();
			CustomizationSection cuiFile = oldEntry.Cui;

			//
			// Create the new menu item copy

			MenuMacro newItem = cuiFile.CreateNewMenuMacro();
			// The new macro gets a fresh element ID from CreateNewMenuMacro and then takes its
			// content from the original. It is filed in the User group so it appears among user
			// commands.
			newItem.Replace(oldEntry.MenuMacro);

			//
			// Add the new menu item copy to the list of entries to manage

			CommandListFilter.CommandGroup cmdGroup = CommandListFilter.CommandGroup.User;
			CommandListFilter filter = new CommandListFilter(cmdGroup, newItem.macro.type);

			CommandListControl cmdListControl = this.Parent;
			cmdListControl.Entries.Add(new CommandListEntry(cuiFile, newItem, filter));
			cmdListControl.EndAdding();

			//
			// Select the new menu item

			cmdListControl.ScrollToSingleUid(new UidPair(cuiFile, newItem.ElementID));
			cmdListControl.FireCommandDoubleClicked();
		}

		enum ContextMenuEntry
		{
			Edit, Reset, New, Rename, Delete, Copy, Duplicate, Find, Replace
		}

		private void contextMenuEdit(object sender, System.EventArgs e)
		{
			Parent.CommandEdit(SelectedUid);
		}

		private void contextMenuReset(object sender, System.EventArgs e)
		{
			Parent.CommandReset(SelectedUid);
		}

		private void contextMenuNew(object sender, System.EventArgs e)
		{
			Parent.CommandNew();
		}

		private void contextMenuRename(object sender, System.EventArgs e)
		{
			Parent.CommandRename(SelectedUid);
		}

		private void contextMenuDelete(object sender, System.EventArgs e)
		{
			this.deleteCommands();
		}

		private void contextMenuCopy(object sender, System.EventArgs e)
		{
			this.copyCommand();
		}

		private void contextMenuDuplicate(object sender, System.EventArgs e)
		{
			this.duplicateCommand();
		}

		private void contextMenuFind(object sender, System.EventArgs e)
		{
			this.Parent.CommandFind(MultipleSelection ? null : SelectedUid);
		}

		private void contextMenuReplace(object sender, System.EventArgs e)
		{
			this.Parent.CommandReplace(MultipleSelection ? null : SelectedUid);
		}

		static string[] m_contextMenuLabels;

		static CommandListView()
		{
		}

		static string cmLabel(ContextMenuEntry e)
		{
			return CommandListView.m_contextMenuLabels[(int)e];
		}

		private void createContextMenu(bool nothingSelected)
		{
			bool isSomethingSelected = !nothingSelected;
			bool isMultipleSelection = this.MultipleSelection;

			bool isCitizenA = false;
			bool isMacroModified = false;

			bool isMenuMacroInSelection = false;

			if (!isMultipleSelection && isSomethingSelected)
			{
				MenuMacro macro = this.currentMenuMacro();
				if (null != macro)
				{
					isMenuMacroInSelection = true;
					isCitizenA = macro.isCitizenA();
					isMacroModified = macro.isModified();
					bool isUserSource = macro.isUserSource();
				}
			}

            bool bReadOnly = false;
            if ( this.currentUidPair() != null && null != this.currentUidPair().Cui)
            {
                bReadOnly = this.currentUidPair().Cui.ReadOnly;
            }
            bool canResetInSelection = isCitizenA && isMacroModified;

			ContextMenu cm = new ContextMenu();
			MenuItem menuItem;

			if ( isSomethingSelected && !isMultipleSelection )
			{
				if ( canResetInSelection )
				{
					menuItem = cm.MenuItems.Add(
						cmLabel(ContextMenuEntry.Reset),
						new EventHandler(this.contextMenuReset));
					menuItem.Enabled = !bReadOnly;
					cm.MenuItems.Add("-");
				}
			}

			menuItem = cm.MenuItems.Add(
				cmLabel(ContextMenuEntry.New),
				new EventHandler(this.contextMenuNew));
            menuItem.Enabled = !Document.MainCuiFile.ReadOnly;

            if (isSomethingSelected)
			{
				// True here means a separator is still needed before Delete. It is set to false
				// once the Rename group has already added one.
				bool drewSeparator = true;

				if (!isMultipleSelection && isMenuMacroInSelection)
				{
					cm.MenuItems.Add("-");
					drewSeparator = false;
					menuItem = cm.MenuItems.Add(
						cmLabel(ContextMenuEntry.Rename),
						new EventHandler(this.contextMenuRename));
					menuItem.Enabled = !bReadOnly;
				}

				if(isSelectedDeletable)
				{
					if (drewSeparator)
					{
						cm.MenuItems.Add("-");
					}

					cm.MenuItems.Add(cmLabel(ContextMenuEntry.Delete),
						new EventHandler(this.contextMenuDelete));
				}

				cm.MenuItems.Add("-");

				cm.MenuItems.Add(
							cmLabel(ContextMenuEntry.Copy),
							new EventHandler(this.contextMenuCopy));

				if (!isMultipleSelection && isMenuMacroInSelection)
				{
					menuItem = cm.MenuItems.Add(
						cmLabel(ContextMenuEntry.Duplicate),
						new EventHandler(this.contextMenuDuplicate));
					menuItem.Enabled = !bReadOnly;
				}
			}

			cm.MenuItems.Add("-");

			cm.MenuItems.Add(
				cmLabel(ContextMenuEntry.Find),
				new EventHandler(this.contextMenuFind));

			cm.MenuItems.Add(
				cmLabel(ContextMenuEntry.Replace),
				new EventHandler(this.contextMenuReplace));

			this.ContextMenu = cm;
		}


		private	int	m_previousSelectedIndex = -1;

		private bool m_selectionByClick = false;

		private	int	m_currentSelectedIndex	= -1;

		private void CommandListView_SelectedIndexChanged(object sender, EventArgs e)
		{
			// With the left button held, selection changes are not reported. For a drag,
			// OnItemDrag reports the selection itself when the drag ends without a drop; a click
			// reports it as it ends (OnMouseClick).
			if ( Control.MouseButtons != MouseButtons.Left )
				this.Parent.CommandSelected();
			else
				this.m_selectionByClick = true;

			// The remembered index is -1 unless exactly one item is selected and the list has
			// focus, which prevents the click that focuses the list from starting a rename.
			this.m_currentSelectedIndex = (!MultipleSelection && null != this.currentItem() && this.Focused) ? this.currentIndex() : -1;
		}

		protected override void OnMouseClick(MouseEventArgs e)
		{
			if ( this.m_selectionByClick )
			{
				this.m_selectionByClick = false;
				this.Parent.CommandSelected();
			}
			if ( MouseButtons.Left == e.Button && Keys.None == ModifierKeys )
			{
				//
				// Enter inline editing mode if the primary mouse button is clicked
				// down twice on the same item.

				int i = this.getItemIndexAt(e.X, e.Y);
				// m_previousSelectedIndex holds the focused single selection as it was before this
				// click's mouse-down. Rename is entered only by clicking the name cell of a row
				// that was already selected while the list had focus.
				if ( i == m_previousSelectedIndex)
				{
					if (this.currentItem().SubItems[1].Bounds.Contains(e.X, e.Y) && this.currentEntry().isMenuMacro)
					{
						this.Parent.CommandRename(this.currentUidPair());
					}
				}
			}

			//
			// Forward to the base for proper event handling.

			base.OnMouseClick(e);
		}

		// Whether the list's menu is up: Mono shows it within WM_CONTEXTMENU's handling.
		private bool m_menuShown = false;

		protected override void WndProc(ref Message m)
		{
			// The menu is made for the selection as it is asked for (WM_CONTEXTMENU): Mono shows it before the click ends.
			bool menu = 0x7B == m.Msg;
			if ( menu && Keys.None == ModifierKeys )
				this.createContextMenu(false);
			this.m_menuShown |= menu;
			base.WndProc(ref m);
			this.m_menuShown &= !menu;
		}

		protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
		{
			// Mono's menu closes on Escape but leaves the key to the dialog's Cancel button: the menu takes it.
			return base.ProcessCmdKey(ref msg, keyData) || (this.m_menuShown && Keys.Escape == keyData);
		}

		protected override void OnLostFocus(EventArgs e)
		{
			//
			// Forget the current selection until the control regains the focus
			// (OnGotFocus).

			this.m_currentSelectedIndex = -1;
			base.OnLostFocus(e);
		}

		protected override void OnGotFocus(EventArgs e)
		{
			// Focus gained by a left click does not record the selection, for the same reason.
			if ( Control.MouseButtons != MouseButtons.Left )
				this.m_currentSelectedIndex = this.currentIndex();

			//
			// Forward to the base for proper event handling.

			base.OnGotFocus(e);
		}

		protected override void OnMouseDown(MouseEventArgs e)
		{
			//
			// Fire command double clicked if the primary mouse button is clicked down twice.

			if ( e.Button == MouseButtons.Left && 2 == e.Clicks )
				this.Parent.FireCommandDoubleClicked();

			//
			// Save the previously selected item and forward the event to base.

			this.m_previousSelectedIndex = this.m_currentSelectedIndex;
			base.OnMouseDown(e);
		}


		protected override void OnItemMouseHover(ListViewItemMouseHoverEventArgs e)
		{
			ListViewItem item = e.Item;
			CommandListEntry entry = this._filteredEntries[item.Index];
			// While the tooltip is open for the same entry it is not reset, which avoids reopening
			// it on every hover event.
			if (this.lastToolTipShowItem_ == entry && this.toolTip1.IsOpen)
				return;

			if (null != entry && entry.isMenuMacro)
			{
				this.toolTip1.SetToolTip(this, entry.MenuMacro.macro.Command);
			}
			else
			{
				this.toolTip1.SetToolTip(this, entry.CommandName);
			}

			this.lastToolTipShowItem_ = entry;
			base.OnItemMouseHover(e);
		}

		protected override void OnDoubleClick(EventArgs e)
		{
			if (Keys.None == Control.ModifierKeys)
			{
				this.selectSingleItemAt(this.PointToClient(new Point(
						Control.MousePosition.X,
						Control.MousePosition.Y)));
			}
			base.OnDoubleClick(e);
		}

		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			e.Handled = this.mKeyHandled;
			base.OnKeyPress(e);
		}

		private bool mKeyHandled = false;
		protected override void OnKeyDown(KeyEventArgs e)
		{
            this.mKeyHandled = false;

			// When F2, Delete, Ctrl+C or Ctrl+D don't meet their selection conditions, they fall
			// through without the base handler being called.
			if (Keys.F2 == e.KeyData)
			{
				SelectedUidList uidList = SelectedUids;
				if (1 == uidList.Count && this.currentEntry().isMenuMacro)
				{
					this.Parent.CommandRename(uidList[0]);
					return;
				}
			}
			else
			if (Keys.Delete == e.KeyData)
			{
				if (0 < this.SelectedIndices.Count && isSelectedDeletable)
				{
					this.deleteCommands();
					return;
				}
			}
			else
			if ((Keys.C|Keys.Control) == e.KeyData)
			{
				if (this.SelectedIndices.Count >= 1)
				{
					copyCommand();
					return;
				}
			}
			else
			if ((Keys.D|Keys.Control) == e.KeyData)
			{
				if (1 == this.SelectedIndices.Count && this.currentEntry().isMenuMacro)
				{
					duplicateCommand();
					return;
				}
			}
			else // Alpha Keyboard Navigation
			{
				// Keys other than the navigation keys are marked handled here and again in
				// OnKeyPress, so the base list view does not run its own type-ahead as well.
				if (Keys.Home != e.KeyData && Keys.End != e.KeyData && Keys.PageUp != e.KeyData && Keys.PageDown != e.KeyData && Keys.Up != e.KeyData && Keys.Down != e.KeyData)
				{
					this.mKeyHandled = e.Handled = true;
				}

				// select the next item whose name starts with the typed characters
				char findChar = Convert.ToChar((int)e.KeyCode);
				if ((Keys.None == Control.ModifierKeys) && SelectedIndices.Count == 1)
				{
					// Restarting the timer keeps the typed prefix alive while keys come less than
					// 1000 ms apart. The Tick handler then clears it.
					charTimer_.Stop();
					charTimer_.Start();
					charTimer_.Interval = 1000;
					charTimer_.Tick -= new EventHandler(charTimer__Tick);
					charTimer_.Tick += new EventHandler(charTimer__Tick);
					findChar = Char.ToLower(findChar);
					int selFoundItemIndex = this.SelectedIndices[0];
					int itemToSearchTo = this.Items.Count;

					// Retyping the same single letter is not appended. Together with starting one
					// row past the selection, repeated presses of one key cycle through the names
					// that begin with that letter.
					if (this.findString_.Length != 1 || this.findString_[0] != findChar)
					{
						this.findString_ += findChar;
					}

					// For a one-character prefix the search starts after the current row, so the
					// current match is not found again. Longer prefixes start at the current row
					// so it can still match.
					if (this.findString_.Length == 1)
					{
						selFoundItemIndex = this.SelectedIndices[0] + 1;
					}

					// Two passes give a wrap-around search. The first runs from the start row to
					// the end, and the second from row 0 up to, but not including, the start row.
					for (int fI = 0; fI <= 1; ++fI)
					{
						for (int i = selFoundItemIndex; i < itemToSearchTo; ++i)
						{
							ListViewItem item = this.Items[i];
							string cmdName = item.SubItems[1].Text;
							// This is a case-insensitive prefix compare on the displayed name
							// column (SubItems[1]).
							if (string.Compare(cmdName, 0, this.findString_, 0, this.findString_.Length, true) == 0)//found the item.
							{
								this.SelectedIndices.Clear();
								item.EnsureVisible();
								item.Selected = true;
								item.Focused = true;
								return;
							}
						}
						itemToSearchTo = selFoundItemIndex;
						selFoundItemIndex = 0;
					}
				}
				base.OnKeyDown(e);
			}
        }

		System.Windows.Forms.Timer charTimer_ = new System.Windows.Forms.Timer();
		string findString_ = "";
		void charTimer__Tick(object sender, EventArgs e)
		{
			this.findString_ = "";
			this.charTimer_.Enabled = false;
		}


		//
		// Properties

		public CommandListControl Parent
		{
			get { return (CommandListControl)base.Parent; }
		}

		public bool MultipleSelection
		{
			get { return 1 < this.SelectedIndices.Count; }
		}

		public UidPair SelectedUid
		{
			get { return this.currentUidPair(); }
		}

		public SelectedUidList SelectedUids
		{
			get
			{
				UidPair uidPair;
				SelectedUidList selectedUidList = new SelectedUidList();
				foreach (int i in this.SelectedIndices)
				{
					uidPair = this.uidPairFor(i);
					if (null != uidPair)
						selectedUidList.Add(uidPair);
				}
				return selectedUidList;
			}
		}


		//
		// Public Instance Methods
		public void	defineColumns(ResourceManager resources)
		{
			// 'resources' is obsolete but we don't want to break existing sig

			this.Columns.Add(LocalResources.GetString("HEADER_Icon"), 18, HorizontalAlignment.Left);
			this.Columns.Add(LocalResources.GetString("HEADER_Command"), 80, HorizontalAlignment.Left);
			this.Columns.Add(LocalResources.GetString("HEADER_Source"), 50, HorizontalAlignment.Left);

			// The labels are static and built once. Their order must match ContextMenuEntry
			// because cmLabel indexes this array by the enum value, and the final label has no
			// enum member. Replacing a literal "\t" with a real tab lets the menu right-align the
			// shortcut text.
			if (null == CommandListView.m_contextMenuLabels)
			{
				CommandListView.m_contextMenuLabels = new string[]
				{
					LocalResources.GetString("CM_Edit_Properties"),
					LocalResources.GetString("CM_Reset_to_Default"),
					LocalResources.GetString("CM_New_Command"),
					LocalResources.GetString("CM_Rename_F2").Replace("\\t","\t"),
					LocalResources.GetString("CM_Delete"),
					LocalResources.GetString("CM_Copy"),
					LocalResources.GetString("CM_Duplicate"),
					LocalResources.GetString("CM_Find"),
					LocalResources.GetString("CM_Replace"),
					LocalResources.GetString("CM_LoadFileAsPartial")
				};
			}
		}

		public void	repopulate(CommandListFilter filter)
		{
			CommandList newFilteredEntries = new CommandList();
			if (null != this._allEntries && 0 < this._allEntries.Count)
			{
				foreach (CommandListEntry entry in this._allEntries)
				{
					if (filter.Matches(entry.Filter))
					{
						// Entries with a display name are matched on it, and all others on the
						// command name. The name is lower-cased, so FilterString matches only in
						// its lower-case form.
						if ( entry.CommandDisplayName != null ? entry.CommandDisplayName.ToLower().Contains(this.Parent.FilterString) : entry.CommandName.ToLower().Contains(this.Parent.FilterString) )
						{
							newFilteredEntries.Add(entry);
						}
					}
				}
			}

			// The size is set before the list is swapped. The VirtualListSize setter may fetch
			// Items[value - 1] through RetrieveVirtualItem, which reads whichever list is current.
			this.VirtualListSize = newFilteredEntries.Count;
			this._filteredEntries = newFilteredEntries;
			this.sortColumn(this.m_column, this.m_ascending);
		}

		public override	void	sortColumn(int column, bool ascending)
		{
			CommandListEntryComparer.ColumnName columnName = CommandListEntryComparer.ColumnName.Name;
			// Column 2 sorts by source, and every other column sorts by name.
			if (2 == column)
				columnName = CommandListEntryComparer.ColumnName.Source;

			this._filteredEntries.Sort(columnName, ascending);
			this.resizeColumns();
		}

		//
		// Internal Methods

		internal System.Windows.Forms.ListViewItem getItem(UidPair uidPair)
		{
			// Don't bother listing the entries and finding the index to get the item
			if (this.currentUidPair() == uidPair)
				return this.currentItem();
			else
			{
				for (int i = 0; i < this._filteredEntries.Count; ++i)
				{
					CommandListEntry entry = this._filteredEntries[i] as CommandListEntry;
					if (entry.UidPair == uidPair)
						return this.Items[i];
				}
				return null;
			}
		}

		//
		// Returns true iff item is found and scrolled to.
		public bool ScrollToSingleUid(UidPair uidPair)
		{
			// Nothing is changed when the single selected row already holds this pair.
			if (this.isSingleItemSelected && this.currentUidPair() == uidPair)
				return true;

			System.Windows.Forms.ListViewItem item = this.getItem(uidPair);
			if (item != null)
			{
				this.SelectedIndices.Clear();
				item.Selected = true;
				item.EnsureVisible();
				return true;
			}
			else
				return false;
		}

		// These are the filtered rows, each a CommandListEntry
		internal CommandListEntry EntryFor(int i)
		{
			return this._filteredEntries[i];
		}

		// These are all the rows, each a CommandListEntry
		internal CommandList AllEntries
		{
			get { return this._allEntries; }
			set { this._allEntries = value; }
		}

		internal void SubFilterList(string filter)
		{
			if (this._filteredEntries.Count < 1)
				return;

			this.BeginUpdate();

			if (this.TopItem != null)
				this._topItemIndex = this.TopItem.Index;
			else
				this.TopItem = this.Items[0];

			// Iterating backwards lets RemoveAt run without shifting entries that are still to be
			// visited.
			for (int i = this._filteredEntries.Count - 1; 0 <= i; i--)
			{
				CommandListEntry le = this._filteredEntries[i];
				if (!((le.CommandName as string).ToLower().Contains(filter.ToLower())))
					this._filteredEntries.RemoveAt(i);
			}

			this.VirtualListSize = this._filteredEntries.Count;

			this.EndUpdate();
		}
		private int _topItemIndex;

		//
		// List view event handlers
		private void CommandListView_RetrieveVirtualItem(object sender, RetrieveVirtualItemEventArgs e)
		{
			// See if there are any cached entries

			if (0 == this._filteredEntries.Count)
				return;

			// You can retrieve the item number of the item whose data is being requested through the ItemIndex of the RetrieveVirtualItemEventArgs

			CommandListEntry cachedEntry = this._filteredEntries[e.ItemIndex] as CommandListEntry;

			// The first subitem is empty because column 0 shows only the icon. Rename hit-testing
			// and type-ahead rely on the name being at SubItems[1].
			String[] subItems = 
				{
					"", cachedEntry.CommandDisplayName ?? cachedEntry.CommandName, cachedEntry.Source
				};
            string imageName = cachedEntry.Icon;
            e.Item = new ListViewItem(subItems, BitmapCache.resourceIndex(imageName));
		}

		// Hides the base VirtualListSize so that, when the list shrinks below the
		// current top item, the view is scrolled up to the new last item first.
		public new int VirtualListSize
		{
			get
			{
				return base.VirtualListSize;
			}
			set
			{
				//Scroll up an item if we are near the bottom of the browser panel
				if (this.VirtualMode &&
					this.View == View.Details &&
					this.TopItem != null &&
					value > 0 &&
					this.TopItem.Index > value - 1)
					this.TopItem = this.Items[value - 1];

				base.VirtualListSize = value;
			}
		}
	}

    public class CommandListViewDragDrop : CommandListView
    {
        public CommandListViewDragDrop()
        {
            // Register callbacks for command drag and drop from command list to ribbon
            this.DragOver += new DragEventHandler(this.HandleDragOver);
            this.DragDrop += new DragEventHandler(this.HandleDragDrop);
            this.AllowDrop = true;
        }

        void writeString(System.IO.BinaryWriter bw, System.Text.UnicodeEncoding uniEncoding,string str)
        {
            // A null string is written as a zero-length entry, so readers always find a length
            // prefix. The prefix is a byte count in UTF-16: for example, "LINE" gives 8.
            if (str == null)
                str = "";
            Byte[] byteStr = uniEncoding.GetBytes(str);
            // Write out string size
            bw.Write(byteStr.Length);

            // Write out the string
            bw.Write(byteStr, 0, byteStr.Length);
        }

        void writeIntPtr64(System.IO.BinaryWriter bw, IntPtr ptr)
        {
            bw.Write(ptr.ToInt64());
        }

        bool mDragToAutoCADToolbar = false;

        /// <summary>
        /// The cancel happens only when the cursor is outside the tab rectangle and over a host
        /// toolbar. Anywhere else the drag continues normally.
        /// </summary>
        protected override void OnQueryContinueDrag(QueryContinueDragEventArgs qcdevent)
        {
            base.OnQueryContinueDrag(qcdevent);
            // Check if our drag motion should continue or cancel
            Rectangle rect = MainForm.mainTab.ClientRectangle;
            rect = MainForm.mainTab.RectangleToScreen(rect);
            if (!rect.Contains(Control.MousePosition))
            {
                Point mousePos = Control.MousePosition;
                if (Autodesk.AutoCAD.Internal.Utils.IsPointOverToolbar(mousePos.X, Control.MousePosition.Y))
                {
                    qcdevent.Action = DragAction.Cancel;
                    mDragToAutoCADToolbar = true;
                }
            }
        }

        private bool mIgnoreMouseUp = false;

        protected override void OnItemDrag(ItemDragEventArgs e)
        {
            SelectedUidList uidList = this.SelectedUids;

            string dragText = uidList.ToString();

            if (uidList.Count == 0)
                return;

            // Construct the drag drop data
            DataObject dobj = new DataObject();

            // Store the name of the selected item as drag text, for non custom cui object consumers

            // Construct CF_ACTCUI_TOOLBAR_ITEM format for DnD into Autodesk AutoCAD.
            UnicodeEncoding uniEncoding = new UnicodeEncoding();
            MemoryStream mstream = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(mstream);
            const int kExtenderSignature = 4949;
            // Write out extender signature
            bw.Write(kExtenderSignature);
            // This count is provisional. Rows that are out of range or have no MenuMacro are
            // skipped below and subtract from it, and the final value is patched into the header
            // at offset 4.
            int selItemCount = SelectedIndices.Count;
            // Write the number of the selected items
            bw.Write(selItemCount);

            System.Collections.ObjectModel.Collection<MenuMacro> selMenuMacroList = new System.Collections.ObjectModel.Collection<MenuMacro>();
            // Write out info of the selected items
            for (int i = 0; i < SelectedIndices.Count; ++i)
            {
                int index = SelectedIndices[i];
                // SelectedIndices can refer to rows beyond Items.Count, so such rows are skipped
                // instead of indexing the filtered list.
                if (index < 0 || index >= Items.Count)
                {
                    selItemCount--;
                    continue;
                }

                CommandListEntry cachedEntry = this.EntryFor(index);
                if (cachedEntry == null || cachedEntry.MenuMacro == null)
                {
                    selItemCount--;
                    continue;
                }

                Macro pMacro = cachedEntry.MenuMacro.macro;
                selMenuMacroList.Add(cachedEntry.MenuMacro);

                int iVal;
                // Write out ElementType
                iVal = ((int)AMEResourceElementType.kAMEMenuMacroItem);
                bw.Write(iVal);

                // Write out Name
                writeString(bw, uniEncoding, pMacro.Name);

                // Write out ElementID
                writeString(bw, uniEncoding, cachedEntry.MenuMacro.ElementID);

                // Write out Command
                writeString(bw, uniEncoding, pMacro.Command);

                // Write out HelpString            
                writeString(bw, uniEncoding, pMacro.HelpString);

                // Write out Small Image
                writeString(bw, uniEncoding, pMacro.SmallImage);

                // Write out Large Image
                writeString(bw, uniEncoding, pMacro.LargeImage);

                // Write out dll path
                String strDll = getResourseFile(cachedEntry.MenuMacro);

                writeString(bw, uniEncoding, strDll);

                IntPtr hSmallImage = IntPtr.Zero;
                IntPtr hLargeImage = IntPtr.Zero;

                String pstrCuiPathName = pMacro.CustomizationSection.CUIFileName;

                if (IsPackageLooseImage(pstrCuiPathName, pMacro.SmallImage))
                {
                    hSmallImage = GetMacroHBITMAP(pMacro, true);
                }

                if (IsPackageLooseImage(pstrCuiPathName, pMacro.LargeImage))
                {
                    hLargeImage = GetMacroHBITMAP(pMacro, false);
                }


                // Each handle is always written as 8 bytes, whatever the process bitness, so every
                // record keeps the same fixed tail layout. A zero handle means no loose package
                // image, or bitmap creation failed.
                writeIntPtr64(bw, hSmallImage);
                writeIntPtr64(bw, hLargeImage);
            }

            // Store the total data size as the first UInt32 data
            int totalDataSize = (int)mstream.Length;
            // The header is rewritten in place once the item records are known. The first Int32
            // (written earlier as the signature) becomes the total stream length, header included,
            // and the second becomes the number of records actually written. For example, 3
            // selected rows with one non-macro row give selItemCount 3 - 1 = 2.
            mstream.Seek(0, SeekOrigin.Begin);

            bw.Write(totalDataSize);

            // Inset the selected items count in the second UInt32
            bw.Write(selItemCount);

            mstream.Seek(0, SeekOrigin.End);

            // Create Ribbon Command Buttons, for drag onto the Ribbon
            Autodesk.Windows.RibbonItemCollection ribbonItems = Autodesk.AutoCAD.Internal.Windows.RibbonContent.CreateRibbonCommandButtons(selMenuMacroList);

            // The toolbar format is offered only when at least one macro record was written. A
            // header with a zero count is never published.
            if (selItemCount > 0)
                dobj.SetData("CF_ACTCUI_TOOLBAR_ITEM", mstream);
            dobj.SetData(dragText);
            dobj.SetData(Parent.entriesForUids(SelectedUids));
            if (ribbonItems != null)
            {
                dobj.SetData(Autodesk.Windows.ComponentManager.RibbonItemDragFormat, ribbonItems);
            }

            // Start the drag
            DragDropEffects de = this.DoDragDrop(dobj, DragDropEffects.Copy | DragDropEffects.Move);

            // If drag is over AutoCAD toolbar dock window, invoke toolbar drag drop;
            // Otherwise just select the command.
            if (mDragToAutoCADToolbar)
            {
                // Set the flag back before invoking drag drop cause it is
                // modal and the func will not quit until drag drop is finished.
                mDragToAutoCADToolbar = false;
                StringCollection grpNameCol = new StringCollection();
                StringCollection cmdNameCol = new StringCollection();
                StringCollection cmdIDCol = new StringCollection();
                StringCollection macroCol = new StringCollection();
                StringCollection helpStrCol = new StringCollection();
                StringCollection smallImgCol = new StringCollection();
                StringCollection largeImgCol = new StringCollection();
                StringCollection localCol = new StringCollection();

                // Entries are filtered with the same rules as the binary record loop, so each
                // collection gets one value per macro and all collections stay the same length.
                for (int i = 0; i < SelectedIndices.Count; ++i)
                {
                    int index = SelectedIndices[i];
                    if (index < 0 || index >= Items.Count)
                        continue;
                    CommandListEntry cachedEntry = this.EntryFor(index);
                    if (cachedEntry != null && cachedEntry.MenuMacro != null)
                    {
                        Macro macro = cachedEntry.MenuMacro.macro;
                        grpNameCol.Add(macro.CustomizationSection.MenuGroupName);
                        cmdNameCol.Add(macro.Name);
                        cmdIDCol.Add(cachedEntry.MenuMacro.ElementID);
                        macroCol.Add(macro.Command);
                        helpStrCol.Add(macro.HelpString);
                        localCol.Add(getResourseFile(cachedEntry.MenuMacro));
                        string strCuiPathName = macro.CustomizationSection.CUIFileName;
                        // Images stored loose inside the package are passed as a path combined
                        // with the CUI file name. Other images are passed as the stored name.
                        if (IsPackageLooseImage(strCuiPathName, macro.SmallImage))
                        {
                            smallImgCol.Add(Path.Combine(strCuiPathName, macro.SmallImage));
                        }
                        else
                        {
                            smallImgCol.Add(macro.SmallImage);
                        }
                        if (IsPackageLooseImage(strCuiPathName, macro.LargeImage))
                        {
                            largeImgCol.Add(Path.Combine(strCuiPathName, macro.LargeImage));
                        }
                        else
                        {
                            largeImgCol.Add(macro.LargeImage);
                        }

                    } //IF
                } //FOR
                Autodesk.AutoCAD.Internal.Utils.StartToolbarDragDrop(grpNameCol, cmdNameCol, cmdIDCol, macroCol, helpStrCol, smallImgCol, largeImgCol, localCol);
            } // IF
            else
            {
                Rectangle rc = MainForm.mainTab.ClientRectangle;
                rc = MainForm.mainTab.RectangleToScreen(rc);
                // Selection is reported only when nothing was dropped, or when a copy ended
                // outside the editor tab. A move, or a copy inside the tab, is left to the drop
                // target.
                if (DragDropEffects.None == de ||
                    (DragDropEffects.Copy == de &&
                     !rc.Contains(Control.MousePosition)))
                {
                    Parent.CommandSelected();
                }
            }
            // DoDragDrop is modal, so the mouse-up that ends the drag arrives after this point.
            // The flag makes OnMouseUp swallow that one event.
            mIgnoreMouseUp = true;  // Ignore the mouse up if we do any drag & drop (internal or external)
        }

       

        bool IsPackageLooseImage(string packageFileName, string imageName)
        {
            bool bRet = false;

            // An empty or null image name never opens the package.
            if (string.IsNullOrEmpty(imageName))
                return false;

            MenuPackage.ImageType imageType = MenuPackage.GetImageType(imageName, packageFileName);
            if (imageType != MenuPackage.ImageType.kPackageLoose)
                return false;

            // The package is disposed on every path. HasPart is consulted only when the package
            // opens for reading; otherwise the result is false.
            using (MenuPackage package = new MenuPackage())
            {
                if (package.OpenPackageForRead(packageFileName))
                {
                    bRet = package.HasPart(imageName);
                }   
            }

            return bRet;
        }

        IntPtr GetMacroHBITMAP(Macro macro, bool bSmallImage)
        {
            System.Drawing.Bitmap bitmap = bSmallImage ? macro.SmallImageBitmap : macro.LargeImageBitmap;
            if (bitmap != null)
            {
                try
                {
                    // Any failure creating the GDI bitmap yields IntPtr.Zero, the same value as
                    // having no bitmap.
                    return bitmap.GetHbitmap();
                }
                catch (Exception) { }
            }

            return IntPtr.Zero;
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            if(!mIgnoreMouseUp)
                base.OnMouseUp(e);
            // The flag is cleared on every mouse-up, so at most one mouse-up is ever suppressed.
            mIgnoreMouseUp = false;
        }

        /// <summary>
        /// Search order: a DLL beside the CUI file with the same base name, then the same file name
        /// in CustomIconPath, then the host's FindFile. The result is an empty string when no host
        /// services exist.
        /// </summary>
        string getResourseFile(MenuMacro menuMacro)
        {
            //
            // 1. search the same folder as cui file.
            //

            string strFileName = menuMacro.Parent.CustomizationSection.CUIFileName;

            string strDllName = Path.ChangeExtension(strFileName, "dll");
            if (File.Exists(strDllName))
                return strDllName;

            //
            // 2. search the CustomIconPath.
            //
            string strNameOnly = Path.GetFileName(strFileName);
            strNameOnly = Path.ChangeExtension(strNameOnly, "dll");

            Autodesk.AutoCAD.Interop.QuadatorPreferences pref =
                (Autodesk.AutoCAD.Interop.QuadatorPreferences)Autodesk.AutoCAD.ApplicationServices.Application.Preferences;

            // An empty path or "." is skipped because the first step already covered the CUI's own
            // folder.
            if (!Util.IsEmpty(pref.Files.CustomIconPath) && pref.Files.CustomIconPath != ".")
            {
                strDllName = Path.Combine(pref.Files.CustomIconPath, strNameOnly);
                if (File.Exists(strDllName))
                    return strDllName;
            }

            //
            // 3. let the host services search for the file.
            //

            strDllName = "";

            if (null != CustomizationSection.HostServices)
                strDllName = CustomizationSection.HostServices.FindFile(strNameOnly);

            return strDllName;
        }

        private void HandleDragOver(object sender, DragEventArgs e)
        {
            // Only CommandList data, as placed in OnItemDrag, is accepted as a copy. Other drags
            // keep the default effect.
            if (e.Data.GetDataPresent(typeof(CommandList)))
            {
                e.Effect = DragDropEffects.Copy;
            }
        }

        private void HandleDragEnter(object sender, DragEventArgs e)
        {
            if (e.Data.GetDataPresent(typeof(CommandList)))
            {
                e.Effect = DragDropEffects.Copy;
            }
        }

        private void HandleDragDrop(object sender, DragEventArgs e)
        {
            System.Type t = typeof(CommandList);
            if (e.Data.GetDataPresent(t))
            {
                CommandList list = (CommandList)e.Data.GetData(t);
                Parent.CommandDropped(list);
            }
        }
    }

	public class SelectedUidList : System.Collections.CollectionBase
	{
		public void Add(UidPair uidPair)
		{
			this.List.Add(uidPair);
		}

		public UidPair this[int index]
		{
			get
			{
				return (UidPair)this.List[index];
			}
		}

		public override string ToString()
		{
			int size = (null == this) ? 0 : this.Count;
			string str = 0 == size ? "<none>" : "[" + this[0].ToString();
			if (1 < size)
			{
				for (int i = 1; i < size; i++)
				{
					str = str + "," + this[i].ToString();
				}
			}
			if (0 < size)
				str += "]";

			return str;
		}
	}

}
