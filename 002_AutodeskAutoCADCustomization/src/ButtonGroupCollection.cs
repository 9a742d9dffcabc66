using System;
using System.Collections;

namespace Autodesk.AutoCAD.Customization
{
    // Summary:
    //     Contains a finite set of ButtonGroup objects.
    public class ButtonGroupCollection : MenuGroupItemsCollection
    {
        /// <summary>
        /// Selects the group family for the alias search and the prefix of new aliases.
        /// </summary>
        private BUTTONPREFIX prefix;

        internal ButtonGroupCollection() : base(null) { }

        internal ButtonGroupCollection(MenuGroup owner, BUTTONPREFIX pref) : base(owner)
        {
            prefix = pref;
        }

        // Summary:
        //     Adds a ButtonGroup object to ButtonGroupCollection.
        //
        // Parameters:
        //   buttonGroup:
        //     Specify the ButtonGroup object to add to ButtonGroupCollection.
        public void Add(ButtonGroup buttonGroup)
        {
            // Duplicates are checked by reference and are allowed while parsing.
            if (CustomizationSection.IsParsing || !Contains(buttonGroup))
            {
                List.Add(buttonGroup);
            }
        }

        // Summary:
        //     Removes a ButtonGroup object from ButtonGroupCollection.
        //
        // Parameters:
        //   index:
        //     Specify the index of the ButtonGroup object to be removed.
        public void Remove(int index)
        {
            List.RemoveAt(index);
        }

        // Summary:
        //     Removes a ButtonGroup object from ButtonGroupCollection.
        //
        // Parameters:
        //   element:
        //     Specify the ButtonGroup object to be removed.
        public void Remove(ButtonGroup element)
        {
            if (List.Contains(element))
                List.Remove(element);
        }


        // Summary:
        //Gets or sets the ButtonGroup object in the ButtonGroupCollection at the index specified.
        //
        // Parameters:
        //   index:
        //Specifies the index of the ButtonGroup object in ButtonGroupCollection.
        public ButtonGroup this[int index]
        {
            get
            {
                return (ButtonGroup)List[index];
            }
            set
            {
                List[index] = value;
            }
        }

        // Summary:
        //     Inserts a ButtonGroup object into ButtonGroupCollection at the specified
        //     index.
        //
        // Parameters:
        //   index:
        //     Specify the index of ButtonGroupCollection at which the ButtonGroup object
        //     is to be inserted.
        //
        //   value:
        //     Specify the ButtonGroup object to be inserted.
        public void Insert(int index, ButtonGroup value)
        {
            List.Insert(index, value);
        }

        // Summary:
        //     Returns the index of ButtonGroup object to locate in ButtonGroupCollection.
        //
        // Parameters:
        //   value:
        //     Specify the ButtonGroup object to locate in ButtonGroupCollection.
        //
        // Returns:
        //     An Int32 whose value is the index of the ButtonGroup object if found in
        //     the ButtonGroupCollection. Otherwise, the return value is -1, which indicates
        //     failure.
        public int IndexOf(ButtonGroup value)
        {
            return List.IndexOf(value);
        }

        // Summary:
        //     Determines whether ButtonGroupCollection contains a specific ButtonGroup
        //     object.
        //
        // Parameters:
        //   value:
        //     Specify the ButtonGroup object to locate in ButtonGroupCollection.
        //
        // Returns:
        //     True if the ButtonGroup object is found in ButtonGroupCollection.
        public bool Contains(ButtonGroup value)
        {
            return List.Contains(value);
        }

        // Summary:
        //     Copies the entire ButtonGroupCollection to an ButtonGroup array starting at
        //     the specified index of the target array.
        //
        // Parameters:
        //   array:
        //     Specifies the ButtonGroup to copy to.
        //
        //   index:
        //     Specifies the zero-based index in array at which copying begins.
        public void CopyTo(ButtonGroup[] array, int index)
        {
            List.CopyTo(array, index);
        }

        internal BUTTONPREFIX Prefix
        {
            get
            {
                return prefix;
            }
        }

        /// <summary>
        /// Prefix written before the number in new aliases; null for other prefixes, which makes
        /// NextAlias give just the number.
        /// </summary>
        internal string PrefixStr
        {
            get
            {
                switch (prefix)
                {
                    case BUTTONPREFIX.AUX:
                        return "ALTERNATE AUX";
                    case BUTTONPREFIX.BUTTONS:
                        return "ALTERNATE BUTTONS";
                    default:
                        return null;
                }
            }
        }

