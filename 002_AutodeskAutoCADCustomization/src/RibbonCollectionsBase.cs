/*
 * These are the collections for the ribbon part of a customization, all built on one base that
 * reacts when an insertion completes outside parsing. On such an insertion it marks the owner
 * modified, sets the new element's Parent to the owner, and re-applies the element's ElementID
 * when a lookup by that ID does not return the element itself. Each concrete collection adds typed
 * list methods and a Clone that copies a source element, keeps the source ElementID, and places
 * the copy before insertBefore or at the end. Each also has a PostProcessCollection that runs the
 * base step and then passes every element to its PostProcess. Item collections drop children whose
 * type the owning item refuses, and the row panel variant moves row panels nested inside a row
 * panel up to the enclosing row.
 */
using System;
using System.Xml.Serialization;
using System.Collections;
using System.Windows;
using System.Windows.Controls;
using System.ComponentModel;

namespace Autodesk.AutoCAD.Customization
{
	public abstract class RibbonItemsCollectionBase : CustomizationCollection
	{
		internal RibbonItemsCollectionBase(CustomizationElement owner) : base(owner) {}

		//
		// Called after each new element has been added to this collection. 
		// Will be no Parent if element is to be removed, or no o if it was just cleared
		//
		protected override void OnInsertComplete(int idx, object o)
		{
			// Skip when parsing to make this cheap and detect memory leaks
			if (!CustomizationSection.IsParsing && Owner != null)
			{
				// This block runs only when the collection is not parsing and has an owner, so
				// elements loaded from a file skip the modified mark and reparenting here.
				OnModified();
			
				ElementBase newElement = o as ElementBase;

				// o will be null for properties
				CustomizationElement newCustomizationElement = o as CustomizationElement;

				// Every inserted element gets the collection's owner as its Parent.
				newElement.Parent = (CustomizationElement) Owner;
				if (newCustomizationElement != null)
				{
					// make sure the other (post-Parent changed) one is not already found
					CustomizationElement tmp = Owner.GetCUI().getMenuObj(newCustomizationElement.ElementID) as CustomizationElement;
					// When getMenuObj returns something other than this element for its ID
					// (nothing, or a different element), the ID is assigned to itself so the
					// ElementID setter runs again for the element in its new place.
					if (tmp != newCustomizationElement)
					{
						//Use the property setter. The getter id is access-modified on newCustomizationElement and returns the new getter by default.
						newCustomizationElement.ElementID = newCustomizationElement.ElementID;
					}
				}
			}

		}

		#region ICloneable

		/// <summary>
		/// This default returns null for collections that do not support cloning. None of the
		/// overrides in this file read the action argument.
		/// </summary>
		virtual public CustomizationElement Clone(CustomizationElement source, CustomizationElement insertBefore, ref ContainerCloneAction action)
		{
			return null;
		}
		#endregion
	}

	public class RibbonPanelSourceCollection : RibbonItemsCollectionBase
	{
		internal RibbonPanelSourceCollection() : base(null) {}
		internal RibbonPanelSourceCollection(RibbonRoot owner) : base(owner) {}

		public bool IsTextFree(string ribbonPanelName)
		{
			// A null text counts as taken; the comparison ignores case and skips sources whose
			// Text is null.
			if (ribbonPanelName == null) return false;

			foreach (RibbonPanelSource panelSource in List)
			{
				if (panelSource.Text != null && Util.IsEqualNoCase(panelSource.Text, ribbonPanelName))
					return false;
			}
			return true;
		}

		public RibbonPanelSource FindRibbonPanelWithText (string ribbonPanelName)
		{
			if (ribbonPanelName == null) return null;

			foreach (RibbonPanelSource panelSource in List)
			{
				if (panelSource.Text != null && Util.IsEqualNoCase(panelSource.Text, ribbonPanelName))
					return panelSource;
			}
			return null;
		}

		public void Add(RibbonPanelSource panel)
		{
			// Outside parsing, an element already in the list is not added again; during parsing
			// everything read is kept.
			if (CustomizationSection.IsParsing || !Contains(panel)) 
				List.Add(panel);
		}

		public void Remove(int index)
		{
			List.RemoveAt(index);
		}

		public void Remove(RibbonPanelSource element)
		{
			if (List.Contains(element))
				List.Remove(element);
		}

		public RibbonPanelSource this[int index]
		{
			get { return (RibbonPanelSource)List[index]; }
			set { List[index] = value; }
		}

		public void Insert (int index, RibbonPanelSource value)
		{
			List.Insert(index, value);
		}

