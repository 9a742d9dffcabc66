using System;

namespace Autodesk.AutoCAD.Customization
{
    // Summary:
    //     Contains a finite set of MacroGroups objects used for macro building and
    //     organization in the QUADATOR. File. The MacroGroupCollection define a particular
    //     set of MacroGroup objects. 
    public class MacroGroupCollection : MenuGroupItemsCollection
    {
        /// <summary>
        /// Macro groups of a MenuGroup. Names are unique, ignoring case, except while parsing.
        /// </summary>
        internal MacroGroupCollection(MenuGroup owner) : base(owner) { }

        // Summary:
        //     Add a MacroGroup object to MacroGroupCollection.
        //
        // Parameters:
        //   macroGroup:
        //     Specify a MacroGroup object to add to MacroGroupCollection.
        public void Add(MacroGroup macroGroup)
        {
            if (CustomizationSection.IsParsing)
            {
                List.Add(macroGroup);
            }
            else
            {
                // A duplicate name throws outside parsing; while parsing, duplicates are accepted
                // as read.
                if (Contains(macroGroup.Name))
                {
                    throw new ArgumentException();
                }
                List.Add(macroGroup);
            }
        }

        // Summary:
        //     Removes a MacroGroup object from MacroGroupCollection.
        //
        // Parameters:
        //   index:
        //     Specify the index of the MacroGroup object to be removed.
        public void Remove(int index)
        {
            // Class A groups cannot be removed. An index out of range skips this check and fails
            // in RemoveAt.
            if (index < Count)
            {
                if (this[index].IsClassA())
                {
                    throw new System.InvalidOperationException(LocalAPIResources.GetString("API_CANNOT_DELETE_CLASS_A"));
                }
            }
            List.RemoveAt(index);
        }

        public MacroGroup this[int index]
        {
            get
            {
                return (MacroGroup)List[index];
            }
            set
            {
                List[index] = value;
            }
        }

        // Summary:
        //     Inserts a MacroGroup object into MacroGroupCollection at the specified index.
        //
        // Parameters:
        //   index:
        //     Specify the index of MacroGroupCollection at which the MacroGroup object
        //     is to be inserted.
        //
        //   value:
        //     Specify the MacroGroup object to be inserted.
        public void Insert(int index, MacroGroup value)
        {
            List.Insert(index, value);
        }

        // Summary:
        //     Returns the index of a MacroGroup object to locate in MacroGroupCollection.
        //
        // Parameters:
        //   value:
        //     Specify the MacroGroup object to locate in MacroGroupCollection
        //
        // Returns:
        //     An Int32 whose value is the index of the MacroGroup object if found in MacroGroupCollection.
        //     Otherwise, the return value is -1, which indicates failure.
        public int IndexOf(MacroGroup value)
        {
            return List.IndexOf(value);
        }

        // Summary:
        //     Determines whether MacroGroupCollection contains a specific MacroGroup
        //     object.
        //
        // Parameters:
        //   value:
        //     Specifies the MacroGroup object to locate in MacroGroupCollection.
        //
        // Returns:
        //     True if the MacroGroup object is found in MacroGroupCollection.
        public bool Contains(MacroGroup value)
        {
            return List.Contains(value);
        }

        // Summary:
        //     Determines whether MacroGroup Collection contains a MacroGroup object with
        //     the specified name.
        //
        // Parameters:
        //   name:
        //     Specifies the name of the MacroGroup to locate in MacroGroupCollection.
        //
        // Returns:
        //     True if the MacroGroup object is found in MacroGroupCollection.
        public bool Contains(string name)
        {
            foreach (MacroGroup mg in List)
            {
                if (Util.IsEqualNoCase(mg.Name, name))
                {
                    return true;
                }
            }
            return false;
        }

        public void CopyTo(MacroGroup[] array, int index)
        {
            List.CopyTo(array, index);
        }


        /// <summary>
        /// Gives the first macro with this ID, ignoring case, searching groups in order, or null.
        /// </summary>
        internal MenuMacro FindMenuMacro(string macroId)
        {
            foreach (MacroGroup mg in List)
            {
                int ix = mg.MenuMacros.IndexOf(macroId);
                if (ix > -1)
                {
                    return mg.MenuMacros[ix];
                }
            }

            return null;
        }


        /// <summary>
        /// Gives null when a group with the same name already exists. The MacroGroup and MenuMacro
        /// constructors are passed the owner and the new group, and the new macros are not stored
        /// here.
        /// </summary>
        public MacroGroup Clone(MacroGroup sourceMacroGroup)
        {
            if (Contains(sourceMacroGroup.Name))
            {
                return null;
            }
            MacroGroup newMacroGroup = new MacroGroup(sourceMacroGroup.Name, sourceMacroGroup.IsClassA(), Owner);

            foreach (MenuMacro ga in sourceMacroGroup.MenuMacros)
            {
                new MenuMacro(ga, newMacroGroup, true);
            }

            return newMacroGroup;
        }
    }
}
