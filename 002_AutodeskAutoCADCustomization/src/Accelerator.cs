/*
 * Defines the customization elements that bind shortcut key combinations to menu macros, the macro
 * definitions with their names, commands, help text, images and tooltips, and small event-argument
 * holders raised when these change. A MenuAccelerator adds itself to its MenuGroup's Accelerators
 * list when constructed, and it reads and writes its name through the referenced menu macro, so
 * renaming it renames that Macro and raises events on both. Macro setters mostly follow one
 * pattern: compare with the current value, store, call UpdateRevision, then notify listeners or
 * flag a rebuild where a parent chain exists. ToolTip keeps only values set explicitly and
 * otherwise falls back to its owning Macro.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml.Serialization;
using System.ComponentModel;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// Shortcut-key binding inside a MenuGroup: holds a key combination and refers to a menu macro
    /// by its element ID.
    /// </summary>
    [XmlType()]
    public class MenuAccelerator : CustomizationReference, IShortcutKeyCombo
    {
        /// <summary>
        /// Current key combination; replaced through KeyCombo so that change notification and
        /// revision updates run.
        /// </summary>
        AcceleratorKeyCombo m_keyCombo;

        /// <summary>
        /// Parameterless constructor with no parent; it neither builds a key combination nor joins
        /// any Accelerators list.
        /// </summary>
        internal MenuAccelerator() : base(null)
        {
            return;
        }

        /// <summary>
        /// Constructor to create a MenuAccelerator
        /// </summary>
        public MenuAccelerator(MenuMacro menuMacro, MenuGroup parent) : this(menuMacro, null, null, false, parent, -1)
        {
            return;
        }

        /// <summary>
        /// Constructor to create a MenuAccelerator
        /// </summary>
        public MenuAccelerator(MenuMacro menuMacro, MenuGroup parent, int index) : this(menuMacro, null, null, false, parent, index)
        {
            return;
        }

        /// <summary>
        /// Takes the key text and the key as separate strings; a null for either is treated as an
        /// empty string.
        /// </summary>
        internal MenuAccelerator(MenuMacro menuMacro, string acceleratorKeys, string key, bool useVirtual, MenuGroup parent) : this(menuMacro, acceleratorKeys, key, useVirtual, parent, -1)
        {
            return;
        }

        /// <summary>
        /// Principal constructor: the base receives the macro's ElementID as the reference, or null
        /// when no macro is given.
        /// </summary>
        internal MenuAccelerator(MenuMacro menuMacro, string acceleratorKeys, string key, bool useVirtual, MenuGroup parent, int index)
            : base(parent, menuMacro == null ? null : menuMacro.ElementID)
        {
            if (acceleratorKeys == null)
                acceleratorKeys = "";
            if (key == null)
                key = "";

            //If no key given, then we don't want to use the virtual keycode
            if ((acceleratorKeys.Length == 0) &&
                (key.Length == 0))
            {
                // With no modifier text and no key there is nothing for a virtual key code to
                // describe, so the flag is cleared whatever the caller passed.
                useVirtual = false;
            }

            m_keyCombo = new AcceleratorKeyCombo(acceleratorKeys, key, useVirtual);

            // Inserts at index only when it falls inside the current list; otherwise the
            // accelerator is appended. With 3 accelerators, index 1 inserts at position 1, while
            // index 3 or -1 appends as the fourth.
            if ((index > -1) && (index < Parent.Accelerators.Count))
                Parent.Accelerators.Insert(index, this);
            else
                Parent.Accelerators.Add(this);
        }

        public MenuAccelerator(MenuMacro menuMacro, string acceleratorKeyCombination, MenuGroup parent) : this(menuMacro, acceleratorKeyCombination, parent, -1)
        {
            return;
        }
        /// <summary>
        /// Parses one combined key string; null becomes empty. Placement follows the same
        /// insert-or-append rule as the other constructors.
        /// </summary>
        public MenuAccelerator(MenuMacro menuMacro, string acceleratorKeyCombination, MenuGroup parent, int index)
            : base(parent, menuMacro == null ? null : menuMacro.ElementID)
        {
            if (acceleratorKeyCombination == null)
                acceleratorKeyCombination = "";

            m_keyCombo = new AcceleratorKeyCombo(acceleratorKeyCombination);

            if ((index > -1) && (index < Parent.Accelerators.Count))
                Parent.Accelerators.Insert(index, this);
            else
                Parent.Accelerators.Add(this);
        }

        public MenuAccelerator(MenuAccelerator sourceAccelerator, MenuGroup parent) : this(sourceAccelerator, parent, -1)
        {
            return;
        }
        /// <summary>
        /// Copy constructor for placing an accelerator under another group; the new accelerator
        /// gets its own element identity from base(parent).
        /// </summary>
        public MenuAccelerator(MenuAccelerator sourceAccelerator, MenuGroup parent, int index)
            : base(parent)
        {
            //Inherit from source accelerator
            if (sourceAccelerator.MenuMacroReference != null)
            {
                //If it was already copied, this will return the same reference, otherwise
                //the reference will be to the cloned array.
                MenuMacro copyMac = parent.CustomizationSection.CloneMenuMacro(sourceAccelerator.MenuMacroReference, false);
                // Points the copy at the cloned macro's ID. Without a source macro reference,
                // MacroID is left as base(parent) set it.
                MacroID = copyMac.ElementID;
            }

            // Builds a new AcceleratorKeyCombo from the source's combination instead of sharing
            // the source's object.
            m_keyCombo = new AcceleratorKeyCombo(sourceAccelerator.KeyCombo);

            if ((index > -1) && (index < Parent.Accelerators.Count))
                Parent.Accelerators.Insert(index, this);
            else
                Parent.Accelerators.Add(this);
        }

        internal AcceleratorKeyCombo KeyCombo
        {
            get
            {
                return m_keyCombo;
            }
            set
            {
                // Nothing happens when the new combination equals the current one by !=, so
                // setting it again raises no event and leaves the revision alone.
                if (m_keyCombo != value)
                {
                    m_keyCombo = value;

                    // A detached accelerator still gets its revision updated but notifies no
                    // listeners.
                    if (Parent != null)
                        Parent.FireShortcutKeyChanged(this, ShortcutKeyChangeAction.KeyChanged);

                    //Update revision
                    UpdateRevision();
                }
            }
        }


        /// <summary>
        /// Get the menu group parent of the accelerator
        /// </summary>
        [XmlIgnore]
        public MenuGroup Parent
        {
            set { base.Parent = value; }
            // Casts the base parent, so it throws InvalidCastException if that parent is not a
            // MenuGroup.
            get { return (MenuGroup)base.Parent; }
        }

        /// <summary>
        /// Set the IsModified flag of the accelerator to true, and add the accelerator to the list
        /// of MenuGroup's ModifiedItems.
        /// </summary>
        public override void SetIsModified()
        {
            // Only flags the parent group's accelerator collection as modified; a detached
            // accelerator records nothing.
            if (Parent != null)
                Parent.SetModifiedItems(MenuGroup.ItemsCollection.Accelerators);
        }

        /// <summary>
        /// Get or set the name of the accelerator
        /// </summary>
        [XmlIgnore]
        public string Name
        {
            // Reads through the referenced menu macro, so the accelerator has no name of its own.
            get { return MenuMacroReference.macro.Name; }
            set 
            { 
                // The Macro.Name setter runs first; it checks the name, updates the macro's
                // revision and raises its own rename event before the group's NameChanged event
                // below.
                MenuMacroReference.macro.Name = value;
                Parent.FireShortcutKeyChanged(this, ShortcutKeyChangeAction.NameChanged);
            }
        }


        public string AcceleratorShortcutKey
        {
            get
            {
                return KeyCombo.ToString();
            }

            set
            {
                // Compares the text form, so a value that prints the same as the current
                // combination is ignored without validation.
                if (value != KeyCombo.ToString())
                    ResetKeys(value);
            }
        }

        /// <summary>
        /// Checks if the keys are valid, and if they are resets them to the specified keys
        /// </summary>
        internal void ResetKeys(string keys)
        {
            // Null is treated as empty, and empty skips validation, so an empty string clears the
            // keys rather than throwing.
            if (keys == null)
                keys = "";

            if (keys.Length != 0)
            {
                // A non-empty string that fails validation throws before KeyCombo changes, leaving
                // the old combination in place.
                if (!AcceleratorKeyCombo.IsValidKey(keys))
                    throw new ArgumentOutOfRangeException("Invalid keys combination!");
            }

            // Assigning through KeyCombo raises KeyChanged and updates the revision.
            KeyCombo = new AcceleratorKeyCombo(keys);
        }

        /// <summary>
        /// Returns the shortcut key.
        /// </summary>
        public string ShortcutKey()
        {
            // Same text as AcceleratorShortcutKey, exposed as a method for IShortcutKeyCombo
            // callers.
            return AcceleratorShortcutKey;
        }

        /// <summary>
        /// Returns the shortcut's name.
        /// </summary>
        public string ShortcutName()
        {
            // Reads the referenced macro's name directly, like the Name getter.
            return MenuMacroReference.macro.Name;
        }

        //Replace.  Should use the same ID, though.
        public override void Replace(CustomizationElement element)
        {
            // Any element that is not a MenuAccelerator is rejected with a localized
            // InvalidCastException.
            MenuAccelerator newAcc = element as MenuAccelerator;

            if (newAcc == null)
            {
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            }

            // Each assignment goes through its property, so replacing raises key and name change
            // events as if edited by hand.
            KeyCombo = newAcc.KeyCombo;
            MacroID = newAcc.MacroID;
            Name = newAcc.Name;
            // IDs that differ only in letter case count as equal, so the existing ElementID is
            // kept in that case.
            if (!Util.IsEqualNoCase(ElementID, newAcc.ElementID))
            {
                ElementID = newAcc.ElementID;
            }

            //Does not replace itself, parent and index.

            return;
        }

        internal override string GetUIDPrefix()
        {
            // Accelerator UIDs start with "MA" followed by the user prefix from the base class.
            return "MA" + UserPrefix();
        }

        internal override void PostProcess(ElementBase mr)
        {
            // The element passed in must be a MenuGroup; any other type makes the cast throw.
            base.PostProcess((MenuGroup)mr);
        }

        /// <summary>
        /// Add the properties of this accelerator to the IProprertyBag interface.
        /// </summary>
        public override void FillPropertyBag(IPropertyBag bag)
        {
            // Name is added first and always, even when no macro is referenced.
            bag.AddProperty(this, "Name", LocalAPIResources.GetString("PROP_Name_Name"),
                typeof(string), Util.PROP_CAT_General, LocalAPIResources.GetString("PROP_Description_MenuItem_Name"),
                Name);

            // Macro-related properties appear only when a macro ID is set; both flags are false,
            // so no images and no second name entry are added.
            if (MacroID != null)
            {
                addProperties(bag, false, false);
            }

            // The shortcut keys are edited through a named key editor type with no value
            // converter.
            bag.AddProperty(this, "AcceleratorShortcutKey", LocalAPIResources.GetString("PROP_Name_Shortcut_keys"),
                typeof(string), Util.PROP_CAT_Access, LocalAPIResources.GetString("PROP_Description_Shortcut_keys"),
                AcceleratorShortcutKey, "Autodesk.AutoCAD.Customization.AcceleratorKeysEditor", PropertyConverters.NOCONVERTER);

            // In that build environment each recorded diff adds one internal boolean row named
            // after its menu group, always shown as true.
            if (CustomizationSection.IsQuadatorBldEnv() && CustomizationSection.mDiffs != null)
            {
                foreach (CustomizationModification diff in this.CustomizationSection.mDiffs)
                {
                    bag.AddProperty(this, "", diff.MenuGroupDisplayName, typeof(bool),
                        Util.PROP_CAT_Internal,
                        "Is this Menu Accelerator available in " + diff.MenuGroupName + " products?", true, "",
                        PropertyConverters.LocalizedBooleanConverter
                        );
                }
            }
        }

    } //end MenuAccelerator

    /// <summary>
    /// You can use Macro objects to define the behavior of the corresponding user interface elements. 
    /// </summary>
    [XmlType()]
    public class Macro : VersionableElement, IImageContainer
    {
        /// <summary>
        /// Translatable name storage; Name converts it to plain text.
        /// </summary>
        XlateString _name;

        /// <summary>
        /// Get or set the name of the macro.
        /// </summary>
        [XmlIgnore]
        public string Name
        {
            // Reads the plain text of the stored XlateString.
            get { return XlateString.ToString(_name); }
            set 
            {
                // Setting the same name does nothing: no validation, no revision change and no
                // event.
                if (Name != value)
                {
                    string oldName = Name;

                    // A null or empty name is rejected only when it differs from the current name.
                    if (value == null || value.Length == 0)
                        throw new ArgumentOutOfRangeException("Name", value, LocalAPIResources.GetString("ERROR_Command_Name_cannot_be_null"));
                    _name = XlateString.Assign(this, _name, value);

                    UpdateRevision();

                    // Needs a three-level parent chain above the macro. The event carries the name
                    // read before the assignment.
                    Parent.Parent.Parent.FireMacroNameChanged(this, oldName);
                }
            }
        }

        /// <summary>
        /// Raw access to the name storage. Constructors and copies use it to skip validation,
        /// revision updates and events.
        /// </summary>
        [XmlElement("Name")]
        internal XlateString SerializedName
        {
            get { return _name; }
            set { _name = value; }
        }


        /// <summary>
        /// Created on first read, so the Tags getter never returns null.
        /// </summary>
        System.Collections.Specialized.StringCollection _tags;
        ///<summary>Get or set the tags of the macro</summary>
        [XmlElement("Tags", typeof(string))]
        public System.Collections.Specialized.StringCollection Tags
        {
            get 
            {
                if (_tags == null)
                    _tags = new System.Collections.Specialized.StringCollection();
                return _tags;
            }
            set 
            {
                // Compared by reference, so only assigning a different collection updates the
                // revision; adding items to the collection returned by the getter does not.
                if (_tags != value)
                {
                    _tags = value;
                    UpdateRevision();
                }
            }
        }



        /// <summary>
        /// Raw command text; internal code can write it directly and skip UpdateRevision.
        /// </summary>
        internal string m_command;

        /// <summary>
        /// Command string that will be sent to AutoCAD on button press.
        /// </summary>
        public string Command
        {
            get { return m_command; }
            set
            {
                // Plain string comparison; unlike Name, null and empty values are accepted.
                if (m_command != value)
                {
                    m_command = value;

                    UpdateRevision();
                }
            }
        }


        XlateString m_helpstring;

        /// <summary>
        /// Returns a localized help string for the macro.
        /// </summary>
        [XmlIgnore]
        public string HelpString
        {
            get { return XlateString.ToString(m_helpstring); }
            set
            {
                // No empty check: any value different from the current text is stored.
                if (HelpString != value)
                {
                    m_helpstring = XlateString.Assign(this, m_helpstring, value);

                    UpdateRevision();
                }
            }
        }

        [XmlElement("HelpString")]
        internal XlateString SerializedHelpString
        {
            get { return m_helpstring; }
            set { m_helpstring = value; }
        }

        /// <summary>
        /// Translatable command-line name storage, read and written through CLICommand.
        /// </summary>
        XlateString _clicmd;
        /// <summary>
        /// Returns the textual command that represents the command in AutoCAD's command line. 
        /// This information is used by AutoCAD's command auto-complete.
        /// </summary>
        public string CLICommand
        {
            get { return XlateString.ToString(_clicmd); }
            set
            {
                if (CLICommand != value)
                {
                    _clicmd = XlateString.Assign(this, _clicmd, value);

                    UpdateRevision();
                }
            }
        }

        internal XlateString SerializedCLICommand
        {
            get { return _clicmd; }
            set { _clicmd = value; }
        }



        /// <summary>
        /// Created lazily by the ToolTip getter and owned by this macro.
        /// </summary>
        ToolTip m_tooltip;

        /// <summary>
        /// Returns the tool tip that is associated with the button.
        /// </summary>
        public ToolTip ToolTip
        {
            get
            {
                // Reading ToolTip always produces an object, which later code such as PostProcess
                // depends on.
                if (m_tooltip == null)
                    m_tooltip = new ToolTip(this);
                return m_tooltip;
            }
            // The setter accepts null; the next read then creates a fresh empty ToolTip.
            set { m_tooltip = value; }
        }




        /// <summary>
        /// Image names or paths, possibly rewritten by loose-image registration; they are not
        /// bitmaps.
        /// </summary>
        string m_smallImage;
        string m_largeImage;

        /// <summary>
        /// Returns the 16x16 image associated with the button.
        /// </summary>
        public string SmallImage
        {
            get { return m_smallImage; }
            set
            {
                // The current value is passed as the old value so the helper can skip no-op
                // changes and report both names.
                SetImageHelper(value, m_smallImage, true);
            }
        }

        /// <summary>
        /// Returns the 32x32 image associated with the button.
        /// </summary>
        public string LargeImage
        {
            get { return m_largeImage; }
            set
            {
                SetImageHelper(value, m_largeImage, false);
            }
        }

        void SetImageHelper(string value, string oldValue, bool small)
        {
            string newValue = value;
            // A non-null, non-resource image is registered as a loose image, but only when the
            // macro has a parent, a customization section and an attached CUI; the name returned
            // by that registration is what gets stored.
            if (newValue != null && this.Parent != null && this.CustomizationSection != null
                && this.CustomizationSection.CUI != null
                && MenuPackage.GetImageType(newValue, this.CustomizationSection.CUIFileName) != MenuPackage.ImageType.eResourceImage)
                newValue = this.CustomizationSection.CUI.addLooseImage(newValue, this.CustomizationSection);

            // Compared after registration, so a path that registers to the already stored name
            // counts as no change: no revision update, no rebuild flag and no event.
            if (newValue == oldValue)
                return;

            if (small)
                m_smallImage = newValue;
            else
                m_largeImage = newValue;

            UpdateRevision();

            // The rebuild flag is raised only for attached macros; the image event below fires
            // either way.
            if (Parent != null)
                this.CustomizationSection.SetMNRRebuildRequired();

            FireImageUpdated(oldValue, newValue);

        }

        public System.Drawing.Bitmap SmallImageBitmap
        {
            get
            {
                return GetImageBitmapHelper(true);
            }
        }

        public System.Drawing.Bitmap LargeImageBitmap
        {
            get
            {
                return GetImageBitmapHelper(false);
            }
        }

        /// <summary>
        /// Looks up an image in fallback order: the host image cache, then the CUI loose-image
        /// cache, then the menu package if the name is a package loose file, then the host cache
        /// again with false. The steps after the first run only when the macro has a parent.
        /// </summary>
        System.Drawing.Bitmap GetImageBitmapHelper(bool small)
        {
            string imageName = small ? m_smallImage : m_largeImage;

            // A null or empty image name gives null without any lookup.
            if (string.IsNullOrEmpty(imageName))
                return null;

            System.Drawing.Bitmap bitmap =
                CustomizationSection.HostServices.GetCachedImage(imageName, true);

            if (bitmap == null)
            {
                if (Parent != null)
                {
                    if (GetCUI().LooseImageCache.ContainsKey(imageName))
                    {
                        // Entries in that cache are CustWrap.CachedImage; its Bitmap may itself be
                        // null, which lets the search go on.
                        bitmap = ((CustWrap.CachedImage)GetCUI().LooseImageCache[imageName]).Bitmap;

                    }

                    if (bitmap == null && MenuPackage.GetImageType(imageName, this.CustomizationSection.CUIFileName) == MenuPackage.ImageType.ePackageLooseFile)
                    {
                        bitmap = MenuPackage.GetBitmapFromPackage(this.CustomizationSection.CUIFileName, imageName);
                    }

                    if (bitmap == null)
                        bitmap = CustomizationSection.HostServices.GetCachedImage(imageName, false);

                }
            }

            // May be null when every source misses.
            return bitmap;

        }

        #region ImageUpdated
        //////////////////// Image updated ///////////////////
        public event ImageUpdatedEventHandler ImageUpdated
        {
            // Synchronized accessors lock on the Macro instance, so concurrent add and remove
            // calls are serialized.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add { l = (ImageUpdatedEventHandler)Delegate.Combine(l, value); }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove { l = (ImageUpdatedEventHandler)Delegate.Remove(l, value); }
        }

        void FireImageUpdated(string oldImage, string newImage)
        {
            // Raised with this macro as the source and in the arguments, carrying the image names
            // before and after the change.
            if (l != null)
                l(this, new ImageUpdatedEventArgs(oldImage, newImage, this));
        }

        /// <summary>
        /// Combined delegate list for ImageUpdated.
        /// </summary>
        ImageUpdatedEventHandler l;
        #endregion

        MacroType m_type;

        /// <summary>
        /// Returns or sets the command type of the decendent Macro.
        /// </summary>
        [XmlAttribute()]
        public MacroType type
        {
            get { return m_type; }
            set
            {
                // Revision updates only on a real change of type.
                if (m_type != value)
                {
                    m_type = value;

                    //Update revision
                    UpdateRevision();
                }
            }
        }


        /// <summary>
        /// Gets the menu macro parent of the current macro.
        /// </summary>
        [XmlIgnore()]
        public MenuMacro Parent
        {
            // Casts the base parent, so a parent that is not a MenuMacro throws on read.
            get { return (MenuMacro)base.Parent; }
            set { base.Parent = value; }
        }

        //Empty constructor for serialization
        internal Macro() : base(null)
        {
            return;
        }

        /// <summary>
        /// An empty or null name falls back to the command text, so a macro built with only a
        /// command is named after it.
        /// </summary>
        public Macro(string name, string command, string helpStr, MacroType mType, 
            string smlImage, string lgImage, string labelID, MenuMacro par) : base(par)
        {
            if (name == null || name.Length == 0)
                name = command;
            // Assigned through the Name setter, so the name is checked and the rename event goes
            // through the parent chain supplied to base(par).
            Name = name;
            Command = command;
            // A help string is stored only when both the text and its label ID are given;
            // otherwise none is set.
            if (helpStr != null && labelID != null)
                SerializedHelpString = new XlateString(helpStr, labelID);

            // When a CUI is reachable both images are registered as loose images; otherwise the
            // names are stored as given.
            if (GetCUI() != null)
            {
                m_smallImage = GetCUI().addLooseImage(smlImage, this.CustomizationSection);
                m_largeImage = GetCUI().addLooseImage(lgImage, this.CustomizationSection);
            }
            else
            {
                m_smallImage = smlImage;
                m_largeImage = lgImage;
            }

            type = mType;
            Parent = par;

            // New macros are marked as compatible from the Version.TwoThousandSix revision onward.
            CompatibilityRevision = new Revision(Version.TwoThousandSix);
        }


        /// <summary>
        /// Public copy always gets a fresh revision from the base; only internal callers can keep
        /// the source revision through the three-argument form.
        /// </summary>
        public Macro(Macro macIn, MenuMacro par) : this(macIn, par, false)
        {
            //For caps to work right on the first time, we need revisions to flow through
            //from source. 
            return;
        }

        /// <summary>
        /// With preserveRevision the base receives macIn's Revision; otherwise null is passed.
        /// </summary>
        internal Macro(Macro macIn, MenuMacro par, bool preserveRevision) : base(par, preserveRevision ? macIn.Revision : null)
        {
            if (macIn == null)
                return;

            // Copies the name through a new XlateString built from the source's, leaving the
            // source's own object unassigned to the copy.
            _name = new XlateString(macIn._name);
            m_command = macIn.m_command;

            if (macIn.m_helpstring != null)
                m_helpstring = new XlateString(macIn.m_helpstring);

            // Images are registered again in this macro's CUI, resolved against the source's
            // customization section.
            m_smallImage = GetCUI().addLooseImage(macIn.SmallImage, macIn.CustomizationSection);
            m_largeImage = GetCUI().addLooseImage(macIn.LargeImage, macIn.CustomizationSection);

            m_type = macIn.type;

            if (macIn._clicmd != null)
                _clicmd = new XlateString(macIn._clicmd);

            // Reading macIn.ToolTip creates a tooltip on the source if it had none; the copy then
            // takes over the source's explicitly set values.
            m_tooltip = new ToolTip(this, macIn.ToolTip);

            CompatibilityRevision = new Revision(macIn.CompatibilityRevision);
        }

        /// <summary>
        /// Builds a detached macro: fields are set directly, so no revision update, loose-image
        /// registration or rename event happens.
        /// </summary>
        internal Macro(string name, string command, string helpStr, string smlImage, string lgImage) : base(null)
        {
            if (name == null || name.Length == 0)
                name = command;
            _name = new XlateString(name);
            m_command = command;

            m_smallImage = smlImage;
            m_largeImage = lgImage;
            // A help string object is always created here, even from a null helpStr.
            m_helpstring = new XlateString(helpStr);
        }

        /// <summary>
        /// Rewrites menu group references in the command, e.g. "=Old." to "=New.", so "x =Old.Cmd"
        /// becomes "x =New.Cmd"; the match is case-sensitive.
        /// </summary>
        internal void RenameMenuGroup(string oldGroupName, string newGroupName)
        {
            if (Command == null)
                return;

            string oldGroup = "=" + oldGroupName + ".";
            if (Command.IndexOf(oldGroup) > -1)
            {
                // Written through Command, so the revision updates only when a reference was
                // found.
                Command = Command.Replace(oldGroup, "=" + newGroupName + ".");
            }
        }

        public void prepForUpdate()
        {
            // Delegates entirely to the parent menu macro, so the macro must be attached.
            Parent.duplicateMe(this);
        }

        /// <summary>
        /// Runs after loading; the element passed in must be a MenuMacro or the cast throws.
        /// </summary>
        internal override void PostProcess(ElementBase mmac)
        {
            base.PostProcess((MenuMacro)mmac);

            // A name holding DIESEL text is replaced with its display form through the Name
            // setter, which updates the revision and raises the rename event.
            if (XlateStringRef.ContainsDiesel(Name))
            {
                Name = XlateStringRef.GetDisplayName(Name);
            }

            CustWrap cust = GetCUI();

            // migrate help strings
            if (cust.IsMigratingHelpStrings() && this.Parent != null)
            {
                // don't override existing help strings
                if (this.HelpString == null || this.HelpString.Length == 0)
                {
                    // Migrated help text is looked up by the parent menu macro's ID and used only
                    // when one exists; an existing non-empty help string is kept.
                    XlateString helpString = cust.LookupMigratedHelpString(this.Parent.ElementID);

                    if (helpString != null)
                        this.SerializedHelpString = helpString;
                }
            }

            // Images that are loose files on the file system are registered into the CUI and
            // replaced by the name it returns.
            if (MenuPackage.GetImageType(m_smallImage, this.CustomizationSection.CUIFileName) == MenuPackage.ImageType.eFSLooseFile)
                m_smallImage = cust.addLooseImage(m_smallImage, this.CustomizationSection);
            if (MenuPackage.GetImageType(m_largeImage, this.CustomizationSection.CUIFileName) == MenuPackage.ImageType.eFSLooseFile)
                m_largeImage = cust.addLooseImage(m_largeImage, this.CustomizationSection);
            UIDTable umt = this.CustomizationSection.UIDTable;
            umt.PostProcessXlateString(m_helpstring);
            umt.PostProcessXlateString(_name);
            // Reading ToolTip here creates one if the macro had none.
            umt.PostProcessXlateString(ToolTip.SerializedBasicContent);
        }

        public void addCommandProperty(IPropertyBag bag, bool isShortcut, bool isDownKey)
        {
            // Picks resource keys: plain macros use "PROP_Name_Macro"; shortcuts use "...Macro1"
            // for the down key and "...Macro2" otherwise. The description key follows the same
            // choice.
            string name = isShortcut ? (isDownKey ? "PROP_Name_Macro1" : "PROP_Name_Macro2") : "PROP_Name_Macro";
            string category = isShortcut ? Util.PROP_CAT_Shortcut : Util.PROP_CAT_Macro;
            string desc = isShortcut ? (isDownKey ? "PROP_Description_Macro1" : "PROP_Description_Macro2") : "PROP_Description_Macro";
            // The command row is read-only whenever the customization section is read-only.
            bag.AddProperty(this, "Command", LocalAPIResources.GetString(name), typeof(string), category, 
                LocalAPIResources.GetString(desc), Command, "Autodesk.AutoCAD.Customization.LongStringEditor",
                PropertyConverters.NOCONVERTER, this.CustomizationSection.ReadOnly);
        }

        public void addToolTipProperty(IPropertyBag bag)
        {
            // The extended help file row belongs to the ToolTip object, so edits go to its
            // ExtendedHelpFile rather than to the macro.
            bag.AddProperty(this.ToolTip, "ExtendedHelpFile", LocalAPIResources.GetString("PROP_Name_ToolTip_ExtHelp"),
                typeof(string), Util.PROP_CAT_Macro, LocalAPIResources.GetString("PROP_Description_ToolTip_ExtHelp"),
                this.ToolTip.ExtendedHelpFile, "Autodesk.AutoCAD.Customization.ExtendedHelpFileEditor", PropertyConverters.DefaultGroupConverter);

            bag.AddProperty(this, "CLICommand", LocalAPIResources.GetString("PROP_Name_ToolTip_CLICommand"),
                typeof(string), Util.PROP_CAT_Macro, LocalAPIResources.GetString("PROP_Description_ToolTip_CLIName"),
                CLICommand);
        }

        /// <summary>
        /// Adds rows in a fixed order: name, small and large images, description, tooltip rows,
        /// command, tags. Name and images appear only when requested.
        /// </summary>
        public void addProperties(IPropertyBag bag, bool includeImages, bool includeName)
        {
            if (includeName)
                bag.AddProperty(this, "Name", LocalAPIResources.GetString("PROP_Name_CommandName"),
                    typeof(string), Util.PROP_CAT_Macro, LocalAPIResources.GetString("PROP_Description_Macro_Name"), Name);

            if (includeImages)
            {
                bag.AddProperty(this, "SmallImage", LocalAPIResources.GetString("PROP_Name_Small_image"),
                    typeof(string), LocalAPIResources.GetString("PROP_Category_Small_image"),
                    LocalAPIResources.GetString("PROP_Description_Small_image"), SmallImage,
                    "Autodesk.AutoCAD.Customization.ImageFileNameEditor",
                    PropertyConverters.NOCONVERTER, "Autodesk.AutoCAD.Customization.ImageFileNameValidator");
                bag.AddProperty(this, "LargeImage", LocalAPIResources.GetString("PROP_Name_Large_image"),
                    typeof(string), LocalAPIResources.GetString("PROP_Category_Large_image"),
                    LocalAPIResources.GetString("PROP_Description_Large_image"), LargeImage, "Autodesk.AutoCAD.Customization.ImageFileNameEditor",
                    PropertyConverters.NOCONVERTER, "Autodesk.AutoCAD.Customization.ImageFileNameValidator");

            }

            string descrip = string.Format(LocalAPIResources.GetString("PROP_DESC_Description"),
            LocalAPIResources.GetString("NAME_MenuItem"));
            bag.AddProperty(this, "HelpString", LocalAPIResources.GetString("PROP_Name_Description"),
                typeof(string), Util.PROP_CAT_Macro, descrip, HelpString, this.CustomizationSection.ReadOnly);

            addToolTipProperty(bag);

            addCommandProperty(bag, false, false);

            descrip = LocalAPIResources.GetString("PROP_Description_Tags");
            // A read-only section shows tags as one string; otherwise they are edited as a string
            // array.
            bag.AddProperty(this, "Tags", LocalAPIResources.GetString("PROP_Name_Tags"),
                this.CustomizationSection.ReadOnly ? typeof(string) : typeof(string[]), Util.PROP_CAT_Macro, LocalAPIResources.GetString("PROP_Description_Tags"), 
                Tags, "Autodesk.AutoCAD.Customization.TagsEditor", PropertyConverters.StringCollectionConverter);
        }

        /// <summary>
        /// Remove the references of the macro.  Intended to aid in GC.
        /// </summary>
        public void Kill()
        {
            // Clears only the command, name, images and help string; tags, tooltip, CLI command
            // and type stay as they are.
            m_command = null;
            _name = null;
            m_smallImage = null;
            m_largeImage = null;
            m_helpstring = null;
        }
    }

    /// <summary>
    /// Defines the appearance of the tooltips. You can use the ToolTip subelement to set the tooltip text, 
    /// a long description for extended tooltips, or specify a help topic or content file to link to the tooltip.
    /// </summary>
    public sealed class ToolTip : ElementBase
    {
        /// <summary>
        /// Each Has flag records that the matching value was set explicitly, so unset values can
        /// fall back to defaults.
        /// </summary>
        bool m_hasCommandName;

        bool m_hasEnableHelp;

        bool m_hasHelpSource;

        bool m_hasHelpTopic;

        bool m_hasBasicContent;

        /// <summary>
        /// Owning macro, used for the CommandName and BasicContent fallbacks and as owner for
        /// translatable text.
        /// </summary>
        Macro m_parent;

        string m_commandName;

        bool m_enableHelp;

        string m_helpSource;

        string m_helpTopic;

        XlateString m_basicContent;

        ToolTipContent m_extendedContent;

        public ToolTip(Macro parent) : this(parent, null)
        {
            return;
        }
        /// <summary>
        /// Copies only values the source set explicitly, so the copy keeps reading unset values
        /// from its own parent.
        /// </summary>
        public ToolTip(Macro parent, ToolTip that) : base(parent)
        {
            m_parent = parent;

            if (that == null)
                return;

            if (that.HasCommandName)
                CommandName = that.CommandName;

            if (that.HasEnableHelp)
                EnableHelp = that.EnableHelp;

            if (that.HasHelpSource)
                HelpSource = that.HelpSource;

            if (that.HasHelpTopic)
                HelpTopic = that.HelpTopic;

            if (that.HasBasicContent)
                SerializedBasicContent = new XlateString(that.SerializedBasicContent);

            // The reference is copied, so both tooltips share one ToolTipContent object, and the
            // ExtendedHelpFile setter changes it in place while it is non-null.
            ExtendedContent = that.ExtendedContent;
        }

        public Macro Parent
        {
            get { return m_parent; }
            set { m_parent = value; }
        }
        public bool HasCommandName
        {
            get { return m_hasCommandName; }
            set { m_hasCommandName = value; }
        }
        public bool HasEnableHelp
        {
            get { return m_hasEnableHelp; }
            set { m_hasEnableHelp = value; }
        }
        public bool HasHelpSource
        {
            get { return m_hasHelpSource; }
            set { m_hasHelpSource = value; }
        }

        public bool HasHelpTopic
        {
            get { return m_hasHelpTopic; }
            set { m_hasHelpTopic = value; }
        }

        public bool HasBasicContent
        {
            get { return m_hasBasicContent; }
            set { m_hasBasicContent = value; }
        }

        /// <summary>
        /// Checks the basic and extended content objects rather than the HasBasicContent flag.
        /// </summary>
        internal bool HasContent
        {
            get
            {
                return (m_hasCommandName ||
                        m_hasEnableHelp ||
                        m_hasHelpSource ||
                        m_hasHelpTopic ||
                        (m_basicContent != null) ||
                        (m_extendedContent != null));
            }
        }

        public string CommandName
        {
            get
            {
                if (!m_hasCommandName)
                {
                    // Unset means the command name follows the parent macro's current Name.
                    return m_parent.Name;
                }

                return m_commandName;
            }
            set
            {
                // Setting any value, null included, marks the name as explicit and stops the
                // fallback.
                m_commandName = value;
                m_hasCommandName = true;
            }
        }


        /// <summary>
        /// Gets or sets value that indicates whether to display help content for this command in the tooltip.
        /// </summary>
        public bool EnableHelp
        {
            get
            {
                if (!m_hasEnableHelp)
                {
                    // Help is enabled by default until a value is set explicitly.
                    return true;
                }

                return m_enableHelp;
            }
            set
            {
                m_enableHelp = value;
                m_hasEnableHelp = true;
            }
        }

        /// <summary>
        /// Gets or sets the help file path for a long description.
        /// </summary>
        public string HelpSource
        {
            get
            {
                return m_helpSource;
            }
            set
            {
                m_helpSource = value;
                // Setting any value, null included, marks it as explicit for copying and
                // HasContent.
                m_hasHelpSource = true;
            }
        }

        /// <summary>
        /// Gets or sets the topic ID for a long description help file.
        /// </summary>
        public string HelpTopic
        {
            get
            {
                return m_helpTopic;
            }
            set
            {
                m_helpTopic = value;
                m_hasHelpTopic = true;
            }
        }

        /// <summary>
        /// Gets or sets the plain-text command description.
        /// </summary>
        public string BasicContent
        {
            get
            {
                if (!m_hasBasicContent)
                {
                    // Unset basic content falls back to the parent macro's help string.
                    return m_parent.HelpString;
                }
                return XlateString.ToString(m_basicContent);
            }
            set
            {
                // Stored as translatable text owned by the parent macro.
                m_basicContent = XlateString.Assign( this.Parent, m_basicContent, value );
                m_hasBasicContent = true;
            }
        }

        internal XlateString SerializedBasicContent
        {
            get
            {
                return m_basicContent;
            }
            set
            {
                // Even a null assignment marks the content as explicit, so BasicContent then stops
                // falling back to the help string.
                m_basicContent = value;
                m_hasBasicContent = true;
            }
        }

        internal ToolTipContent ExtendedContent
        {
            get
            {
                return m_extendedContent;
            }
            set
            {
                m_extendedContent = value;
            }
        }



        /// <summary>
        /// Gets or sets the path to the external extended help file (*.htm or *.rtf), including the file full path and a named anchor.
        /// </summary>
        public string ExtendedHelpFile
        {
            get
            {
                if (m_extendedContent == null)
                {
                    return null;
                }

                // Rebuilds "source:key", or just the source when the key is null or empty.
                return (m_extendedContent.UriSource + (String.IsNullOrEmpty(m_extendedContent.SourceKey) ? null : (":" + m_extendedContent.SourceKey)));
            }
            set
            {
                // Setting the value it already reads as does nothing.
                if (ExtendedHelpFile != value)
                {
                    if (value == null)
                    {
                        m_extendedContent = null;
                        return;
                    }

                    if (m_extendedContent == null)
                        m_extendedContent = new ToolTipContent();

                    // Without a splitting colon the whole value becomes the source and any old key
                    // is cleared.
                    m_extendedContent.UriSource = value;
                    m_extendedContent.SourceKey = null;

                    // here we handle case like this: "c:\\abc.htm:a\\b.jpg", colon in UriSource should be escaped
                    int nextIndex = 0;

                    // Splits at the first colon not followed by a slash or backslash. For
                    // "c:\abc.htm:a\b.jpg" the colon at 1 is skipped, and the one at 10 gives
                    // source "c:\abc.htm" and key "a\b.jpg". A trailing colon splits off an empty
                    // key, so "x:" reads back as "x".
                    while ((nextIndex = value.IndexOf(':', nextIndex)) != -1)
                    {
                        // found ':'
                        if (nextIndex != value.Length - 1)
                        {
                            // the character after ':' should not be '\' or '/'
                            if (value[nextIndex + 1] == '\\' || value[nextIndex + 1] == '/')
                            {
                                // escape
                                nextIndex++;

                                continue;
                            }
                        }

                        m_extendedContent.UriSource = value.Substring(0, nextIndex);
                        m_extendedContent.SourceKey = value.Substring(nextIndex + 1, value.Length - nextIndex - 1);

                        break;
                    }
                }
            }
        }
    } //end ToolTip

    /// <summary>
    /// Extended tooltip location: a source path and an optional key inside it.
    /// </summary>
    public sealed class ToolTipContent
    {
        string m_uriSource;

        string m_sourceKey;

        public string UriSource
        {
            get { return m_uriSource; }
            set { m_uriSource = value; }
        }

        public string SourceKey
        {
            get { return m_sourceKey; }
            set { m_sourceKey = value; }
        }
    }

    /// <summary>
    /// This class holds the old image and new image names for an update of a macro
    ///  image name. It is passed to the UI updater and the sub-updaters.
    /// </summary>
    public sealed class ImageUpdatedEventArgs
    {
        string m_oldImage;
        string m_newImage;
        Macro m_macro;

        /// <summary>
        /// Leaves Macro null; only the three-argument form names the macro whose image changed.
        /// </summary>
        public ImageUpdatedEventArgs(string oldImage, string newImage)
        {
            m_oldImage = oldImage;
            m_newImage = newImage;
            m_macro = null;
        }

        public ImageUpdatedEventArgs(string oldImage, string newImage, Macro macro)
        {
            m_oldImage = oldImage;
            m_newImage = newImage;
            m_macro = macro;
        }

        public string OldImageName
        {
            get { return m_oldImage; }
        }

        public string NewImageName
        {
            get { return m_newImage; }
        }

        public Macro Macro
        {
            get { return m_macro; }
        }
    }
    //end ImageUpdatedEventArgs

    /// <summary>
    /// This class holds the old macro name and the macro whose name
    /// changed. The old name will not be changed yet when the function is called. 
    /// </summary>
    public sealed class MacroNameChangedEventArgs
    {
        string m_oldName;
        Macro m_macro;

        public MacroNameChangedEventArgs(Macro macro, string oldName)
        {
            m_oldName = oldName;
            m_macro = macro;
        }

        public string OldMacroName
        {
            get { return m_oldName; }
        }

        public Macro MacroChanged
        {
            get { return m_macro; }
        }
    }

    /// <summary>
    /// Holds a toolbar and the name it had before a rename.
    /// </summary>
    public sealed class ToolbarNameChangedEventArgs
    {
        string oldToolbarName;
        Toolbar toolbarChanged;

        public ToolbarNameChangedEventArgs(Toolbar toolbar, string oldName)
        {
            oldToolbarName = oldName;
            toolbarChanged = toolbar;
        }

        public string OldToolbarName
        {
            get { return oldToolbarName; }
        }

        public Toolbar ToolbarChanged
        {
            get { return toolbarChanged; }
        }
    }

    /// <summary>
    /// Holds a tool panel and the name it had before a rename.
    /// </summary>
    public sealed class ToolPanelNameChangedEventArgs
    {
        string oldToolPanelName;
        ToolPanel toolpanelChanged;

        public ToolPanelNameChangedEventArgs(ToolPanel toolpanel, string oldName)
        {
            oldToolPanelName = oldName;
            toolpanelChanged = toolpanel;
        }

        public string OldToolPanelName
        {
            get { return oldToolPanelName; }
        }

        public ToolPanel ToolPanelChanged
        {
            get { return toolpanelChanged; }
        }
    }

    /// <summary>
    /// This class holds the old macro UID and the new macro UIDs. It is passed to the UI updaters. 
    /// </summary>
    public sealed class MacroUIDChangedEventArgs
    {
        string m_oldUID;
        string m_newUID;

        public MacroUIDChangedEventArgs (string oldUID, string newUID)
        {
            m_oldUID = oldUID;
            m_newUID = newUID;
        }

        public string OldMacroUID
        {
            get { return m_oldUID; }
        }

        public string NewMacroUID
        {
            get { return m_newUID; }
        }
    }
}