		public int IndexOf(RibbonPanelSource value)
		{
			return List.IndexOf(value);
		}

		public bool Contains(RibbonPanelSource value)
		{
			return List.Contains(value);
		}

		public void CopyTo(RibbonPanelSource[] array, int index)
		{
			List.CopyTo(array, index);
		}

		public override CustomizationElement Clone(CustomizationElement source, CustomizationElement insertBefore, ref ContainerCloneAction action)
		{
			RibbonPanelSource sourcePanel = source as RibbonPanelSource;
			RibbonPanelSource insert = insertBefore as RibbonPanelSource;
            // Only a RibbonPanelSource is accepted. An insertBefore of another type becomes null,
            // so the copy is appended.
            if (sourcePanel == null) // if an element is passed that can be used to create a panel
            {
                throw new System.InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            }
            return Clone(sourcePanel, insert);

		}

		public RibbonPanelSource Clone(RibbonPanelSource sourcePanel, RibbonPanelSource insertBefore)
		{
			int idx = -1;
			if (insertBefore!=null)
			{
				idx = IndexOf(insertBefore);
			}

			RibbonRoot root = Owner as RibbonRoot;
			// The copy is built against the owner cast to RibbonRoot, filled by CopyFrom, and then
			// added to that root's RibbonPanelSources instead of going through this collection's
			// own methods.
			RibbonPanelSource newRibbonPanel = new RibbonPanelSource(root);
			newRibbonPanel.CopyFrom(sourcePanel);

			// Keep ElementID: Should ensure it's unique when dropping from one tab to another
			if (!Util.IsEqualNoCase(newRibbonPanel.ElementID, sourcePanel.ElementID))
			{
				// The ID is copied only when the two differ ignoring case, so a generated ID that
				// matches except in case is kept.
				newRibbonPanel.ElementID = sourcePanel.ElementID;
			}

			// idx comes from this collection but is checked against the root's list count, and -1
			// or an out-of-range value appends. For example, with insertBefore at index 2 of 5,
			// the copy goes to 2 and the old item moves to 3.
			if (idx > -1  && idx < root.RibbonPanelSources.Count)
				root.RibbonPanelSources.Insert(idx, newRibbonPanel);
			else
				root.RibbonPanelSources.Add(newRibbonPanel);

			return newRibbonPanel;
		}

		internal override void PostProcessCollection(CustomizationElement owner)
		{
			// The base step runs first, and then each panel source gets its PostProcess call with
			// the same owner.
			base.PostProcessCollection(owner);

			foreach (RibbonPanelSource panel in List)
			{
				panel.PostProcess(owner);
			}
		}
	}

	public class RibbonItemCollection : RibbonItemsCollectionBase
	{
		internal RibbonItemCollection() : base(null) {}
		internal RibbonItemCollection(CustomizationElement owner) : base(owner) {}

		#region List Container Methods

		//
		// This is a strongly-typed collection.  These methods enable straightforward
		// manipulation of its elements.
		//
		public virtual void Add(RibbonItem item)
		{
			// During parsing the duplicate test is skipped, but the owner's child-type rule still
			// applies.
			if (CustomizationSection.IsParsing || !Contains(item)) 
			{
				RibbonItem parent = Owner as RibbonItem;
				// When the owner is a RibbonItem that refuses this type, the item is silently left
				// out; an owner of any other type accepts every item.
				if (parent != null && !parent.IsAllowedChildType(item))
					return;
				List.Add(item);
			}
		}

		public virtual void Remove(int index)
		{
			List.RemoveAt(index);
		}

		public virtual void Remove(RibbonItem element)
		{
			if (List.Contains(element))
				List.Remove(element);
		}

		public RibbonItem this[int index]
		{
			get { return (RibbonItem)List[index]; }
			// The setter writes the slot directly, without the child-type check that Add and
			// Insert apply.
			set { List[index] = value; }
		}

		public virtual void Insert (int index, RibbonItem value)
		{
			RibbonItem parent = Owner as RibbonItem;
			// This is the same type rule as Add, and no duplicate check is made on insert.
			if (parent != null && !parent.IsAllowedChildType(value))
				return;
			List.Insert(index, value);
		}

		public int IndexOf(RibbonItem value)
		{
			return List.IndexOf(value);
		}

		public bool Contains(RibbonItem value)
		{
			return List.Contains(value);
		}

		public void CopyTo(RibbonItem[] array, int index)
		{
			List.CopyTo(array, index);
		}

		#endregion // List container methods
		#region ICloneable

