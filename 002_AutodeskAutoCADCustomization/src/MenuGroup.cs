/*
 * Holds one menu group's customization collections (macro groups, accelerators, toolbars, ribbon
 * root, menus, object types, double-click actions, LSP files) and the event-argument types the
 * group raises. Both constructor paths build all of these collections with the group as owner.
 * After XML deserialization, PostProcess recreates any collection left null and post-processes
 * each one in a fixed order, starting with macro groups. Edits are tracked as one bit per
 * ItemsCollection value, and every mark or clear notifies the owning CustomizationSection.
 * Renaming the group outside parsing rewrites references through the customization wrapper before
 * MenuGroupNameChanged fires.
 */
#region Namespaces
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Xml.Serialization;
using Autodesk.AutoCAD.Runtime;
#endregion

namespace Autodesk.AutoCAD.Customization
{
    #region ShortcutKeyChangedEventArgs
    /// <summary>
    /// Read-only carrier for a shortcut-key change. The constructor captures the key combination
    /// and the action, and only getters expose them afterwards.
    /// </summary>
    public sealed class ShortcutKeyChangedEventArgs
    {
        private ShortcutKeyChangeAction shortcutKeyAction;
        private IShortcutKeyCombo shortcutKeyChanged;

        public ShortcutKeyChangedEventArgs(IShortcutKeyCombo shortcutKey,
                                           ShortcutKeyChangeAction action)
        {
            this.shortcutKeyAction = action;
            this.shortcutKeyChanged = shortcutKey;
        }

        public ShortcutKeyChangeAction ShortcutKeyAction
        {
            get { return this.shortcutKeyAction; }
        }

        public IShortcutKeyCombo ShortcutKeyChanged
        {
            get { return this.shortcutKeyChanged; }
        }
    }
    #endregion

    #region MenuGroupNameChangedEventArgs
    /// <summary>
    /// Carries the group name from before a rename. The sender is the MenuGroup itself, raised from
    /// its Name setter after references were updated, so the new name can be read from the sender.
    /// </summary>
    public sealed class MenuGroupNameChangedEventArgs
    {
        private string _oldName;

        /// <summary>
        /// Constructor for the MenuGroupNameChangedEventArgs
        /// </summary>
        /// <param name="oldName">Name of the old menugroup</param>
        public MenuGroupNameChangedEventArgs(string oldName)
        {
            OldName = oldName;
        }

        public string OldName
        {
            get { return this._oldName; }
            set { _oldName = value; }
        }
    }
    #endregion

    #region DoubleClickDxfNameChangedEventArgs
    /// <summary>
    /// FireDoubleClickDxfNameChanged raises this with the DoubleClickAction as sender, so the same
    /// action is reachable both from the sender and from DoubleClickActionChanged.
    /// </summary>
    public sealed class DoubleClickDxfNameChangedEventArgs
    {
        private string oldDoubleClickDxfName;
        private DoubleClickAction dcaChanged;

        public DoubleClickDxfNameChangedEventArgs(
            DoubleClickAction doubleClickAction,
            string oldName)
        {
            this.oldDoubleClickDxfName = oldName;
            this.dcaChanged = doubleClickAction;
        }

        public string OldDoubleClickDxfName
        {
            get { return this.oldDoubleClickDxfName; }
        }

        public DoubleClickAction DoubleClickActionChanged
        {
            get { return this.dcaChanged; }
        }
    }
    #endregion

