using System;
using System.Collections.ObjectModel;
using System.ComponentModel;

namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// Button that functions like command.
	/// Serves as direct interface to execute commands.
	/// </summary>
	/// <value>
	/// Represents the ribbon_command_button customization file element.
	/// </value>
	public class RibbonCommandButton : RibbonItem, IImageContainer, IReference
	{
		#region Constructors

		/// <summary>
		/// Default Constructor
		/// </summary>
		internal RibbonCommandButton()
			: base(null)
		{
			// Both constructors set the same Id, so code matching on "AcRibbonCommandButton" sees
			// buttons built either way.
			Id = "AcRibbonCommandButton";
		}

		/// <summary>
		/// Constructor that takes a parent as a parameter.
		/// </summary>
		/// <param name="parent">
		/// The parent object
		/// </param>
		public RibbonCommandButton(CustomizationElement parent)
			: base(parent)
		{
			Id = "AcRibbonCommandButton";
		}

		#endregion Constructors

		#region Public Callbacks

		/// <summary>
		/// Delegate references a method that 
		/// provides a callback when the ImageUpdated event is fired
		/// </summary>
		public event ImageUpdatedEventHandler ImageUpdated;
		#endregion Public Callbacks

		#region Private Properties

		/// <summary>
		/// Private member variable
		/// </summary>
		private RibbonButtonStyle mButtonStyle = RibbonButtonStyle.SmallWithoutText;

		#endregion Private Properties

		#region Public Properties

		/// <summary>
		/// Gets or sets the <a href="ms-its:acstart.chm::/WorkingWithObjects.htm#RibbonButtonStyleDC">RibbonButtonStyle</a> enumerated value that represents customizable style of command button.
		/// <value>
		/// Represents the button_style  customization file element.
		/// </value>
		/// </summary>
		/// <returns>
		/// The Button Style.
		/// </returns>
		/// <remarks>
		/// When a menu macro is referenced, changing the style raises ImageUpdated with the macro's large image
		/// for large styles and its small image otherwise.
		/// </remarks>
		public RibbonButtonStyle ButtonStyle
		{
			get { return mButtonStyle; }

			set
			{
				if (ButtonStyle != value)
				{
					mButtonStyle = value;
					UpdateRevision();

					// Without a referenced macro no image event fires; the style is still stored
					// and the revision still bumped.
					if (MenuMacroReference != null)
					{
						string newImage;
						// Only the two Large styles take the macro's large image; every other
						// style, including any added later, takes the small image.
						if (value == RibbonButtonStyle.LargeWithoutText || value == RibbonButtonStyle.LargeWithHorizontalText)
							newImage = MenuMacroReference.macro.LargeImage;
						else
							newImage = MenuMacroReference.macro.SmallImage;

						// The same image is passed as old and new, because a style change swaps
						// which image is shown rather than changing the image itself.
						FireImageUpdated(newImage, newImage);
					}
				}
			}
		}

		/// <summary>
		/// Notifies of image update
		/// </summary>
		private void FireImageUpdated(string oldImage, string newImage)
		{
			if (ImageUpdated != null)
				ImageUpdated(this, new ImageUpdatedEventArgs(oldImage, newImage, this.MenuMacroReference.macro));
		}

		/// <summary>
		/// Gets the menu macro whose ElementId is MacroId.
		/// </summary>
		public MenuMacro MenuMacroReference
		{
			get
			{
				// A button not yet under a menu group cannot resolve its macro and returns null,
				// even when MacroID is set.
				if (this.MenuGroup != null)
					return this.MenuGroup.CustomizationSection.getMenuMacro(MacroID);
				return null;
			}
		}

		/// <summary>
		/// Gets or sets the Element ID. This property is used to set existing macro to call.
		/// </summary>
		public string MacroID
		{
			get { return msMacroId; }

			set
			{
				if (MacroID != value)
				{
					msMacroId = value;
					UpdateRevision();
				}
			}
		}
		/// <summary>
		/// Private member variable
		/// </summary>
		private string msMacroId = null;

		/// <summary>
		/// Gets or sets the keytip that appears over ribbon when its bound tab is accessed using Alt key.
		/// </summary>
		public string KeyTip
		{
			get { return msKeyTip; }

			set
			{
				if (KeyTip != value)
				{
					// Key tips longer than three characters are ignored without an error, leaving
					// the previous value; null and shorter strings are accepted.
					if (value != null && value.Length > 3)
						return;

					msKeyTip = value;
					UpdateRevision();
				}
			}
		}
		/// <summary>
		/// Private member variable
		/// </summary>
		private string msKeyTip = null;

		/// <summary>
		/// Gets or sets the group name from the Resource file.
		/// </summary>
		public string GroupName
		{
			get
			{
				string groupName = XlateString.ToString(msGroupName);
				// Empty and unresolved translations both come back as "", so callers never see
				// null.
				if (string.IsNullOrEmpty(groupName))
					groupName = ""; // can never be null;
				return groupName;
			}

			set
			{
				if (GroupName != value)
				{
					// Compared through the getter, so assigning "" when nothing is stored counts
					// as no change and bumps no revision.
					msGroupName = XlateString.Assign(this, msGroupName, value);
					UpdateRevision();
				}
			}
		}

		/// <summary>
		/// Gets the display name appearing in menus and ribbon.
		/// </summary>
		public string DisplayName
		{
			get
			{
				return XlateStringRef.GetDisplayName(base.Text);
			}
		}


		internal XlateString SerializedGroupName
		{
			get { return msGroupName; }
			set { msGroupName = value; }
		}
		/// <summary>
		/// Private member variable
		/// </summary>
		private XlateString msGroupName = null;

		/// <summary>
		/// Gets or sets the tooltip title.
		/// </summary>
		public string TooltipTitle
		{
			get
			{
				string titleString = XlateString.ToString(msTooltipTitle);
				if (string.IsNullOrEmpty(titleString))
					titleString = ""; // can never be null;
				return titleString;
			}

			set
			{
				if (TooltipTitle != value)
				{
					msTooltipTitle = XlateString.Assign(this, msTooltipTitle, value);
					UpdateRevision();
				}
			}
		}
		internal XlateString SerializedTooltipTitle
		{
			get { return msTooltipTitle; }
			set { msTooltipTitle = value; }
		}
		/// <summary>
		///Private member variable
		/// </summary>
		private XlateString msTooltipTitle = null;

		#endregion Public Properties

		#region IPropertyContainer Interface

		/// <summary>
		/// Adds appropriate properties to property bag.
		/// </summary>
		/// <param name="bag">
		/// Property bag.
		/// </param>
		public override void FillPropertyBag(IPropertyBag bag)
		{
			MenuMacro menuMacro = MenuMacroReference;
			if (menuMacro != null)
				menuMacro.macro.addProperties(bag, true, true);

			bag.AddProperty(this, "Text", LocalAPIResources.GetString("PROP_Name_Name"), typeof(string), Util.PROP_CAT_Display_Name, LocalAPIResources.GetString("PROP_Description_RibbonItem_Name"), Text);

			string sDescription = string.Format(LocalAPIResources.GetString("PROP_Description_UID"), LocalAPIResources.GetString("NAME_MenuItem"));
			bag.AddProperty(this, "MacroID", LocalAPIResources.GetString("PROP_Name_UID"), typeof(string), Util.PROP_CAT_Advanced, sDescription, MacroID, true);

			string ribbonType = LocalAPIResources.GetString("NAME_Ribbon");
			bag.AddProperty(this, "ElementID", LocalAPIResources.GetString("PROP_Name_UID"), typeof(string), Util.PROP_CAT_Advanced, string.Format(LocalAPIResources.GetString("PROP_Description_UID"), ribbonType), ElementID, true);
			bool hidden = false;
			if (Parent != null)
			{
				// Button style is hidden in the editor when the parent is a fold panel, since the
				// panel's item sizes govern the layout there.
				if (Parent is RibbonFoldPanel)
					hidden = true;
			}
			bag.AddProperty(this, "ButtonStyle", LocalAPIResources.GetString("PROP_Name_ButtonStyle"), typeof(RibbonButtonStyle), Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_DESC_ButtonStyle"), ButtonStyle, "", PropertyConverters.RibbonButtonStyleConverter, hidden);

			bag.AddProperty(this, "KeyTip", LocalAPIResources.GetString("PROP_Name_KeyTip"), typeof(string), Util.PROP_CAT_Access, LocalAPIResources.GetString("PROP_Description_KeyTip"), KeyTip);
			bag.AddProperty(this, "GroupName", LocalAPIResources.GetString("PROP_Name_GroupName"), typeof(string), Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_DESC_GroupName"), GroupName);
			bag.AddProperty(this, "TooltipTitle", LocalAPIResources.GetString("PROP_Name_TooltipTitle"), typeof(string), Util.PROP_CAT_Access, LocalAPIResources.GetString("PROP_DESC_TooltipTitle"), TooltipTitle);
		}

		#endregion IPropertyContainer Interface

		#region Private helper methods
		private void CopyProperties(RibbonItem source)
		{
			RibbonCommandButton sourceCmdButton = source as RibbonCommandButton;

			if (sourceCmdButton == null)
				return;

			// ButtonStyle is copied before MacroID, so any ImageUpdated it raises uses this
			// button's old macro reference.
			ButtonStyle = sourceCmdButton.ButtonStyle;
			MacroID = sourceCmdButton.MacroID;
			KeyTip = sourceCmdButton.KeyTip;
			GroupName = sourceCmdButton.GroupName;
			TooltipTitle = sourceCmdButton.TooltipTitle;

			// After copying the source's MacroID, a clone of the macro may replace it; when no
			// clone is made the copy keeps referring to the source's macro.
			MenuMacro macroClone = CloneMenuMacro(MacroID, sourceCmdButton);
			if (macroClone != null)
				MacroID = macroClone.ElementID;
		}
		#endregion Private helper methods


		#region ICustomizable Interface

		/// <summary>
		/// Copy data from the source ribbon item to this object.
		/// </summary>
		/// <param name="source">
		/// Source object.
		/// </param>
		public override void CopyFrom(RibbonItem source)
		{
			base.CopyFrom(source);
			CopyProperties(source);
		}

		/// <summary>
		/// Replaces existing customizible element.
		/// </summary>
		/// <param name="element">
		/// Existing customizible element.
		/// </param>
		public override void Replace(CustomizationElement element)
		{
			base.Replace(element);
			RibbonCommandButton source = element as RibbonCommandButton;

			// Unlike CopyFrom, Replace throws for a wrong element type, but only after
			// base.Replace has already run.
			if (source == null)
				throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));

			CopyProperties(source);
		}

		/// <summary>
		/// For use within acui libraries.
		/// </summary>
		/// <param name="macro">
		/// Macro from which to do a copy.
		/// </param>
		public void CopyFrom(Macro macro)
		{
			if (macro == null)
				return;

			// Copying from a macro resets style, key tip and group name to defaults; only the
			// tooltip title comes from the macro.
			ButtonStyle = RibbonButtonStyle.SmallWithoutText;
			KeyTip = "";
			GroupName = "";
			TooltipTitle = macro.Name;


			// A macro from another customization section is cloned into this one; when either
			// section is unknown or they are the same, the macro is referenced directly.
			if (!(macro.CustomizationSection == null
				|| this.CustomizationSection == null
				|| macro.CustomizationSection == this.CustomizationSection))
			{
				// clone the menu macro and place into this section
				MenuMacro macroClone = this.CustomizationSection.CloneMenuMacro(macro.Parent, true);
				// If cloning returns null, MacroID stays unchanged.
				if (macroClone != null)
				{
					MacroID = macroClone.ElementID;
					return;
				}
			}
			else
			{
				// same section: reference the macro directly
				MacroID = macro.Parent.ElementID;
			}
		}

		/// <summary>
		/// Notifies of image update for the given macro.
		/// </summary>
		protected void FireImageUpdated(string oldImage, string newImage, Macro macro)
		{
			if (ImageUpdated != null)
				ImageUpdated(this, new ImageUpdatedEventArgs(oldImage, newImage, macro));
		}

		#endregion ICustomizable Interface

		#region IReference Interface

		/// <summary>
		/// Finds all MenuMacro things associated with this element.
		/// </summary>
		/// <returns>
		/// MenuMacro that is linked to this ribbon command button.
		/// </returns>
		public override MenuMacro GetMenuMacro()
		{
			return MenuMacroReference;
		}

		#endregion IReference Interface

		#region Internal Methods

		internal override void GetMenuMacros(Collection<MenuMacro> menuMacros)
		{
			if (menuMacros == null)
				return;

			MenuMacro menuMacro = MenuMacroReference;
			if (menuMacro != null)
				menuMacros.Add(menuMacro);
		}

		#endregion Internal Methods

		#region Private Methods

		/// <summary>
		/// Use to add cross reference
		/// </summary>
		/// <param name="parent">
		/// Parent element of this object
		/// </param>
		internal override void PostProcess(ElementBase parent)
		{
			base.PostProcess(parent);
			CustomizationSection section = this.CustomizationSection;
			if (section != null && MacroID != null)
			{
				// The cross reference is added only when MacroID exists in this section's UID
				// table; an unknown ID stays unlinked.
				if (section.UIDTable.Contains(MacroID))
				{
					//cross reference to macro
					CustomizationReference.AddMacroRef(this);
				}
			}
		}

		#endregion Private Methods
	}
}
