using System.Xml.Serialization;

namespace Autodesk.AutoCAD.Customization
{
	[XmlType]
	public class ButtonItem : CustomizationReference
	{
		internal ButtonItem() : base(null) {}

		/// <summary>
		/// Constructor for the ButtonItem class.
		/// </summary>
		/// <param name="parent">ButtonGroup parent</param>
		public ButtonItem(ButtonGroup parent) : this(parent, null) { }

		/// <summary>
		/// Constructor for the ButtonItem class.
		/// </summary>
		/// <param name="menuMacro">Menu Macro</param>
		/// <param name="parent">ButtonGroup parent</param>
		public ButtonItem(ButtonGroup parent, MenuMacro menuMacro) : this (parent, menuMacro, -1) {}
		/// <summary>
		/// Constructor for the ButtonItem class.
		/// </summary>
		/// <param name="menuMacro">Menu Macro</param>
		/// <param name="parent">ButtonGroup parent</param>
		/// <param name="index">Index</param>
		public ButtonItem(ButtonGroup parent, MenuMacro menuMacro, int index) : base(parent, (menuMacro == null) ? null : menuMacro.ElementID)
		{
		    if ((index > -1) && (index < Parent.ButtonItems.Count))
		        Parent.ButtonItems.Insert(index, this);
		    else
		        Parent.ButtonItems.Add(this);
		}

		/// <summary>
		/// Insertion constructor for ButtonItem instances
		/// </summary>
		public ButtonItem(ButtonGroup parent, ButtonItem buttonItem, int index) : base(parent)
		{
		    if (buttonItem == null)
		        return;

		    if (!buttonItem.BlankLine)
		    {
		        // create new macro
		        MenuMacro menuMacro = CustomizationSection.CloneMenuMacro(buttonItem.MenuMacroReference, false);
		        MacroID = menuMacro.ElementID;
		    }

		    if ((index > -1) && (index < Parent.ButtonItems.Count))
		        Parent.ButtonItems.Insert(index, this);
		    else 
		        Parent.ButtonItems.Add(this);
		}

		/// <summary>
		/// This property will return true if the item does not map to a macro.  In this case, 
		/// the button is a button group separator.
		/// </summary>
		[XmlAttribute]
		public bool BlankLine
		{
		    get { return (MacroID == null); }
		}

		/// <summary>
		/// Disabling this field because the setter from the base class does some magic.
		/// </summary>
		[XmlIgnore]
		public new ButtonGroup Parent
		{
			get { return (ButtonGroup)base.Parent; }
			set { base.Parent = value; }
		}

		internal override void PostProcess(ElementBase obj) { base.PostProcess((CustomizationElement)obj); }

		/// <summary>
		/// Method to replace this button item's contents with those from some other button item.
		/// </summary>
		public override void Replace(CustomizationElement item)
		{
			ButtonItem bi = item as ButtonItem;
			if (bi == null)
				throw new System.InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));

			MacroID = bi.MacroID;
			if (!Util.IsEqualNoCase(ElementID, bi.ElementID))
				ElementID = bi.ElementID;
		}

		internal override string GetUIDPrefix()
		{
			return "BI" + UserPrefix();
		}

		public override void FillPropertyBag(IPropertyBag bag)
		{
			// Blank lines show only the build-environment entries.
			if (!BlankLine)
				addProperties(bag, false, true);
			if (CustomizationSection.IsQuadatorBldEnv() && CustomizationSection.mDiffs != null)
				foreach (CustomizationModification diff in CustomizationSection.mDiffs)
					bag.AddProperty(this, "", diff.MenuGroupDisplayName, typeof(bool), Util.PROP_CAT_Internal, "Is this Button Item available in " + diff.MenuGroupName + " products?", true, "", PropertyConverters.LocalizedBooleanConverter);
		}
	}
}
