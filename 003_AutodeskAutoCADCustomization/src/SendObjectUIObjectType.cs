using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Text;
using System.Collections;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// This class represents a AutoCAD ObjectInspector category within the
    /// object specific Tooltips dialog user interface. This class inherits from
    /// the INotifyPropertyChanged interface, which, along with the ObjectTypeEnumerableAdapter
    /// class implements the WPF data binding to the interface
    /// </summary>
    public class UIObjectType : INotifyPropertyChanged
    {
        /// <summary>
        /// Category's CUI file classname
        /// Maps to classname property within CUI
        /// </summary>
        private string _className;

        /// <summary>
        /// Category's display name
        /// Maps to localname property within CUI
        /// </summary>
        private string _displayName;

        /// <summary>
        /// Indicates whether category represents an entity type or non entity type
        /// </summary>
        private bool _bIsEntityType;

        /// <summary>
        /// Stores isEnabled property value
        /// </summary>
        private bool _bEnabled;

        /// <summary>
        /// Indictates state of category (enabled, disabled or hybrid i.e. some subcategories enabled 
        /// and some disabled)
        /// </summary>
        private int _state;

        /// <summary>
        /// Collection of subclasses corresponding to CUI ObjectSubtype items
        /// </summary>
        private List<UIObjectSubType> _subTypeList;

        /// <summary>
        /// indicates whether object represents a subtype or not
        /// </summary>
        private bool _bIsSubType;

        /// <summary>
        /// Constructor for UIObjectType class
        /// </summary>
        internal UIObjectType()
        {
            // Every constructor starts with an empty SubTypes list, IsEntityType true and
            // isEnabled true. Only the int overload stores a state; the others leave _state at the
            // int default of 0 until the state setter runs.
            this._bIsSubType = false;
            this._bEnabled = true;
            this._subTypeList = new List<UIObjectSubType>();
            this._bIsEntityType = true;
        }

        /// <summary>
        /// This constructor for UIObjectType class initializes the class name, display name and 
        /// category attrivutes from the passed in parameters and sets the state to ENABLED.
        /// </summary>
        /// <param name="className">category's CUI classname</param>
        /// <param name="displayName">category's CUI local name</param>
        public UIObjectType(string className, string displayName)
        {
            this._className = className;
            this._displayName = displayName;
            this._bIsSubType = false;
            this._bEnabled = true;
            this._subTypeList = new List<UIObjectSubType>();
            this._bIsEntityType = true;
        }

        /// <summary>
        /// This constructor for UIObjectType class initializes the class name, display name and 
        /// category attrivutes from the passed in parameters.
        /// </summary>
        /// <param name="className">category's CUI classname</param>
        /// <param name="displayName">category's CUI local name</param>
        /// <param name="state">Tooltip display state of the category ENABLED/DISABLED.</param>
        public UIObjectType(string className, string displayName, int state)
        {
            this._className = className;
            this._displayName = displayName;
            this._state = state;
            this._bIsSubType = false;
            this._bEnabled = true;
            this._subTypeList = new List<UIObjectSubType>();
            this._bIsEntityType = true;
        }

        /// <summary>
        /// Constructor for UIObjectType which also sets whether the object represents a subtype or not
        /// </summary>
        /// <param name="className">category's CUI classname</param>
        /// <param name="displayName">category's CUI local name</param>
        /// <param name="bIsSubType">boolean indicating whether suntype or not</param>
        public UIObjectType(string className, string displayName, bool bIsSubType)
        {
            this._className = className;
            this._displayName = displayName;
            // When true, the state setter casts this object to UIObjectSubType and notifies its
            // ParentUIObjectType. UIObjectSubType passes true through this constructor.
            this._bIsSubType = bIsSubType;
            this._bEnabled = true;
            this._subTypeList = new List<UIObjectSubType>();
            this._bIsEntityType = true;
        }

        /// <summary>
        /// This auto property maps to the classname property within CUI
        /// </summary>
        public string ClassName
        {
            get
            {
                return this._className;
            }
        }

        /// <summary>
        /// This auto property maps to the localname property within CUI
        /// </summary>
        public string DisplayName
        {
            get
            {
                return this._displayName;
            }
        }

        /// <summary>
        /// Gets or sets whether category represents an entity type or non entity type
        /// </summary>
        public bool IsEntityType
        {
            get
            {
                return this._bIsEntityType;
            }
            set
            {
                this._bIsEntityType = value;
            }
        }

        /// <summary>
        /// Gets or sets the Enabled state of the category
        /// </summary>
        public bool isEnabled
        {
            get
            {
                return this._bEnabled;
            }
            set
            {
                // This is independent of state: setting one never changes the other.
                this._bEnabled = value;
            }
        }

        /// <summary>
        /// This function sets the state of the subitems to the passed in value.
        /// </summary>
        /// <param name="newVal"> new value for the state</param>
        public void setSubItemState(int newVal)
        {
            if (this.SubTypes.Count <= 0) return;
            foreach (UIObjectSubType subItem in this.SubTypes)
            {
                // Each child goes through its own state setter. That setter range-checks the value
                // and re-raises the parent's state change once per child.
                subItem.state = newVal;
            }
        }

        /// <summary>
        /// Gets/sets the state of the category; setting it also sets the state of the subitems.
        /// </summary>
        public int state
        {
            get
            {
                // With no subtypes the stored value is returned. Otherwise _state is ignored and
                // the value is derived from the children on every read.
                if (this.SubTypes.Count == 0)
                    return this._state;
                else
                {
                    // If all children agree, their common value is returned; any disagreement
                    // gives 2. For example, child states 1,1,1 give 1, and 1,0,1 give 2. A child's
                    // state is read through this same getter, so a deeper subtype level is folded
                    // in the same way.
                    int iState = 0;
                    for (int i = 0; i < this.SubTypes.Count; i++)
                    {
                        UIObjectType ii = this.SubTypes[i];
                        if (i == 0) iState = ii.state;
                        else
                        {
                            if (iState != ii.state)
                                return 2; // indeterminate state
                        }
                    }
                    return iState;
                }
            }
           
            set
            {
                // Only 0 and 1 can be assigned. The mixed value 2 comes only from the getter, so
                // writing back a value read from a mixed parent throws.
                if (value < 0 || value > 1)
                {
                    string errorMessage = String.Format(LocalResources.GetString("ERROR_property_state_out_of_range"));
                    throw new ArgumentOutOfRangeException(errorMessage);
                }

                // A parent pushes the value down to every subtype. Its own _state is stored too,
                // but the getter keeps deriving from the children while any exist.
                if(this.SubTypes.Count > 0)
                {
                    setSubItemState(value);
                    this._state = value;
                }
                else
                {
                    this._state = value;
                    // A leaf subtype makes its parent re-raise its state change, so a bound parent
                    // re-reads the derived value, which may now be 2. _state is written first so
                    // that this re-read sees the new value.
                    if (this._bIsSubType)
                    {
                        // if prncl has zero subcategories, it can be value updated as a subtype
                        UIObjectSubType subcat = this as UIObjectSubType;
                        UIObjectType prncl = subcat.ParentUIObjectType;
                        prncl.checkState();
                    }
                }

                // This is raised after the value and any children are updated, even when a
                // parent's derived value did not change.
                OnPropertyChanged("state"); //call event
            }
        }


        /// <summary>
        /// This functions call for the state property of the parent using its subitems.
        /// </summary>
        public void checkState()
        {
            // This raises the change without touching any value; the getter recomputes from the
            // subtypes when bindings re-read it.
            OnPropertyChanged("state");
        }

        /// <summary>
        /// PropertyChanged event to bind the control's DP to the state Property.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;
        protected void OnPropertyChanged(string name)
        {
            // The handler is copied to a local so that a handler removed between the test and the
            // call cannot cause a null invocation.
            PropertyChangedEventHandler handler = PropertyChanged;
            if (handler != null)
            {
                handler(this, new PropertyChangedEventArgs(name));
            }
        }


        /// <summary>
        /// Defines subclass collection for the class
        /// Note that only a subclass can have one additional level of subclasses
        /// </summary>
        public List<UIObjectSubType> SubTypes
        {
            get
            {
                // This returns the live list and callers add subtypes to it directly. Nothing here
                // sets a subtype's ParentUIObjectType, so the parent must be passed to the
                // UIObjectSubType constructor.
                return this._subTypeList;
            }
        }



        /// <summary>
        /// Gets/sets whether the object represents a subtype or not
        /// </summary>
        public bool IsSubType
        {
            get
            {
                return this._bIsSubType;
            }
            set
            {
                this._bIsSubType = value;
            }
        }

    } // end of class UIObjectType

    /// <summary>
    /// This subclass represents the AutoCAD's ObjectSubType category.
    /// It is also the CUI ObjectSubType item
    /// </summary>
    public class UIObjectSubType : UIObjectType
    {
        /// <summary>
        /// GUID property of the subtype item
        /// </summary>
        private string _guid;

        /// <summary>
        /// Reference to the parent object
        /// </summary>
        private UIObjectType _parentUIObjectType;

        // OVERLOADED CONSTRUCTOR
        /// <summary>
        /// Constructor for UIObjectSubType which allows setting instance variables
        /// </summary>
        internal UIObjectSubType()
        {
            // This form leaves IsSubType false, so its state setter notifies no parent until
            // IsSubType is set to true.
            this._parentUIObjectType = null;
        }

        // OVERLOADED CONSTRUCTOR
        /// <summary>
        /// Constructor that initializes category attributes and state, and also
        /// links to parent UIObjectType. For SubTypes only.
        /// </summary>
        /// <param name="parent">Parent that contains this subtype</param>
        /// <param name="className">Same as classname and localname of 
        /// the ObjectSubType property in CUI</param>
        /// <param name="displayName">Subtype item display name</param>
        /// <param name="guid">GUID of Subtype Item</param>
        public UIObjectSubType(UIObjectType parent
            , string className 
            , string displayName 
            , string guid)
            : base(className, displayName, true)
        {
            // The state setter uses this reference to refresh the parent's derived state. The
            // subtype is not added to parent.SubTypes here.
            this._parentUIObjectType = parent;
            this._guid = guid;
        }

        /// <summary>
        /// Read Only MSC Uniq ID for the subtype element
        /// In CUI, this property is used both for subtype element ID 
        /// and subtype's GUID
        /// </summary>
        public string Guid
        {
            get { return this._guid; }
        }

        /// <summary>
        /// The parent property to make it easier to propagate
        /// changes
        /// </summary>
        public UIObjectType ParentUIObjectType
        {
            get
            {
                return this._parentUIObjectType;
            }
            set
            {
                this._parentUIObjectType = value;
            }
        }
    } // end of class UIObjectSubType


    /// <summary>
    /// Singleton wrapper over UIObjectType list. This class derives from the .net 
    /// CollectionBase class. This class is used to managing specific features 
    /// of the UIObjectType list.
    /// </summary>
    public class EditObjectTypeCollectionTree : CollectionBase
    {
        /// <summary>
        /// This is created lazily on first access of UIObjectTypeTree and kept for the life of the
        /// app domain.
        /// </summary>
        private static EditObjectTypeCollectionTree _UIObjectTypes = null;

        /// <summary>
        /// Singleton reference to the EditObjectTypeCollection object
        /// </summary>
        public static EditObjectTypeCollectionTree UIObjectTypeTree
        {
            get
            {
                if (_UIObjectTypes == null) _UIObjectTypes = new EditObjectTypeCollectionTree();
                return _UIObjectTypes;
            }
        }

        /// <summary>
        /// EditObjectTypeCollectionTree constructor
        /// </summary>
        internal EditObjectTypeCollectionTree()
        {
            // Any new instance clears the shared reference, so the next UIObjectTypeTree access
            // builds a fresh collection. The getter assigns only after this constructor has run,
            // so its own instance is kept.
            _UIObjectTypes = null;
        }

        /// <summary>
        /// Returns whether an objecttype is present in the collection or not 
        /// </summary>
        /// <param name="className">classname to look up</param>
        /// <returns>true if classname present, false otherwise</returns>
        public bool HasObjectType(string className)
        {
            // This is a linear, case-sensitive ordinal match on ClassName, and the first hit wins.
            if(this.List != null)
            {
                foreach (UIObjectType otyp in this.List)
                {
                    if (otyp.ClassName == className) return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Helper class to do the sorting of the subclass items
        /// </summary>
        private class NameSortHelper : IComparer
        {
            /// <summary>
            /// Compares two UIObjectType objects and returns the comparison result
            /// </summary>
            /// <param name="x">1st UIObjectType object</param>
            /// <param name="y">2nd UIObjectType object</param>
            /// <returns>1/0/-1 to be used by compareto to sort</returns>
            public int Compare(Object x, Object y)
            {
                UIObjectType x1 = (UIObjectType)x;
                UIObjectType y1 = (UIObjectType)y;
                // A null DisplayName on either side compares as equal, so such items have no
                // defined place. The comparison itself is culture-sensitive.
                if (x1.DisplayName != null && y1.DisplayName != null)
                    return x1.DisplayName.CompareTo(y1.DisplayName);
                return 0;
            }
        }
        /// <summary>
        /// Function to sort the collection by name
        /// </summary>
        public void SortByName()
        {
            IComparer myOCS = new NameSortHelper();
            // ArrayList.Sort is not stable, so items with equal names may swap places between
            // sorts.
            InnerList.Sort(myOCS);
        }

        /// <summary>
        /// Finds and adds the external reference ("Xref") object in the current 
        /// drawing
        /// </summary>
        /// <param name="db">active drawing object</param>
        /// <param name="objectTypes">object type collection</param>
        private void makeXref(Autodesk.AutoCAD.DatabaseServices.Database db,
                                ObjectTypeCollection objectTypes)
        {
            // External references are not reached by the class dictionary walk. Instead, a default
            // block reference is created in the given database and converted to an xref to obtain
            // the xref display name.
            string displayName = null;

            Autodesk.AutoCAD.DatabaseServices.Entity ent = null;
            const string strObjClass = "";
            // Look for external references in the system
            Autodesk.AutoCAD.Runtime.Dictionary classesdict = Autodesk.AutoCAD.Runtime.
                                        SystemObjects.ClassDictionary;
            Autodesk.AutoCAD.Runtime.RXClass blkrefClass =
                classesdict.At("AcDbBlockReference") as Autodesk.AutoCAD.Runtime.RXClass;
            Autodesk.AutoCAD.DatabaseServices.ObjectId defBlkrefId =
                Autodesk.AutoCAD.Internal.PropertyInspector.ObjectPropertyManagerProperties.GiveClassChanceToCreate(
                                                    blkrefClass, db, ref ent, strObjClass);
            Autodesk.AutoCAD.Internal.DebugUtil.Assert( !defBlkrefId.IsNull );
            if (!defBlkrefId.IsNull)
            {
                Autodesk.AutoCAD.Internal.PropertyInspector.
                    ObjectPropertyManagerProperties.ConvertBlkrefToXref( defBlkrefId );

                displayName = Autodesk.AutoCAD.Internal.PropertyInspector.
                                            ObjectPropertyManagerProperties.GetDisplayName( defBlkrefId );
            }

            Autodesk.AutoCAD.Internal.DebugUtil.Assert(displayName != null && displayName.CompareTo("") != 0);
            // The fallback order is the converted reference's display name, then the block
            // reference class DXF name. With neither, no xref row is added.
            if (displayName == null || displayName.CompareTo("") == 0)
            {
                displayName = blkrefClass.DxfName;
                if (displayName == null || displayName.CompareTo("") == 0)
                {
                    return;
                }
            }

            string className = "AcDbExternalReference";

            // Do not add element again, if already exists.
            if (this.HasObjectType(className))
                return;
            UIObjectType uiobjtypedefinition;
            ObjectType objtypedefinition = objectTypes.FindWithName(className);
            // Without a CUI definition the row keeps the drawing-derived name and the default
            // state. With one, the CUI class and display names are used and the state is set to
            // enabled.
            if (objtypedefinition == null)
            {
                uiobjtypedefinition = new UIObjectType(className,
                                                               displayName);
            }
            else
            {
                int iState = (int)UIObjectTooltipEnabledState.UIObjectTooltipEnabled;
                uiobjtypedefinition = new UIObjectType(objtypedefinition.ClassName,
                                                             objtypedefinition.DisplayName,
                                                             iState);
            }
            this.List.Add(uiobjtypedefinition);
        }

        /// <summary>
        /// Makes a list of all object types that are currently installed in the system
        /// This list is used to prepare the UI dialog. The list contents are drawing
        /// independent, and only dependent upon the arx applications installed on the system.
        /// </summary>
        /// <param name="objectTypes">object type collection</param>
        public void CreateObjectTypeList(ObjectTypeCollection objectTypes)
        {
            // The list is rebuilt from scratch on every call. Previous rows are discarded even if
            // the rebuild later fails.
            UIObjectType objtypedefinition;

            this.List.Clear(); // reset the list
                
            try
            {
                // A new, empty Database serves as scratch space, so the list does not depend on
                // the open drawing. Objects appended to it below go away when it is disposed.
                using (Autodesk.AutoCAD.DatabaseServices.Database db = new Autodesk.AutoCAD.DatabaseServices.Database())
                {
                    using (Autodesk.AutoCAD.DatabaseServices.Transaction tr = db.TransactionManager.StartTransaction())
                    {
                        // Look for all entities by enumerating over the System classes
                        Autodesk.AutoCAD.Runtime.Dictionary classesdict = Autodesk.AutoCAD.Runtime.
                                                    SystemObjects.ClassDictionary;
                        int n = classesdict.Count;
                        Autodesk.AutoCAD.Runtime.DictionaryEnumerator dctEnum = classesdict.GetEnumerator();

                        for (int i = 1; i < n+1; ++i)
                        {
                            // iterate through the system class dictionary to get all the entities in  the system
                            Autodesk.AutoCAD.Runtime.RXClass rxClass = classesdict.At(i) as Autodesk.AutoCAD.Runtime.RXClass;

                            // we want entity types
                            // some elements are meant to be EXCLUDED:
                            if (rxClass.IsDerivedFrom(Autodesk.AutoCAD.Runtime.RXObject.GetClass(
                                                          typeof(Autodesk.AutoCAD.DatabaseServices.Entity)))
                            && rxClass != Autodesk.AutoCAD.Runtime.RXObject.GetClass(
                                                          typeof(Autodesk.AutoCAD.DatabaseServices.Vertex) )

                            // this is done to excldue item which cannot be displayed in the UI
                            && String.Compare(rxClass.Name, "AcDbOleFrame") != 0
                            && String.Compare(rxClass.Name, "AcDbBlockBegin") != 0
                            && String.Compare(rxClass.Name, "AcDbBlockEnd") != 0
                            && String.Compare(rxClass.Name, "AcDbSequenceEnd") != 0
                            && String.Compare(rxClass.Name, "AcDb2dVertex") != 0
                            && String.Compare(rxClass.Name, "AcDb3dPolylineVertex") != 0
                            && String.Compare(rxClass.Name, "AcDbPolygonMeshVertex") != 0
                            && String.Compare(rxClass.Name, "AcDbPolyFaceMeshVertex") != 0
                            && String.Compare(rxClass.Name, "AcDbFaceRecord") != 0
                            && String.Compare(rxClass.Name, "AcDbZombieEntity") != 0
                            )
                            {
                                // This is true when objectTypes is not the owner's rollover
                                // tooltip collection, and it selects the veto rules for that
                                // context. objectTypes must be a MenuGroupItemsCollection with an
                                // Owner, or this cast throws.
                                bool bIsPropertyContext =
                                           (((MenuGroupItemsCollection)objectTypes).Owner.RolloverTooltipObjectTypes != objectTypes);
                                if (!Autodesk.AutoCAD.Internal.PropertyInspector.
                                    ObjectPropertyManagerProperties.ClassIsVetoed(rxClass, bIsPropertyContext))
                                {
                                    string displayName = null;

                                    Autodesk.AutoCAD.DatabaseServices.Entity ent = null;
                                    const string strObjClass = "";
                                    // Determine the display name of the entity
                                    Autodesk.AutoCAD.DatabaseServices.ObjectId defBlkrefId =
                                        Autodesk.AutoCAD.Internal.PropertyInspector.ObjectPropertyManagerProperties.GiveClassChanceToCreate(
                                                                rxClass, db, ref ent, strObjClass);

                                    // The display name is resolved in order from: the object id
                                    // returned by GiveClassChanceToCreate, the entity handed back
                                    // through ent, and finally a fresh instance from
                                    // rxClass.Create.
                                    if (!defBlkrefId.IsNull)
                                    {
                                        // We care only about the dxfname (although the object is ignored)
                                        displayName = Autodesk.AutoCAD.Internal.PropertyInspector.
                                           ObjectPropertyManagerProperties.GetDisplayName(defBlkrefId);
                                    }
                                    else if (ent != null)
                                    {
                                        displayName = Autodesk.AutoCAD.Internal.PropertyInspector.
                                            ObjectPropertyManagerProperties.GetDisplayName(ent);
                                    }
                                    else
                                    {

                                        using (Autodesk.AutoCAD.Runtime.RXObject acObj = rxClass.Create())
                                        {
                                            using (Autodesk.AutoCAD.DatabaseServices.Entity newEnt = acObj as Autodesk.AutoCAD.DatabaseServices.Entity)
                                            {
                                                // A class whose instance is not an Entity is skipped
                                                // entirely.
                                                if (newEnt != null)
                                                {
                                                    // Some objects dont support NonDBResidency, they have to be
                                                    // appended to the database. These tricks are played to get the 
                                                    // display names of these objects
                                                    try
                                                    {
                                                        bool bValid = Autodesk.AutoCAD.Internal.PropertyInspector.
                                                            ObjectPropertyManagerPropertyUtility.
                                                            ObjectSupportsNonDBResidency(
                                                                newEnt as Autodesk.AutoCAD.DatabaseServices.DBObject);
                                                        // Objects that cannot be queried outside a database
                                                        // are first appended to model space of the scratch
                                                        // database.
                                                        if (!bValid)
                                                        {
                                                            Autodesk.AutoCAD.DatabaseServices.BlockTable blockTable =
                                                                tr.GetObject(
                                                                db.BlockTableId,
                                                                Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite,
                                                                false) as Autodesk.AutoCAD.DatabaseServices.BlockTable;

                                                            Autodesk.AutoCAD.DatabaseServices.BlockReference br
                                                                        = (newEnt as Autodesk.AutoCAD.DatabaseServices.BlockReference);

                                                            // A block reference needs a block definition before
                                                            // it can be appended. An anonymous block record
                                                            // named *U is therefore added and linked to it.
                                                            if (br != null)
                                                            {
                                                                Autodesk.AutoCAD.DatabaseServices.BlockTableRecord blkr =
                                                                    new Autodesk.AutoCAD.DatabaseServices.BlockTableRecord();
                                                                blkr.Name = @"*U";
                                                                blockTable.Add(blkr);
                                                                tr.AddNewlyCreatedDBObject(blkr, true);
                                                                br.BlockTableRecord = blkr.Id;
                                                            }

                                                            Autodesk.AutoCAD.DatabaseServices.BlockTableRecord modspc =
                                                                tr.GetObject(blockTable[Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace],
                                                                Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                                                                as Autodesk.AutoCAD.DatabaseServices.BlockTableRecord;

                                                            Autodesk.AutoCAD.DatabaseServices.ObjectId id =
                                                                    modspc.AppendEntity(newEnt as
                                                                                Autodesk.AutoCAD.DatabaseServices.Entity);
                                                            if (newEnt != null)
                                                            {
                                                                // The entity is opened for read while the name is
                                                                // queried, then back for write so it can be erased.
                                                                // The erase keeps the scratch model space from
                                                                // collecting these objects.
                                                                newEnt.DowngradeOpen();

                                                                displayName = Autodesk.AutoCAD.Internal.PropertyInspector.
                                                                        ObjectPropertyManagerProperties.GetDisplayName(id);

                                                                newEnt.UpgradeOpen();
                                                                newEnt.Erase();
                                                            }
                                                        }
                                                        else
                                                        {
                                                            displayName = Autodesk.AutoCAD.Internal.PropertyInspector.
                                                                    ObjectPropertyManagerProperties.GetDisplayName(newEnt as
                                                                                           Autodesk.AutoCAD.DatabaseServices.DBObject);
                                                        }
                                                    }
                                                    catch (System.Exception)
                                                    {
                                                        // Any failure while resolving the name skips this
                                                        // class rather than stopping the whole list.
                                                        continue;
                                                    }
                                                }
                                                else
                                                {
                                                    continue;
                                                }
                                            }
                                        }
                                    }

                                    // The last fallback is the class DXF name; a class with no
                                    // name at all is left out.
                                    if (displayName == null || displayName.CompareTo("") == 0)
                                    {
                                        displayName = rxClass.DxfName;
                                        if (displayName == null || displayName.CompareTo("") == 0)
                                        {
                                            continue; // ignore this loop element
                                        }
                                    }

                                    
                                    // Create item only if it doesnt already exs
                                    if (this.HasObjectType(rxClass.Name) == false)
                                    {
                                        string searchClass;
                                        // The proxy wrapper class is listed under the
                                        // AcDbZombieEntity name with a fixed display name.
                                        // AcDbZombieEntity itself is filtered out above, so this
                                        // is the only path that adds that class name.
                                        if (String.Compare(rxClass.Name, "AcDbProxyEntityWrapper") == 0)
                                        {
                                            searchClass = "AcDbZombieEntity";
                                            displayName = "QUADATOR_PROXY_ENTITY";
                                        }
                                        else
                                            searchClass = rxClass.Name;
                                        
                                        // See if the element is defined in the CUI
                                        ObjectType objtypeedefinition =
                                            objectTypes.FindWithName(searchClass);
                                        // Classes not found in the CUI keep the derived name and
                                        // the default state. CUI-defined classes take their names
                                        // from the CUI and start enabled.
                                        if (objtypeedefinition == null)
                                        {
                                            objtypedefinition = new UIObjectType(
                                                                                searchClass,
                                                                                displayName);
                                        }
                                        else
                                        {
                                            int iState = (int)UIObjectTooltipEnabledState.UIObjectTooltipEnabled;
                                            objtypedefinition = new UIObjectType(
                                                                                 objtypeedefinition.ClassName,
                                                                                 objtypeedefinition.DisplayName,
                                                                                 iState);

                                        }


                                        // Load the optmngr.arx that contains the GetSubTypes function
                                        if (!Autodesk.AutoCAD.Runtime.SystemObjects.ServiceDictionary.Contains("AdskAcOpmExt"))
                                        {
                                            // The module is loaded only when the AdskAcOpmExt
                                            // service is not yet registered, so repeated calls do
                                            // not reload it.
                                            Autodesk.AutoCAD.Runtime.SystemObjects.DynamicLinker.LoadModule("AcOpmExt.arx",
                                                            false, false);
                                        }

                                        System.Collections.Specialized.StringCollection stPrDispNames =
                                                   new System.Collections.Specialized.StringCollection();
                                        System.Collections.Specialized.StringCollection stGuidsSubtypes =
                                                   new System.Collections.Specialized.StringCollection();

                                        // GetSubtypes fills the two collections in parallel, with
                                        // one GUID per display name in the same order.
                                        bool bNonEmptyResult =
                                            Autodesk.AutoCAD.Internal.PropertyInspector.
                                                        ObjectPropertyManagerProperties.GetSubtypes(rxClass, stGuidsSubtypes,
                                                                                  stPrDispNames);

                                        if (bNonEmptyResult)
                                        {
                                            System.Collections.Specialized.StringEnumerator
                                                prdisps = stPrDispNames.GetEnumerator();
                                            System.Collections.Specialized.StringEnumerator
                                                guids = stGuidsSubtypes.GetEnumerator();

                                            // At this point, both the enumerators contain the same number of strings
                                            while ( (prdisps.MoveNext()) && (guids.MoveNext()) )
                                            {
                                                // The loop stops at the shorter collection, so an
                                                // unpaired trailing entry is dropped.
                                                string strPropDispName = prdisps.Current;
                                                string strGuid = guids.Current;
                                                bool found = false;
                                                UIObjectSubType toAdd = null;
                                                if (objtypeedefinition != null)
                                                {
                                                    foreach (ObjectSubtype OT in objtypeedefinition.SubtypeList)
                                                    {
                                                        if (OT.GUID.CompareTo(strGuid) == 0)
                                                        {
                                                            found = true;
                                                            ((ObjectType)OT).DisplayName = strPropDispName; // Add the latest one from the database so that it gets shown correctly if LocalNames are set
                                                            // The CUI subtype's display name has just been
                                                            // overwritten with the current one from the class,
                                                            // so both the CUI entry and the new row show it. The
                                                            // class name comes from the CUI entry.
                                                            toAdd = new UIObjectSubType(objtypedefinition, ((ObjectType)OT).ClassName, ((ObjectType)OT).DisplayName, OT.GUID);
                                                            // A subtype found in the CUI starts enabled. Its
                                                            // state setter also notifies objtypedefinition.
                                                            toAdd.state = (int)UIObjectTooltipEnabledState.UIObjectTooltipEnabled;
                                                            break;
                                                        }
                                                    }
                                                    if (!found)
                                                    {
                                                        // A subtype the CUI does not list is named after the
                                                        // owning class and keeps the default state.
                                                        UIObjectSubType item = new UIObjectSubType(objtypedefinition, rxClass.Name, strPropDispName, strGuid);
                                                        item.isEnabled = true; // Cannot be disabled by parent interface
                                                        objtypedefinition.SubTypes.Add(item);
                                                    }
                                                    else // if found is true, we need to move this one to the end of the list to force it to be written in the resulting file 
                                                    {
                                                        objtypedefinition.SubTypes.Remove(toAdd);
                                                        objtypedefinition.SubTypes.Add(toAdd);
                                                    }
                                                }
                                                else // The parent option doesnt exist. So cannot specify a handling preference
                                                {
                                                    // Without a CUI parent, subtypes get the default
                                                    // state and keep isEnabled true from their
                                                    // constructor.
                                                    UIObjectSubType item = new UIObjectSubType(objtypedefinition, rxClass.Name, strPropDispName, strGuid);
                                                    objtypedefinition.SubTypes.Add(item);
                                                }
                                            }
                                        }

                                        // The parent is appended only after its subtypes are
                                        // filled, so each row is complete when added.
                                        this.List.Add(objtypedefinition);
                                    }
                                }
                            }
                        } // for loop
                        // The transaction is committed before makeXref, which works on the same
                        // database outside this transaction.
                        tr.Commit();
                    }

                    // and now, all the singular types that dont make into the system class dictionary such as external references
                    this.makeXref(db, objectTypes);
                }
            } // try
            catch (Autodesk.AutoCAD.Runtime.Exception ae)
            {
                // Any AutoCAD runtime exception ends the class walk here. Rows added so far remain,
                // and the non-entity and CUI-only types below are still added. Other exception types
                // propagate to the caller.
                if (ae.ErrorStatus == Autodesk.AutoCAD.Runtime.ErrorStatus.OK)
                    Autodesk.AutoCAD.Internal.DebugUtil.LogVerboseMessage("ptttp Verbose: " + ae.Message);
                else
                    Autodesk.AutoCAD.Internal.DebugUtil.LogVerboseMessage("ptttp Verbose: " + ae.ErrorStatus.ToString() + " " + ae.Message);
            }

            // Add default objects
            // The following function guarantees that the object type objects are all defined 
            // in advance.
            bool bIsNonEntityPropertyContext = (((MenuGroupItemsCollection)objectTypes).Owner.RolloverTooltipObjectTypes != objectTypes);
            // Non-entity types come from the property inspector rather than from the class walk.
            // The same context test used for the veto check selects which set is returned.
            Dictionary<string, StringCollection> nonEntityTypes = Autodesk.AutoCAD.Internal.PropertyInspector.
                ObjectPropertyManagerProperties.GetNonEntityObjectTypes(bIsNonEntityPropertyContext);

            if(nonEntityTypes.Count > 0)
            {
                // Local names are created for non entity types, however, we are interested only in  their
                // class names for now. The local names can be obtained as and when required from the PAL.
                foreach (KeyValuePair<string, StringCollection> myData in nonEntityTypes)
                {
                    // The key is used as the class name for both the CUI lookup and the new row.
                    string departingClass = myData.Key;       // store the Dxf name of the class
                    StringCollection propDispNames = myData.Value; // There must be only one item in it
                    

                    StringEnumerator enumer = propDispNames.GetEnumerator();

                    // An entry with no display name stops the whole loop, so the remaining
                    // non-entity types are not added.
                    if (enumer.MoveNext() == false)
                    {
                        Autodesk.AutoCAD.Internal.DebugUtil.Assert(false);
                        break; //  Actually something is wrong!
                    }
                    string strPropDispName = enumer.Current;
                    ObjectType ottyp = objectTypes.FindWithName(departingClass);
                    if (ottyp == null)
                    {
                        objtypedefinition = new UIObjectType(departingClass, strPropDispName);
                    }
                    else
                    {
                        // Non-entity types found in the CUI start enabled. The display name still
                        // comes from the inspector, not from the CUI.
                        objtypedefinition = new UIObjectType(departingClass, strPropDispName, (int)UIObjectTooltipEnabledState.UIObjectTooltipEnabled);
                    }
                    objtypedefinition.IsEntityType = false;
                    objtypedefinition.isEnabled = true; // since these are OK to enable.
                    this.List.Add(objtypedefinition);
                }
            }

            // Fill the None category class elements as well 
            // Process and add the object element from the User PAL collection 
            // Add elements into the collection
            foreach(ObjectType ot in (System.Collections.CollectionBase)objectTypes) 
            {
                // CUI types not produced by the steps above are added from the CUI alone, skipping
                // AcDbEntity. Every item in objectTypes must be an ObjectType for this loop's
                // cast.
                if ( (!this.HasObjectType(ot.ClassName)) && (ot.ClassName.CompareTo("AcDbEntity") != 0 ))
                {
                    UIObjectType newUiOt = new UIObjectType(ot.ClassName, ot.DisplayName);
                    // These rows, and their subtypes below, are marked not enabled.
                    newUiOt.isEnabled = false;
                    // The state is set while SubTypes is still empty, so only _state changes. Once
                    // subtypes are added below, the getter reports their combined state instead.
                    newUiOt.state = (int)UIObjectTooltipEnabledState.UIObjectTooltipEnabled;
                    foreach(ObjectSubtype ost in ot.SubtypeList)
                    {
                        UIObjectSubType subItem = new UIObjectSubType(newUiOt, ((ObjectType)ost).ClassName, ((ObjectType)ost).DisplayName, ost.GUID);
                        subItem.isEnabled = false;
                        newUiOt.SubTypes.Add(subItem);
                    }
                    this.List.Add(newUiOt);
                }
            }

        } // end CreateObjectTypeList

        /// <summary>
        /// Returns the UIObjectTypeList as an arraylist
        /// </summary>
        public ArrayList ObjectTypeList
        {
            get
            {
                // The live inner list is returned, not a copy. Changes made through it change this
                // collection, and SortByName reorders it in place.
                return InnerList;
            }
        }

        /// <summary>
        /// Performs a linear search in the entire UIObjectTypeList to return the
        /// requested UIObjectType element
        /// </summary>
        /// <param name="className">class name for the object</param>
        /// <returns></returns>
        public UIObjectType GetObjectType(string className)
        {
            // This returns the first row whose ClassName matches exactly, or null when none does.
            foreach (UIObjectType otyp in this.List)
            {
                if (otyp.ClassName == className) return otyp;
            }
            return null;
        }
    } // end of CollectionBase class
}