    #region Class MenuGroup
    [XmlType()]
    public class MenuGroup : ElementBase
    {
        #region ItemsCollection Enum
        /// <summary>
        /// Each value is a bit index into the modified-items BitArray. The first eighteen names
        /// take 0 through 17, and every later name is an alias for one of them. So Toolbars and
        /// kMgpToolbars, for example, read and set the same bit (15).
        /// </summary>
        public enum ItemsCollection
        {
            Accelerators = 0,
            DashboardPanelSets = 1,
            DashboardToolPanels = 2,
            DigitizerButtons = 3,
            DoubleClickActions,
            ImageMenus,
            MacroGroups,
            MouseButtons,
            QuickPropertiesObjectTypes,
            RolloverTooltipObjectTypes,
            PopMenus,
            RibbonRoot,
            ScreenMenus,
            TabletMenus,
            TemporaryOverrides,
            Toolbars,
            QuickAccessToobars,
            LspFile,
            // The editor's names for these collections.
            kMgpAccelerators = Accelerators,
            kMgpControlPanels = DashboardPanelSets,
            kMgpControlPanelTools = DashboardToolPanels,
            kMgpDigitizerButtons = DigitizerButtons,
            kMgpDoubleClick = DoubleClickActions,
            kMgpImageMenus = ImageMenus,
            kMgpMacros = MacroGroups,
            kMgpPointerButtons = MouseButtons,
            kMgpQuickProperties = QuickPropertiesObjectTypes,
            kMgpRolloverTooltips = RolloverTooltipObjectTypes,
            kMgpShortcutMenus = PopMenus,
            kMgpRibbons = RibbonRoot,
            kMgpScreenMenu = ScreenMenus,
            kMgpTabletMenus = TabletMenus,
            kMgpTemporaryOverrides = TemporaryOverrides,
            kMgpToolbars = Toolbars,
            kMgpWorkspaceToolbars = QuickAccessToobars,
            kMgpLSP = LspFile,
            kLspFiles = LspFile,
            kLispFilesList = LspFile,
            LispCollection = LspFile,
            RibbonPanels = RibbonRoot,
            QuickAccessToolbarsCollection = QuickAccessToobars,
            /// <summary>
            /// Header shares bit 6 with MacroGroups and kMgpMacros, so marking any of the three
            /// marks all of them.
            /// </summary>
            Header = MacroGroups,
        };
        #endregion

        #region Private Members
        // Collections
        [XmlElement("MacroGroup", typeof(MacroGroup))]
        private MacroGroupCollection _macroGroups;
        private AcceleratorCollection _accelerators;
        private TemporaryOverrideCollection _temporaryOverrides;
        private MouseButtonGroupCollection _mouseButtons;
        private DigitizerButtonGroupCollection _digitizerButtons;
        private PopMenuCollection _popMenus;
        private ToolbarCollection _toolbars;
        private QuickAccessToolbarCollection _qatToolbars;
        private ToolPanelCollection _toolpanels;
        private PanelSetCollection _panelSets;
        private RibbonRoot _ribbonRoot;

        private ScreenMenuCollection _screenMenus;
        private ImageMenuCollection _imageMenus;
        private TabletMenuCollection _tabletMenus;
        private ObjectTypeCollection _quickPropertiesObjectTypes;
        private ObjectTypeCollection _rolloverTooltipObjectTypes;
        private DoubleClickCollection _doubleclickActions;

        /// <summary>
        /// Each LSP file entry is serialized as a LspFile element whose content is a string.
        /// </summary>
        [XmlElement("LspFile", typeof(string))]
        private LspFileCollection _lspFiles;

        // privates
        private string _name;
        private string _displayname;
        #endregion

        #region Private Data Members
        /// <summary>
        /// Backing delegates for the four custom events declared below. Each stays null until a
        /// handler subscribes, which is why every Fire method tests for null before invoking.
        /// </summary>
        private ShortcutKeyChangedEventHandler m_ShortcutKeyChanged;

        private MenuGroupNameChangedEventHandler m_MenuGroupNameChanged;

        private MacroNameChangedEventHandler m_MacroNameChanged;

        private DoubleClickDxfNameChangedEventHandler m_DoubleClickDxfNameChanged;

        /// <summary>
        /// Created on the first SetModifiedItems call. While it is null, IsModified and AnyModified
        /// report false for every collection.
        /// </summary>
        private BitArray _modifiedItems;
        #endregion

        #region Constructors
        /// <summary>
        /// Base constructor (for serialization, only)
        /// </summary>
        internal MenuGroup() : base(null)
        {
            // The serialization constructor still builds every collection, so a deserialized group
            // starts with owned, non-null collections. PostProcess covers any collection that is
            // null after loading.
            ConstructorGuts();
        }

        /// <summary>
        /// Used to create a new CustomizationSection from Code (no name)
        /// </summary>
        internal MenuGroup(CustomizationSection parent) : this(null, parent) { }

        /// <summary>
        /// Used to create a new CustomizationSection from Code (with name)
        /// </summary>
        internal MenuGroup(String name, CustomizationSection parent)
            : base(parent)
        {
            // Name is assigned before the collections exist. A fresh group has no old name, so the
            // setter skips rename propagation. It still rejects spaces when a parent is set and
            // parsing is off.
            Name = name;
            ConstructorGuts();
        }