		override public CustomizationElement Clone(CustomizationElement source, CustomizationElement insertBefore, ref ContainerCloneAction action)
		{            
			RibbonItem sourceElement = source as RibbonItem;
			RibbonItem insert = insertBefore as RibbonItem;
            if (sourceElement == null) // if an element is passed that can be used to create a panel
            {
                throw new System.InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            }
            return Clone(sourceElement, insert);
        }


		public RibbonItem Clone(RibbonItem source, RibbonItem insertBefore)
		{
			int idx = -1;
			if (insertBefore!=null)
			{
				idx = IndexOf(insertBefore);
			}

			// The source's own Clone makes the copy, and Parent is set before insertion so the
			// copy already points at the owner.
			RibbonItem newElement = source.Clone();
			newElement.Parent = Owner;

			// Keep ElementID: Should ensure it's unique when dropping from one tab to another
			if (!Util.IsEqualNoCase(newElement.ElementID, source.ElementID))
			{
				newElement.ElementID = source.ElementID;
			}

			// Insert and Add are virtual, so the redirect rules of a derived collection apply
			// here. If the owner refuses the type, the copy is returned without being in the
			// collection.
			if (idx > -1  && idx < Count)
				Insert(idx, newElement);
			else
				Add(newElement);

			return newElement;
		}

		#endregion // ICloneable

		internal override void PostProcessCollection(CustomizationElement owner)
		{
			base.PostProcessCollection(owner);

			foreach (RibbonItem item in List)
			{
				item.PostProcess(owner);
			}
		}
	}

	internal class RibbonRowPanelItemCollection : RibbonItemCollection
	{
		internal RibbonRowPanelItemCollection() : base() {}
		internal RibbonRowPanelItemCollection(CustomizationElement owner) : base(owner) {}

		public override void Add(RibbonItem item)
		{
			// While parsing, items go straight into this list with no type or nesting rules;
			// PostProcessCollection later moves nested row panels out.
			if (CustomizationSection.IsParsing)
			{
				List.Add(item);
				return;
			}

			if (!Contains(item)) 
			{
				// A row panel added to the item list of a row panel is sent to the enclosing
				// RibbonRow instead, so row panels sit side by side in the row rather than nested.
				// When there is no such row, the item is not added anywhere.
				if ((item is RibbonRowPanel) && (Owner.Parent is RibbonRowPanel))
				{
					RibbonRow row = Owner.Parent.Parent as RibbonRow;
					if (row != null)
						row.Items.Add(item);
				}
				else
				{
					// Unlike the base Add, this path does not consult IsAllowedChildType.
					List.Add(item);
				}
			}
		}

		public override void Insert (int index, RibbonItem value)
		{
			// the owner row panel will become empty, but class does not allow removal
			if ((value is RibbonRowPanel) && (Owner.Parent is RibbonRowPanel))
			{
				// For a redirected row panel the given index is ignored, and neither path makes a
				// Contains check.
				RibbonRow row = Owner.Parent.Parent as RibbonRow;
				if (row != null)
				{
					// The new row panel goes just before the owner's parent row panel in the row,
					// not at the given index.
					row.Items.Insert(row.Items.IndexOf(Owner.Parent as RibbonItem), value);
				}
			}
			else
				List.Insert(index, value);
		}

		internal override void PostProcessCollection(CustomizationElement owner)
		{
			base.PostProcessCollection(owner);

			// Allow for siblings of row panel when working with dialog
			System.Collections.ArrayList itemsToRemove = new System.Collections.ArrayList();
			// Nested row panels are moved only when the owner of this collection itself sits
			// inside a row panel.
			bool isOwnerPartOfRowPanel = Owner.Parent is RibbonRowPanel;
			foreach (RibbonItem item in List)
			{
				if (isOwnerPartOfRowPanel && (item is RibbonRowPanel))
				{
					RibbonRow row = Owner.Parent.Parent as RibbonRow;
					if (row != null)
					{
						// Items are gathered here and removed after the loop, because removing
						// from List inside the foreach would change the collection being
						// enumerated.
						itemsToRemove.Add(item);
						// So row->rowpanel->rowpanel becomes row->rowpanel1, row->rowpanel2
						RibbonRowPanel newRowPanel = new RibbonRowPanel((RibbonItem)row);
						// The moved row panel is a fresh RibbonRowPanel filled by CopyFrom and
						// appended to the end of the row. For example, row → A → B becomes row →
						// A, B', where B' is a copy of B.
						newRowPanel.CopyFrom(item);
						row.Items.Add(newRowPanel);
					}
				}
			}
			// The removal uses the original references, so the nested originals leave this list
			// while their copies stay in the row.
			foreach (object itemToRemove in itemsToRemove)
				List.Remove(itemToRemove);
		}
	}

