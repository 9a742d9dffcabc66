using System;
using System.Collections.Generic;
using System.Text;
using System.Xml.Serialization;
using System.Windows;
using System.Windows.Controls;

namespace Autodesk.AutoCAD.Customization {
    /// <summary>
    /// This class acts as a collection of Toolbars
    /// </summary>
    [XmlType("toolbar-collection", AnonymousType=true), CLSCompliant(false)]
    public class QuickAccessToolbarCollection : MenuGroupItemsCollection {

        internal QuickAccessToolbarCollection() : base(null) {
        }

        internal QuickAccessToolbarCollection(MenuGroup owner) : base(owner) {
        }

        /// <summary>
        /// Adds a new Toolbar to the collection
        /// </summary>
        /// <param name="qatToolbar">Toolbar object to be added </param>
        /// <param name="obj">The object before which the given toolbar has to be added</param>
        /// <returns>True if the Toolbar has been successfully added, false otherwise</returns>
        public bool AddQATToolbar(QuickAccessToolbar qatToolbar, object obj) {
            // A null or absent obj means append.
            int index = -1;
            if (obj != null)
                index = List.IndexOf(obj);

            if (obj != null && index != -1)
                List.Insert(index, qatToolbar);
            else
                List.Add(qatToolbar);

            return true;
        }

        internal override void PostProcessCollection(MenuGroup owner) {
            base.PostProcessCollection(owner);
            foreach (QuickAccessToolbar qatToolbar in List)
                qatToolbar.PostProcess(owner);
        }

        #region New indexer methods

        /// <summary>
        /// Adds a new Toolbar to this collection 
        /// </summary>
        /// <param name="qatToolbar">The Toolbar object to be inserted</param>
        public void Add(QuickAccessToolbar qatToolbar) {
            if (CustomizationSection.IsParsing || !Contains(qatToolbar)) {
                List.Add(qatToolbar);
            }
        }

        /// <summary>
        /// Removes a Toolbar at the given index
        /// </summary>
        /// <param name="index">Index of the Toolbar to be removed</param>
        public void Remove(int index) {
            List.RemoveAt(index);
        }

        /// <summary>
        /// Removes the given Toolbar
        /// </summary>
        /// <param name="qatToolbar">Toolbar to be removed</param>
        public void Remove(QuickAccessToolbar qatToolbar) {
            if (List.Contains(qatToolbar)) {
                List.Remove(qatToolbar);
            }
        }

