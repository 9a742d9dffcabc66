/*
 * Models a ribbon tab definition. It holds a translatable name, aliases, a key tip of at most
 * three characters, partial-file behavior settings, a contextual display type and an ordered
 * collection of panel references. Find looks up a reference by panel ID. CopyFrom copies the
 * settings and every reference. When the copy crosses customization sections, it also copies
 * referenced panels that the destination ribbon root lacks, so the copied references still
 * resolve. Replace copies the settings and clears the references.
 */
using System.Xml.Serialization;
using System.ComponentModel;
using System;

namespace Autodesk.AutoCAD.Customization
{
    public class RibbonTabSource : RibbonItem, ICustomizationContainer
    {
        /// <summary>
        /// Unlike the public constructor, this one creates the reference collection without passing
        /// this as owner.
        /// </summary>
        internal RibbonTabSource() : base(null)
        {
            mItems = new RibbonPanelSourceReferenceCollection();
        }

        public RibbonTabSource(RibbonRoot ribbonRoot) : base(ribbonRoot)
        {
            mItems = new RibbonPanelSourceReferenceCollection(this);
        }

        /// <summary>
        /// Linear, ordinal, case-sensitive scan that returns the first reference whose PanelId
        /// equals id. A null or empty id returns null without scanning.
        /// </summary>
        public RibbonPanelSourceReference Find(string id)
        {
            if (string.IsNullOrEmpty(id))
            {
                return null;
            }
            foreach (RibbonPanelSourceReference panelRef in Items)
            {
                if (string.CompareOrdinal(panelRef.PanelId, id) == 0)
                    return panelRef;
            }
            return null;
        }

        /// <summary>
        /// Raw translatable name used by serialization. Name below converts it to and from a plain
        /// string, and no-op assignments skip the revision bump.
        /// </summary>
        private XlateString msName;
        internal XlateString SerializedName
        {
            get { return msName; }
            set { msName = value; }
        }
        [XmlIgnore]
        public string Name
        {
            get
            {
                return XlateString.ToString(msName);
            }
            set
            {
                if (Name != value)
                {
                    msName = XlateString.Assign(this, msName, value);
                    UpdateRevision();
                }
            }
        }

        private AliasCollection mAlias;
        /// <summary>
        /// Created lazily with this as owner, so it is never null.
        /// </summary>
        public AliasCollection Aliases
        {
            get
            {
                if (mAlias == null)
                {
                    mAlias = new AliasCollection(this);
                }
                return mAlias;
            }
        }

        private RibbonPanelSourceReferenceCollection mItems;
        public RibbonPanelSourceReferenceCollection Items
        {
            get
            {
                return mItems;
            }
        }
        public CustomizationCollection ContainerCollection
        {
            get
            {
                return Items;
            }
        }

        private string msKeyTip;
        public string KeyTip
        {
            get
            {
                return msKeyTip;
            }
            set
            {
                // Key tips longer than three characters are ignored silently, while null clears
                // the key tip.
                if (KeyTip != value)
                {
                    if (value != null && value.Length > 3)
                    {
                        return;
                    }
                    msKeyTip = value;
                    UpdateRevision();
                }
            }
        }

        /// <summary>
        /// New tabs default to AddToWorkspace. Both this and WorkspaceBehavior are written as XML
        /// attributes.
        /// </summary>
        private DefaultDisplay mDefaultDisplay = Autodesk.AutoCAD.Customization.DefaultDisplay.AddToWorkspace;
        [XmlAttribute]
        public DefaultDisplay DefaultDisplay
        {
            get
            {
                return mDefaultDisplay;
            }
            set
            {
                if (mDefaultDisplay != value)
                {
                    mDefaultDisplay = value;
                    UpdateRevision();
                }
            }
        }