	public class RibbonPanelSourceReferenceCollection : RibbonItemsCollectionBase
	{
		internal RibbonPanelSourceReferenceCollection() : base(null) {}
		internal RibbonPanelSourceReferenceCollection(RibbonTabSource owner) : base(owner) {}

		#region List Container Methods

		//
		// This is a strongly-typed collection.  These methods enable straightforward
		// manipulation of its elements.
		//
		public void Add(RibbonPanelSourceReference item)
		{
			// Outside parsing, a reference already present is skipped.
			if (CustomizationSection.IsParsing || !Contains(item))
				List.Add(item);
		}

		public void Remove(int index)
		{
			List.RemoveAt(index);
		}

		public void Remove(RibbonPanelSourceReference element)
		{
			if (List.Contains(element))
				List.Remove(element);
		}

		public RibbonPanelSourceReference this[int index]
		{
			get { return (RibbonPanelSourceReference)List[index]; }
			set { List[index] = value; }
		}

		public void Insert (int index, RibbonPanelSourceReference value)
		{
			List.Insert(index, value);
		}

		public int IndexOf(RibbonPanelSourceReference value)
		{
			return List.IndexOf(value);
		}

		public bool Contains(RibbonPanelSourceReference value)
		{
			return List.Contains(value);
		}

		public void CopyTo(RibbonPanelSourceReference[] array, int index)
		{
			List.CopyTo(array, index);
		}

		#endregion // List container methods
		#region ICloneable

		override public CustomizationElement Clone(CustomizationElement source, CustomizationElement insertBefore, ref ContainerCloneAction action)
		{            
			RibbonPanelSourceReference sourceElement = source as RibbonPanelSourceReference;
			RibbonPanelSourceReference insert = insertBefore as RibbonPanelSourceReference;
            if (sourceElement == null) // if an element is passed that can be used to create a panel
            {
                throw new System.InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            }
            return Clone(sourceElement, insert);
        }


		public RibbonPanelSourceReference Clone(RibbonPanelSourceReference source, RibbonPanelSourceReference insertBefore)
		{
			int idx = -1;
			if (insertBefore!=null)
			{
				idx = IndexOf(insertBefore);
			}

			// The copy's owner is this collection's owner as a RibbonTabSource, which is null when
			// the owner is another type.
			RibbonPanelSourceReference newElement = new RibbonPanelSourceReference(Owner as RibbonTabSource);
			newElement.CopyFrom(source);

			// Keep ElementID: Should ensure it's unique when dropping from one tab to another
			if (!Util.IsEqualNoCase(newElement.ElementID, source.ElementID))
			{
				newElement.ElementID = source.ElementID;
			}

			// Unlike the panel source and tab clones, this one inserts through this collection
			// itself and is bounded by its own Count.
			if (idx > -1  && idx < Count)
				Insert(idx, newElement);
			else
				Add(newElement);

			return newElement;
		}

		#endregion // ICloneable

		internal override void PostProcessCollection(CustomizationElement owner)
		{
			base.PostProcessCollection(owner);

			foreach (RibbonPanelSourceReference item in List)
			{
				item.PostProcess(owner);
			}
		}
	}

	public class RibbonTabSourceCollection : RibbonItemsCollectionBase
	{
		internal RibbonTabSourceCollection() : base(null) {}
		internal RibbonTabSourceCollection(RibbonRoot owner) : base(owner) {}


		#region List Container Methods

		//
		// This is a strongly-typed collection.  These methods enable straightforward
		// manipulation of its elements.
		//
		public void Add(RibbonTabSource tab)
		{
			if (CustomizationSection.IsParsing  || !Contains(tab))
				List.Add(tab);
		}

		public void Remove(int index)
		{
			List.RemoveAt(index);
		}

		public void Remove(RibbonTabSource element)
		{
			if (List.Contains(element))
				List.Remove(element);
		}

		public RibbonTabSource this[int index]
		{
			get { return (RibbonTabSource)List[index]; }
			set { List[index] = value; }
		}

		public void Insert (int index, RibbonTabSource value)
		{
			List.Insert(index, value);
		}

		public int IndexOf(RibbonTabSource value)
		{
			return List.IndexOf(value);
		}

		public bool Contains(RibbonTabSource value)
		{
			return List.Contains(value);
		}

		public void CopyTo(RibbonTabSource[] array, int index)
		{
			List.CopyTo(array, index);
		}

		#endregion // List container methods
		#region ICloneable

