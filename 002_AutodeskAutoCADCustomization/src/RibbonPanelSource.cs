/*
 * Models a standalone ribbon panel definition. It holds a translatable name, aliases, a key tip of
 * at most three characters, a dialog box launcher and a tree of ribbon items. CopyFrom copies the
 * settings and launcher and deep-copies the item tree. Replace copies the settings but clears the
 * items. FindItem searches the panel and everything nested under it for an element ID by walking
 * ICustomizationContainer collections. GetMenuMacros gathers the macros of all items into one
 * collection.
 */
using System;
using System.ComponentModel;
using System.Xml.Serialization;
using System.Collections.ObjectModel;

namespace Autodesk.AutoCAD.Customization
{
    public class RibbonPanelSource : RibbonItem, ICustomizationContainer
    {

        /// <summary>
        /// Unlike the public constructor, this one creates the item collection and launcher without
        /// passing this as their owner.
        /// </summary>
        internal RibbonPanelSource() : base(null)
        {
            mItems = new RibbonItemCollection();
            mDialogBoxLauncher = new RibbonDialogBoxLauncher();
        }

        public RibbonPanelSource(RibbonRoot ribbonRoot) : base(ribbonRoot)
        {
            mItems = new RibbonItemCollection(this);
            mDialogBoxLauncher = new RibbonDialogBoxLauncher(this);
        }

