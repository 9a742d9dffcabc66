using System.Xml.Serialization;

namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// Panel sets of a menu group; adding the same instance twice is ignored except while parsing.
	/// </summary>
	internal class PanelSetCollection : MenuGroupItemsCollection
	{

		internal PanelSetCollection() : base(null) {} //Should not use: Needed only for Serialization					
		internal PanelSetCollection(MenuGroup owner) : base(owner) {}

		#region List Container Methods

		//
		// This is a strongly-typed collection.  These methods enable straightforward
		// manipulation of its elements.
		//

		public void Add(PanelSet panelSet)
		{
			if (!CustomizationSection.IsParsing && Contains(panelSet))
				return;
			List.Add(panelSet);
		}

		public void Remove(int index)
		{
			List.RemoveAt(index);
		}

		public void Remove(PanelSet element)
		{
			if (List.Contains(element))
				List.Remove(element);
		}

		public PanelSet this[int index]
		{
			get { return (PanelSet)List[index]; }
			set { List[index] = value; }
		}

		public void Insert (int index, PanelSet value)
		{
			List.Insert(index, value);
		}

		public int IndexOf(PanelSet value)
		{
			return List.IndexOf(value);
		}

		public bool Contains(PanelSet value)
		{
			return List.Contains(value);
		}

		public void CopyTo(PanelSet[] array, int index)
		{
			List.CopyTo(array, index);
		}

		#endregion // List container methods

		#region ICloneable

		override public CustomizationElement Clone(CustomizationElement source, CustomizationElement insertBefore, ref ContainerCloneAction action)
		{
			PanelSet sourcePanelSet = source as PanelSet;
			PanelSet insert = insertBefore as PanelSet;
            if (sourcePanelSet == null) // if an element is passed that can be used to create a panel
            {
                throw new System.InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            }
			PanelSet clonePanelSet = Clone(sourcePanelSet, insert);
            return clonePanelSet;
        }

		public PanelSet Clone(PanelSet sourcePanelSet, PanelSet insertBefore)
		{
			int idx = -1;
			if (insertBefore!=null)
			{
				idx = IndexOf(insertBefore);
			}
            // idx is -1 when insertBefore is null or not in this list.
            PanelSet clonePanelSet = new PanelSet(Owner, sourcePanelSet, idx);

            if (clonePanelSet != null)
            {
                // Each panel is cloned with Rename, so any clash inside the new set gets a "copy
                // of" name instead of throwing.
                ContainerCloneAction action = ContainerCloneAction.Rename;                
                // Clone adds to clonePanelSet.Panels while this loop enumerates the source's panels.
                foreach (Panel panel in sourcePanelSet.Panels)
                {
                    clonePanelSet.Panels.Clone(panel, null, ref action);
                }
            }

			return clonePanelSet;
		}

		#endregion // ICloneable

        // Called after all elements are read in from file
		internal override void PostProcessCollection(MenuGroup owner)
        {
			// Derived classes should call Inherited() first
            base.PostProcessCollection(owner);

            // Runs after the base pass so each set sees owner-level fix-ups already done.
            foreach (PanelSet panelSet in List)
            {
                panelSet.PostProcess(owner);
            }
        }
	}
}