		override public CustomizationElement Clone(CustomizationElement source, CustomizationElement insertBefore, ref ContainerCloneAction action)
		{            
			RibbonTabSource sourceTab = source as RibbonTabSource;
			RibbonTabSource insert = insertBefore as RibbonTabSource;
            if (sourceTab == null) // if an element is passed that can be used to create a panel
            {
                throw new System.InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            }
            return Clone(sourceTab, insert);
        }


		public RibbonTabSource Clone(RibbonTabSource source, RibbonTabSource insertBefore)
		{
			int idx = -1;
			if (insertBefore!=null)
			{
				idx = IndexOf(insertBefore);
			}

			// The tab is created against the owner cast to RibbonRoot and placed in that root's
			// RibbonTabSources at idx when idx is in range; otherwise it is appended.
			RibbonRoot newRoot = Owner as RibbonRoot;
			RibbonTabSource newTab = new RibbonTabSource(newRoot);
			newTab.CopyFrom(source);

			// Keep ElementID: Should ensure it's unique when dropping from one tab to another
			if (!Util.IsEqualNoCase(newTab.ElementID, source.ElementID))
			{
				newTab.ElementID = source.ElementID;
			}

			if (idx > -1  && idx < newRoot.RibbonTabSources.Count)
				newRoot.RibbonTabSources.Insert(idx, newTab);
			else
				newRoot.RibbonTabSources.Add(newTab);

			return newTab;
		}

		#endregion // ICloneable

		internal override void PostProcessCollection(CustomizationElement owner)
		{
			base.PostProcessCollection(owner);

			foreach (RibbonTabSource tab in List)
			{
				tab.PostProcess(owner);
			}
		}
	}

	public class RibbonTabSelectorCollection : RibbonItemsCollectionBase
	{
		internal RibbonTabSelectorCollection() : base(null) {}
		internal RibbonTabSelectorCollection(RibbonRoot owner) : base(owner) {}


		#region List Container Methods

		//
		// This is a strongly-typed collection.  These methods enable straightforward
		// manipulation of its elements.
		//
		public void Add(RibbonTabSelector tab)
		{
			if (CustomizationSection.IsParsing  || !Contains(tab))
				List.Add(tab);
		}

		public void Remove(int index)
		{
			List.RemoveAt(index);
		}

		public void Remove(RibbonTabSelector element)
		{
			if (List.Contains(element))
				List.Remove(element);
		}

		public RibbonTabSelector this[int index]
		{
			get { return (RibbonTabSelector)List[index]; }
			set { List[index] = value; }
		}

		public void Insert (int index, RibbonTabSelector value)
		{
			List.Insert(index, value);
		}

		public int IndexOf(RibbonTabSelector value)
		{
			return List.IndexOf(value);
		}

		public bool Contains(RibbonTabSelector value)
		{
			return List.Contains(value);
		}

		public void CopyTo(RibbonTabSelector[] array, int index)
		{
			List.CopyTo(array, index);
		}

		#endregion // List container methods
		#region ICloneable

		override public CustomizationElement Clone(CustomizationElement source, CustomizationElement insertBefore, ref ContainerCloneAction action)
		{            
			RibbonTabSelector sourceTab = source as RibbonTabSelector;
			RibbonTabSelector insert = insertBefore as RibbonTabSelector;
            if (sourceTab == null) // if an element is passed that can be used to create a panel
            {
                throw new System.InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            }
            return Clone(sourceTab, insert);
        }


		public RibbonTabSelector Clone(RibbonTabSelector source, RibbonTabSelector insertBefore)
		{
			int idx = -1;
			if (insertBefore!=null)
			{
				idx = IndexOf(insertBefore);
			}

			// These are the same steps as tab source cloning, but they target the root's
			// RibbonTabSelectors.
			RibbonRoot newRoot = Owner as RibbonRoot;
			RibbonTabSelector newTab = new RibbonTabSelector(newRoot);
			newTab.CopyFrom(source);

			// Keep ElementID: Should ensure it's unique when dropping from one tab to another
			if (!Util.IsEqualNoCase(newTab.ElementID, source.ElementID))
			{
				newTab.ElementID = source.ElementID;
			}

			if (idx > -1  && idx < newRoot.RibbonTabSelectors.Count)
				newRoot.RibbonTabSelectors.Insert(idx, newTab);
			else
				newRoot.RibbonTabSelectors.Add(newTab);

			return newTab;
		}

		#endregion // ICloneable

		internal override void PostProcessCollection(CustomizationElement owner)
		{
			base.PostProcessCollection(owner);

			foreach (RibbonTabSelector tab in List)
			{
				tab.PostProcess(owner);
			}
		}
	}
}