        private TabWorkspaceBehavior mWorkspaceBehavior = TabWorkspaceBehavior.MergeOrAddTab;
        [XmlAttribute]
        public TabWorkspaceBehavior WorkspaceBehavior
        {
            get
            {
                return mWorkspaceBehavior;
            }
            set
            {
                if (mWorkspaceBehavior != value)
                {
                    mWorkspaceBehavior = value;
                    UpdateRevision();
                }
            }
        }

        /// <summary>
        /// Has no initializer, so it starts at the enum's zero value.
        /// </summary>
        private ContextualTabDisplayType mDisplayType;
        public ContextualTabDisplayType DisplayType
        {
            get
            {
                return mDisplayType;
            }
            set
            {
                if (DisplayType != value)
                {
                    mDisplayType = value;
                    UpdateRevision();
                }
            }
        }

        public override void FillPropertyBag(IPropertyBag bag)
        {
            base.FillPropertyBag(bag);
            string sDescriptionLocalized = LocalAPIResources.GetString("PROP_Description_RibbonTab_Name");
            sDescriptionLocalized = LocalAPIResources.GetString("PROP_Description_RibbonTab_Title");
            bag.AddProperty(this, "Text", LocalAPIResources.GetString("PROP_Name_DisplayText"), typeof(string), Util.PROP_CAT_General, sDescriptionLocalized, Text);
            string sElementName = LocalAPIResources.GetString("NAME_RibbonTab");
            // DefaultDisplay and WorkspaceBehavior are grouped under the partial-file behavior
            // category and shown through their enum descriptions.
            bag.AddProperty(this, "DefaultDisplay", LocalAPIResources.GetString("PROP_Name_DefaultDisplay"), typeof(DefaultDisplay), Util.PROP_CAT_PartialFileBehavior, LocalAPIResources.GetString("PROP_Description_Tab_DefaultDisplay"), this.DefaultDisplay, "", PropertyConverters.EnumDescConverter);
            bag.AddProperty(this, "WorkspaceBehavior", LocalAPIResources.GetString("PROP_Name_WorkspaceBehavior"), typeof(TabWorkspaceBehavior), Util.PROP_CAT_PartialFileBehavior, LocalAPIResources.GetString("PROP_Description_Tab_WorkspaceBehavior"), WorkspaceBehavior, "", PropertyConverters.EnumDescConverter);
            bag.AddProperty(this, "KeyTip", LocalAPIResources.GetString("PROP_Name_KeyTip"), typeof(string), Util.PROP_CAT_Access, LocalAPIResources.GetString("PROP_Description_KeyTip"), KeyTip);
            sDescriptionLocalized = string.Format(LocalAPIResources.GetString("PROP_Description_Aliases"), sElementName);
            // Typed as a single string when the section is read-only, otherwise as a string array.
            bag.AddProperty(this, "Aliases", LocalAPIResources.GetString("PROP_Name_Aliases"), (this.CustomizationSection.ReadOnly) ? typeof(System.String) : typeof(System.String[]), Util.PROP_CAT_Advanced, sDescriptionLocalized, Aliases, "Autodesk.AutoCAD.Customization.AliasEditor", PropertyConverters.StringCollectionConverter);
            sDescriptionLocalized = string.Format(LocalAPIResources.GetString("PROP_Description_UID"), sElementName);
            bag.AddProperty(this, "ElementID", LocalAPIResources.GetString("PROP_Name_UID"), typeof(string), Util.PROP_CAT_Advanced, sDescriptionLocalized, ElementID, true);
            bag.AddProperty(this, "DisplayType", LocalAPIResources.GetString("PROP_Name_DisplayType"), typeof(ContextualTabDisplayType), Util.PROP_CAT_General, LocalAPIResources.GetString("PROP_Description_DisplayType"), DisplayType, "", PropertyConverters.EnumDescConverter);
        }

