/*
 * Holds the Panel objects of a panel set and gives typed list access plus lookups by name and
 * alias. Adding skips a panel already in the list, except while CustomizationSection reports
 * parsing, so everything read during a load is kept. Clone copies a panel in: it looks for a clash
 * by name or alias and then, depending on the ContainerCloneAction passed, throws, builds a
 * renamed copy, or updates the existing panel in place. IsNameFree, FindPanelWithName and
 * FindPanelWithAlias all compare ignoring case, and they drive both the clash test and the rename
 * loop.
 */
using System.Xml.Serialization;
using System.Collections.Specialized;

namespace Autodesk.AutoCAD.Customization
{
	public class PanelCollection : CustomizationCollection
    {
        /// <summary>
        /// The base owner as a PanelSet, or null when the owner is some other element; Clone passes
        /// it to each new Panel.
        /// </summary>
        protected PanelSet Owner
        {
            get { return base.Owner as PanelSet; }
        }

        internal PanelCollection(CustomizationElement owner)
            : base(owner) { }

        internal PanelCollection(CustomizationElement owner, CustomizationCollection nodes)
            : base(owner) 
        {
            // The foreach casts each node to Panel, so a node of another type throws
            // InvalidCastException here.
            foreach (Panel panel in nodes)
            {
                List.Add(panel);
            }
        }

		protected override void OnValidate(object value)
		{
			base.OnValidate (value);
			// After the base checks run, any value that is not a Panel is refused with an
			// InvalidCastException.
			if (!(value is Panel))
				throw new System.InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
		}




		#region List Container Methods

		//
		// This is a strongly-typed collection.  These methods enable straightforward
		// manipulation of its elements.
		//

		public void Add(Panel panel)
		{
			// The duplicate test uses List.Contains; while parsing it is skipped so every panel
			// read is kept.
			if (!CustomizationSection.IsParsing  && Contains(panel))
				return;
			// OnInsert receives the end index, which is the slot the panel is about to take.
			OnInsert(List.Count, panel);
			List.Add(panel);

		}

		public void Remove(int index)
		{
			List.RemoveAt(index);
		}

		public void Remove(Panel element)
		{
			// Removing a panel that is not in the list does nothing.
			if (List.Contains(element))
				List.Remove(element);
		}

		public Panel this[int index]
		{
			get { return (Panel)List[index]; }
			set { List[index] = value; }
		}

		public void Insert (int index, Panel value)
		{
			List.Insert(index, value);
		}

		public int IndexOf(Panel value)
		{
			return List.IndexOf(value);
		}

		public bool Contains(Panel value)
		{
			return List.Contains(value);
		}

		public void CopyTo(Panel[] array, int index)
		{
			List.CopyTo(array, index);
		}

		#endregion // List container methods


		public StringCollection AllAliases
        {
            get
            {
                StringCollection allAliases = new StringCollection();
                // Aliases are uppercased before the Contains test because StringCollection
                // compares case-sensitively; for example, aliases "pA", "PA" and "pb" give "PA"
                // and "PB".
                foreach (Panel panel in List)
                {
                    foreach (string alias in panel.Aliases)
                    {
                        if (!allAliases.Contains(alias.ToUpper()))
                            allAliases.Add(alias.ToUpper());
                    }
                }
                return allAliases;
            }
        }


