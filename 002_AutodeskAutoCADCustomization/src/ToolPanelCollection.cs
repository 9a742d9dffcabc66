/*
 * Holds the tool panels of a menu group, with typed list access, lookups by name and alias that
 * ignore case, and generation of a free default name. Clone accepts either a ToolPanel or a plain
 * Toolbar, and both go to one Toolbar-based routine. That routine looks for a clash by name or
 * alias and then, depending on the ContainerCloneAction, throws, makes a renamed copy, or updates
 * the existing panel. It then copies the source's buttons, flyouts and controls onto the result.
 * After a load, PostProcessCollection runs the base step and then each panel's PostProcess.
 */
using System;
using System.Xml.Serialization;
using System.Collections.Specialized;

namespace Autodesk.AutoCAD.Customization
{
	[XmlType]
	public class ToolPanelCollection : MenuGroupItemsCollection
	{

		internal ToolPanelCollection() : base(null) {} //Should not use: Needed only for Serialization
		internal ToolPanelCollection(MenuGroup owner) : base(owner) {}

		public bool AddToolPanel(ToolPanel toolpanel, object obj)
		{
			int idx = -1;

			if (obj != null)
			{
				idx = List.IndexOf(obj);
			}
			// When obj is null or not in the list, the panel is appended. No duplicate check is
			// made, and the result is always true.
			if ((obj != null) &&(idx != -1))
			{
				List.Insert(idx, toolpanel);
			}
			else
			{
				List.Add(toolpanel);
			}
			return true;
		}

		public bool IsNameFree(string toolpanelName)
		{
			if (toolpanelName == null) return false;

			foreach (ToolPanel tp in List)
			{
				if (tp.Name != null && Util.IsEqualNoCase(tp.Name, toolpanelName))
					return false;
			}
			return true;
		}

		public string NextName()
		{
			string sToolPanelName;
			// Tries TOOL_PANEL_1 upward and returns the first name that is free ignoring case. For
			// example, with TOOL_PANEL_1 and tool_panel_2 taken it returns TOOL_PANEL_3, and it
			// returns null when 1 through 9999 are all used.
			for (int i = 1; i < 10000; i++)
			{
				sToolPanelName = "TOOL_PANEL_" + i.ToString();

				if (IsNameFree(sToolPanelName))
				{
					return sToolPanelName;
				}
			}
			return null;
		}

		public ToolPanel FindToolPanelWithName(string toolpanelName)
		{
			if (toolpanelName == null) return null;

			foreach (ToolPanel tp in List)
			{
				if (tp.Name != null && Util.IsEqualNoCase(tp.Name, toolpanelName))
					return tp;
			}
			return null;
		}

		public ToolPanel FindToolPanelWithAlias(string toolpanelAlias)
		{
			if (toolpanelAlias == null) return null;

			foreach (ToolPanel tp in List)
			{
				foreach (string alias in tp.Aliases)
				{
					if (Util.IsEqualNoCase(alias, toolpanelAlias))
						return tp;
				}
			}
			return null;
		}

		public StringCollection AllAliases
		{
			get 
			{ 
				StringCollection allAliases = new StringCollection();
				foreach (ToolPanel tp in List)
				{
					foreach(string alias in tp.Aliases)
					{
						// Aliases are stored uppercased because StringCollection's Contains is
						// case-sensitive, so each alias that is distinct ignoring case appears
						// once.
						if (!allAliases.Contains(alias.ToUpper()))
						   allAliases.Add(alias.ToUpper());
					}
				}
				return allAliases;
			}
		}

        //Called after all elements are read in from file   
		internal override void PostProcessCollection(MenuGroup owner)
        {
			// Derived classes should call Inherited() first
            base.PostProcessCollection(owner);

            foreach (ToolPanel tp in List)
            {
                tp.PostProcess(owner);
            }
        }

		#region List Container Methods

		//
		// This is a strongly-typed collection.  These methods enable straightforward
		// manipulation of its elements.
		//

		public void Add(ToolPanel toolpanel)
		{
			// During parsing duplicates are kept; otherwise a panel already present is not added
			// again.
			if (!CustomizationSection.IsParsing && Contains(toolpanel))
				return;
			List.Add(toolpanel);
		}

		public void Remove(int index)
		{
			List.RemoveAt(index);
		}

		public void Remove(ToolPanel toolpanel)
		{
			if (List.Contains(toolpanel))
				List.Remove(toolpanel);
		}

		public ToolPanel this[int index]
		{
			get { return (ToolPanel)List[index]; }
			set { List[index] = value; }
		}

		public void Insert (int index, ToolPanel value)
		{
			List.Insert(index, value);
		}

		public int IndexOf(ToolPanel value)
		{
			return List.IndexOf(value);
		}

		public bool Contains(ToolPanel value)
		{
			return List.Contains(value);
		}

		public void CopyTo(ToolPanel[] array, int index)
		{
			List.CopyTo(array, index);
		}

		#endregion // List container methods

		#region ICloneable

