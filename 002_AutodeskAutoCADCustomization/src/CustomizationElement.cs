using System;
using System.Collections.ObjectModel;
using System.Xml.Serialization;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// An element that keeps the revision of its last change and the oldest program revision that
    /// understands it.
    /// </summary>
    public abstract class VersionableElement : ElementBase
    {
        private Revision _revision;

        /// <summary>An element made with a parent takes the current revision; one made for reading gets it from the file.</summary>
        protected VersionableElement(ElementBase parent) : base(parent)
        {
            if (parent != null)
                _revision = CustomizationSection.GetRev();
        }

        protected VersionableElement(ElementBase parent, Revision revision) : this(parent)
        {
            if (revision != null)
                _revision = new Revision(revision);
        }

        /// <summary>The revision of the element's last change.</summary>
        [XmlIgnore]
        public Revision Revision
        {
            get { return _revision; }
        }

        /// <summary>The revision as read from or written to the file.</summary>
        [XmlElement("ModifiedRev")]
        internal Revision SerializedRevision
        {
            get { return _revision; }
            set { _revision = value; }
        }

        /// <summary>Sets the revision to the current program version (user version outside the build environment).</summary>
        public virtual void SetRevision()
        {
            _revision = CustomizationSection.GetRev();
        }

        /// <summary>Called on each change: the element takes the current revision and is marked modified.</summary>
        internal virtual void UpdateRevision()
        {
            SetRevision();
            SetIsModified();
        }

        /// <summary>The oldest program version that understands the element (the file's Revision element).</summary>
        [XmlIgnore]
        public Revision CompatibilityRevision { get; set; }

        /// <summary>
        /// Whether this program version can use the element: its compatibility revision is not
        /// newer than the running version.
        /// </summary>
        [XmlIgnore]
        public bool IsCompatible
        {
            get
            {
                Revision rev = CompatibilityRevision;
                if (rev == null)
                    return true;
                if (rev.MajorVersion != CustomizationSection.CurrMajorVer)
                    return rev.MajorVersion < CustomizationSection.CurrMajorVer;
                return rev.MinorVersion <= CustomizationSection.CurrMinorVer;
            }
        }

        /// <summary>The revision of the last change (as Revision).</summary>
        [XmlIgnore]
        public Revision ModifiedRevision
        {
            get { return _revision; }
        }

        /// <summary>Whether the user changed the element (its revision has a user version).</summary>
        public bool UserModified()
        {
            return _revision != null && _revision.UserVersion > 0;
        }

        /// <summary>Raised when the element or one of its collections changed.</summary>
        public event EventHandler Modified;

        public void FireModifiedEvent()
        {
            if (Modified != null)
                Modified(this, EventArgs.Empty);
            SetIsModified();
        }
    }

    /// <summary>
    /// An element of a customization file with its own identifier (UID) in the section's UID table
    /// and the revision of the last change made to it.
    /// </summary>
    public abstract class CustomizationElement : VersionableElement
    {
        private string prvtUID;

        /// <summary>
        /// An element made with a parent that belongs to a section gets a new UID at once; an
        /// element made for reading (no parent) gets it from the file.
        /// </summary>
        protected CustomizationElement(ElementBase parent) : base(parent)
        {
            if (parent != null)
                IssueUID();
        }

        /// <summary>An element made with a parent, keeping a given revision instead of the current one.</summary>
        protected CustomizationElement(ElementBase parent, Revision revision) : base(parent, revision)
        {
            if (parent != null)
                IssueUID();
        }

        /// <summary>
        /// The element's unique identifier. A new value is entered in the section's UID table when
        /// no other element holds it; the old entry stays for the owners that move their
        /// references themselves (a menu macro re-keys the table in updateMenuMacroUid).
        /// </summary>
        [XmlAttribute("UID")]
        public virtual string ElementID
        {
            get { return prvtUID; }
            set
            {
                if (prvtUID == value)
                    return;
                prvtUID = value;
                UIDTable table = Table;
                if (table == null || Parent == null || value == null)
                    return;
                if (!table.Contains(value))
                    table[value] = this;
                SetIsModified();
            }
        }

        private UIDTable Table
        {
            get
            {
                CustomizationSection cs = CustomizationSection;
                return cs == null ? null : cs.UIDTable;
            }
        }

        /// <summary>Gives the element a new unique identifier when its section has a UID table.</summary>
        internal void IssueUID()
        {
            UIDTable table = Table;
            if (table != null)
                prvtUID = table.IssueUID(prvtUID, GetUIDPrefix(), this);
        }

        /// <summary>The prefix of the UIDs generated for elements of this kind.</summary>
        internal virtual string GetUIDPrefix()
        {
            return "ID" + UserPrefix();
        }

        /// <summary>"U" for user content, nothing in the build environment.</summary>
        internal static string UserPrefix()
        {
            return CustomizationSection.IsBldEnv() ? "" : "U";
        }


        /// <summary>After reading (or after NullifyUID) the element's UID is registered, or a new one issued.</summary>
        internal override void PostProcess(ElementBase parent)
        {
            base.PostProcess(parent);
            CustomizationSection cs = CustomizationSection;
            if (cs == null || cs.UIDTable == null)
                return;
            if (prvtUID == null)
                IssueUID();
            else
                cs.UIDTable.PostProcessElement(this);
        }

        /// <summary>Clears the UID so that the next PostProcess issues a new one.</summary>
        internal void NullifyUID()
        {
            prvtUID = null;
        }


        /// <summary>Adds the element's properties to a property bag for the editor's grid.</summary>
        public virtual void FillPropertyBag(IPropertyBag bag)
        {
        }

        /// <summary>Replaces the element's contents with those of another element of its kind.</summary>
        public virtual void Replace(CustomizationElement element)
        {
        }

        [NonSerialized]
        private System.Collections.Generic.Dictionary<string, bool> _verticalSupport;

        /// <summary>Marks the element as supported (or not) by the vertical product named.</summary>
        internal virtual void SetVerticalSupport(string str, bool value)
        {
            if (_verticalSupport == null)
                _verticalSupport = new System.Collections.Generic.Dictionary<string, bool>(StringComparer.OrdinalIgnoreCase);
            _verticalSupport[str] = value;
            SetIsModified();
        }

        /// <summary>Whether the vertical product named supports the element (all do unless marked otherwise).</summary>
        public bool GetVerticalSupport(string str)
        {
            bool value;
            return _verticalSupport == null || !_verticalSupport.TryGetValue(str, out value) || value;
        }

        /// <summary>Collects the menu macros the element refers to.</summary>
        internal virtual void GetMenuMacros(Collection<MenuMacro> menuMacros)
        {
        }

        public override string ToString()
        {
            return ElementID ?? base.ToString();
        }
    }

    /// <summary>An element that refers to a menu macro by its UID.</summary>
    public abstract class CustomizationReference : CustomizationElement
    {
        private string _macroID;

        protected CustomizationReference(ElementBase parent) : base(parent) { }

        protected CustomizationReference(ElementBase parent, string macroID) : base(parent)
        {
            MacroID = macroID;
        }

        /// <summary>
        /// The UID of the referenced macro. Outside parsing the section's macro references are
        /// moved from the old macro to the new one.
        /// </summary>
        public virtual string MacroID
        {
            get { return _macroID; }
            set
            {
                if (_macroID == value)
                    return;
                string oldValue = _macroID;
                _macroID = value;
                if (!CustomizationSection.IsParsing && Parent != null)
                {
                    CustWrap cui = GetCUI();
                    if (cui != null)
                        cui.UpdateMacroRef(oldValue, _macroID, this);
                    UpdateRevision();
                }
            }
        }

        /// <summary>The referenced macro, looked up in the section's UID table.</summary>
        [XmlIgnore]
        public MenuMacro MenuMacroReference
        {
            get
            {
                CustomizationSection cs = CustomizationSection;
                if (_macroID == null || cs == null)
                    return null;
                return cs.UIDTable[_macroID] as MenuMacro;
            }
        }

        internal override void PostProcess(ElementBase parent)
        {
            base.PostProcess(parent);
            AddMacroRef(this);
        }

        /// <summary>The referenced macro's properties (when it resolves) and the read-only macro UID.</summary>
        protected void addProperties(IPropertyBag bag, bool includeImages, bool includeName)
        {
            MenuMacro mm = MenuMacroReference;
            if (mm != null)
                mm.macro.addProperties(bag, includeImages, includeName);
            string desc = string.Format(LocalAPIResources.GetString("PROP_Description_UID"),
                                        LocalAPIResources.GetString("NAME_MenuItem"));
            bag.AddProperty(this, "MacroID", LocalAPIResources.GetString("PROP_Name_UID"),
                            typeof(string), Util.PROP_CAT_Advanced, desc, MacroID, true);
        }

        /// <summary>
        /// Records in the section that an element (a reference, menu item, toolbar button or
        /// ribbon command) uses the macro its MacroID names.
        /// </summary>
        internal static void AddMacroRef(CustomizationElement item)
        {
            System.Reflection.PropertyInfo property = item.GetType().GetProperty("MacroID", typeof(string));
            string macroID = property == null ? null : (string)property.GetValue(item, null);
            if (macroID == null || item.CustomizationSection == null)
                return;
            CustWrap cui = item.GetCUI();
            if (cui != null)
                cui.AddMacroRef(macroID, item);
        }
    }
}
