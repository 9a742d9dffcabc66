using System;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Xml.Serialization;


namespace Autodesk.AutoCAD.Customization
{
    /// A group of button items for a pointer or digitizer device.
    ///
    /// Parent: MenuGroup
    [XmlType]
    public class ButtonGroup : CustomizationElement, ICustomizationContainer
    {
        internal ButtonGroup() : base((ElementBase)null)
        {
            // The parameterless constructor serves XML deserialization; the parent is attached
            // later through PostProcess.
            _aliases = new AliasCollection(this);
            ButtonItems = new ButtonItemCollection(this);
        }

        /// Autodesk.AutoCAD.Customization.ButtonGroup.ButtonGroup(Autodesk.AutoCAD.Customization.MenuGroup,System.Collections.Specialized.StringCollection,Autodesk.AutoCAD.Customization.BUTTONPREFIX)
        /// 
        /// Constructor for a new, non-initialized, ButtonGroup in a MenuGroup.
        /// 
        /// Empty collection yields automatic generated alias.
        /// 
        /// 
        /// The MenuGroup node where the new ButtonGroup should be added.
        /// 
        /// 
        /// The collection of aliases for the ButtonGroup.
        /// 
        /// 
        /// Indicates whether the target button item group is being added to MouseButtons or DigitizerButtons group.
        /// Any BUTTONPREFIX other than the digitizer one adds the item group to the MouseButtons group.
        /// 
        public ButtonGroup(MenuGroup parent, StringCollection aliasList, BUTTONPREFIX prefix)
        : base ((ElementBase)parent)
        {
            _aliases = new AliasCollection(this, aliasList);
            ButtonItems = new ButtonItemCollection(this);
            // Only the digitizer prefix selects DigitizerButtons; every other prefix value lands
            // in MouseButtons.
            if (prefix == BUTTONPREFIX.BUTTONPREFIX_DIGITIZER)
            {
                // The alias is drawn from the target collection before the group is added to it,
                // so NextAlias sees the collection without this group.
                if (_aliases.Count == 0)
                    _aliases.Add(parent.DigitizerButtons.NextAlias());
                parent.DigitizerButtons.Add(this);
            }
            else
            {
                if (_aliases.Count == 0)
                    _aliases.Add(parent.MouseButtons.NextAlias());
                parent.MouseButtons.Add(this);
            }
        }

        /// Autodesk.AutoCAD.Customization.ButtonGroup.ButtonGroup(Autodesk.AutoCAD.Customization.ButtonGroup,Autodesk.AutoCAD.Customization.MenuGroup,System.Int32,Autodesk.AutoCAD.Customization.BUTTONPREFIX)
        /// 
        /// Constructor copying an existing ButtonGroup to another MenuGroup. The new ButtonGroup is inserted
        /// at the given index of the collection chosen by prefix, or appended when the index is out of range.
        /// 
        /// 
        /// The original ButtonGroup to copy.
        /// 
        /// 
        /// The MenuGroup node where the new ButtonGroup should be added.
        /// 
        /// 
        /// An index for inserting the item.
        /// 
        /// 
        /// Indicates whether the target button group is of digitizer or mouse type.
        /// 
        public ButtonGroup(ButtonGroup source, MenuGroup parent, int index, BUTTONPREFIX prefix)
            : base((ElementBase)parent)
        {
            // The item collection is created before any alias is generated, so the group is fully
            // formed before it is inserted into a parent collection.
            ButtonItems = new ButtonItemCollection(this);
            // Aliases are copied from the source; only when the source has none is a fresh alias
            // generated from the target collection.
            _aliases = new AliasCollection(this, source.Aliases);

            if (prefix == BUTTONPREFIX.BUTTONPREFIX_DIGITIZER)
            {
                if (_aliases.Count == 0)
                    _aliases.Add(parent.DigitizerButtons.NextAlias());
                // An index of -1 or one at or past Count falls through to Add, so callers can pass
                // -1 to append.
                if (index > -1 && index < parent.DigitizerButtons.Count)
                {
                    parent.DigitizerButtons.Insert(index, this);
                    return;
                }
                parent.DigitizerButtons.Add(this);
            }
            else
            {
                if (_aliases.Count == 0)
                    _aliases.Add(parent.MouseButtons.NextAlias());
                if (index > -1 && index < parent.MouseButtons.Count)
                {
                    parent.MouseButtons.Insert(index, this);
                    return;
                }
                parent.MouseButtons.Add(this);
            }
        }