		override public CustomizationElement Clone(CustomizationElement source, CustomizationElement insertBefore, ref ContainerCloneAction action)
		{
			ToolPanel sourcePanel = source as ToolPanel;
			Toolbar sourceToolbar = source as Toolbar;
			ToolPanel insert = insertBefore as ToolPanel;
            // A ToolPanel source is tried first, a Toolbar that is not a ToolPanel goes to the
            // internal Toolbar overload, and anything else throws.
            if (sourcePanel == null) // if an element is passed that can be used to create a panel
            {
				if (sourceToolbar != null)
					return Clone(sourceToolbar, insert, ref action);						
				else
					throw new System.InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            }
            return Clone(sourcePanel, insert, ref action);
        }

		
		public ToolPanel Clone(ToolPanel sourceToolPanel, ToolPanel insertBefore, ref ContainerCloneAction action)
		{
			// The cast makes overload resolution pick the Toolbar overload; without it this method
			// would call itself.
			return Clone((Toolbar)sourceToolPanel, insertBefore, ref action);
		}

		internal ToolPanel Clone(Toolbar sourceToolbar, ToolPanel insertBefore, ref ContainerCloneAction action)
		{
			int idx = -1;
			if (insertBefore!=null)
			{
				idx = IndexOf(insertBefore);
			}

			ToolPanel newPanel = null;
			string duplicateAlias = null;
			bool isNameDup = !IsNameFree(sourceToolbar.Name);

			// Aliases are searched only when the name is free, and the first panel holding a
			// source alias is kept for Replace.
			if (!isNameDup && sourceToolbar.Aliases.Count > 0) // it's OK to have duplicate alias if there's a duplicate name: that's how replace works
			{
				foreach (string alias in sourceToolbar.Aliases)
				{
					newPanel = FindToolPanelWithAlias(alias);
					if (newPanel != null)
					{
						isNameDup = true;
						duplicateAlias = alias;
						break;
					}
				}
			}

			bool isDuplicateContainer = isNameDup;

			if (isDuplicateContainer)
			{
				if (action==ContainerCloneAction.Check)
				{
					throw new DuplicateContainerException(duplicateAlias);
				}
				else if (action==ContainerCloneAction.Rename)
				{
					int iSuffix = 0;
					// The renaming loop appends to the resource prefix plus the source name a
					// suffix 1, 2, and so on, until both the name and its underscored alias are
					// free.
					string sToolPanelName = LocalAPIResources.GetString("CSTW_CopyOf") + sourceToolbar.Name.ToString();
                    
					string sTrimmedAlias = sToolPanelName.Trim();
					sTrimmedAlias = sTrimmedAlias.Replace(" ", "_");

					while (!IsNameFree(sToolPanelName) || FindToolPanelWithAlias(sTrimmedAlias) != null)
					{
						iSuffix++;
						sToolPanelName = LocalAPIResources.GetString("CSTW_CopyOf") + sourceToolbar.Name.ToString() + iSuffix.ToString();
						sTrimmedAlias = sToolPanelName.Trim();
						sTrimmedAlias = sTrimmedAlias.Replace(" ", "_"); 
					}

					newPanel = new ToolPanel(sourceToolbar, Owner, idx);
					newPanel.Name = sToolPanelName;
					// Source aliases that any panel here already uses are removed before the
					// generated alias is added.
					stripDuplicateAliases(newPanel.Aliases);
					newPanel.Aliases.Add(sTrimmedAlias);
				}
				else if (action==ContainerCloneAction.Replace)
				{
					// Replace updates an existing panel: the alias match, or else the panel with
					// the same name. With neither, newPanel stays null.
					if (newPanel == null) // no match for the aliases
						newPanel = FindToolPanelWithName(sourceToolbar.Name.ToString());
					if (newPanel != null)
						newPanel.Replace(sourceToolbar);						
				}
			}
			else
			{
				newPanel = new ToolPanel(sourceToolbar, Owner, idx);
			}

			// Now do the child items
			foreach (object childItem in sourceToolbar.ToolbarItems)
			{
				// Children are copied on every path, including onto an existing panel after
				// Replace. Each copy is made with the new panel as owner and -1 as position, and
				// is not used further here.
				if (childItem is ToolbarButton)
				{
					ToolbarButton newButton = new ToolbarButton((ToolbarButton) childItem, (Toolbar) newPanel, -1);
				}
				if (childItem is ToolbarFlyout)
				{
					ToolbarFlyout flyOut = new ToolbarFlyout((ToolbarFlyout) childItem, (Toolbar) newPanel, -1);
				}
				if (childItem is ToolbarControl)
				{
					ToolbarControl control = new ToolbarControl((ToolbarControl) childItem, (Toolbar) newPanel, -1);
				}
			}
			if (newPanel != null)
				newPanel.SetIsModified();

			return newPanel;
		}

		private void stripDuplicateAliases(AliasCollection aliases)
		{
			if (aliases != null)
			{
				// The loop runs from the end so that a removal does not shift the aliases still to
				// be checked.
				for (int ii = aliases.Count-1; ii >= 0; --ii)
				{
					if (FindToolPanelWithAlias(aliases[ii]) != null)
						aliases.Remove(ii);
				}
			}
		}

		#endregion // ICloneable
	}
}
