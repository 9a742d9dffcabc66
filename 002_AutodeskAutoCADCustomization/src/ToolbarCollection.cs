using System;
using System.Collections.Generic;
using System.Text;
using System.Xml.Serialization;
using System.Collections.Specialized;
using System.Windows;
using System.Windows.Controls;

namespace Autodesk.AutoCAD.Customization {
    /// <summary>
    /// This class acts as a collection of Toolbars
    /// </summary>
    [XmlType("toolbar-collection", AnonymousType=true), CLSCompliant(false)]
    public class ToolbarCollection : MenuGroupItemsCollection {

        internal ToolbarCollection() : base(null) {
        }

        internal ToolbarCollection(MenuGroup owner) : base (owner) {
        }

        /// <summary>
        /// Adds a new Toolbar to the collection
        /// </summary>
        /// <param name="toolbar">Toolbar object to be added </param>
        /// <param name="obj">The object before which the given toolbar has to be added</param>
        /// <returns>True if the Toolbar has been successfully added, false otherwise</returns>
        public bool AddToolbar(Toolbar toolbar, object obj) {
            // An object that is missing or not present leaves the index at -1, so the toolbar is
            // appended.
            int index = -1;
            if (obj != null)
                index = List.IndexOf(obj);

            if (obj != null && index != -1)
                List.Insert(index, toolbar);
            else
                List.Add(toolbar);

            return true;
        }

