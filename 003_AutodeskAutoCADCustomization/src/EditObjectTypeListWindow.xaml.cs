/*
 * Runs the dialog that edits an ObjectTypeCollection through a check tree. Tree states are 0 for
 * unchecked, 1 for checked and 2 for partial. OnOK merges them into the collection in place: it
 * removes unchecked classes, creates or marks checked ones, and reconciles subtypes by GUID for
 * partial classes or checked classes with subtypes. It then sorts the collection, refreshes the
 * main tab and selects the first type it created. Cancel closes the window without changes, and
 * the constructor only stores the collection and arranges for the minimize and maximize boxes to
 * be removed once a window handle exists.
 */
using System;
using System.ComponentModel;
using System.Collections.Specialized;
using System.Windows;
using System.Windows.Forms;
using System.Windows.Forms.Integration;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Markup;
using System.Collections.Generic;
using Autodesk.AutoCAD.Internal.PropertyInspector;
using Cursor = System.Windows.Forms.Cursor;
using Cursors = System.Windows.Forms.Cursors;
using System.Runtime.InteropServices;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// Interaction logic for EditObjectTypeListWindow.xaml
    /// </summary>
    public partial class EditObjectTypeListWindow : System.Windows.Window
    {
        /// <summary>
        /// Provides the general-settings setup for new entity types and subtypes and the final
        /// sort.
        /// </summary>
        CustomizeUtils _customizationUtils = new CustomizeUtils();
        /// <summary>
        /// Edited in place: OnOK changes this caller-owned collection directly.
        /// </summary>
        ObjectTypeCollection _objectTypes;

        public EditObjectTypeListWindow(ObjectTypeCollection objectTypes)
        {
            // The WinForms wait cursor is shown while the tree loads.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
            InitializeComponent();
            _objectTypes = objectTypes;
            SourceInitialized += new EventHandler(EditObjectTypeListWindow_SourceInitialized);
        }
        void EditObjectTypeListWindow_SourceInitialized(object sender, EventArgs e)
        {
            // The native handle exists only from SourceInitialized on, so the style change cannot
            // happen in the constructor.
            var wih = new System.Windows.Interop.WindowInteropHelper(this);
            IntPtr l_Handle = wih.Handle;
            // Clears both box bits and adds none.
            Win32Util.ModifyStyle(l_Handle, Win32Util.WS_MINIMIZEBOX | Win32Util.WS_MAXIMIZEBOX, 0);
        }

        public void OnCheckAll(Object sender, RoutedEventArgs e)
        {
            // Only top-level entries change here; subtype states are not set by this code.
            foreach (UIObjectType ot in EditObjectTypeCollectionTree.UIObjectTypeTree.ObjectTypeList)
                ot.state = 1/*State.CHECKED*/;
        }

        public void OnUncheckAll(Object sender, RoutedEventArgs e)
        {
            foreach (UIObjectType ot in EditObjectTypeCollectionTree.UIObjectTypeTree.ObjectTypeList)
                ot.state = 0/*State.UNCHECKED*/;
        }

        public void OnOK(Object sender, RoutedEventArgs e)
        {
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
            ObjectType changedType = null;

            // Each top-level entry goes through three separate state checks, and more than one can
            // apply to the same entry.
            foreach (UIObjectType newOT in EditObjectTypeCollectionTree.UIObjectTypeTree.ObjectTypeList)
            {
                bool foundClass = false;
                if (_objectTypes != null)
                {
                    // Unchecked: the first type with the same ClassName is removed, and breaking
                    // right away keeps the removal from disturbing the ongoing enumeration.
                    if (newOT.state == 0/*State.UNCHECKED*/)
                    {
                        foreach (ObjectType oldOT in _objectTypes)
                        {
                            if (newOT.ClassName == oldOT.ClassName)
                            {
                                _objectTypes.Remove(oldOT);
                                break;
                            }
                        }
                    }
                    int subtypesCount = newOT.SubTypes.Count;
                    // Checked without subtypes: an existing type is marked checked; otherwise a
                    // new one is built.
                    if (newOT.state == 1 && subtypesCount == 0)
                    {
                        foreach (ObjectType oldOT in _objectTypes)
                        {
                            if (newOT.ClassName == oldOT.ClassName)
                            {
                                oldOT.state = 1;
                                foundClass = true;
                                break;
                            }
                        }
                        if (!foundClass)// the class does not exist, add it
                        {
                            ObjectType toAddObj = null;
                            // The last constructor argument is true only when the edited
                            // collection is the owner's rollover tooltip list.
                            if (_objectTypes.Owner.RolloverTooltipObjectTypes == _objectTypes)
                            {
                                toAddObj = new ObjectType(_objectTypes.Owner, newOT.ClassName, newOT.DisplayName, true);

                            }
                            else
                            {
                                toAddObj = new ObjectType(_objectTypes.Owner, newOT.ClassName, newOT.DisplayName, false);
                            }

                            toAddObj.IsEntityType = newOT.IsEntityType;
                            
                            // Entity types take the general settings, while non-entity types get
                            // their property list from InitializeNonEntityTypeProperties.
                            if (toAddObj.IsEntityType)
                            {
                                _customizationUtils.InitializeObjectTypeToGeneralSettings(toAddObj, _objectTypes);
                            }
                            else
                            {
                                InitializeNonEntityTypeProperties(toAddObj);

                            }
                            toAddObj.isEnabled = newOT.isEnabled;
                            // The first type created in this pass becomes the selection after
                            // refresh.
                            if (changedType == null)
                                changedType = toAddObj;
                        }
                    }
                    // Reset so the partial pass below tracks its own class match.
                    foundClass = false;
                    if ((newOT.state == 2 /*State.PARTIAL*/) ||
                        (newOT.state == 1 /*State.CHECKED*/ && subtypesCount > 0))
                    {
                        foreach (ObjectType oldOT in _objectTypes)
                        {
                            if (newOT.ClassName == oldOT.ClassName)
                            {
                                foundClass = true;
                                foreach (UIObjectSubType newOST in newOT.SubTypes)
                                {
                                    // Checked subtype: an existing one with the same GUID is
                                    // marked checked; otherwise a new one is created under this
                                    // class with general settings.
                                    if (newOST.state == 1) // CHECKED
                                    {
                                        bool foundSubtype = false;
                                        foreach (ObjectSubtype oldOST in oldOT.SubtypeList)
                                        {
                                            if (newOST.Guid == oldOST.GUID)
                                            {
                                                foundSubtype = true;
                                                ((ObjectType)oldOST).state = 1;
                                                break;
                                            }
                                        }
                                        if (!foundSubtype)// the subtype does not exist, add it
                                        {
                                            ObjectSubtype toAddOST = new ObjectSubtype(_objectTypes.Owner, newOST.ClassName, newOST.DisplayName, newOST.Guid, oldOT);
                                            ((ObjectType)toAddOST).state = 1;
                                            _customizationUtils.InitializeObjectTypeToGeneralSettings(toAddOST, _objectTypes);
                                            ((ObjectType)toAddOST).isEnabled = newOST.isEnabled;
                                            oldOT.SubtypeList.Add(toAddOST);
                                            if (changedType == null)
                                                changedType = toAddOST;
                                        }
                                    }
                                    // Unchecked subtype: the first one with the same GUID is
                                    // removed, with the same break-after-remove pattern.
                                    if (newOST.state == 0) // UNCHECKED
                                    {
                                        foreach (ObjectSubtype oldOST in oldOT.SubtypeList)
                                        {
                                            if (newOST.Guid == oldOST.GUID)
                                            {
                                                oldOT.SubtypeList.Remove(oldOST);
                                                break;
                                            }
                                        }
                                    }
                                }
                                // Only the first class with a matching name is reconciled.
                                break;
                            }
                        }
                        // No class exists yet: a new type is built holding only its checked
                        // subtypes.
                        if (!foundClass)// the class does not exist, add it
                        {
                            ObjectType toAddOT = null;
                            if (_objectTypes.Owner.RolloverTooltipObjectTypes == _objectTypes)
                                toAddOT = new ObjectType(_objectTypes.Owner, newOT.ClassName, newOT.DisplayName, true);
                            else
                                toAddOT = new ObjectType(_objectTypes.Owner, newOT.ClassName, newOT.DisplayName, false);
                            foreach (UIObjectSubType newOST in newOT.SubTypes)
                            {
                                if (newOST.state == 1)
                                {
                                    ObjectSubtype toAddOST = new ObjectSubtype(_objectTypes.Owner, newOST.ClassName, newOST.DisplayName, newOST.Guid, toAddOT);
                                    ((ObjectType)toAddOST).state = 1;
                                    _customizationUtils.InitializeObjectTypeToGeneralSettings(toAddOST, _objectTypes);
                                    ((ObjectType)toAddOST).isEnabled = newOST.isEnabled;
                                    toAddOT.SubtypeList.Add(toAddOST);
                                    if (changedType == null)
                                        changedType = toAddOST;
                                }
                            }
                        }
                    }
                }
            }

            // Sorting happens after all edits, so added types land in display-name order.
            _customizationUtils.SortByDisplayName(_objectTypes);
            Boolean isApplicationType = false;
            // Same rollover test as above, passed on so the main tab resets the matching kind of
            // list in every loaded file.
            if (_objectTypes.Owner.RolloverTooltipObjectTypes == _objectTypes)
                isApplicationType = true;

            MainForm.mainTab.resetAllLoadedCUIsObjectTypeList(isApplicationType);
            MainForm.mainTab.updateObjectTypeCollectionTreeForOverrides(_objectTypes);
            MainForm.mainTab.UpdateObjectTypesView();
            if (changedType != null)
                MainForm.mainTab.SetObjectTypeAsCurrentSelection(changedType);
            // Closes only after all views are refreshed.
            Close();
        }

        /// <summary>
        /// For a non-entity type, this rebuilds its properties from GetNonEntityObjectTypes. Each
        /// value list has a first string that is skipped, then name and GUID pairs: for example,
        /// [first, "Color", "G1", "Layer", "G2"] yields properties Color/G1 and Layer/G2. It
        /// returns true once the matching class has been processed and false otherwise.
        /// </summary>
        private Boolean InitializeNonEntityTypeProperties(ObjectType ot)
        {
            if (ot != null)
            {
                Boolean isApplicationType = false;
                if (_objectTypes.Owner.RolloverTooltipObjectTypes == _objectTypes)
                    isApplicationType = true;
                Dictionary<String, StringCollection> r_objectTypesDictionary = ObjectPropertyManagerProperties.GetNonEntityObjectTypes(isApplicationType);
                if (r_objectTypesDictionary.Count > 0)
                {
                    foreach (KeyValuePair<String, StringCollection> p_ClassPair in r_objectTypesDictionary)
                    {
                        string p_ObjectClassName = p_ClassPair.Key;

                        StringCollection p_propertiesCollection = p_ClassPair.Value;

                        StringEnumerator p_Enumerator = p_propertiesCollection.GetEnumerator();

                        // An empty list triggers an assert and ends the whole scan, which then
                        // returns false.
                        if (p_Enumerator.MoveNext() == false)
                        {
                            Autodesk.AutoCAD.Internal.DebugUtil.Assert(false);
                            break;
                        }

                        // Class names are compared ordinally with exact case.
                        if (p_ObjectClassName != null && p_ObjectClassName.CompareTo(ot.ClassName) == 0)
                        {
                            while (p_Enumerator.MoveNext())
                            {
                                string p_mgdPropertyName = p_Enumerator.Current;
                                // A name without a following GUID asserts and returns false, and
                                // properties added before it stay.
                                if (p_Enumerator.MoveNext() == false)
                                {
                                    Autodesk.AutoCAD.Internal.DebugUtil.Assert(false);
                                    return false;
                                }
                                string propGUIDstring = p_Enumerator.Current;
                                bool propFound = false;
                                ObjectPropertyBase oldProp = ot.PropCollection.FindWithGUID(propGUIDstring);
                                // A property with the same GUID is replaced, and its replacement
                                // starts checked; new properties keep their default state.
                                if (oldProp != null)
                                {
                                    ot.PropCollection.Remove(oldProp);
                                    propFound = true;
                                }
                                ObjectProperty newProp = new ObjectProperty(ot, p_mgdPropertyName);
                                newProp.guid = propGUIDstring;
                                newProp.compareByGuid = true;
                                if (propFound)
                                {
                                    newProp.state = 1;
                                }
                                ot.PropCollection.Add(newProp);
                            }
                            if (ot.PropCollection != null)
                                return true;
                        }
                    }
                }
            }

            return false;
        }


        /// <summary>
        /// Closes without touching the collection.
        /// </summary>
        public void OnCancel(Object sender, RoutedEventArgs e) // CANCEL
        {
            Close();
        }
    }
}