        /// <summary>
        /// Mouse buttons get the AUX prefix and digitizer buttons the BUTTONS prefix. The bool
        /// separates quick-properties object types (false) from rollover-tooltip object types
        /// (true). PostProcess passes these same arguments when it has to recreate a collection.
        /// </summary>
        private void ConstructorGuts()
        {
            _macroGroups = new MacroGroupCollection(this);
            _accelerators = new AcceleratorCollection(this);
            _temporaryOverrides = new TemporaryOverrideCollection(this);
            _mouseButtons = new MouseButtonGroupCollection(this, BUTTONPREFIX.AUX);
            _digitizerButtons = new DigitizerButtonGroupCollection(this, BUTTONPREFIX.BUTTONS);
            _popMenus = new PopMenuCollection(this);

            // Toolbars & Ribbon Galleries
            _toolbars = new ToolbarCollection(this);
            _qatToolbars = new QuickAccessToolbarCollection(this);

            // Other Collections
            _screenMenus = new ScreenMenuCollection(this);
            _imageMenus = new ImageMenuCollection(this);
            _tabletMenus = new TabletMenuCollection(this);
            _lspFiles = new LspFileCollection(this);
            _quickPropertiesObjectTypes = new ObjectTypeCollection(this, false);
            _rolloverTooltipObjectTypes = new ObjectTypeCollection(this, true);
            _doubleclickActions = new DoubleClickCollection(this);

            // Dashboard properties
            _toolpanels = new ToolPanelCollection(this);
            _panelSets = new PanelSetCollection(this);
            _ribbonRoot = new RibbonRoot(this);
        }
        #endregion

        #region Public Properties

        public MacroGroupCollection MacroGroups
        {
            get { return _macroGroups; }
        }

        public AcceleratorCollection Accelerators
        {
            get { return _accelerators; }
        }

        public TemporaryOverrideCollection TemporaryOverrides
        {
            get { return _temporaryOverrides; }
        }

        public MouseButtonGroupCollection MouseButtons
        {
            get { return _mouseButtons; }
        }

        public DigitizerButtonGroupCollection DigitizerButtons
        {
            get { return _digitizerButtons; }
        }

        public PopMenuCollection PopMenus
        {
            get { return _popMenus; }
        }

        public ToolbarCollection Toolbars
        {
            get { return _toolbars; }
        }

        public QuickAccessToolbarCollection QuickAccessToolbars
        {
            get { return _qatToolbars; }
        }

        public ToolPanelCollection ToolPanels
        {
            get { return _toolpanels; }
        }

        internal PanelSetCollection PanelSets
        {
            get { return _panelSets; }
        }

        /// <summary>
        /// The first panel set in PanelSets, or null when there are none. PostProcess creates one
        /// when it is missing, so after loading this is normally set.
        /// </summary>
        public PanelSet DashboardPanelSet
        {
            get
            {
                if (PanelSets.Count > 0)
                    return PanelSets[0];
                else
                    return null;
            }
        }

        public RibbonRoot RibbonRoot
        {
            get { return _ribbonRoot; }
        }

        public ScreenMenuCollection ScreenMenus
        {
            get { return _screenMenus; }
        }

        public ImageMenuCollection ImageMenus
        {
            get { return _imageMenus; }
        }

        public TabletMenuCollection TabletMenus
        {
            get { return _tabletMenus; }
        }

        public ObjectTypeCollection QuickPropertiesObjectTypes
        {
            get { return _quickPropertiesObjectTypes; }
        }

        public ObjectTypeCollection RolloverTooltipObjectTypes
        {
            get { return _rolloverTooltipObjectTypes; }
        }

        public DoubleClickCollection DoubleClickActions
        {
            get { return _doubleclickActions; }
        }

        public LspFileCollection LspFiles
        {
            get { return _lspFiles; }
        }