        internal BUTTONPREFIX _internalPrefix
        {
            get { return prefix; }
            set { prefix = value; }
        }

        /// <summary>
        /// Finds the group that has an alias with the prefix name followed directly by this number.
        /// Aliases where text after the prefix is not a number are skipped. Example: with prefix
        /// AUX, an alias ending "AUX3" matches 3.
        /// </summary>
        public ButtonGroup GetGroupByNumber(int groupNumber)
        {
            string strAlias;

            strAlias = prefix.ToString();

            foreach (ButtonGroup bg in List)
            {
                foreach (string s in bg.Aliases)
                {
                    if (s.Contains(strAlias))
                    {
                        try
                        {
                            // Only FormatException is caught, so digits too large for an int would
                            // throw OverflowException.
                            int count = int.Parse(s.Substring(s.IndexOf(strAlias) + strAlias.Length));
                            if (count == groupNumber)
                                return bg;
                        }
                        catch (FormatException)
                        {
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Alias match ignores case through upper-casing in the current culture. A null search
        /// alias throws.
        /// </summary>
        public ButtonGroup GetGroupByAlias(string searchAlias)
        {
            searchAlias = searchAlias.ToUpper();
            foreach (ButtonGroup bg in List)
            {
                foreach (string s in bg.Aliases)
                {
                    string ns = s.ToUpper();
                    if (ns.CompareTo(searchAlias) == 0)
                        return bg;
                }
            }
            return null;
        }

        /// <summary>
        /// Gives the lowest unused number starting at 1. With n groups the result is at most n+1;
        /// for example, with groups 1 and 2 and none 3, the result is the prefix followed by 3.
        /// </summary>
        public string NextAlias()
        {
            int i = 1;
            for (; i < List.Count + 1; i++)
            {
                ButtonGroup btnGroup = GetGroupByNumber(i);
                if (btnGroup == null)
                {
                    break;
                }
            }
            return PrefixStr + i.ToString();
        }

        /// <summary>
        /// Every group except those found at numbers 1 to 4, which are treated as the standard
        /// ones.
        /// </summary>
        public ArrayList GetCustomGroups()
        {
            ArrayList grpList = new ArrayList(List);
            for (int i = 1; i < 5; i++)
            {
                ButtonGroup grp = GetGroupByNumber(i);
                if (grp != null)
                {
                    grpList.Remove(grp);
                }
            }
            return grpList;
        }

        public override CustomizationElement Clone(CustomizationElement source, CustomizationElement insertBefore, ref ContainerCloneAction action)
        {
            ButtonGroup src = source as ButtonGroup;
            ButtonGroup dest = insertBefore as ButtonGroup;

            if (src == null)
            {
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            }

            return Clone(src, dest, ref action, Prefix);
        }

        /// <summary>
        /// idx is -1 when insertBefore is null or absent. The ButtonGroup constructor is passed the
        /// owner and idx, and the result is not added here.
        /// </summary>
        public ButtonGroup Clone(ButtonGroup sourceButtonGroup, ButtonGroup insertBefore, ref ContainerCloneAction cAction, BUTTONPREFIX prefix)
        {
            int idx = -1;
            if (insertBefore != null)
            {
                idx = IndexOf(insertBefore);
            }
            ButtonGroup bg1 = new ButtonGroup(sourceButtonGroup, Owner, idx, prefix);

            if (bg1 != null)
            {
                foreach (ButtonItem bi in sourceButtonGroup.ButtonItems)
                {
                    bg1.ButtonItems.Clone(bi, null);
                }
            }

            return bg1;
        }

        /// <summary>
        /// The owner is set here first, then passed on to each group.
        /// </summary>
        internal override void PostProcessCollection(MenuGroup owner)
        {
            base.PostProcessCollection(owner);

            foreach (ButtonGroup buttonGroup in List)
            {
                buttonGroup.PostProcess(owner);
            }
        }

    }

    public class MouseButtonGroupCollection : ButtonGroupCollection
    {
        internal MouseButtonGroupCollection() { }
        internal MouseButtonGroupCollection(MenuGroup parent, BUTTONPREFIX prefix) : base(parent, prefix) { }
    }

    public class DigitizerButtonGroupCollection : ButtonGroupCollection
    {
        internal DigitizerButtonGroupCollection() { }
        internal DigitizerButtonGroupCollection(MenuGroup parent, BUTTONPREFIX prefix) : base(parent, prefix) { }
    }
}