        public Panel Clone(Panel sourcePanel, Panel insertBefore, ref ContainerCloneAction action)
        {
            // idx stays -1 when insertBefore is null or not in the list, and it is handed to the
            // Panel constructor as the position.
            int idx = -1;
            if (insertBefore != null)
            {
                idx = IndexOf(insertBefore);
            }

            Panel newPanel = null;
            string duplicateAlias = null;
            // The name is tested first, and aliases are searched only when the name is free; the
            // first panel holding any source alias stays in newPanel for Replace to use.
            bool isNameDup = !IsNameFree(sourcePanel.Name);

            if (!isNameDup && sourcePanel.Aliases.Count > 0) // it's OK to have duplicate alias if there's a duplicate name: that's how replace works
            {
                foreach (string alias in sourcePanel.Aliases)
                {
                    newPanel = FindPanelWithAlias(alias);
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
                if (action == ContainerCloneAction.Check)
                {
                    // duplicateAlias is null here when the clash was by name.
                    throw new DuplicateContainerException(duplicateAlias);
                }
                else if (action == ContainerCloneAction.Rename)
                {
                    int iSuffix = 0;
					// Rename example: for source name "Top" the candidate is the CSTW_CopyOf
					// resource text plus "Top". If that name, or its alias (trimmed, with spaces
					// turned to underscores), is taken, the loop tries the same text ending in
					// "1", then "2", until both are free.
					string sPanelName = LocalAPIResources.GetString("CSTW_CopyOf") + sourcePanel.Name.ToString();

                    string sTrimmedAlias = sPanelName.Trim();
                    sTrimmedAlias = sTrimmedAlias.Replace(" ", "_");

                    while (!IsNameFree(sPanelName) || FindPanelWithAlias(sTrimmedAlias) != null)
                    {
                        iSuffix++;
                        sPanelName = LocalAPIResources.GetString("CSTW_CopyOf") + sourcePanel.Name.ToString() + iSuffix.ToString();
                        sTrimmedAlias = sPanelName.Trim();
                        sTrimmedAlias = sTrimmedAlias.Replace(" ", "_");
                    }

                    newPanel = new Panel(Owner, sourcePanel, idx);
                    newPanel.Name = sPanelName;
                    // Copied aliases that another panel already uses are dropped before the
                    // generated alias is added, so the copy carries no clashing alias.
                    stripDuplicateAliases(newPanel.Aliases);
                    newPanel.Aliases.Add(sTrimmedAlias);
                }
                else if (action == ContainerCloneAction.Replace)
                {
                    // Replace updates a panel already in the collection: the alias match found
                    // above if there is one, otherwise the panel with the same name. With neither,
                    // null is returned.
                    if (newPanel == null) // no match for the aliases
                        newPanel = FindPanelWithName(sourcePanel.Name.ToString());
                    if (newPanel != null)
                        newPanel.Replace(sourcePanel);
                }
            }
            else
            {
                newPanel = new Panel(Owner, sourcePanel, idx);
            }
            // OnModified runs only when a panel is returned.
            if (newPanel != null)
                OnModified();

            return newPanel;
        }

        private void stripDuplicateAliases(AliasCollection aliases)
        {
            if (aliases != null)
            {
                // Walking backwards keeps the indexes of entries not yet checked valid after a
                // removal.
                for (int ii = aliases.Count - 1; ii >= 0; --ii)
                {
                    if (FindPanelWithAlias(aliases[ii]) != null)
                        aliases.Remove(ii);
                }
            }
        }

        public bool IsNameFree(string panelName)
        {
            // A null name counts as not free, and panels whose Name is null are skipped in the
            // comparison.
            if (panelName == null) return false;

            foreach (Panel panel in List)
            {
                if (panel.Name != null && Util.IsEqualNoCase(panel.Name, panelName))
                    return false;
            }
            return true;
        }

        public Panel FindPanelWithName(string panelName)
        {
            if (panelName == null) return null;

            foreach (Panel panel in List)
            {
                if (panel.Name != null && Util.IsEqualNoCase(panel.Name, panelName))
                    return panel;
            }
            return null;
        }

        public Panel FindPanelWithAlias(string panelAlias)
        {
            // Returns the first panel in list order that has an alias matching ignoring case.
            if (panelAlias == null) return null;

            foreach (Panel panel in List)
            {
                foreach (string alias in panel.Aliases)
                {
                    if (Util.IsEqualNoCase(alias, panelAlias))
                        return panel;
                }
            }
            return null;
        }

    }
	
}