        [XmlAttribute(DataType = "ID")]
        public String Name
        {
            // The value reads back uppercased: after assigning "acad" the field holds "acad" but
            // Name returns "ACAD". A null name stays null.
            get { return (_name == null) ? null : _name.ToUpper(); }
            set
            {
                // The comparison is against the raw field, so assigning "ACAD" over a stored
                // "acad" counts as a change and runs the rename path.
                if (_name != value)
                {
                    // Disallow Spaces in our names.
                    if ((Parent != null) && (!CustomizationSection.IsParsing) && (value.IndexOf(" ") != -1))
                        throw new ArgumentOutOfRangeException(
                                                        "Name", value,
                                                        LocalAPIResources.GetString(
                                                            "ERROR_MenuGroup_Name_Cannot_Contain_Spaces"));

                    // don't allow name change while parsing (will cause problems, since we
                    // receive the most up-to-date name (not necessarily from the file)

                    string oldName = Name;
                    // oldName was read through the getter, so the wrapper receives uppercase old
                    // and new names, for example "ACAD" to "MYMENU".
                    _name = value;
                    // While the section is parsing, the new name is only stored: references are
                    // not rewritten and no event is raised.
                    if (!CustomizationSection.IsParsing)
                    {
                        // A first assignment (old name null) or clearing the name to null is not
                        // treated as a rename, so nothing is propagated.
                        if ((oldName != null) && (_name != null))
                        {
                            // MenuGroup name has changed. Take care of all references already
                            // in whole product/within menugroup.
                            GetCUI().UpdateMenuGroupName(oldName, Name, false);
                            // Then let MacroName events handle rest.
                            FireMenuGroupNameChanged(oldName);
                        }
                    }
                }
            }
        }

        public String DisplayName
        {
            get { return _displayname; }
            set { _displayname = value; }
        }

        [XmlIgnore()]
        internal new CustomizationSection Parent
        {
            get { return (CustomizationSection)base.Parent; }
            set { base.Parent = value; }
        }
        #endregion

