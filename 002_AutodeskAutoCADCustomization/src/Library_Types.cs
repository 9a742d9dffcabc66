/*
 * Models quick access toolbar and ribbon customization elements and the helpers they use: a
 * toolbar that owns aliases and a list of ribbon items, a base ribbon item that can be copied,
 * cloned and replaced, an XML reader and writer for toolbar data, a localized string lookup, and a
 * ribbon root that finds and removes tabs and panels. Most property setters change a value only
 * when it differs, then call UpdateRevision. The SetIsModified overrides pass the change up
 * through Parent until a MenuGroup flags the collection that changed. After deserialization,
 * PostProcess is run so the child collections can bind to their owner.
 */
using System;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// Toolbar element whose Name and Description are stored as XlateString values, and whose
    /// RibbonItems collection is what generic container code reaches through
    /// ICustomizationContainer.
    /// </summary>
    [System.Xml.Serialization.XmlType()]
    public class QuickAccessToolbar : CustomizationElement, ICustomizationContainer
    {
        /// <summary>
        /// Handler signature for QATToolbarNameChanged; handlers receive the toolbar as sender and
        /// the previous name in the arguments.
        /// </summary>
        public delegate void QuickAccessToolbarNameChangedEventHandler(object sender, QuickAccessToolbar.QuickAccessToolbarNameChangedEventArgs e);

        AliasCollection _aliases;
        XlateString _description;
        XlateString _name;
        RibbonItemCollection _toolbarCollection;
        /// <summary>
        /// Backing delegate for the QATToolbarNameChanged event; it stays null until a handler is
        /// added.
        /// </summary>
        QuickAccessToolbar.QuickAccessToolbarNameChangedEventHandler _qatToolbarNameChanged;


        /// <summary>
        /// Immutable pair of the renamed toolbar and the name it had before, built only by
        /// FireQATToolbarNameChanged.
        /// </summary>
        public sealed class QuickAccessToolbarNameChangedEventArgs
        {
            string oldToolbarName;
            QuickAccessToolbar toolbarChanged;

            public QuickAccessToolbarNameChangedEventArgs(QuickAccessToolbar toolbar, string oldName)
            {
                this.oldToolbarName = oldName;
                this.toolbarChanged = toolbar;
            }

            public string OldToolbarName
            {
                get
                {
                    return this.oldToolbarName;
                }
            }

            public QuickAccessToolbar ToolbarChanged
            {
                get
                {
                    return this.toolbarChanged;
                }
            }
        }

        /// <summary>
        /// Parameterless form used before a parent is known; it creates empty item and alias
        /// collections but assigns no name and does not add itself to any menu group.
        /// </summary>
        internal QuickAccessToolbar()
            : base((ElementBase)null)
        {
            _toolbarCollection = new RibbonItemCollection(this);
            _aliases = new AliasCollection(this);
        }

        /// <summary>
        /// Creates empty collections under a parent with a given revision, without naming the
        /// toolbar or registering it in the parent's toolbar list.
        /// </summary>
        internal QuickAccessToolbar(MenuGroup parent, Autodesk.AutoCAD.Customization.Revision revision)
            : base(parent, revision)
        {
            _toolbarCollection = new RibbonItemCollection(this);
            _aliases = new AliasCollection(this);
        }

        /// <summary>
        /// Public creation path: ConstructorGuts gives the toolbar a generated name when it has
        /// none, seeds the alias list with that name and appends the toolbar to the parent's
        /// QuickAccessToolbars.
        /// </summary>
        public QuickAccessToolbar(MenuGroup parent)
            : base(parent)
        {
            ConstructorGuts(null, -1, null);
        }

        /// <summary>
        /// Same as the parent-only constructor, except the given UID becomes the ElementID before
        /// the name is generated.
        /// </summary>
        public QuickAccessToolbar(string UID, MenuGroup parent)
            : base(parent)
        {
            ConstructorGuts(UID, -1, null);
        }

        /// <summary>
        /// Copy constructor: takes the source's aliases and ElementID, copies name, description and
        /// deep copies of the items, then places the toolbar in the parent's list.
        /// </summary>
        public QuickAccessToolbar(QuickAccessToolbar toolbarIn, MenuGroup parent, int index)
            : base(parent)
        {
            _aliases = new AliasCollection(this, toolbarIn.Aliases);
            _toolbarCollection = new RibbonItemCollection(this);

            // ElementID is written only when it differs case-insensitively, which avoids a
            // redundant write when both already match.
            if (!Util.IsEqualNoCase(ElementID, toolbarIn.ElementID))
            {
                ElementID = toolbarIn.ElementID;
            }

            CopyFrom(toolbarIn);

            // An index inside the current list inserts there, and anything else appends; with 5
            // toolbars, index 2 inserts at position 2, while index 5 or -1 appends as the sixth.
            if ((index > -1) && (index < Parent.QuickAccessToolbars.Count))
            {
                Parent.QuickAccessToolbars.Insert(index, this);
            }
            else
            {
                Parent.QuickAccessToolbars.Add(this);
            }
        }

        /// <summary>
        /// Shared constructor body. The two public callers pass -1 and null, so the toolbar is
        /// always appended and its only alias is its own name. The name must be settled before the
        /// alias list is built, because the alias is taken from Name.
        /// </summary>
        private void ConstructorGuts(string UID, int index, AliasCollection aliasList)
        {
            _toolbarCollection = new RibbonItemCollection(this);

            if (UID != null)
            {
                ElementID = UID;
            }

            // A fresh toolbar has no name, so this normally generates one; GenerateUniqueName
            // reads Parent, which the base constructor has already set.
            if (string.IsNullOrEmpty(Name))
            {
                GenerateUniqueName();
            }

            if (aliasList != null)
            {
                _aliases = new AliasCollection(this, aliasList);
            }
            else
            {
                _aliases = new AliasCollection(this);
                _aliases.Add(Name);
            }

            if ((index > -1) && (index < Parent.QuickAccessToolbars.Count))
            {
                Parent.QuickAccessToolbars.Insert(index, this);
            }
            else
            {
                Parent.QuickAccessToolbars.Add(this);
            }
        }

        /// <summary>
        /// Serialized as repeated Alias elements, one per string in the collection.
        /// </summary>
        [System.Xml.Serialization.XmlElement("Alias", typeof(string))]
        public AliasCollection Aliases
        {
            get
            {
                return _aliases;
            }
        }

        [System.Xml.Serialization.XmlIgnore()]
        public string Description
        {
            get { return XlateString.ToString(_description); }
            set
            {
                // Only an actual change reassigns the XlateString and bumps the revision, so
                // setting the same text leaves the revision alone.
                if (Description != value)
                {
                    _description = XlateString.Assign(this, _description, value);
                    UpdateRevision();
                }
            }
        }

        /// <summary>
        /// XML-facing view of the raw XlateString; it skips the revision bump so that loading a
        /// file does not count as an edit.
        /// </summary>
        [System.Xml.Serialization.XmlElement("Description")]
        internal XlateString SerializedDescription
        {
            get { return _description; }
            set { _description = value; }
        }

        [System.Xml.Serialization.XmlIgnore()]
        public string Name
        {
            get
            {
                return XlateString.ToString(_name);
            }
            // Blank names are rejected with ArgumentOutOfRangeException. A real change captures
            // the old name first, stores the new one, updates the revision, and only then raises
            // the rename event, so handlers see the new Name on the sender and the old one in the
            // arguments.
            set
            {
                if (Util.IsEmpty(value))
                {
                    string msg = string.Format(LocalAPIResources.GetString("ERROR_value_cannot_be_blank"), "Name");
                    throw new ArgumentOutOfRangeException(msg);
                }
                if (Name != value)
                {
                    string oldToolbarName = Name;
                    _name = XlateString.Assign(this, _name, value);
                    UpdateRevision();

                    FireQATToolbarNameChanged(this, oldToolbarName);
                }
            }
        }

        /// <summary>
        /// Raw access used by the XML serializer; it skips the blank-name check, the revision
        /// update and the rename event.
        /// </summary>
        [System.Xml.Serialization.XmlElement("Name")]
        internal XlateString SerializedName
        {
            get
            {
                return _name;
            }
            set
            {
                _name = value;
            }
        }
        
        /// <summary>
        /// Each element of the collection is serialized as a RibbonItem element.
        /// </summary>
        [System.Xml.Serialization.XmlElement(typeof(RibbonItem))]
        public RibbonItemCollection RibbonItems
        {
            get
            {
                return _toolbarCollection;
            }
        }

        /// <summary>
        /// Narrows the base Parent to MenuGroup by casting; a non-MenuGroup parent would fail the
        /// cast.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore()]
        public MenuGroup Parent
        {
            get { return (MenuGroup)base.Parent; }
            set { base.Parent = value; }
        }

        /// <summary>
        /// A detached toolbar reports nothing; otherwise the owning menu group flags its quick
        /// access toolbar collection as modified.
        /// </summary>
        public override void SetIsModified()
        {
            if (Parent != null)
            {
                Parent.SetModifiedItems(MenuGroup.ItemsCollection.QuickAccessToobars);
            }
        }

        /// <summary>
        /// Runs the base post-processing, then lets the item collection fix up its children with
        /// this toolbar as owner.
        /// </summary>
        internal override void PostProcess(ElementBase tbr)
        {
            base.PostProcess(tbr);
            RibbonItems.PostProcessCollection(this);
        }

        /// <summary>
        /// UIDs for toolbars begin with QAT followed by the per-user prefix.
        /// </summary>
        internal override string GetUIDPrefix()
        {
            return "QAT" + UserPrefix();
        }

        /// <summary>
        /// Publishes Name and Description as general properties, and Aliases and ElementID as
        /// advanced ones. In a read-only section, Aliases is exposed as one string instead of an
        /// editable string array with the alias editor.
        /// </summary>
        public override void FillPropertyBag(IPropertyBag bag)
        {
            bag.AddProperty(this, "Name", LocalAPIResources.GetString("PROP_Name_Name"), typeof(string), Util.PROP_CAT_General, LocalAPIResources.GetString("PROP_DESC_QATToolbar_Name"), Name);
            bag.AddProperty(this, "Description", LocalAPIResources.GetString("PROP_Name_Description"), typeof(string), Util.PROP_CAT_General, LocalAPIResources.GetString("PROP_DESC_QATToolbar_Description"), Description);

            string prodName = LocalAPIResources.GetString("NAME_QuickAccessToolbar");
            string aliasPropDesc = string.Format(LocalAPIResources.GetString("PROP_Description_Aliases"), prodName);
            bag.AddProperty(this, "Aliases", LocalAPIResources.GetString("PROP_Name_Aliases"), CustomizationSection.ReadOnly ? typeof(string) : typeof(string[]), Util.PROP_CAT_Advanced, aliasPropDesc, Aliases, "Autodesk.AutoCAD.Customization.AliasEditor", PropertyConverters.StringCollectionConverter);

            string xmlPropDesc = string.Format(LocalAPIResources.GetString("PROP_Description_UID"), prodName);
            bag.AddProperty(this, "ElementID", LocalAPIResources.GetString("PROP_Name_UID"), typeof(string), Util.PROP_CAT_Advanced, xmlPropDesc, ElementID, true);

            // In that build environment, each entry in mDiffs adds one internal boolean row,
            // initially true, labelled with that modification's menu group display name.
            if (CustomizationSection.IsQuadatorBldEnv() && CustomizationSection.mDiffs != null)
            {
                foreach (CustomizationModification mod in CustomizationSection.mDiffs)
                {
                    bag.AddProperty(this, "", mod.MenuGroupDisplayName, typeof(bool), Util.PROP_CAT_Internal, "Is this Toolbar available in " + mod.MenuGroupName + " products?", true, "", PropertyConverters.LocalizedBooleanConverter);
                }
            }
        }

        /// <summary>
        /// Adding and removing handlers are marked Synchronized, so changes to the delegate from
        /// several threads are serialized.
        /// </summary>
        public event QuickAccessToolbar.QuickAccessToolbarNameChangedEventHandler QATToolbarNameChanged
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                _qatToolbarNameChanged += value;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                _qatToolbarNameChanged -= value;
            }
        }

        /// <summary>
        /// Raises the rename event only when at least one handler is attached; the sender is always
        /// this instance.
        /// </summary>
        private void FireQATToolbarNameChanged(QuickAccessToolbar toolbar, string oldToolbarName)
        {
            if (_qatToolbarNameChanged != null)
            {
                _qatToolbarNameChanged(this, new QuickAccessToolbar.QuickAccessToolbarNameChangedEventArgs(toolbar, oldToolbarName));
            }
        }

        CustomizationCollection ICustomizationContainer.ContainerCollection
        {
            get
            {
                return RibbonItems;
            }
        }

        /// <summary>
        /// A null source is ignored. An empty source name is skipped, because the Name setter
        /// throws on blank values. Items are appended, not merged, so existing items stay in place.
        /// </summary>
        internal void CopyFrom(QuickAccessToolbar source)
        {
            if (source == null)
            {
                return;
            }

            if (!string.IsNullOrEmpty(source.Name))
            {
                Name = source.Name;
            }

            Description = source.Description;

            foreach (RibbonItem item in source._toolbarCollection)
            {
                // Creates an item of the same runtime subclass through its parameterless
                // constructor, including non-public ones, and parents it before CopyFrom so the
                // copy already knows its owner.
                RibbonItem newItem = (RibbonItem)Activator.CreateInstance(item.GetType(), true);
                newItem.Parent = this;
                newItem.CopyFrom(item);
                _toolbarCollection.Add(newItem);
            }
        }

        /// <summary>
        /// Only another QuickAccessToolbar is accepted; anything else raises InvalidCastException.
        /// The ElementID, name and description are taken from it.
        /// </summary>
        public override void Replace(CustomizationElement element)
        {
            QuickAccessToolbar newToolbar = element as QuickAccessToolbar;
            if (newToolbar == null)
            {
                throw new System.InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            }

            if (!Util.IsEqualNoCase(ElementID, newToolbar.ElementID))
            {
                ElementID = newToolbar.ElementID;
            }
            // Assigned straight to the fields, so neither a revision update nor the rename event
            // occurs here.
            _name = newToolbar._name;
            _description = newToolbar._description;
            _toolbarCollection.Clear();
        }

        /// <summary>
        /// Requires Parent to be set, since the static overload searches that menu group's
        /// toolbars.
        /// </summary>
        internal void GenerateUniqueName()
        {
            Name = GenerateUniqueName(Parent);
        }

        /// <summary>
        /// Tries the localized base name followed by " 1", " 2" and so on, and accepts the first
        /// candidate that is free both as a toolbar name and as an alias. For example, if
        /// "&lt;base&gt; 1" is a taken name and "&lt;base&gt; 2" is an alias of another toolbar,
        /// the result is "&lt;base&gt; 3".
        /// </summary>
        internal static string GenerateUniqueName(MenuGroup menuGroup)
        {
            bool bFoundUniqueName = false;
            string szUniqueName = null;

            string szToolbarNameBase = LocalAPIResources.GetString("CSTW_DefaultQATTBName");
            int index = 1;
            while (!bFoundUniqueName)
            {
                szUniqueName = szToolbarNameBase + " " + index.ToString();
                bFoundUniqueName = menuGroup.QuickAccessToolbars.IsNameFree(szUniqueName);
                if (bFoundUniqueName)
                {
                    // QAT toolbar aliases must also be unique
                    if (menuGroup.QuickAccessToolbars.FindToolbarWithAlias(szUniqueName) != null)
                    {
                        // We found an alias that has the same name.
                        bFoundUniqueName = false;
                    }
                }

                index = index + 1;
            }

            return szUniqueName;
        }
    }

    /// <summary>
    /// Common base for anything placed on a ribbon or toolbar; it holds the Id, the display Text
    /// and the editor-hidden flag, and provides cloning and copying.
    /// </summary>
    public abstract class RibbonItem : CustomizationElement
    {
        string msId;
        bool mbHiddenInEditor;
        string msText = "";

        internal RibbonItem()
            : base((ElementBase)null)
        {
        }

        public RibbonItem(CustomizationElement parent)
            : base(parent)
        {
        }

        /// <summary>
        /// Resolved through the customization section instead of the direct parent; it is null when
        /// either the parent or the section is missing.
        /// </summary>
        internal MenuGroup MenuGroup
        {
            get
            {
                if (Parent == null || CustomizationSection == null)
                {
                    return null;
                }
                return CustomizationSection.MenuGroup;
            }
        }

        public string Id
        {
            get { return msId; }
            set
            {
                if (Id != value)
                {
                    msId = value;
                    UpdateRevision();
                }
            }
        }

        /// <summary>
        /// Virtual so that subclasses can change how edits to the text are recorded; the base
        /// version normalizes the text and bumps the revision.
        /// </summary>
        public virtual string Text
        {
            get
            {
                return msText;
            }
            set
            {
                if (msText != value)
                {
                    SetTextNoUpdate(value);
                    UpdateRevision();
                }
            }
        }

        /// <summary>
        /// Stores the text with its escape sequences converted to control characters and does not
        /// touch the revision; null and empty values are stored as given.
        /// </summary>
        protected void SetTextNoUpdate(string value)
        {
            if (msText != value)
            {
                string text = value;
                if (!string.IsNullOrEmpty(text))
                {
                    text = text.Replace("\\r", "\r");
                    text = text.Replace("\\n", "\r");
                }
                msText = text;
            }
        }

        public bool IsHiddenInEditor
        {
            get { return mbHiddenInEditor; }
            set
            {
                if (IsHiddenInEditor != value)
                {
                    mbHiddenInEditor = value;
                    UpdateRevision();
                }
            }
        }

        /// <summary>
        /// Clones, moves the clone to the given parent when that is a different object from this
        /// item's parent, and copies this item's ElementID into it only when asked.
        /// </summary>
        internal virtual RibbonItem MigrateClone(CustomizationElement parent, bool bCloneElementID)
        {
            RibbonItem item = Clone();
            if (item != null)
            {
                // The cast to object forces a reference comparison, so an equal but distinct
                // parent still triggers reparenting.
                bool bSetParent = (object)parent != Parent;
                if (bSetParent)
                {
                    item.Parent = parent;
                }
                if (bCloneElementID)
                {
                    item.ElementID = this.ElementID;
                }
            }

            return item;
        }

        /// <param name="itemCandidate">item that may or may not be the type of child item this ribbon item may accept</param>
        /// <returns>true if this ribbon item may accept itemCandidate as a child, false otherwise</returns>
        public virtual bool IsAllowedChildType(RibbonItem itemCandidate)
        {
            return true; // allow base types, e.g. RibbonItem, to have any child that their subclasses can
        }

        /// <summary>
        /// Builds an instance of the same runtime type through its parameterless constructor, which
        /// may be non-public, and fills it through the virtual CopyFrom so subclass state is copied
        /// too.
        /// </summary>
        public RibbonItem Clone()
        {
            RibbonItem rbn = (RibbonItem)Activator.CreateInstance(GetType(), true);
            if (Parent != null)
            {
                // The clone is parented to this item's parent, and only when this item has a
                // parent, so a detached item yields a detached clone.
                rbn.Parent = Parent;
            }
            rbn.CopyFrom(this);
            return rbn;
        }

        /// <summary>
        /// Id and IsHiddenInEditor go through their setters and bump the revision on a change. The
        /// text is written straight to the field, bypassing escape conversion and revision
        /// tracking.
        /// </summary>
        private void CopyProperties(RibbonItem item)
        {
            Id = item.Id;

            msText = item.Text;

            IsHiddenInEditor = item.IsHiddenInEditor;
        }

        /// <summary>
        /// Subclasses override this to copy their own state and are expected to call this base
        /// version for the shared properties.
        /// </summary>
        public virtual void CopyFrom(RibbonItem item)
        {
            CopyProperties(item);
        }

        /// <summary>
        /// Runs the base replacement, then requires a RibbonItem, adopts its ElementID when that
        /// differs case-insensitively, and copies the shared properties.
        /// </summary>
        public override void Replace(CustomizationElement element)
        {
            base.Replace(element);

            RibbonItem rbnItem = element as RibbonItem;
            if (rbnItem == null)
            {
                throw new System.InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            }

            if (!Util.IsEqualNoCase(ElementID, rbnItem.ElementID))
            {
                ElementID = rbnItem.ElementID;
            }

            CopyProperties(rbnItem);
        }

        /// <summary>
        /// Default for items with no macro; subclasses that carry one return it.
        /// </summary>
        public virtual MenuMacro GetMenuMacro()
        {
            return null;
        }

        /// <summary>
        /// Marks a change by walking up the parent chain, so a nested item flags the toolbar or
        /// panel that contains it.
        /// </summary>
        public override void SetIsModified()
        {
            if (Parent != null)
            {
                Parent.SetIsModified();
            }
            else if (MenuGroup != null)
            {
                MenuGroup.SetModifiedItems(Autodesk.AutoCAD.Customization.MenuGroup.ItemsCollection.RibbonRoot);
            }
        }

        /// <summary>
        /// Default collector adds nothing; items that carry macros add them to the supplied
        /// collection.
        /// </summary>
        internal virtual void GetMenuMacros(System.Collections.ObjectModel.Collection<MenuMacro> menuMacros)
        {
            return;
        }

        internal override string GetUIDPrefix()
        {
            return "RBN" + UserPrefix();
        }

        public override void FillPropertyBag(IPropertyBag bag)
        {
            base.FillPropertyBag(bag);

            if (CustomizationSection.IsQuadatorBldEnv() && CustomizationSection.mDiffs != null)
            {
                foreach (CustomizationModification mod in CustomizationSection.mDiffs)
                {
                    bag.AddProperty(this, "", mod.MenuGroupDisplayName, typeof(bool), Util.PROP_CAT_Internal, "Is this Ribbon Item available in " + mod.MenuGroupName + " products?", true, "", PropertyConverters.LocalizedBooleanConverter);
                }
            }
        }

        internal override void PostProcess(ElementBase parent)
        {
            base.PostProcess(parent);
        }

        /// <summary>
        /// Does nothing when the item is not attached to a customization section; otherwise the
        /// section's UID table issues a new ID based on ID_RBN and it becomes the ElementID.
        /// </summary>
        internal void IssueUID()
        {
            CustomizationSection cs = CustomizationSection;
            if (cs == null)
            {
                return;
            }

            string uidBaseName = "ID_RBN";

            ElementID = cs.UIDTable.IssueUID(uidBaseName, "ID_RBN", this);
        }

        /// <summary>
        /// Returns null for an empty macro ID, for an item under the same parent object as this
        /// one, for an item with no section, or when the source section has no macro with that ID.
        /// Otherwise it returns a copy of the macro made by this item's section.
        /// </summary>
        protected MenuMacro CloneMenuMacro(string macroId, RibbonItem item)
        {
            if (string.IsNullOrEmpty(macroId))
            {
                return null;
            }

            if ((object)Parent == item.Parent)
            {
                return null;
            }

            if (item.CustomizationSection == null)
            {
                return null;
            }

            MenuMacro macro = item.CustomizationSection.getMenuMacro(macroId);

            if (macro == null)
            {
                return null;
            }

            MenuMacro clonedMacro = this.CustomizationSection.CloneMenuMacro(macro, true);
            return clonedMacro;
        }
    }

    public class RibbonControlBase : RibbonItem
    {
        [Obsolete("This constructor is for internal use only and may not be available in a later release.")]
        public RibbonControlBase()
            : base(null)
        {
        }

        public RibbonControlBase(CustomizationElement parent)
            : base(parent)
        {
        }
    }

    /// <summary>
    /// Standard toolbar entry; its text changes skip revision tracking, and its Id and Text are
    /// shown as properties.
    /// </summary>
    public class QuickAccessToolbarStandardItem : RibbonControlBase
    {
        [Obsolete("This constructor is for internal use only and may not be available in a later release.")]
        public QuickAccessToolbarStandardItem()
            : base(null)
        {
        }

        public QuickAccessToolbarStandardItem(CustomizationElement parent)
            : base(parent)
        {
        }

        /// <summary>
        /// Unlike the base, setting the text here only normalizes and stores it and never calls
        /// UpdateRevision.
        /// </summary>
        public override string Text
        {
            get
            {
                return base.Text;
            }
            set
            {
                SetTextNoUpdate(value);
            }
        }

        public override void FillPropertyBag(IPropertyBag bag)
        {
            base.FillPropertyBag(bag);
            bag.AddProperty(this, "Id", LocalAPIResources.GetString("PROP_Name_Id"), typeof(string), Util.PROP_CAT_Advanced, LocalAPIResources.GetString("PROP_DESC_Id"), Id, true);
            bag.AddProperty(this, "Text", LocalAPIResources.GetString("PROP_Name"), typeof(string), Util.PROP_CAT_Display_Name, LocalAPIResources.GetString("PROP_DESC_Name"), Text, true);
        }
    }

    /// <summary>
    /// XmlSerializer subclass that hands the actual reading and writing to the CUI serialization
    /// reader and writer through the CreateReader and CreateWriter overrides.
    /// </summary>
    internal class QuickAccessToolbarInternalParser : System.Xml.Serialization.XmlSerializer
    {
        /// <summary>
        /// 0 = use inherited Deserialize/Serialize method (the given XML matches this classes schema)
        /// </summary>
        int mnSerialize;

        internal QuickAccessToolbarInternalParser()
        {
        }

        /// <summary>
        /// Wraps the string in an XmlReader that skips whitespace and moves to the first content
        /// node, then lets the inherited Deserialize call the override below. Any exception, or a
        /// null result, yields null.
        /// </summary>
        internal QuickAccessToolbarData Read_QuickAccessToolbarData(string sXml)
        {
            try
            {
                mnSerialize = 0;
                System.IO.StringReader sr = new System.IO.StringReader(sXml);

                System.Xml.XmlReaderSettings t = new System.Xml.XmlReaderSettings();
                t.IgnoreWhitespace = true;

                System.Xml.XmlReader reader = System.Xml.XmlReader.Create(sr, t);
                reader.MoveToContent();
                object result = this.Deserialize(reader);
                reader.Close();
                if (result == null)
                {
                    return null;
                }

                return (QuickAccessToolbarData)result;
            }
            catch (Exception)
            {
            }
            return null;
        }

        /// <summary>
        /// Writes XML indented with four spaces and no XML declaration, and returns the text; any
        /// failure during writing yields null.
        /// </summary>
        internal string Write_QuickAccessToolbarItems(QuickAccessToolbarData data)
        {
            try
            {
                mnSerialize = 0;
                System.IO.StringWriter memoryStream = new System.IO.StringWriter();

                System.Xml.XmlWriterSettings t = new System.Xml.XmlWriterSettings();
                t.Indent = true;
                t.IndentChars = "    ";
                t.OmitXmlDeclaration = true;

                System.Xml.XmlWriter writer = System.Xml.XmlWriter.Create(memoryStream, t);
                this.Serialize(writer, data);
                writer.Close();

                return memoryStream.ToString();
            }
            catch (Exception)
            {
            }
            return null;
        }

        /// <summary>
        /// Fills a fresh QuickAccessToolbarData through the CUI reader; any exception is swallowed
        /// and null is returned.
        /// </summary>
        protected override object Deserialize(System.Xml.Serialization.XmlSerializationReader reader)
        {
            try
            {
                if (mnSerialize == 0)
                {
                    QuickAccessToolbarData tbrData = new QuickAccessToolbarData();
                    ((CuiSerializationReader)reader).Read_QuickAccessToolbarData(tbrData, false, true);
                    return tbrData;
                }
            }
            catch (Exception)
            {
            }
            return null;
        }

        protected override System.Xml.Serialization.XmlSerializationReader CreateReader()
        {
            return new CuiSerializationReader();
        }

        /// <summary>
        /// Input that is not QuickAccessToolbarData is silently ignored. Otherwise the data is
        /// written under a QuickAccessToolbarItems element, and exceptions are swallowed.
        /// </summary>
        protected override void Serialize(object value, System.Xml.Serialization.XmlSerializationWriter writer)
        {
            try
            {
                if (mnSerialize == 0)
                {
                    QuickAccessToolbarData tbrData = value as QuickAccessToolbarData;
                    if (tbrData == null)
                    {
                        return;
                    }

                    ((CuiSerializationWriter)writer).Write_QuickAccessToolbarItems("QuickAccessToolbarItems", null, tbrData, false, false);
                }
            }
            catch (Exception)
            {
            }

        }

        protected override System.Xml.Serialization.XmlSerializationWriter CreateWriter()
        {
            return new CuiSerializationWriter();
        }
    }

    /// <summary>
    /// Plain holder for a toolbar Id and orientation, read and written by
    /// QuickAccessToolbarInternalParser.
    /// </summary>
    public class QuickAccessToolbarData
    {
        public QuickAccessToolbarData()
        {
        }

        string msId;
        public string Id
        {
            get { return msId; }
            set { msId = value; }
        }

        QuickAccessToolbarOrientation mOrientation;
        public QuickAccessToolbarOrientation Orientation
        {
            get { return mOrientation; }
            set { mOrientation = value; }
        }
    }

    /// <summary>
    /// Public entry points; each call builds a new parser, so no reader or writer state is shared
    /// between calls.
    /// </summary>
    public static class QuickAccessToolbarUtil
    {
        public static QuickAccessToolbarData ReadQuickAccessToolbarItems(string sXml)
        {
            QuickAccessToolbarInternalParser parser = new QuickAccessToolbarInternalParser();
            return parser.Read_QuickAccessToolbarData(sXml);
        }

        public static string WriteQuickAccessToolbarItems(QuickAccessToolbarData data)
        {
            QuickAccessToolbarInternalParser parser = new QuickAccessToolbarInternalParser();
            return parser.Write_QuickAccessToolbarItems(data);
        }
    }

    /// <summary>
    /// Resource manager that caches one ResourceSet per culture and loads each set from the
    /// satellite assembly named after the main assembly with .resources appended.
    /// </summary>
    internal class MyResourceManager : System.Resources.ResourceManager
    {
        public MyResourceManager(string baseName, System.Reflection.Assembly assembly)
            : base(baseName, assembly)
        {
        }

        protected override System.Resources.ResourceSet InternalGetResourceSet(System.Globalization.CultureInfo culture, bool createIfNotExists, bool tryParents)
        {
            // Creates the per-culture cache on first use, then returns any set already cached for
            // this culture.
            if (ResourceSets == null)
            {
                ResourceSets = new System.Collections.Hashtable();
            }

            System.Resources.ResourceSet result = (System.Resources.ResourceSet)ResourceSets[culture];
            if (result != null)
            {
                return result;
            }

            System.Reflection.AssemblyName assemblyName = new System.Reflection.AssemblyName();
            assemblyName.Name = this.MainAssembly.GetName().Name + ".resources";
            assemblyName.CultureInfo = culture;
            // Clearing the version lets the satellite assembly load whatever version is found,
            // instead of requiring the main assembly's version.
            assemblyName.Version = null;
            string name = this.GetResourceFileName(culture);

            System.Reflection.Assembly assembly = null;
            try
            {
                assembly = System.Reflection.Assembly.Load(assemblyName);
            }
            catch (System.IO.FileNotFoundException)
            {
                // A missing satellite assembly is rethrown to the caller instead of falling back
                // to a parent culture.
                throw;
            }

            System.IO.Stream stream = assembly.GetManifestResourceStream(name);
            result = new System.Resources.ResourceSet(stream);

            ResourceSets.Add(culture, result);
            return result;
        }
    }

    /// <summary>
    /// Lazily builds one shared resource manager over the customization assembly.
    /// </summary>
    internal class LocalAPIResources
    {
        private static System.Resources.ResourceManager rm_;

        public static string GetString(string name)
        {
            if (rm_ == null)
            {
                // If the assembly cannot be loaded, the key itself is returned and rm_ stays null,
                // so the next call tries the load again.
                System.Reflection.Assembly asm = CustomizationSection.TryLoadAcCustomize(false);
                if (asm != null)
                    rm_ = new MyResourceManager("Autodesk.AutoCAD.Customization.LocalResources", asm);
                else
                    return name;
            }

            return rm_.GetString(name);
        }
    }

    /// <summary>
    /// Top of the ribbon model for a menu group. The tab, panel and tab-selector collections are
    /// created only when first read.
    /// </summary>
    public class RibbonRoot : CustomizationElement
    {
        RibbonTabSourceCollection mRibbonTabs;
        RibbonPanelSourceCollection mRibbonPanels;
        RibbonTabSelectorCollection mRibbonTabSelectors;

        internal RibbonRoot(Autodesk.AutoCAD.Customization.MenuGroup menuGroup)
            : base(menuGroup)
        {
        }

        internal MenuGroup MenuGroup
        {
            get
            {
                return Parent as MenuGroup;
            }
        }

        public RibbonTabSourceCollection RibbonTabSources
        {
            get
            {
                if (mRibbonTabs == null)
                {
                    mRibbonTabs = new RibbonTabSourceCollection(this);
                }

                return mRibbonTabs;
            }
        }

        public RibbonPanelSourceCollection RibbonPanelSources
        {
            get
            {
                if (mRibbonPanels == null)
                {
                    mRibbonPanels = new RibbonPanelSourceCollection(this);
                }

                return mRibbonPanels;
            }
        }

        public RibbonTabSelectorCollection RibbonTabSelectors
        {
            get
            {
                if (mRibbonTabSelectors == null)
                {
                    mRibbonTabSelectors = new RibbonTabSelectorCollection(this);
                }

                return mRibbonTabSelectors;
            }
        }

        /// <summary>
        /// Matches panels by ElementID with an ordinal, case-sensitive comparison; a null or empty
        /// id returns null.
        /// </summary>
        public RibbonPanelSource FindPanel(string id)
        {
            if (string.IsNullOrEmpty(id))
            {
                return null;
            }

            foreach (RibbonPanelSource panel in RibbonPanelSources)
            {
                if (string.CompareOrdinal(id, panel.ElementID) == 0)
                {
                    return panel;
                }
            }

            return null;
        }

        /// <summary>
        /// Returns the first panel having any alias equal to the given one, ignoring case.
        /// </summary>
        public RibbonPanelSource FindPanelWithAlias(string ribbonPanelAlias)
        {
            if (string.IsNullOrEmpty(ribbonPanelAlias))
            {
                return null;
            }

            foreach (RibbonPanelSource panelSource in RibbonPanelSources)
            {
                foreach (string panelSourceAlias in panelSource.Aliases)
                {
                    if (Util.IsEqualNoCase(panelSourceAlias, ribbonPanelAlias))
                    {
                        return panelSource;
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Searches only the items directly inside each panel: a RibbonButton matches on its Text
        /// and a RibbonCommandButton on its MacroID, both compared ordinally. The first match in
        /// panel order wins.
        /// </summary>
        public RibbonItem FindButton(string id)
        {
            if (string.IsNullOrEmpty(id))
            {
                return null;
            }

            foreach (RibbonPanelSource panel in RibbonPanelSources)
            {
                foreach (RibbonItem item in panel.Items)
                {
                    if (item is RibbonButton && string.CompareOrdinal(id, ((RibbonButton)item).Text) == 0)
                    {
                        return item;
                    }
                    if (item is RibbonCommandButton && string.CompareOrdinal(id, ((RibbonCommandButton)item).MacroID) == 0)
                    {
                        return item;
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Matches tabs by ElementID with an ordinal comparison, like FindPanel.
        /// </summary>
        public RibbonTabSource FindTab(string id)
        {
            if (string.IsNullOrEmpty(id))
            {
                return null;
            }

            foreach (RibbonTabSource tab in RibbonTabSources)
            {
                if (string.CompareOrdinal(id, tab.ElementID) == 0)
                {
                    return tab;
                }
            }

            return null;
        }

        public RibbonTabSource FindTabWithAlias(string ribbonTabAlias)
        {
            if (string.IsNullOrEmpty(ribbonTabAlias))
            {
                return null;
            }

            // A dotted alias beginning with this section's "menugroup." (case-insensitively) has
            // that prefix cut off, so "QUADATOR.Home" with group "QUADATOR" searches for "Home"; any
            // other alias is matched as given.
            if (ribbonTabAlias.Contains("."))
            {
                string groupPrefix = this.CustomizationSection.MenuGroupName + ".";
                if (ribbonTabAlias.StartsWith(groupPrefix, StringComparison.InvariantCultureIgnoreCase))
                {
                    ribbonTabAlias = ribbonTabAlias.Substring(groupPrefix.Length);
                }
            }


            foreach (RibbonTabSource tabSource in RibbonTabSources)
            {
                foreach (string tabSourceAlias in tabSource.Aliases)
                {
                    if (Util.IsEqualNoCase(tabSourceAlias, ribbonTabAlias))
                    {
                        return tabSource;
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Removes the panel from the panel list, then from every tab that references it. For each
        /// such tab, it also removes the panel reference from that tab's reference in every
        /// workspace of the section.
        /// </summary>
        public void RemovePanel(RibbonPanelSource panelSource)
        {
            if (panelSource == null)
            {
                return;
            }
            RibbonPanelSources.Remove(panelSource);

            // also remove from RibbonTabSources and all Workspaces
            foreach (RibbonTabSource tabSource in this.CustomizationSection.MenuGroup.RibbonRoot.RibbonTabSources)
            {
                RibbonPanelSourceReference panelRef = tabSource.Find(panelSource.ElementID);
                if (panelRef != null)
                {
                    tabSource.Items.Remove(panelRef);

                    foreach (Workspace workspace in this.MenuGroup.CustomizationSection.Workspaces)
                    {
                        WSRibbonTabSourceReference wsRibbonTabSourceRef = workspace.WorkspaceRibbonRoot.FindTabReference(tabSource.MenuGroup.Name, tabSource.ElementID);
                        if (wsRibbonTabSourceRef != null)
                        {
                            WSRibbonPanelSourceReference wsRibbonPanelSource = wsRibbonTabSourceRef.Find(panelSource.ElementID);
                            if (wsRibbonPanelSource != null)
                            {
                                wsRibbonTabSourceRef.Panels.Remove(wsRibbonPanelSource);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Only the first section whose menu group name matches exactly is searched; a panel in a
        /// later section with the same group name is not found.
        /// </summary>
        public static RibbonPanelSource FindPanelSource(System.Collections.ObjectModel.Collection<CustomizationSection> cuiFiles, string sMenuGroupName, string sId)
        {
            if (string.IsNullOrEmpty(sMenuGroupName))
            {
                return null;
            }

            foreach (CustomizationSection cs in cuiFiles)
            {
                if (string.CompareOrdinal(cs.MenuGroupName, sMenuGroupName) == 0)
                {
                    return cs.MenuGroup.RibbonRoot.FindPanel(sId);
                }
            }

            return null;
        }

        /// <summary>
        /// Flags the RibbonRoot collection of the owning menu group; a root with no MenuGroup
        /// parent reports nothing.
        /// </summary>
        public override void SetIsModified()
        {
            if (Parent != null && Parent is MenuGroup)
            {
                ((MenuGroup)Parent).SetModifiedItems(Autodesk.AutoCAD.Customization.MenuGroup.ItemsCollection.RibbonRoot);
            }
        }

        /// <summary>
        /// Post-processes only the collections that have already been created, so reading data does
        /// not force empty collections into existence.
        /// </summary>
        internal override void PostProcess(ElementBase parent)
        {
            base.PostProcess(parent);
            if (mRibbonTabs != null)
            {
                mRibbonTabs.PostProcessCollection(this);
            }
            if (mRibbonPanels != null)
            {
                mRibbonPanels.PostProcessCollection(this);
            }
            if (mRibbonTabSelectors != null)
            {
                mRibbonTabSelectors.PostProcessCollection(this);
            }
        }
    }
}