        /// <summary>
        /// Returns the Toolbar at the given index
        /// </summary>
        public QuickAccessToolbar this[int index] {
            get {
                return ((QuickAccessToolbar)(List[index]));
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
        public void Insert(int index, QuickAccessToolbar value) {
            List.Insert(index, value);
        }

        /// <summary>
        /// Provides the index of the given Toolbar
        /// </summary>
        /// <param name="value">Toolbar whose index is to be returned</param>
        /// <returns>The index of the given Toolbar</returns>
        public int IndexOf(QuickAccessToolbar value) {
            return List.IndexOf(value);
        }

        /// <summary>
        /// Checks if the collection contains the given Toolbar
        /// </summary>
        /// <param name="value">The Toolbar to be checked for presence</param>
        /// <returns><b>True</b> if the Toolbar is present, false otherwise</returns>
        public bool Contains(QuickAccessToolbar value) {
            return List.Contains(value);
        }

        /// <summary>
        /// Copies the entire Toolbar collection to the given Array
        /// </summary>
        /// <param name="array">The array to which the collection has to be copied</param>
        /// <param name="index">The index from which the copy should start</param>
        public void CopyTo(QuickAccessToolbar[] array, int index) {
            List.CopyTo(array, index);
        }

        /// <summary>
        /// Checks if the given name is already used
        /// </summary>
        /// <param name="toolbarName">Name to be checked</param>
        /// <returns>False if the name is already used, true if it is free</returns>
        public bool IsNameFree(string toolbarName) {
            // A null name counts as taken.
            if (toolbarName == null) {
                return false;
            }
            foreach (QuickAccessToolbar qatToolbar in List) {
                if (qatToolbar.Name != null && Util.IsEqualNoCase(qatToolbar.Name, toolbarName)) {
                    return false;
                }
            }
            return true;
        }
 
        /// <summary>
        /// Finds a Toolbar with a matching alias
        /// </summary>
        /// <param name="toolbarAlias">The alias to be matched</param>
        /// <returns>The toolbar with a matching alias, null if no matches are obtained</returns>
        public QuickAccessToolbar FindToolbarWithAlias(string toolbarAlias) {
            if (toolbarAlias == null) {
                return null;
            }

            // Prefix handling is the same as for toolbars: "<group>.<alias>" has the group and the
            // dot removed; any other alias is matched as given.
            if (toolbarAlias.Contains(".")) {
                string groupPrefix = this.Owner.CustomizationSection.MenuGroupName + ".";
                if (toolbarAlias.StartsWith(groupPrefix, StringComparison.InvariantCultureIgnoreCase)) {
                    toolbarAlias = toolbarAlias.Substring(groupPrefix.Length);
                }
            }

            foreach (QuickAccessToolbar tb in List) {
                foreach (string alias in tb.Aliases) {
                    if (Util.IsEqualNoCase(alias, toolbarAlias)) {
                        return tb;
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Finds a Toolbar with the given name
        /// </summary>
        /// <param name="toolbarName">Name of the Toolbar to be searched</param>
        /// <returns>The matching Toolbar, null if there are no matches</returns>
        public QuickAccessToolbar FindToolbarWithName(string toolbarName) {
            if (toolbarName == null) {
                return null;
            }
            foreach (QuickAccessToolbar qatToolbar in List) {
                if (qatToolbar.Name != null && Util.IsEqualNoCase(qatToolbar.Name, toolbarName)) {
                    return qatToolbar;
                }
            }
            return null;
        }

        /// <summary>
        /// Clones the given QAT Toolbar and appends the cloned toolbar at the given location in the QAT Toolbar collection
        /// </summary>
        /// <param name="source">QAT Toolbar to be cloned</param>
        /// <param name="insertBefore">QAT Toolbar before which the cloned toolbar should be inserted.
        /// If you want the cloned toolbar to be appended to the end of the Toolbar collection, pass --null-- as insertBefore parameter</param>
        /// <returns>The cloned QAT Toolbar in the given position</returns>
        public QuickAccessToolbar Clone(QuickAccessToolbar source, QuickAccessToolbar insertBefore) {
            // This overload copies without any name or alias conflict handling.
            int index = -1;
            if (insertBefore != null) {
                index = IndexOf(insertBefore);
            }

            QuickAccessToolbar qatToolbar = new QuickAccessToolbar(source, Owner, index);

            return qatToolbar;
        }

        #endregion

        /// <summary>
        /// Only a QuickAccessToolbar source is accepted, and a wrongly typed insertBefore leads to
        /// an append.
        /// </summary>
        public override CustomizationElement Clone(CustomizationElement source, CustomizationElement insertBefore, ref ContainerCloneAction action) {
            QuickAccessToolbar toolbarSource = source as QuickAccessToolbar;
            QuickAccessToolbar toolbarBefore = insertBefore as QuickAccessToolbar;

            if (toolbarSource == null)
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            return CloneQuickAccessToolbar(toolbarSource, toolbarBefore, ref action);
        }


        public QuickAccessToolbar CloneQuickAccessToolbar(QuickAccessToolbar source, QuickAccessToolbar insertBefore, ref ContainerCloneAction action) {
            int index = -1;
            if (insertBefore != null) {
                index = IndexOf(insertBefore);
            }

            QuickAccessToolbar newToolbar = null;
            string conflictAlias = null;

            string strName = string.Empty; // whatever... just a string to hold the toolbar name - might be generated or else it has a name

            // An unnamed source is given a name generated from the owning group, so the conflict
            // tests always see a non-null name.
            if (string.IsNullOrEmpty(source.Name)) {
                strName = QuickAccessToolbar.GenerateUniqueName(this.Owner);
            }
            else {
                strName = source.Name;
            }

            // Inverted: true means the name or one of the aliases is already in use.
            bool nameIsFree = !IsNameFree(strName);

            if (!nameIsFree && source.Aliases.Count > 0) {
                foreach (string alias in source.Aliases) {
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

                if (action == ContainerCloneAction.Rename) {
                    int i = 0;
                    string newName = LocalAPIResources.GetString("CSTW_CopyOf") + strName;
                    string newAlias = newName.Trim();
                    newAlias = newAlias.Replace(" ", "_");

                    // Unlike toolbars, retries put a space before the number, as in "<CopyOf>Name
                    // 1", so the alias becomes "<CopyOf>Name_1".
                    while (!IsNameFree(newName) || FindToolbarWithAlias(newAlias) != null) {
                        i++;
                        newName = LocalAPIResources.GetString("CSTW_CopyOf") + strName + " " + i.ToString();
                        newAlias = newName.Trim();
                        newAlias = newAlias.Replace(" ", "_");
                    }

                    newToolbar = new QuickAccessToolbar(source, Owner, index);
                    newToolbar.Name = newName;
                    stripDuplicateAliases(newToolbar.Aliases);
                    newToolbar.Aliases.Add(newAlias);
                }

                else if (action == ContainerCloneAction.Replace) {
                    // This is used in the following scenario:
                    // iterated the QAT menus
                    // there are some stock QAT menus that will be skipped
                    // both on the import and export
                    // if I have a QAT menu that has the same name with one of these stock QAT
                    // I will attempt to replace the one in the source menu with the one in the destination
                    // obviously that will fail, because the stock menus don't get updated neither
                    // can they be created again.
                    // that's why we do the tweak here
                    if (newToolbar == null)
                        newToolbar = FindToolbarWithName(strName);

                    if (newToolbar != null) {
                        newToolbar.Replace(source);
                        // Replace is followed by CopyFrom, so the existing QAT also takes on the
                        // source's contents after the replace.
                        newToolbar.CopyFrom(source);
                    }
                }
            }
            else {
                // The generated name is applied when the source had none.
                newToolbar = new QuickAccessToolbar(source, Owner, index);
                if (newToolbar.Name != strName) {
                    newToolbar.Name = strName;
                }
            }
            if (newToolbar != null) {
                newToolbar.SetIsModified();
            }
            return newToolbar;
        }

        private void stripDuplicateAliases(AliasCollection aliases) {
            if (aliases != null) {
                // Walks backwards so that removals do not skip entries.
                for (int i = (aliases.Count - 1); i >= 0; i--) {
                    if (FindToolbarWithAlias(aliases[i]) != null)
                        aliases.Remove(i);
                }
            }
        }
    }
}