        #region Internal Methods
        /// <summary>
        /// Runs after deserialization with the owning CustomizationSection. Macro groups are
        /// processed first, so macros exist before the later collections are processed. The order
        /// also matters for panel sets, which need the dashboard set to exist before they are
        /// processed. Each null collection is replaced using the same arguments ConstructorGuts
        /// uses, so every collection is non-null afterwards.
        /// </summary>
        internal override void PostProcess(ElementBase cs)
        {
            base.PostProcess((CustomizationSection)cs);

            // Load macro groups
            // 
            if (MacroGroups == null)
            {
                _macroGroups = new MacroGroupCollection(this);
                // MacroGroup's constructor adds itself to Parent.MacroGroups. The default group,
                // named after this menu group and marked class A in the build environment,
                // therefore lands in the collection created just above; mg itself is not used
                // further.
                MacroGroup mg = new MacroGroup(Name, 
                                CustomizationSection.IsBldEnv(), this);
            }
            else
            {
                // Each macro group in turn post-processes its own menu macros, handing them the
                // group as parent.
                foreach (MacroGroup mg in MacroGroups) mg.PostProcess(this);
            }

            // Accelerators
            //
            if (Accelerators == null)
                _accelerators = new AcceleratorCollection(this);
            // From here on every collection is guaranteed non-null before PostProcessCollection is
            // called on it.
            Accelerators.PostProcessCollection(this);

            // temporaryOverrides
            if (TemporaryOverrides == null)
                _temporaryOverrides = new TemporaryOverrideCollection(this);
            TemporaryOverrides.PostProcessCollection(this);

            // mouse buttons
            if (MouseButtons == null)
                _mouseButtons = new MouseButtonGroupCollection(this, BUTTONPREFIX.AUX);
            else
                MouseButtons._internalPrefix = BUTTONPREFIX.AUX;
            // The prefix is reassigned even when the collection was deserialized, so mouse buttons
            // always end up with AUX here.
            MouseButtons.PostProcessCollection(this);

            // digitizerButtons
            if (DigitizerButtons == null)
                _digitizerButtons = new DigitizerButtonGroupCollection(this, BUTTONPREFIX.BUTTONS);
            else
                // Force digitizer button group to have correct prefix
                // since we can no longer depend on xml element name to specify this.
                DigitizerButtons._internalPrefix = BUTTONPREFIX.BUTTONS;
            // Same rule for digitizer buttons: after this point their prefix is BUTTONS whatever
            // the XML contained.
            DigitizerButtons.PostProcessCollection(this);

            // pop-up menus (pull-down menu)
            if (PopMenus == null)
                _popMenus = new PopMenuCollection(this);
            PopMenus.PostProcessCollection(this);

            // tool-bars
            if (Toolbars == null)
                _toolbars = new ToolbarCollection(this);
            Toolbars.PostProcessCollection(this);

            // tool-panels
            if (ToolPanels == null)
                _toolpanels = new ToolPanelCollection(this);
            ToolPanels.PostProcessCollection(this);

            // Panel Sets
            if (PanelSets == null)
                _panelSets = new PanelSetCollection(this);

            // need to make sure the Dashboard panel
            // set is available before PostProcessing the PanelSets.
            if (DashboardPanelSet == null)
            {
                // Creating the default PanelSet marks the section modified. The flag is captured
                // first so that a section which was clean before the load is returned to clean,
                // and a freshly opened file does not look edited.
                bool wasModified = CustomizationSection.IsModified;
                new PanelSet(this);
                if (!wasModified)
                    CustomizationSection.makeClean();
            }
            // Runs only after the dashboard panel set was ensured above, so DashboardPanelSet is
            // non-null while panel sets are processed.
            PanelSets.PostProcessCollection(this);

            // Ribbon root
            if (_ribbonRoot == null)
                _ribbonRoot = new RibbonRoot(this);
            // The ribbon root is a single object rather than a collection, so it gets PostProcess
            // instead of PostProcessCollection.
            _ribbonRoot.PostProcess(this);

            // quickaccess toolbars
            if (_qatToolbars == null)
                _qatToolbars = new QuickAccessToolbarCollection(this);
            QuickAccessToolbars.PostProcessCollection(this);

            // screen menus
            if (ScreenMenus == null)
                _screenMenus = new ScreenMenuCollection(this);
            ScreenMenus.PostProcessCollection(this);

            // image menus
            if (ImageMenus == null)
                _imageMenus = new ImageMenuCollection(this);
            ImageMenus.PostProcessCollection(this);

            // Tablet Menus
            if (TabletMenus == null)
                _tabletMenus = new TabletMenuCollection(this);
            TabletMenus.PostProcessCollection(this);

            // LSP Files
            if (LspFiles == null)
                _lspFiles = new LspFileCollection(this);
            LspFiles.PostProcessCollection(this);

            // double click mouse action
            if (DoubleClickActions == null)
                _doubleclickActions = new DoubleClickCollection(this);
            DoubleClickActions.PostProcessCollection(this);

            // quick properties object types
            if (QuickPropertiesObjectTypes == null)
                _quickPropertiesObjectTypes = new ObjectTypeCollection(this, false);
            QuickPropertiesObjectTypes.PostProcessCollection(this);

            // rollover tooltip object types
            if (RolloverTooltipObjectTypes == null)
                _rolloverTooltipObjectTypes = new ObjectTypeCollection(this, true);
            RolloverTooltipObjectTypes.PostProcessCollection(this);

            // remove the '&' character in the top visible macro's Name string
            foreach (MacroGroup mg in MacroGroups)
            {
                // mm.macro is the macro with the highest revision, so only that top macro's name
                // is adjusted; older revisions keep their names.
                foreach (MenuMacro mm in mg.MenuMacros)
                {
                    string newName;
                    if (mm.macro.Name != null)
                    {
                        newName = mm.macro.Name;
                        // Only the first ampersand is removed: "A&B&C" becomes "AB&C", and "&Open"
                        // becomes "Open".
                        int andFoundAt = newName.IndexOf("&");
                        if (andFoundAt != -1)
                        {
                            newName = newName.Remove(andFoundAt, 1);
                            // A name consisting only of "&" would become empty, so it is left as
                            // "&" rather than cleared.
                            if (newName.Length > 0)
                                mm.macro.Name = newName;
                        }
                    }
                }
            }
        }
        #endregion

        #region internal/NonAPI Public Methods
        /// <summary>
        /// The add and remove accessors are marked Synchronized, so they run under a lock on this
        /// instance and concurrent subscriptions cannot lose a handler.
        /// </summary>
        public event ShortcutKeyChangedEventHandler ShortcutKeyChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { m_ShortcutKeyChanged += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { m_ShortcutKeyChanged -= value; }
        }

        internal void FireShortcutKeyChanged(IShortcutKeyCombo shortcutKey,
                                             ShortcutKeyChangeAction action)
        {
            // The shortcut combination and action are wrapped in a new ShortcutKeyChangedEventArgs
            // on every call. Nothing is raised when no handler is attached.
            if (m_ShortcutKeyChanged != null)
                m_ShortcutKeyChanged(this,
                                     new ShortcutKeyChangedEventArgs(shortcutKey,
                                                                     action));
        }

        public event MenuGroupNameChangedEventHandler MenuGroupNameChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { m_MenuGroupNameChanged += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { m_MenuGroupNameChanged -= value; }
        }

