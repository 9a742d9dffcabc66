using System;

namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// The button toggles between on and off states which can be
	/// queried using a macro that is attached to the button.
	/// </summary>
	/// <value>
	/// Represents the ribbon_toggle_button customization file element.
	/// </value>
	public class RibbonToggleButton : RibbonItem
	{
		#region Constructors

		/// <summary>
		/// Default Constructor
		/// </summary>
		internal RibbonToggleButton()
			: base(null)
		{
			// Both constructors set the same Id, so either construction path yields the same
			// element identity.
			Id = "AcRibbonToggleButton";
		}

		/// <summary>
		/// Constructor that takes a parent as a parameter.
		/// </summary>
		/// <param name="parent">
		/// The parent object
		/// </param>
		public RibbonToggleButton(CustomizationElement parent) : base(parent)
		{
			Id = "AcRibbonToggleButton";
		}

		#endregion Constructors

		#region Public Properties

		/// <summary>
		/// Gets or sets the RibbonButtonStyle.
		/// <value>
		/// Represents the button_style customization file element.
		/// </value>
		/// </summary>
		public RibbonButtonStyle ButtonStyle
		{
			get { return mButtonStyle; }
			set
			{
				if (ButtonStyle != value)
				{
					mButtonStyle = value;
					UpdateRevision();
				}

			}
		}
		private RibbonButtonStyle mButtonStyle = RibbonButtonStyle.SmallWithoutText;

		/// <summary>
		/// Gets or sets the keytip that appears over ribbon when
		/// its bound tab is accessed using Alt key.
		/// </summary>
		public string KeyTip
		{
			get { return msKeyTip; }

			set
			{
				if (KeyTip != value)
				{
					// Key tips longer than three characters are ignored without an error, keeping
					// the previous value; null clears it.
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



		#endregion Public Properties

		#region Private helper methods
		private void CopyProperties(RibbonItem source)
		{
			RibbonToggleButton sourceToggleButton = source as RibbonToggleButton;

			// A source of another ribbon type copies nothing here; only the base class fields are
			// taken.
			if (sourceToggleButton == null)
				return;

			ButtonStyle = sourceToggleButton.ButtonStyle;
			KeyTip = sourceToggleButton.KeyTip;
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
			RibbonToggleButton source = element as RibbonToggleButton;
			// base.Replace has already run before this type check, so a wrong type throws after
			// the base state was replaced.
			if (source == null)
				throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));

			CopyProperties(source);
		}

		#endregion ICustomizable Interface

		#region IPropertyContainer Interface

		/// <summary>
		/// Adds appropriate properties to property bag.
		/// </summary>
		/// <param name="bag">
		/// Property bag.
		/// </param>
		public override void FillPropertyBag(IPropertyBag bag)
		{
			base.FillPropertyBag(bag);
			bag.AddProperty(this, "Text", LocalAPIResources.GetString("PROP_Name_DisplayText"), typeof(string), Util.PROP_CAT_Display_Name, LocalAPIResources.GetString("PROP_Description_DisplayText"), Text);

			string ribbonType = LocalAPIResources.GetString("NAME_Ribbon");
			string sDescription = string.Format(LocalAPIResources.GetString("PROP_Description_UID"), ribbonType);
			bag.AddProperty(this, "ElementID", LocalAPIResources.GetString("PROP_Name_UID"), typeof(string), Util.PROP_CAT_Advanced, sDescription, ElementID, true);
			bool hidden = false;
			if (Parent != null)
			{
				// Button style is hidden in the editor under a fold panel, whose item sizes govern
				// the layout there.
				if (Parent is RibbonFoldPanel)
					hidden = true;
			}
			bag.AddProperty(this, "ButtonStyle", LocalAPIResources.GetString("PROP_Name_ButtonStyle"), typeof(RibbonButtonStyle), Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_DESC_ButtonStyle"), ButtonStyle, "", PropertyConverters.RibbonButtonStyleConverter, hidden);
			bag.AddProperty(this, "KeyTip", LocalAPIResources.GetString("PROP_Name_KeyTip"), typeof(string), Util.PROP_CAT_Access, LocalAPIResources.GetString("PROP_Description_KeyTip"), KeyTip);
		}

		#endregion IPropertyContainer Interface

	}
}