        /// <summary>
        /// msName holds the translatable string. SerializedName gives internal raw access to it,
        /// while Name converts it to and from a plain string.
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
                // Comparing against the current text skips the Assign and revision bump when
                // nothing changes. XlateString.Assign receives the owner and the old value to
                // build the new one.
                if (Name != value)
                {
                    msName = XlateString.Assign(this, msName, value);
                    UpdateRevision();
                }
            }
        }

        private AliasCollection mAlias;
        public AliasCollection Aliases
        {
            // Created lazily on first access with this as owner, so Aliases never returns null.
            // That also makes the null check in CopyProperties always pass.
            get
            {
                if (mAlias == null)
                {
                    mAlias = new AliasCollection(this);
                }
                return mAlias;
            }
        }

        private RibbonItemCollection mItems;
        public RibbonItemCollection Items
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

        private RibbonDialogBoxLauncher mDialogBoxLauncher;
        public RibbonDialogBoxLauncher DialogBoxLauncher
        {
            get
            {
                return mDialogBoxLauncher;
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
                if (KeyTip != value)
                {
                    // Key tips longer than three characters are rejected silently. For example,
                    // "ABCD" leaves the old value in place. Null passes the check and clears the
                    // key tip.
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
        /// The Aliases entry is typed as a single string when the section is read-only and as a
        /// string array otherwise. sElementName is reused to format both the alias and the UID
        /// descriptions.
        /// </summary>
        public override void FillPropertyBag(IPropertyBag bag)
        {
            base.FillPropertyBag(bag);
            string sElementName = LocalAPIResources.GetString("NAME_Ribbon");
            bag.AddProperty(this, "Name", LocalAPIResources.GetString("PROP_Name_Name"), typeof(string), Util.PROP_CAT_General, LocalAPIResources.GetString("PROP_Description_RibbonPanelSource_Name"), Name);
            bag.AddProperty(this, "Text", LocalAPIResources.GetString("PROP_Name_DisplayText"), typeof(string), Util.PROP_CAT_General, LocalAPIResources.GetString("PROP_Description_DisplayText"), Text);
            string alias_description = string.Format(LocalAPIResources.GetString("PROP_Description_Aliases"), sElementName);
            bag.AddProperty(this, "Aliases", LocalAPIResources.GetString("PROP_Name_Aliases"), (this.CustomizationSection.ReadOnly) ? typeof(System.String) : typeof(System.String[]), Util.PROP_CAT_Advanced, alias_description, Aliases, "Autodesk.AutoCAD.Customization.AliasEditor", PropertyConverters.StringCollectionConverter);
            bag.AddProperty(this, "KeyTip", LocalAPIResources.GetString("PROP_Name_KeyTip"), typeof(string), Util.PROP_CAT_Access, LocalAPIResources.GetString("PROP_Description_KeyTip"), KeyTip);
            alias_description = string.Format(LocalAPIResources.GetString("PROP_Description_UID"), sElementName);
            bag.AddProperty(this, "ElementID", LocalAPIResources.GetString("PROP_Name_UID"), typeof(string), Util.PROP_CAT_Advanced, alias_description, ElementID, true);
        }

        /// <summary>
        /// Aliases are cleared first, so afterwards they equal the source's list. Name is copied
        /// only when the source has a non-empty one, so an unnamed source keeps this panel's name.
        /// KeyTip goes through its setter, so the three-character rule still applies.
        /// </summary>
        private void CopyProperties(RibbonItem source)
        {
            RibbonPanelSource ribbonPanelSource = source as RibbonPanelSource;
            if (ribbonPanelSource == null)
            {
                return;
            }
            Aliases.Clear();
            if (!string.IsNullOrEmpty(ribbonPanelSource.Name))
            {
                Name = ribbonPanelSource.Name.ToString();
            }
            if (ribbonPanelSource.Aliases != null)
            {
                foreach (string alias in ribbonPanelSource.Aliases)
                {
                    Aliases.Add(alias);
                }
            }
            // The launcher copies itself from the source's launcher instead of being shared.
            DialogBoxLauncher.CopyFrom(ribbonPanelSource.DialogBoxLauncher);
            KeyTip = ribbonPanelSource.KeyTip;
        }

        /// <summary>
        /// Returns after the base copy when the source is not a panel source. Otherwise the
        /// settings are copied and then each child is recreated from its runtime type and added to
        /// Items.
        /// </summary>
        public override void CopyFrom(RibbonItem source)
        {
            base.CopyFrom(source);
            RibbonPanelSource ribbonPanelSource = source as RibbonPanelSource;

            if (ribbonPanelSource == null)
            {
                return;
            }

            CopyProperties(source);

            foreach (RibbonItem ribbonItem in ribbonPanelSource.Items)
            {
                RibbonItem newItem = (RibbonItem)Activator.CreateInstance(ribbonItem.GetType(), true);
                if (Parent != null)
                {
                    newItem.Parent = this;
                }
                newItem.CopyFrom(ribbonItem);
                Items.Add(newItem);
            }
        }

        /// <summary>
        /// Unlike the sub-panel Replace, a replacement of the wrong type throws
        /// InvalidCastException with a localized message. By then base.Replace has already run.
        /// </summary>
        public override void Replace(CustomizationElement element)
        {
            base.Replace(element);
            RibbonPanelSource ribbonPanelSource = element as RibbonPanelSource;
            if (ribbonPanelSource == null)
            {
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            }
            CopyProperties(ribbonPanelSource);
            Items.Clear();
        }

        /// <summary>
        /// Items are processed before the dialog box launcher, and both get this panel as their
        /// parent.
        /// </summary>
        internal override void PostProcess(ElementBase parent)
        {
            base.PostProcess(parent);
            Items.PostProcessCollection(this);
            DialogBoxLauncher.PostProcess(this);
        }

        internal override void GetMenuMacros(Collection<MenuMacro> menuMacros)
        {
            if (menuMacros == null)
            {
                return;
            }
            foreach (RibbonItem item in Items)
            {
                item.GetMenuMacros(menuMacros);
            }
        }

        /// <summary>
        /// The search starts at the panel itself, so the panel's own ElementID can match too.
        /// </summary>
        public RibbonItem FindItem(String id)
        {
            return FindItem(id, this);
        }
        /// <summary>
        /// Depth-first, pre-order search that returns the first match in collection order. Items
        /// with an empty ElementID never match, and a null id matches nothing. Only containers
        /// whose ContainerCollection is a RibbonItemsCollectionBase are descended. The comparison
        /// is String.Compare with the current culture and is case-sensitive. For example, for a
        /// panel holding a row panel whose child has "ID_X", the order is panel, then row panel,
        /// then child.
        /// </summary>
        private RibbonItem FindItem(String id, RibbonItem item)
        {
            if (item == null)
            {
                return null;
            }

            if (!String.IsNullOrEmpty(item.ElementID))
            {
                if (String.Compare(id, item.ElementID) == 0)
                {
                    return item;
                }
            }

            ICustomizationContainer container = item as ICustomizationContainer;
            if (container != null)
            {
                RibbonItemsCollectionBase itemCol = container.ContainerCollection as RibbonItemsCollectionBase;
                if (itemCol != null)
                {
                    foreach (object o in itemCol)
                    {
                        RibbonItem i = o as RibbonItem;
                        if (i != null)
                        {
                            RibbonItem found = FindItem(id, i);
                            if (found != null)
                            {
                                return found;
                            }
                        }
                    }
                }
            }

            return null;
        }
        /// <summary>
        /// Public wrapper that fills a new collection through the internal recursive overload. It
        /// returns an empty collection when no item contributes a macro.
        /// </summary>
        public Collection<MenuMacro>GetMenuMacros()
        {
            Collection<MenuMacro> menuMacros = new Collection<MenuMacro>();
            GetMenuMacros(menuMacros);
            return menuMacros;
        }
    }
}