        /// <summary>
        /// Called only from the Name setter, after UpdateMenuGroupName has rewritten references.
        /// Handlers therefore see the renamed state, with the previous name in the args.
        /// </summary>
        private void FireMenuGroupNameChanged(string oldName)
        {
            if (m_MenuGroupNameChanged != null)
            {
                m_MenuGroupNameChanged(this, new MenuGroupNameChangedEventArgs(oldName));
            }
        }

        public event MacroNameChangedEventHandler MacroNameChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { m_MacroNameChanged += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { m_MacroNameChanged -= value; }
        }

        /// <summary>
        /// Public so macro code can report a rename through the owning group. The sender is this
        /// MenuGroup, and the args carry both the macro and its former name.
        /// </summary>
        public void FireMacroNameChanged(Macro macro, string oldMacroName)
        {
            if (m_MacroNameChanged != null)
            {
                m_MacroNameChanged(this, new MacroNameChangedEventArgs(macro, 
                                       oldMacroName));
            }
        }

        public event DoubleClickDxfNameChangedEventHandler DoubleClickDxfNameChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { m_DoubleClickDxfNameChanged += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { m_DoubleClickDxfNameChanged -= value; }
        }

        /// <summary>
        /// Triggered when some controller calls the SetDoubleClickAction and the
        /// overidden dxfname is different than the orginalAction's default dxfname
        /// </summary>
        /// <param name="doubleClickAction">DoubleClickAction whose dxfname changed</param>
        /// <param name="oldActionName">The old dxfname of the DoubleClickAction changed</param>
        public void FireDoubleClickDxfNameChanged(
            DoubleClickAction doubleClickAction,
            string oldActionName)
        {
            // Unlike the other Fire methods, this passes the DoubleClickAction rather than this
            // group as the sender.
            if (m_DoubleClickDxfNameChanged != null)
            {
                m_DoubleClickDxfNameChanged(doubleClickAction, 
                    new DoubleClickDxfNameChangedEventArgs(doubleClickAction, oldActionName));
            }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Linear scan comparing each MacroGroup.Name with groupName using ordinal, case-sensitive
        /// string equality. It returns the first match, or null when nothing matches or the
        /// collection is null.
        /// </summary>
        public MacroGroup FindMacroGroup(string groupName)
        {
            if (MacroGroups != null)
            {
                foreach (MacroGroup mg in MacroGroups)
                {
                    if (mg.Name == groupName)
                        return mg;
                }
            }
            return null;
        }

        public void SetModifiedItems(ItemsCollection ic)
        {
            // The BitArray is created lazily with 20 entries, enough for indexes 0 to 17, and
            // every entry starts false.
            if (_modifiedItems == null)
                _modifiedItems = new BitArray(20, false);
            // The enum value is the bit index, so aliases collapse: SetModifiedItems(Header) and
            // SetModifiedItems(MacroGroups) both set bit 6.
            _modifiedItems[(int)ic] = true;
            if (ic == ItemsCollection.Toolbars)
            {
                // Only toolbar edits additionally tell the parent section that a rebuild is
                // required.
                Parent.SetMNRRebuildRequired();
            }
            // The section's modified event fires on every call, including when the bit was already
            // set.
            this.CustomizationSection.FireModifiedEvent();
        }

        public bool IsModified(ItemsCollection ic)
        {
            // Returns false until some collection has been marked, because the array does not
            // exist before the first mark.
            return (_modifiedItems != null && _modifiedItems[(int)ic]);
        }

        public bool AnyModified
        {
            get
            {
                if (_modifiedItems == null)
                    return false;
                // True as soon as any bit is set. Aliases share bits, so this reflects at most
                // eighteen distinct collections.
                foreach (bool b in _modifiedItems)
                {
                    if (b) return true;
                }
                return false;
            }
        }

        #endregion

        #region Private Methods
        /// <summary>
        /// Clears the flags but keeps the array, so later IsModified calls index into an existing,
        /// all-false array.
        /// </summary>
        internal void ClearModifiedItems()
        {
            if (_modifiedItems != null)
                _modifiedItems.SetAll(false);
            // The modified event fires even when there was nothing to clear, so listeners learn
            // that this group's flags were reset.
            this.CustomizationSection.FireModifiedEvent();
        }
        #endregion

    }
    #endregion
}
