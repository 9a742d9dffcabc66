namespace Autodesk.AutoCAD.Customization {
    using System;
    using System.Collections.Specialized;
    using System.Windows;
    using System.Windows.Controls;
    using System.Xml.Serialization;

    /// <summary>
    /// This class acts as a collection of PopMenus
    /// </summary>
    [XmlType("menu-bar", AnonymousType=true), CLSCompliant(false)]
    public class PopMenuCollection : MenuGroupItemsCollection {
        /// <summary>
        /// Numbering for pull-down aliases starts at 1 and for context menus at 500, matching the
        /// two ranges NextAlias searches, though NextAlias itself scans the collection rather than
        /// reading these fields.
        /// </summary>
        internal int nextPopNum = 1;
        internal int nextContextNum = 500;

        internal PopMenuCollection() : base(null) {
        }

        internal PopMenuCollection(MenuGroup owner) : base (owner) {
        }

        /// <summary>
        /// Appends to the end, since a null insertBefore never yields an insert position.
        /// </summary>
        internal bool AddPopMenu(PopMenu pm) {
            return AddPopMenu (pm, null);
        }

        /// <summary>
        /// Adds the given PopMenu object to itself
        /// </summary>
        /// <param name="popMenu">The PopMenu object to be added</param>
        /// <param name="insertBefore">The PopMenu object before which the new PopMenu should be inserted
        ///  or null if the popmenu is to be appended to the end of the collection
        ///  </param>        
        /// <returns>True if the object is successfully added, false otherwise </returns>
        public bool AddPopMenu(PopMenu popMenu, PopMenu insertBefore) {
            // An insertBefore that is not in the collection gives -1 and falls through to an
            // append instead of throwing.
            int index = -1;
            if (insertBefore != null)
                index = List.IndexOf(insertBefore);

            if (insertBefore != null && index != -1)
                List.Insert(index, popMenu);
            else
                List.Add(popMenu);

            // Always returns true, so callers cannot use the result to detect a failed add.
            return true;
        }

        /// <summary>
        /// Checks if the Name provided is already used
        /// </summary>
        /// <param name="pmName">The PopMenu Name to be checked</param>
        /// <returns>False if the name is already used, true otherwise</returns>
        public bool IsNameFree (string pmName) {
            foreach (PopMenu pm in List) {
                if (Util.IsEqualNoCase (pm.Name, pmName)) {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Finds the PopMenu with the given name
        /// </summary>
        /// <param name="pmName">The name of the PopMenu to be found</param>
        /// <returns>The PopMenu matching the given name, null if the PopMenu is not found</returns>
        public PopMenu FindPopWithName (string pmName) {
            foreach (PopMenu pm in List) {
                // Uses ordinal, case-sensitive equality, so a name that IsNameFree reports as
                // taken can still come back null here when only the case differs.
                if (pm.Name == pmName) {
                    return pm;
                }
            }
            return null;
        }

        /// <summary>
        /// Finds the Pop with the given alias
        /// </summary>
        /// <param name="pmAlias">The alias to be matched to find the corresponding PopMenu</param>
        /// <returns>The PopMenu matching the given alias, null if the PopMenu is not found</returns>
        public PopMenu FindPopWithAlias(string pmAlias) {
            // A null alias matches nothing rather than being compared against every entry.
            if (pmAlias == null)
                return null;

            // Returns the first menu in list order whose alias matches case-insensitively, so with
            // duplicate aliases the earlier menu wins.
            foreach (PopMenu pm in List) {
                foreach (string alias in pm.Aliases) {
                    if (Util.IsEqualNoCase(alias, pmAlias))
                        return pm;
                }
            }

            return null;
        }

        /// <summary>
        /// Returns all the aliases that are used by all the Pop menus in the collection
        /// </summary>
        /// <returns>The collection of aliases used</returns>
        public StringCollection AllAliases {
            get {
                // Aliases are stored upper-cased and deduplicated, so "pop1" and "POP1" on two
                // menus give a single "POP1" entry.
                StringCollection arr = new StringCollection();
                foreach (PopMenu pm in List) {
                    foreach (string alias in pm.Aliases) {
                        if (!(arr.Contains(alias.ToUpper()))) {
                            arr.Add(alias.ToUpper());
                        }
                    }
                }
                return arr;
            }
        }
                
        /// <summary>
        /// Finds the next free PopAlias based on the collection
        /// </summary>
        /// <returns>The next free PopAlias usage</returns>
        /// <param name="isContext">True if searching for cms alias, false to search for pop alias</param>
        public string NextAlias(bool isContext) {
            // Context-menu aliases are searched from POP504 to POP999 and pull-down aliases from
            // POP1 to POP499. Null comes back when the whole range is taken, so callers adding the
            // result may add a null alias.
            if (isContext) {
                // Each probe rescans every alias of every menu, so the worst case costs about 496
                // full scans.
                for (int i = 504; i < 1000; i++) {
                    string s = "POP" + i;
                    if (FindPopWithAlias(s) == null) {
                        return s;
                    }
                }
            } else {
                for (int i = 1; i < 500; i++) {
                    string s = "POP" + i;

                    if (FindPopWithAlias(s) == null) {
                        return s;
                    }
                }
            }
            return null;
        }
        
        #region New indexer methods

        /// <summary>
        /// Adds a new popmenu to this popmenu collection  
        /// </summary>
        /// <param name="popMenu">The PopMenu object to be inserted</param>
        public void Add(PopMenu popMenu) {
            // While parsing, duplicates are appended without the Contains check, so a document
            // that lists the same object twice keeps both entries.
            if (CustomizationSection.IsParsing || !Contains(popMenu)) { 
                 List.Add(popMenu);
            }
        }
                 
        /// <summary>
        /// Removes a PopMenu at the given index
        /// </summary>
        /// <param name="index">Index of the PopMenu to be removed</param>
        public void Remove(int index) {
            List.RemoveAt(index);
        }

        /// <summary>
        /// Removes the given PopMenu
        /// </summary>
        /// <param name="popMenu">PopMenu to be removed</param>
        public void Remove(PopMenu popMenu) {
            // The Contains guard makes removing an absent menu a no-op.
            if (List.Contains(popMenu)) {
                List.Remove(popMenu);
            }
        }

        /// <summary>
        /// Returns the PopMenu at the given index
        /// </summary>
        public PopMenu this[int index] {
            get {
                return ((PopMenu) (List[index]));
            }
            set {
                List[index] = value;
            }
        }

        /// <summary>
        /// Inserts a PopMenu at the given index
        /// </summary>
        /// <param name="index"></param>
        /// <param name="value"></param>
        public void Insert(int index, PopMenu value) {
            List.Insert(index, value);
        }

        /// <summary>
        /// Provides the index of the given PopMenu
        /// </summary>
        /// <param name="value">PopMenu whose index is to be returned</param>
        /// <returns>The index of the given PopMenu</returns>
        public int IndexOf(PopMenu value) {
            return List.IndexOf(value);
        }

        /// <summary>
        /// Checks if the collection contains the given PopMenu
        /// </summary>
        /// <param name="value">The PopMenu to be checked for presence</param>
        /// <returns><b>True</b> if the PopMenu is present, false otherwise</returns>
        public bool Contains(PopMenu value) {
            return List.Contains(value);
        }

        /// <summary>
        /// Copies the entire PopMenu collection to the given Array
        /// </summary>
        /// <param name="array">The array to which the collection has to be copied</param>
        /// <param name="index">The index from which the copy should start</param>
        public void CopyTo(PopMenu[] array, int index) {
            List.CopyTo(array, index);
        }

        #endregion


        /// <summary>
        /// Only a PopMenu source is accepted. A non-PopMenu insertBefore becomes null and the clone
        /// is appended.
        /// </summary>
        public override CustomizationElement Clone(CustomizationElement source, CustomizationElement insertBefore, ref ContainerCloneAction action) {
            PopMenu popSource = source as PopMenu;
            PopMenu popBefore = insertBefore as PopMenu;

            if (popSource == null)
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            return Clone(popSource, popBefore, ref action);
        }

        /// <summary>
        /// Clones the given popmenu and appends the cloned menu at the given location in the PopMenu collection
        /// </summary>
        /// <param name="sourceMenu">PopMenu to be cloned</param>
        /// <param name="insertBefore">PopMenu before which the cloned PopMenu should be inserted.
        /// If you want the cloned menu to be appended to the end of the PopMeny collection, pass --null-- as insertBefore parameter</param>
        /// <returns>The cloned PopMenu in the given position</returns>
        public PopMenu Clone(PopMenu sourceMenu, PopMenu insertBefore, ref ContainerCloneAction action) {
            // An index of -1 is handed to the PopMenu constructor when there is no usable
            // insertBefore.
            int index = -1;
            if (insertBefore != null) {
                index = IndexOf(insertBefore);
            }

            // Only top-level menus need a unique name, so nested menus are always copied as is. A
            // null Name on a top-level menu throws here.
            bool nameIsFree = ( !sourceMenu.TopLevelMenu || IsNameFree(sourceMenu.Name.ToString()) );
            string newName = sourceMenu.Name;
            PopMenu newMenu = null;

            if (nameIsFree) {
                newMenu = new PopMenu(sourceMenu, this.Owner, index);
                newMenu.Name = newName;
            }
            else {
                // Any action other than Rename, Replace or Check leaves newMenu null, and the
                // alias copy below then throws a NullReferenceException.
                switch (action) {
                    case ContainerCloneAction.Rename:
                        // Tries "<CopyOf>Name" first, then "<CopyOf>Name1", "<CopyOf>Name2" and so
                        // on until IsNameFree accepts one.
                        int i = 0;
                        newName = LocalAPIResources.GetString("CSTW_CopyOf") + sourceMenu.Name.ToString();
                        while (!IsNameFree(newName)) {
                            i++;
                            newName = LocalAPIResources.GetString("CSTW_CopyOf") + sourceMenu.Name.ToString() + i.ToString();
                        }
                        newMenu = new PopMenu(sourceMenu, this.Owner, index);
                        newMenu.Name = newName;
                        break;

                    case ContainerCloneAction.Replace:
                        // Replace is reached only when IsNameFree found a case-insensitive match,
                        // so an exact match is preferred and a match differing only in case is
                        // used otherwise.
                        newMenu = FindPopWithName(newName);
                        if (newMenu == null) {
                            foreach (PopMenu pm in List) {
                                if (Util.IsEqualNoCase(pm.Name, newName)) {
                                    newMenu = pm;
                                    break;
                                }
                            }
                        }
                        if (newMenu == null)
                            throw new ArgumentNullException();
                        newMenu.Replace(sourceMenu);
                        break;

                    case ContainerCloneAction.Check:
                        throw new DuplicateContainerException();
                }
            }

            // If the menu has any aliases that conflict with pre-existing menus,
            // remove them.  To do this, we first make a copy of the aliases array.
            string[] theAliases = new String[newMenu.Aliases.Count];
            // The aliases are copied out and cleared before the loop, so FindPopWithAlias does not
            // match the new menu's own aliases while the loop rebuilds them.
            newMenu.Aliases.CopyTo(theAliases, 0);
            newMenu.Aliases.Clear();

            // A conflicting alias not starting with "POP" is dropped rather than renumbered, which
            // is why the top-level check below may need to supply one.
            foreach (string anAlias in theAliases) {
                if (FindPopWithAlias(anAlias) != null) {
                    // The alias is already in use by some other menu.  Reassign only if it starts with the magic string "POP".
                    if (anAlias.ToUpper().StartsWith("POP")) {
                        // The source's IsShortcut flag picks the context range (504 and up) or the
                        // pull-down range (1 to 499).
                        newMenu.Aliases.Add(NextAlias(sourceMenu.IsShortcut));
                    }
                }
                else {
                  newMenu.Aliases.Add(anAlias);
                }
            }

            // If the menu-bar element no longer has any aliases, give it one.
            if (sourceMenu.TopLevelMenu && newMenu.Aliases.Count == 0) {
                newMenu.Aliases.Add(NextAlias(false));
            }

            // Clone the entire collection of PopMenuItems underneath the source menu
            foreach (PopMenuItemBase popMenuItem in sourceMenu.PopMenuItems)
                newMenu.PopMenuItems.Clone(popMenuItem, null);

            // Mark the cloned menu as modified
            if (newMenu != null)
                newMenu.SetIsModified();

            return newMenu;
        }

        /// <summary>
        /// The base collection is processed before each menu, so menus can rely on the base state
        /// being ready.
        /// </summary>
        internal override void PostProcessCollection(MenuGroup owner) {
            base.PostProcessCollection(owner);
            foreach (PopMenu popMenu in List)
                popMenu.PostProcess(owner);
        }

    }

    /// <summary>
    /// Entries are workspace references to menus, identified by menu group plus element ID and not
    /// by object identity.
    /// </summary>
    [XmlType("popmenu-collection", AnonymousType=true), CLSCompliant(false)]
    public class WorkspacePopMenuCollection : CustomizationCollection {
        [XmlIgnore]
        new public Workspace Owner {
            get {
                return (Workspace)base.Owner;
            }
            set {
                base.Owner = value;
            }
        }

        internal WorkspacePopMenuCollection() : base(null) {
        }

        internal WorkspacePopMenuCollection(Workspace par) : base(par) {
        }

        /// <summary>
        /// Both the group and the ID must match case-insensitively, and the first match in list
        /// order is returned.
        /// </summary>
        public WorkspacePopMenu FindWorkspacePopMenu(string popMenuElementId, string MenuGroup) {
            foreach (WorkspacePopMenu wsPopmenu in List) {
                if (Util.IsEqualNoCase(wsPopmenu.MenuGroup, MenuGroup) && Util.IsEqualNoCase(wsPopmenu.PopMenuID, popMenuElementId)) {
                    return wsPopmenu;
                }
            }
            return null;
        }

        /// <summary>
        /// The cast throws if the owner passed in is not a Workspace.
        /// </summary>
        internal override void PostProcessCollection(CustomizationElement ws) {
            base.PostProcessCollection((Workspace)ws);
            foreach (WorkspacePopMenu popMenu in List) {
                popMenu.PostProcess(ws);
            }
        }

        /// <summary>
        /// Rejects any element that is not a WorkspacePopMenu, whether it arrives through Add,
        /// Insert or the indexer.
        /// </summary>
        protected override void OnValidate(object value) {
            base.OnValidate (value);
            if (! (value is WorkspacePopMenu))
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
        }

        #region New indexer methods

        /// <summary>
        /// Adds a new WorkspacePopMenu to this collection 
        /// </summary>
        /// <param name="workspacePopMenu">The WorkspacePopMenu object to be inserted</param>
        public void Add (WorkspacePopMenu workspacePopMenu) {
            if (CustomizationSection.IsParsing || !Contains(workspacePopMenu)) {
                // OnInsert is called before adding, at the position the element is about to take.
                OnInsert(List.Count, workspacePopMenu);
                List.Add(workspacePopMenu);
            }
        }

        /// <summary>
        /// Removes a WorkspacePopMenu at the given index
        /// </summary>
        /// <param name="index">Index of the WorkspacePopMenu to be removed</param>
        public void Remove (int index) {
            List.RemoveAt(index);
        }

        /// <summary>
        /// Removes the given WorkspacePopMenu
        /// </summary>
        /// <param name="workspacePopMenu">WorkspacePopMenu to be removed</param>
        public void Remove (WorkspacePopMenu workspacePopMenu) {
            if (List.Contains(workspacePopMenu)) {
                List.Remove(workspacePopMenu);
            }
        }

        /// <summary>
        /// Returns the WorkspacePopMenu at the given index
        /// </summary>
        public WorkspacePopMenu this[int index] {
            get {
                return ((WorkspacePopMenu)(List[index]));
            }
            set {
                List[index] = value;
            }
        }

        /// <summary>
        /// Inserts a WorkspacePopMenu at the given index
        /// </summary>
        /// <param name="index"></param>
        /// <param name="element"></param>
        public void Insert (int index, WorkspacePopMenu element) {
            List.Insert(index, element);
        }

        /// <summary>
        /// Provides the index of the given WorkspacePopMenu
        /// </summary>
        /// <param name="element">WorkspacePopMenu whose index is to be returned</param>
        /// <returns>The index of the given WorkspacePopMenu</returns>
        public int IndexOf (WorkspacePopMenu element) {
            return List.IndexOf(element);
        }

        /// <summary>
        /// Checks if the collection contains the given WorkspacePopMenu
        /// </summary>
        /// <param name="element">The WorkspacePopMenu to be checked for presence</param>
        /// <returns><b>True</b> if the WorkspacePopMenu is present, false otherwise</returns>
        public bool Contains (WorkspacePopMenu element) {
            return List.Contains(element);
        }

        /// <summary>
        /// Copies the entire WorkspacePopMenu collection to the given Array
        /// </summary>
        /// <param name="array">The array to which the collection has to be copied</param>
        /// <param name="index">The index from which the copy should start</param>
        public void CopyTo(WorkspacePopMenu[] array, int index) {
            List.CopyTo(array, index);
        }

        #endregion
    }
    
    /// <summary>
    /// This class acts as a collection of PopMenuItems
    /// Implements CustomizationCollection
    /// </summary>
    [CLSCompliant(false)]
    public class PopMenuItemCollection : CustomizationCollection {

        public PopMenuItemCollection(CustomizationElement owner) : base (owner) {
        }

        /// <summary>
        /// Only PopMenuItemBase instances are allowed, so the indexer's cast on read holds.
        /// </summary>
        protected override void OnValidate(object value) {
            base.OnValidate (value);
            if (! (value is PopMenuItemBase))
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
        }	

        #region New indexer methods

        /// <summary>
        /// Added new PopMenuItem to the collection
        /// </summary>
        /// <param name="popMenuItem">The PopMenuItem to be added</param>
        public void Add(PopMenuItemBase popMenuItem) {
            if (CustomizationSection.IsParsing || !Contains(popMenuItem)) {
                OnInsert(List.Count, popMenuItem);
                List.Add(popMenuItem);
            }
        }

        /// <summary>
        /// Removes a PopMenuItem at the given index
        /// </summary>
        /// <param name="index">Index of the PopMenu to be removed</param>
        public void Remove(int index) {
            List.RemoveAt(index);
        }

        /// <summary>
        /// Removes the given PopMenuItem
        /// </summary>
        /// <param name="element">PopMenuItem to be removed</param>
        public void Remove(PopMenuItemBase element) {
            if (List.Contains(element)) {
                List.Remove(element);
            }
        }

        /// <summary>
        /// Returns the PopMenuItem at the given index
        /// </summary>
        public PopMenuItemBase this[int index] {
            get {
                return ((PopMenuItemBase) (List[index]));
            }
            set {
                List[index] = value;
            }
        }

        /// <summary>
        /// Inserts a PopMenuItem at the given index
        /// </summary>
        /// <param name="index"></param>
        /// <param name="element"></param>
        public void Insert(int index, PopMenuItemBase element) {
            List.Insert(index, element);
        }

        /// <summary>
        /// Replaces an existing PopMenuItem with a new PopMenuItem
        /// </summary>
        /// <param name="existElement">PopMenuItem to be replaced</param>
        /// <param name="newElement">New PopMenuItem that has to be placed</param>
        public void Replace(PopMenuItemBase existElement, PopMenuItemBase newElement) {
            // Does nothing if existElement is not in this collection. Otherwise it changes
            // existElement in place and does not swap entries, so newElement itself is never
            // stored.
            int index = IndexOf(existElement);
            if (index > -1) {
                existElement.Replace(newElement);
            }
        }

        /// <summary>
        /// Provides the index of the given PopMenuItem
        /// </summary>
        /// <param name="element">PopMenuItem whose index is to be returned</param>
        /// <returns>The index of the given PopMenuItem</returns>
        public int IndexOf(PopMenuItemBase element) {
            return List.IndexOf(element);
        }

        /// <summary>
        /// Checks if the collection contains the given PopMenuItem
        /// </summary>
        /// <param name="element">The PopMenuItem to be checked for presence</param>
        /// <returns><b>True</b> if the PopMenuItem is present, false otherwise</returns>
        public bool Contains(PopMenuItemBase element) {
            return List.Contains(element);
        }

        /// <summary>
        /// Copies the entire PopMenuItem collection to the given Array
        /// </summary>
        /// <param name="array">The array to which the collection has to be copied</param>
        /// <param name="index">The index from which the copy should start</param>
        public void CopyTo(PopMenuItemBase[] array, int index) {
            List.CopyTo(array, index);
        }

        #endregion

        /// <summary>
        /// Clone a PopMenuItem by adding a copy of it (with the same properties) before the given PopMenuItem
        /// </summary>
        /// <param name="sourceMenuItem">PopMenuItem to be cloned</param>
        /// <param name="insertBefore">The PopMenuItem before which the cloned PopMenuItem has to be placed.</param>
        public PopMenuItemBase Clone(PopMenuItemBase sourceMenuItem, PopMenuItemBase insertBefore) {
            int index = -1;
            PopMenuItemBase popMenuItem = null;
            if (insertBefore != null)
                index = IndexOf(insertBefore);

            // Plain items are copied directly. For a menu reference the referenced menu is
            // deep-copied into the owning group with Rename, so the new reference points to a
            // separately named copy.
            if (sourceMenuItem is PopMenuItem) {
                // The owner must be a PopMenu or this cast throws.
                popMenuItem = new PopMenuItem((PopMenuItem) sourceMenuItem, (PopMenu) (Owner), index);
            }
            else if (sourceMenuItem is PopMenuRef) {
                ContainerCloneAction action = ContainerCloneAction.Rename;
                PopMenuRef source = (PopMenuRef)sourceMenuItem;
                PopMenu sourceMenu = source.CustomizationSection.getPopMenu(source.MenuReference);
                // A dangling menu reference yields null and no modification notice.
                if (sourceMenu == null)
                    return null;

                // The clone always goes to the end of the group's menu list, whatever index the
                // item itself gets.
                PopMenu newMenu = Owner.CustomizationSection.MenuGroup.PopMenus.Clone(sourceMenu, null, ref action);
                popMenuItem = new PopMenuRef(newMenu, (PopMenu)Owner, index);
            }

            // Only a created item marks the collection modified. An unknown item subtype returns
            // null silently.
            if (popMenuItem != null)
                OnModified();

            return popMenuItem;
        }
    }
}