        AliasCollection _aliases = null;
        /// Autodesk.AutoCAD.Customization.ButtonGroup.Aliases
        ///
        /// The collection of aliases associated with the ButtonGroup object.
        /// 
        [XmlElement("Alias", typeof(string))]
        public AliasCollection Aliases
        {
            get
            {
                // Lazily recreated because deserialization can leave the field null.
                if (_aliases == null)
                    _aliases = new AliasCollection(this);
                return _aliases;
            }
        }

        /// Autodesk.AutoCAD.Customization.ButtonGroup.ButtonItems
        ///
        /// The collection of ButtonItem objects.
        /// 
        [XmlElement("ButtonItem", typeof(ButtonItem))]
        public ButtonItemCollection ButtonItems;

        internal override void PostProcess(ElementBase mbr)
        {
            // The cast throws when PostProcess is called with anything but a MenuGroup.
            base.PostProcess((MenuGroup)mbr);
            // A deserialized group with no ButtonItem elements may have a null collection, so it
            // is rebuilt before the items are walked.
            if (ButtonItems == null)
                ButtonItems = new ButtonItemCollection(this);
            foreach (ButtonItem item in ButtonItems)
            {
                item.PostProcess(this);
            }
        }

        /// Autodesk.AutoCAD.Customization.ButtonGroup.ContainerCollection
        ///
        /// The collection of ButtonItem objects that this container is holding. 
        /// This is the same as the ButtonItems collection (see ICustomizationContainer.ContainerCollection). 
        /// 
        [XmlIgnore]
        public CustomizationCollection ContainerCollection
        {
            get { return ButtonItems; }
        }

        /// Autodesk.AutoCAD.Customization.ButtonGroup.Parent
        /// 
        /// Represents the parent MenuGroup.
        /// 
        [XmlIgnore]
        public MenuGroup Parent
        {
            get { return (MenuGroup)base.Parent; }
            set { base.Parent = value; }
        }

        /// Indicates that the data for the ButtonGroup object has changed, and the object must be persisted to disk.
        /// 
        public override void SetIsModified()
        {
            if (Parent != null)
            {
                // Any group not found in MouseButtons is reported as a digitizer change, so a
                // detached group still marks DigitizerButtons.
                if (Parent.MouseButtons.Contains(this))
                    Parent.SetModifiedItems(MenuGroup.ItemsCollection.MouseButtons);
                else
                    Parent.SetModifiedItems(MenuGroup.ItemsCollection.DigitizerButtons);
            }
        }

        public override void FillPropertyBag(IPropertyBag bag)
        {
            String sBGType = LocalAPIResources.GetString("NAME_ButtonGroup");
            String sDescr = String.Format(LocalAPIResources.GetString("PROP_Description_Aliases"), sBGType);
            // In read-only mode the aliases are shown as a single string rather than an editable
            // string array.
            bag.AddProperty(this, "Aliases", LocalAPIResources.GetString("PROP_Name_Aliases"), CustomizationSection.ReadOnly ? typeof(string) : typeof(string[]), Util.PROP_CAT_Advanced, sDescr, this.Aliases, "Autodesk.AutoCAD.Customization.AliasEditor", PropertyConverters.StringCollectionConverter);

            // One internal boolean row is added per product diff, and only in the build
            // environment.
            if (CustomizationSection.IsQuadatorBldEnv() && this.CustomizationSection.mDiffs != null)
            {
                foreach (var mod in this.CustomizationSection.mDiffs)
                {
                    bag.AddProperty(this, "", mod.MenuGroupDisplayName, typeof(bool), Util.PROP_CAT_Internal, "Is this Button Group available in " + mod.MenuGroupName + " products?", true, "", PropertyConverters.LocalizedBooleanConverter);
                }
            }
        }

        /// Autodesk.AutoCAD.Customization.ButtonGroup.GetUIDPrefix
        internal override string GetUIDPrefix()
        {
            return "BG" + UserPrefix();
        }
    }
}