        /// <summary>
        /// Checks if the given name is already used
        /// </summary>
        /// <param name="toolbarName">Name to be checked</param>
        /// <returns>False if the name is already used, true if it is free</returns>
        public bool IsNameFree(string toolbarName) {
            // A null name counts as taken, so a null-named toolbar never looks free.
            if (toolbarName == null) {
                return false;
            }
            foreach (Toolbar toolbar in List) {
                if (toolbar.Name != null && Util.IsEqualNoCase(toolbar.Name, toolbarName)) {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Finds a Toolbar with the given name
        /// </summary>
        /// <param name="toolbarName">Name of the Toolbar to be searched</param>
        /// <returns>The matching Toolbar, null if there are no matches</returns>
        public Toolbar FindToolbarWithName(string toolbarName) {
            if (toolbarName == null) {
                return null;
            }
            foreach (Toolbar toolbar in List) {
                if (toolbar.Name != null && Util.IsEqualNoCase(toolbar.Name, toolbarName)) {
                    return toolbar;
                }
            }
            return null;
        }

        /// <summary>
        /// Finds a Toolbar with a matching alias
        /// </summary>
        /// <param name="toolbarAlias">The alias to be matched</param>
        /// <returns>The toolbar with a matching alias, null if no matches are obtained</returns>
        public Toolbar FindToolbarWithAlias(string toolbarAlias) {
            if (toolbarAlias == null)
                return null;

            // A dotted alias beginning with "<MenuGroupName>." has that prefix plus the dot removed
            // before matching; any other alias is matched as given.
            if (toolbarAlias.Contains(".")) {
                string groupPrefix = this.Owner.CustomizationSection.MenuGroupName + ".";
                if (toolbarAlias.StartsWith(groupPrefix, StringComparison.InvariantCultureIgnoreCase))
                    toolbarAlias = toolbarAlias.Substring(groupPrefix.Length);
            }

            foreach (Toolbar tb in List) {
                foreach (string alias in tb.Aliases) {
                    if (Util.IsEqualNoCase(alias, toolbarAlias))
                        return tb;
                }
            }

            return null;
        }

        internal override void PostProcessCollection(MenuGroup owner) {
            base.PostProcessCollection(owner);
            foreach (Toolbar toolbar in List)
                toolbar.PostProcess(owner);
        }

        #region New indexer methods

        /// <summary>
        /// Adds a new Toolbar to this collection 
        /// </summary>
        /// <param name="toolbar">The Toolbar object to be inserted</param>
        public void Add (Toolbar toolbar) {
            if (CustomizationSection.IsParsing || !Contains(toolbar)) {
                List.Add(toolbar);
            }
        }

        /// <summary>
        /// Removes a Toolbar at the given index
        /// </summary>
        /// <param name="index">Index of the Toolbar to be removed</param>
        public void Remove (int index) {
            List.RemoveAt(index);
        }

        /// <summary>
        /// Removes the given Toolbar
        /// </summary>
        /// <param name="toolbar">Toolbar to be removed</param>
        public void Remove (Toolbar toolbar) {
            if (List.Contains(toolbar)) {
                List.Remove(toolbar);
            }
        }

        /// <summary>
        /// Returns the Toolbar at the given index
        /// </summary>
        public Toolbar this[int index] {
            get {
                return ((Toolbar)(List[index]));
            }
            set {
                List[index] = value;
            }
        }

        /// <summary>
        /// Inserts a Toolbar at the given index
        /// </summary>
        /// <param name="index"></param>
        /// <param name="value"></param>
        public void Insert (int index, Toolbar value) {
            List.Insert(index, value);
        }

        /// <summary>
        /// Provides the index of the given Toolbar
        /// </summary>
        /// <param name="value">Toolbar whose index is to be returned</param>
        /// <returns>The index of the given Toolbar</returns>
        public int IndexOf (Toolbar value) {
            return List.IndexOf(value);
        }

        /// <summary>
        /// Checks if the collection contains the given Toolbar
        /// </summary>
        /// <param name="value">The Toolbar to be checked for presence</param>
        /// <returns><b>True</b> if the Toolbar is present, false otherwise</returns>
        public bool Contains (Toolbar value) {
            return List.Contains(value);
        }

        /// <summary>
        /// Copies the entire Toolbar collection to the given Array
        /// </summary>
        /// <param name="array">The array to which the collection has to be copied</param>
        /// <param name="index">The index from which the copy should start</param>
        public void CopyTo(Toolbar[] array, int index) {
            List.CopyTo(array, index);
        }

        #endregion

        /// <summary>
        /// Accepts either a Toolbar or a PopMenu source, and a menu is converted into a toolbar.
        /// The order matters only because the two casts cannot both succeed.
        /// </summary>
        public override CustomizationElement Clone (CustomizationElement sourceElement, CustomizationElement insertBeforeElement, ref ContainerCloneAction action) {
            Toolbar source = sourceElement as Toolbar;
            PopMenu popSource = sourceElement as PopMenu;
            Toolbar insertBefore = insertBeforeElement as Toolbar;

            if (source != null)
                return Clone(source, insertBefore, ref action);

            if (popSource != null)
                return CloneFromPopmenu(popSource, insertBefore, ref action);

            throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
        }

        private Toolbar CloneFromPopmenu(PopMenu sourceMenu, Toolbar insertBefore, ref ContainerCloneAction action) {
            int index = -1;
            if (insertBefore != null) {
                index = IndexOf(insertBefore);
            }
            Toolbar newToolbar = null;

            // WPF menus do not have unique names...Toolbars do.                                  
            bool nameIsFree = !IsNameFree(sourceMenu.DisplayName);         
            if (nameIsFree) {
                if (action == ContainerCloneAction.Check)
                    throw new DuplicateContainerException(null);
                if (action == ContainerCloneAction.Replace) {
                    // Replace clears the existing toolbar's buttons and rebuilds them from the
                    // menu items, copying each item's macro.
                    Toolbar replacedToolbar = FindToolbarWithName(sourceMenu.DisplayName);
                    // remove all of the old buttons from the toolbar                      
                    replacedToolbar.ToolbarItems.Clear();
                    foreach (PopMenuItemBase item in sourceMenu.PopMenuItems) {
                        PopMenuItem sourceItem = item as PopMenuItem;
                        if (sourceItem != null) {
                            // Creating a button with its toolbar as owner appears to attach it,
                            // since the result is never added explicitly. Separators still produce
                            // an empty button.
                            ToolbarButton tempButton = new ToolbarButton(replacedToolbar);
                            if (tempButton != null && !sourceItem.IsSeparator) { 
                                MenuMacro tempMacro = tempButton.CustomizationSection.CloneMenuMacro(sourceItem.MenuMacroReference, false);
                                tempButton.MacroID = tempMacro.ElementID;
                                tempButton.Name = sourceItem.DisplayName;
                            }
                        }
                    }
                    return replacedToolbar;                                                                                                                      
                }                                                                              
            }
            
                // Reached when there is no conflict or the action is Rename. The alias is the
                // trimmed name with spaces turned into underscores, so "My Menu" gives "My_Menu".
                string newName = sourceMenu.DisplayName;
                string newAlias = newName.Trim().Replace(" ", "_");
              
                    int i = 0;
                    // The first retry skips the plain "<CopyOf>Name" and jumps straight to
                    // "<CopyOf>Name1".
                    while (!IsNameFree(newName) || FindToolbarWithAlias(newAlias) != null) {
                        i++;
                        newName = LocalAPIResources.GetString("CSTW_CopyOf") + sourceMenu.DisplayName.ToString() + i.ToString();
                        newAlias = newName.Trim();
                        newAlias = newAlias.Replace(" ", "_");                      
                    }
                    
                    newToolbar = new Toolbar(newName, Owner, index);                    
                    newToolbar.Aliases.Add(newAlias);                     
                    
                // Clone the menu items from PopMenuItemCollection into each toolbar
                    foreach (PopMenuItemBase item in sourceMenu.PopMenuItems) {
                        PopMenuItem sourceItem = item as PopMenuItem;
                        if (sourceItem != null) {
                            ToolbarButton tempButton = new ToolbarButton(newToolbar);
                            if (tempButton != null && !sourceItem.IsSeparator) { 
                                // Each button gets its own copied macro, as on the Replace path.
                                MenuMacro tempMacro = tempButton.CustomizationSection.CloneMenuMacro(sourceItem.MenuMacroReference, false);                            
                                tempButton.MacroID = tempMacro.ElementID;
                                tempButton.Name = sourceItem.DisplayName;
                            }
                        }
                    }                  
                                                                             
                newToolbar.SetIsModified();                                      
                                         
                
                return newToolbar;
           
        }
        
        public Toolbar Clone (Toolbar sourceToolbar, Toolbar insertBefore, ref ContainerCloneAction action) {
            int index = -1;
            if (insertBefore != null) {
                index = IndexOf(insertBefore);
            }
            Toolbar newToolbar = null;
            string conflictAlias = null;

            // Inverted as well: true means a conflict, found either by name or by one of the
            // source's aliases.
            bool nameIsFree = !IsNameFree(sourceToolbar.Name);
            if (!nameIsFree && sourceToolbar.Aliases.Count > 0) {
                foreach (string alias in sourceToolbar.Aliases){
                    // The alias loop runs only when the name is free, and it keeps the first
                    // toolbar found so that Replace targets it.
                    newToolbar = FindToolbarWithAlias(alias);
                    if (newToolbar != null) {
                        nameIsFree = true;
                        conflictAlias = alias;
                        break;
                    }
                }
            }   
            if (nameIsFree) {
                     if (action == ContainerCloneAction.Check)
                    throw new DuplicateContainerException(conflictAlias);

                // The first candidate is "<CopyOf>Name" and retries append 1, 2 and so on.
                // Inherited aliases already used in the collection are stripped before the new
                // alias is added.
                if (action == ContainerCloneAction.Rename) {
                    int i = 0;
                    string newName = LocalAPIResources.GetString("CSTW_CopyOf") + sourceToolbar.Name.ToString();
                    string newAlias = newName.Trim();
                    newAlias = newAlias.Replace(" ", "_");
                    while (!IsNameFree(newName) || FindToolbarWithAlias(newAlias) != null) {
                        i++;
                        newName = LocalAPIResources.GetString("CSTW_CopyOf") + sourceToolbar.Name.ToString() + i.ToString();
                        newAlias = newName.Trim();
                        newAlias = newAlias.Replace(" ", "_");
                    }
                    newToolbar = new Toolbar(sourceToolbar, Owner, index);
                    newToolbar.Name = newName;
                    stripDuplicateAliases(newToolbar.Aliases);
                    newToolbar.Aliases.Add(newAlias);                
                }

                else if (action == ContainerCloneAction.Replace) {
                    // With no alias conflict, the toolbar whose name conflicts is the one
                    // replaced.
                    if (newToolbar == null)
                        newToolbar = FindToolbarWithName(sourceToolbar.Name.ToString());

                    if (newToolbar != null)
                        newToolbar.Replace(sourceToolbar);
                }

            }
            else {
                // When there is no conflict the copy keeps the source's name and aliases
                // unchanged.
                newToolbar = new Toolbar(sourceToolbar, Owner, index);
            }           

            // Items are copied after every branch, so Replace appends the source items to the
            // existing toolbar. Under Check an exception was already thrown.
            foreach (object t in sourceToolbar.ToolbarItems) {
                if (t is ToolbarButton) {
                    ToolbarButton sourceTBButton = (ToolbarButton)t;
                    // Index -1 appends each copied item, so the source order is kept.
                    ToolbarButton newTBButton = new ToolbarButton(sourceTBButton, newToolbar, -1);
                }
                if (t is ToolbarFlyout) {
                    ToolbarFlyout sourceTBFlyout = (ToolbarFlyout)t;
                    ToolbarFlyout newTBFlyout = new ToolbarFlyout(sourceTBFlyout, newToolbar, -1);
                }
                if (t is ToolbarControl) {
                    ToolbarControl sourceTBControl = (ToolbarControl)t;
                    ToolbarControl newTBControl = new ToolbarControl(sourceTBControl, newToolbar, -1);
                }
            }
            if (newToolbar != null)
                newToolbar.SetIsModified();
            return newToolbar;
        }

        /// <summary>
        /// Returns all the aliases that are used by all the tool bars in the collection
        /// </summary>
        /// <returns>The collection of aliases used</returns>
        public StringCollection AllAliases {
            get {
                StringCollection arr = new StringCollection();
                foreach (Toolbar tb in List) {
                    foreach (string alias in tb.Aliases) {
                        if (!(arr.Contains(alias.ToUpper()))) {
                            arr.Add(alias.ToUpper());
                        }
                    }
                }
                return arr;
            }
        }

        private void stripDuplicateAliases(AliasCollection aliases) {
            if (aliases != null) {
                // Walks backwards so that removing an entry does not shift the indices still to be
                // checked.
                for (int i = (aliases.Count - 1); i >= 0; i--) {
                    if (FindToolbarWithAlias(aliases[i]) != null)
                        aliases.Remove(i);
                }
            }
        }
    }
}
