/*
 * A named temporary override in a MenuGroup: one OverrideKey plus two OverrideItems naming the
 * macros run on key down and key up, kept in a two-slot array. The constructors register the
 * override in the parent's TemporaryOverrides collection, and the main one makes a unique default
 * name and fresh macros when none are given. Setting Key fires a shortcut-changed event on the
 * parent and keeps a mirror override for the other shift key, with the same name, description and
 * macros. PostProcess fills in missing down or up items after loading, and Replace copies another
 * override's key, texts and macros into this one.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Xml.Serialization;

namespace Autodesk.AutoCAD.Customization
{
    
    // represents overrides
    [XmlType]
    public class TemporaryOverride : CustomizationElement, IShortcutKeyCombo
    {
        /// <summary>
        /// Used for XML loading; no parent, no collection entry and no override items yet.
        /// </summary>
        internal TemporaryOverride() : base(null) { m_wasShiftKeyBefore = false; }
        
        /// <summary>
        /// Stores the key directly, bypassing the Key setter, so no event fires and no further
        /// mirror is made; the caller must set DownOverride and UpOverride.
        /// </summary>
        internal TemporaryOverride(MenuGroup parent, OverrideKey key) : base(parent)
        {
            m_key = key;
            Parent.TemporaryOverrides.Add(this);
        }

        /// <summary>
        /// The override items stay null until they are assigned or PostProcess creates them.
        /// </summary>
        public TemporaryOverride(MenuGroup parent) : base(parent)
        {
            m_key = new OverrideKey(string.Empty);
            Parent.TemporaryOverrides.Add(this);   
        }
        
        /// <summary>
        /// Index -1 means the new override is appended.
        /// </summary>
        public TemporaryOverride(MenuGroup parent, MenuMacro menuMacro) : this(parent, null /*source*/, menuMacro, null /*menuMacroKeyUp*/, -1) { }

        public TemporaryOverride(MenuGroup parent, MenuMacro menuMacroKeyDown, MenuMacro menuMacroKeyUp) : this(parent, null /*source*/, menuMacroKeyDown, menuMacroKeyUp, -1) { }

        public TemporaryOverride(MenuGroup parent, TemporaryOverride source, int index) : this(parent, source, null, null, index) { }
        
        internal TemporaryOverride(MenuGroup parent, TemporaryOverride source, MenuMacro menuMacroKeyDown, MenuMacro menuMacroKeyUp, int index) : base(parent)
        {
            // copy constructor scenario
            if (null != source)
            {
                // The source's OverrideKey instance is shared, not copied; its macros are not
                // reused, since fresh ones are created below when none are passed.
                m_key = source.Key;
                Name = source.Name;
                Description = source.Description;
            }
            else
            {
                m_key = new OverrideKey(string.Empty);
                Description = string.Empty;
    
                string DefaultTOName = LocalAPIResources.GetString("CSTW_DefaultTOName");
                string strName = string.Empty;
                int i = 0;
                // Tries the default name with suffix 1, 2, 3 and so on: if suffixes 1 and 2 are
                // taken, the name gets suffix 3.
                do
                {
                    i++;
                    strName = DefaultTOName + i.ToString();
                } while (!Parent.TemporaryOverrides.IsNameFree(strName));
                Name = strName;
            }

            if (null == menuMacroKeyDown) // create overrides
                menuMacroKeyDown = Parent.GetCUI().CreateNewMenuMacro();
            var down = new OverrideItem(menuMacroKeyDown.ElementID, OverrideKeyState.Down, this);
            DownOverride = down;

            if (null == menuMacroKeyUp) // create overrides
            {
                menuMacroKeyUp = Parent.GetCUI().CreateNewMenuMacro();
                // Only the new up macro gets an empty command; the new down macro keeps what
                // CreateNewMenuMacro gave it.
                menuMacroKeyUp.macro.Command = string.Empty;
            }
            OverrideItem up = new OverrideItem(menuMacroKeyUp.ElementID, OverrideKeyState.Up, this);
            UpOverride = up;
            // An index from 0 to Count-1 inserts at that place; anything else, including Count
            // itself, appends.
            if (index > -1 && index < Parent.TemporaryOverrides.Count)
                Parent.TemporaryOverrides.Insert(index, this);
            else
                Parent.TemporaryOverrides.Add(this);
        }

        [XmlElement("Key")]
        internal OverrideKey Key
        {
            get { 
                return m_key; 
            }
            set
            {
                // remember whether this was a shift key this prior change
                if (m_key != null)
                    m_wasShiftKeyBefore = m_key.isShiftKey();
                else
                    m_wasShiftKeyBefore = false;

                // Compares references, so assigning a different OverrideKey with the same code
                // still counts as a change.
                if (!ReferenceEquals(m_key, value))
                {
                    m_key = value;
                    if (null != Parent)
                        Parent.FireShortcutKeyChanged(this, ShortcutKeyChangeAction.KeyChanged); 

                    maintainDuplicateShiftOverride();
                    UpdateRevision();
                }
            }
        }

        private OverrideKey m_key;

        /// <summary>
        /// First removes any other shift-key override with the same name when the old key was a
        /// shift key, then, if the new key is a shift key, adds a mirror on the opposite shift key.
        /// Changing from left shift to right shift therefore replaces the old mirror with a new
        /// one.
        /// </summary>
        private void maintainDuplicateShiftOverride()
        {
            if (null == Parent) return;

            Boolean isShiftKeyNow = Key.isShiftKey();
            if (m_wasShiftKeyBefore || isShiftKeyNow)
            {
                TemporaryOverrideCollection coll = Parent.TemporaryOverrides;
                int index = coll.IndexOf(this);

                // remove the old one, first
                if (m_wasShiftKeyBefore)
                {
                    foreach (TemporaryOverride ov in coll) 
                    {
                        if (!ReferenceEquals(ov, this) && ov.Key.isShiftKey() && 
                            0 == ov.Name.CompareTo(Name))
                        {
                            IList list = coll;
                            list.Remove(ov);
                            // Leaving the loop right after the removal keeps the enumeration from
                            // continuing over the changed collection.
                            break;
                        }
                    }
                }

                // make a new one
                if (isShiftKeyNow)
                {
                    // Left shift "0x2A" gets a "0x36" mirror; any other shift code gets "0x2A".
                    OverrideKey key = new OverrideKey(0 == string.Compare("0x2A", Key.Code, true) ? "0x36" : "0x2A");
                    // This constructor adds the mirror to the parent's collection itself and sets
                    // its key without calling the Key setter.
                    TemporaryOverride ov = new TemporaryOverride(Parent, key);
                    ov.Name = Name;
                    ov.Description = Description;
                    // New items point at the same macro IDs, so both overrides run the same down
                    // and up macros.
                    ov.DownOverride = new OverrideItem(DownOverride.MacroID, DownOverride.KeyState, ov);
                    ov.UpOverride = new OverrideItem(UpOverride.MacroID, UpOverride.KeyState, ov);
                }
            }
        }

        private Boolean m_wasShiftKeyBefore; // cache what this was before the last update

        internal void ResetKeys(uint scancode)
        {
            // Throws for any code KeyClassifier rejects.
            if (!KeyClassifier.isValidOverrideKey(scancode))
                throw new ArgumentOutOfRangeException("Input invalid scan code!");
            uint convertedCode = 0;
            KeyClassifier.convertKey((System.Windows.Forms.Keys)scancode, false, ref convertedCode);
            // Goes through the Key setter, so events and shift mirroring apply.
            Key = new OverrideKey(convertedCode);
        }

        public Boolean IsShiftKey()
        {
            return Key.isShiftKey();
        }

        public Boolean IsLeftShiftKey()
        {
            return Key.isLeftShiftKey();
        }

        public Boolean IsRightShiftKey()
        {
            return Key.isRightShiftKey();
        }

        public string OverrideShortcutKey
        {
            set
            {
                uint scancode = 0;
                // An empty string passes scan code 0 to ResetKeys.
                if (value == "") {
                    ResetKeys(scancode);
                    return;
                }

                scancode = KeyClassifier.ParseOverrideKeyString(value);
                // A string that parses to 0 leaves the key unchanged without an error.
                if(0 != scancode) ResetKeys(scancode);
            }
            get { return Key.ToString(); }
        }

        // just a wrapper around the Name
        [XmlIgnore]
        public string Name
        {
            set
            {
                if (Name != value)
                {
                    // The comparison above is on the display text, so setting the same text again
                    // does nothing.
                    _name = XlateString.Assign(this, _name, value);
                    Parent.FireShortcutKeyChanged(this, ShortcutKeyChangeAction.NameChanged);

                    UpdateRevision();
                }
            }
            get { return XlateString.ToString(_name); }
        }

        private XlateString _name;

        [XmlElement("Name")]
        internal XlateString SerializedName
        {
            get
            {
                // Raw XlateString for XML; setting it skips the change event and revision update.
                return _name;
            }
            set
            {
                _name = value;
            }
        }

        [XmlIgnore]
        public string Description { 
            set
            {
                if (Description != value)
                {
                    m_description = XlateString.Assign(this, m_description, value);

                    UpdateRevision();
                }
            }
            get { return XlateString.ToString(m_description); }
        }

        private XlateString m_description;

        [XmlElement("Description")]
        internal XlateString SerializedDescription
        {
            get
            {
                // Raw XlateString for XML, without revision update.
                return m_description;
            }
            set
            {
                m_description = value;
            }
        }

        /// <summary>
        /// Slot 0 holds the key-down item and slot 1 the key-up item.
        /// </summary>
        [XmlElement("OverrideItem", typeof(OverrideItem))]
        private OverrideItem[] _overrideItems = new OverrideItem[2];

        [XmlIgnore]
        public MenuGroup Parent
        {
            get { return (MenuGroup)base.Parent; }
            set { base.Parent = value; }
        }

        public override void SetIsModified()
        {
            // Marks the parent's whole TemporaryOverrides collection as modified.
            if (Parent != null)
                Parent.SetModifiedItems(MenuGroup.ItemsCollection.TemporaryOverrides);
        }

        // Keydown
        public OverrideItem DownOverride
        {
            get { return _overrideItems[0]; }
            set { _overrideItems[0] = value; }
        }
        
        // Keyup
        public OverrideItem UpOverride
        {
            get { return _overrideItems[1]; }
            set { _overrideItems[1] = value; }
        }

        #region ShortcutKeyCombo

        public string ShortcutKey()
        {
            return Key.ToString();
        }

        public string ShortcutName()
        {
            return this.Name;
        }

        #endregion

        internal override void PostProcess(ElementBase par)
        {
            base.PostProcess((MenuGroup)par);
            // After loading, a missing item gets a fresh macro; unlike the constructor, the new up
            // macro's command is left as created.
            if (null == DownOverride)
            {
                var newMacroDown = par.CustomizationSection.CreateNewMenuMacro();
                DownOverride = new OverrideItem(newMacroDown.ElementID, OverrideKeyState.Down, this);
            }
            else
                DownOverride.PostProcess(this);

            if (null == UpOverride)
            {
                var newMacroUp = par.CustomizationSection.CreateNewMenuMacro();
                UpOverride = new OverrideItem(newMacroUp.ElementID, OverrideKeyState.Up, this);
            }
            else
                UpOverride.PostProcess(this);

            UIDTable support = this.CustomizationSection.UIDTable;
            // Only the description's translatable string is post-processed through the UID table
            // here.
            support.PostProcessXlateString(m_description);
        }

        internal override String GetUIDPrefix()
        {
            return "OVR" + UserPrefix();
        }
        
        public override void FillPropertyBag(IPropertyBag bag)
        {
            bag.AddProperty(this, "Name", LocalAPIResources.GetString("PROP_Name_Name"), typeof(string), Util.PROP_CAT_General, LocalAPIResources.GetString("PROP_Description_Shortcut_Name"), Name);
            bag.AddProperty(this, "Description", LocalAPIResources.GetString("PROP_Name_Description"), typeof(string), Util.PROP_CAT_General, LocalAPIResources.GetString("PROP_Description_Shortcut_Description"), Description);
            string propertyName = LocalAPIResources.GetString("PROP_Name_Shortcut_keys");
            string category = Util.PROP_CAT_Shortcut;
            bag.AddProperty(this, "OverrideShortcutKey", propertyName, typeof(string), category, LocalAPIResources.GetString("PROP_Description_Shortcut_keys"), OverrideShortcutKey, "Autodesk.AutoCAD.Customization.OverrideKeysEditor", PropertyConverters.NOCONVERTER);
            // The third argument is true only for the key-down item, so each macro's command
            // property is added with its own state.
            DownOverride.MenuMacroReference.macro.addCommandProperty(bag, true, DownOverride.KeyState == OverrideKeyState.Down);
            UpOverride.MenuMacroReference.macro.addCommandProperty(bag, true, UpOverride.KeyState == OverrideKeyState.Down);

            // Adds one internal read-only availability row per entry in mDiffs, each shown as
            // true.
            if (CustomizationSection.IsQuadatorBldEnv() && this.CustomizationSection.mDiffs != null)
            {
                foreach (var mod in this.CustomizationSection.mDiffs)
                {
                    bag.AddProperty(this, "", mod.MenuGroupDisplayName, typeof(bool), Util.PROP_CAT_Internal, "Is this Temporary Override available in " + mod.MenuGroupName + " products?", true, "", PropertyConverters.LocalizedBooleanConverter);
                }
            }
        }

        public override void Replace(CustomizationElement element)
        {
            TemporaryOverride src = element as TemporaryOverride;
            if (null == src)
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));

            Description = src.Description;
            // Runs the Key setter, so the source's key instance is shared and the key-change event
            // and shift mirroring happen here.
            Key = src.Key;
            Name = src.Name;

            // The source's macros are reused by reference; a missing one is replaced by a new
            // macro, with an empty command for the up side.
            MenuMacro up = null != src.UpOverride ? src.UpOverride.MenuMacroReference : null;
            MenuMacro down = null != src.DownOverride ? src.DownOverride.MenuMacroReference : null;

            if (null == down)
                down = Parent.GetCUI().CreateNewMenuMacro();
            DownOverride = new OverrideItem(down.ElementID, OverrideKeyState.Down, this);

            if (null == up)
            {
                up = Parent.GetCUI().CreateNewMenuMacro();
                up.macro.Command = string.Empty;
            }
            UpOverride = new OverrideItem(up.ElementID, OverrideKeyState.Up, this);

            // The ID is copied only when it differs ignoring case.
            if (!Util.IsEqualNoCase(ElementID, src.ElementID))
                ElementID = src.ElementID;

        }
    }
}