        /// <summary>
        /// Every value goes through its setter, so unchanged values do not bump the revision. Name
        /// is copied only when the source has one. Aliases are cleared and refilled so they end up
        /// equal to the source's list.
        /// </summary>
        private void CopyProperties(RibbonItem source)
        {
            RibbonTabSource ribbonTabSource = source as RibbonTabSource;
            if (ribbonTabSource == null)
            {
                return;
            }
            KeyTip = ribbonTabSource.KeyTip;
            this.DefaultDisplay = ribbonTabSource.DefaultDisplay;
            WorkspaceBehavior = ribbonTabSource.WorkspaceBehavior;
            DisplayType = ribbonTabSource.DisplayType;
            if (!string.IsNullOrEmpty(ribbonTabSource.Name))
            {
                Name = ribbonTabSource.Name.ToString();
            }
            Aliases.Clear();

            if (ribbonTabSource.Aliases != null)
            {
                foreach (string alias in ribbonTabSource.Aliases)
                {
                    Aliases.Add(alias);
                }
            }
        }

        /// <summary>
        /// Returns after the base copy if the source is not a tab. Each reference is copied into a
        /// new RibbonPanelSourceReference and appended.
        /// </summary>
        public override void CopyFrom(RibbonItem source)
        {
            base.CopyFrom(source);
            RibbonTabSource ribbonTabSource = source as RibbonTabSource;

            if (ribbonTabSource == null)
            {
                return;
            }

            CopyProperties(source);

            foreach (RibbonPanelSourceReference ribbonItem in ribbonTabSource.Items)
            {
                RibbonPanelSourceReference newItem = new RibbonPanelSourceReference();
                if (Parent != null)
                {
                    newItem.Parent = this;
                }
                newItem.CopyFrom(ribbonItem);
                this.Items.Add(newItem);

                // This runs only when both tabs belong to sections with a menu group. The panel is
                // looked up first in this tab's ribbon root, then in the source's. For example,
                // copying a tab that references "P1" into a section lacking "P1" copies the
                // source's P1 panel into this root. If neither root has the panel, the reference
                // is kept with its unresolved ID.
                if (this.CustomizationSection != null && this.CustomizationSection.MenuGroup != null && ribbonTabSource.CustomizationSection != null && ribbonTabSource.CustomizationSection.MenuGroup != null)
                {
                    RibbonPanelSource panelSource = 
                        this.CustomizationSection.MenuGroup.RibbonRoot.FindPanel(ribbonItem.PanelId);

                    if (panelSource == null)
                    {
                        panelSource = 
                            ribbonTabSource.CustomizationSection.MenuGroup.RibbonRoot.FindPanel(ribbonItem.PanelId);

                        if (panelSource != null)
                        {
                            RibbonPanelSource newPanelSource = new RibbonPanelSource(this.CustomizationSection.MenuGroup.RibbonRoot);
                            newPanelSource.CopyFrom(panelSource);
                            // The ElementID is set after CopyFrom so that the new panel keeps the
                            // referenced ID. The reference then points at it.
                            newPanelSource.ElementID = ribbonItem.PanelId;
                            newItem.PanelId = newPanelSource.ElementID;
                            this.CustomizationSection.MenuGroup.RibbonRoot.RibbonPanelSources.Add(newPanelSource);
                        }
                    }
                }

            }

        }

        /// <summary>
        /// A wrong type throws InvalidCastException after base.Replace has already run. The
        /// references are cleared, not copied.
        /// </summary>
        public override void Replace(CustomizationElement element)
        {
            base.Replace(element);
            RibbonTabSource ribbonTabSource = element as RibbonTabSource;
            if (ribbonTabSource == null)
            {
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            }
            CopyProperties(ribbonTabSource);
            Items.Clear();
        }

        /// <summary>
        /// Base processing runs first, then each panel reference is processed with this tab as its
        /// parent.
        /// </summary>
        internal override void PostProcess(ElementBase parent)
        {
            base.PostProcess(parent);
            Items.PostProcessCollection(this);
        }
    }
}
