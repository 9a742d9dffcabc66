using System;
using System.Drawing.Imaging;
using System.Collections.ObjectModel;

namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// Represents Split button element of the Ribbon control. 
	/// Split button is composition of a regular button command implementation 
	/// plus dropdown list of commands to expand or shrink view on the button command.
	/// </summary>
	/// <value>
	/// Represents the ribbon_split_button customization file element.
	/// </value>
	public class RibbonSplitButton : RibbonItem, IImageContainer, ICustomizationContainer
	{
		#region Constructors

		/// <summary>
		/// Default Constructor
		/// </summary>
		internal RibbonSplitButton()
			: base(null)
		{
			Id = "AcRibbonSplitButton";
			// The parentless constructor builds the collection and command without an owner;
			// CopyProperties later sets the command's parent to this.
			mItems = new RibbonItemCollection();
			mCommand = new RibbonSplitButtonCommand();
		}

		/// <summary>
		/// Constructor that takes a parent as a parameter.
		/// </summary>
		/// <param name="parent">
		/// The parent object
		/// </param>
		public RibbonSplitButton(CustomizationElement parent) : base(parent)
		{
			Id = "AcRibbonSplitButton";
			mItems = new RibbonItemCollection(this);
			mCommand = new RibbonSplitButtonCommand(this);
		}

		#endregion Constructors

		#region Public Properties

		/// <summary>
		/// Gets or sets the <a href="ms-its:acstart.chm::/WorkingWithObjects.htm#RibbonButtonStyleDC">RibbonButtonStyle</a>.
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
		/// Gets or sets the <a href="ms-its:acstart.chm::/WorkingWithObjects.htm#RibbonSplitButtonListStyleDC">RibbonSplitButtonListStyle</a>.
		/// </summary>
		public RibbonSplitButtonListStyle ListStyle
		{
			get { return mListStyle; }
			set
			{
				if (ListStyle != value)
				{
					mListStyle = value;
					UpdateRevision();
				}
			}
		}
		private RibbonSplitButtonListStyle mListStyle = RibbonSplitButtonListStyle.IconText;

		/// <summary>
		/// Gets or sets the RibbonSplitButtonBehavior.
		/// </summary>
		public RibbonSplitButtonBehavior Behavior
		{
			get { return mBehavior; }
			set
			{
				if (Behavior != value)
				{
					mBehavior = value;
					UpdateRevision();
				}
			}
		}
		private RibbonSplitButtonBehavior mBehavior = RibbonSplitButtonBehavior.DropDownFollow;

		/// <summary>
		/// Gets the collection of RibbonItems.
		/// <value>
		/// This property represents all child nodes of item_content customization file element
		/// </value>
		/// </summary>
		public RibbonItemCollection Items
		{
			get { return mItems; }
		}
		private RibbonItemCollection mItems;

		/// <summary>
		/// Gets the <a href="ms-its:acstart.chm::/WorkingWithObjects.htm#RibbonSplitButtonCommandDC">RibbonSplitButtonCommand</a> member.
		/// </summary>
		public RibbonSplitButtonCommand Command
		{
			get { return mCommand; }
		}
		private RibbonSplitButtonCommand mCommand;

		/// <summary>
		/// Gets the Items collection as container collection.
		/// </summary>
		public CustomizationCollection ContainerCollection
		{
			get { return Items; }
		}

		/// <summary>
		/// Gets or sets the small image.
		/// </summary>
		/// <value>
		/// Represents the small_image customization file element.
		/// </value>
		public string SmallImage
		{
			get { return msSmallImage; }
			set
			{
				if (msSmallImage != value)
				{
					// The old image is captured before assignment so listeners receive both
					// values; the event fires after the revision bump.
					string oldImage = msSmallImage;
					msSmallImage = value;
					UpdateRevision();
					FireImageUpdated(oldImage, value);
				}
			}
		}
		private string msSmallImage = null;

		/// <summary>
		/// Gets or sets the large image.
		/// </summary>
		/// <value>
		/// Represents the large_image customization file element.
		/// </value>
		public string LargeImage
		{
			get { return msLargeImage; }
			set
			{
				if (msLargeImage != value)
				{
					string oldImage = msLargeImage;
					msLargeImage = value;
					UpdateRevision();
					FireImageUpdated(oldImage, value);
				}
			}
		}
		private string msLargeImage = null;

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

		/// <summary>
		/// Gets or sets whether separator is added between panels on ribbon where this two are placed.
		/// </summary>
		public bool Grouping
		{
			get { return mbGrouping; }

			set
			{
				if (Grouping != value)
				{
					mbGrouping = value;
					UpdateRevision();
				}
			}
		}
		private bool mbGrouping = false;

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
		/// Private member variable.
		/// </summary>
		private XlateString msTooltipTitle = null;

		/// <summary>
		/// Gets or sets the description.From Resource file.
		/// </summary>
		public virtual string Description
		{
			get
			{
				// Unlike TooltipTitle, Description is not normalised, so it may return null.
				return XlateString.ToString(msDescription);
			}

			set
			{
				if (Description != value)
				{
					msDescription = XlateString.Assign(this, msDescription, value);
					UpdateRevision();
				}
			}
		}
		internal XlateString SerializedDescription
		{
			get { return msDescription; }
			set { msDescription = value; }
		}
		/// <summary>
		///  Private member variable
		/// </summary>
		private XlateString msDescription = null;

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
			string ribbonType = LocalAPIResources.GetString("NAME_Ribbon");
			string sDescription = string.Format(LocalAPIResources.GetString("PROP_Description_UID"), ribbonType);
			bag.AddProperty(this, "ElementID", LocalAPIResources.GetString("PROP_Name_UID"), typeof(string), Util.PROP_CAT_Advanced, sDescription, ElementID, true);


			bag.AddProperty(this, "Text", LocalAPIResources.GetString("PROP_Name_Name"), typeof(string), Util.PROP_CAT_Display_Name, LocalAPIResources.GetString("PROP_Description_RibbonItem_Name"), Text);

			string toolPanelType = LocalAPIResources.GetString("NAME_ToolPanel");
			sDescription = string.Format(LocalAPIResources.GetString("PROP_DESC_Description_RibbonSplitButton"), toolPanelType);
			bag.AddProperty(this, "Description", LocalAPIResources.GetString("PROP_Name_Description"), typeof(string), Util.PROP_CAT_Display_Name, sDescription, Description);

			bag.AddProperty(this, "Behavior", LocalAPIResources.GetString("PROP_Name_Behavior"), typeof(RibbonSplitButtonBehavior), Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_DESC_Behavior"), Behavior, "", PropertyConverters.RibbonSplitButtonBehaviorConverter);
			bag.AddProperty(this, "ListStyle", LocalAPIResources.GetString("PROP_Name_SplitButtonListStyle"), typeof(RibbonSplitButtonListStyle), Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_DESC_SplitButtonListStyle"), ListStyle, "", PropertyConverters.RibbonSplitButtonListStyleConverter);
			bool hidden = false;
			if (Parent != null)
			{
				// Button style is hidden in the editor under a fold panel, whose item sizes govern
				// the layout there.
				if (Parent is RibbonFoldPanel)
					hidden = true;
			}
			bag.AddProperty(this, "ButtonStyle", LocalAPIResources.GetString("PROP_Name_ButtonStyle"), typeof(RibbonButtonStyle), Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_DESC_ButtonStyle"), ButtonStyle, "", PropertyConverters.RibbonButtonStyleConverter, hidden);

			bag.AddProperty(this, "Grouping", LocalAPIResources.GetString("PROP_Name_Grouping"), typeof(bool), Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_DESC_Grouping"), Grouping, "", PropertyConverters.LocalizedBooleanConverter);
			bag.AddProperty(this, "KeyTip", LocalAPIResources.GetString("PROP_Name_KeyTip"), typeof(string), Util.PROP_CAT_Access, LocalAPIResources.GetString("PROP_Description_KeyTip"), KeyTip);

			bag.AddProperty(this, "SmallImage", LocalAPIResources.GetString("PROP_Name_Small_image"), typeof(string),
				LocalAPIResources.GetString("PROP_Category_Small_image"), LocalAPIResources.GetString("PROP_Description_Small_image"),
				SmallImage, "Autodesk.AutoCAD.Customization.ImageFileNameEditor", PropertyConverters.NOCONVERTER, "Autodesk.AutoCAD.Customization.ImageFileNameValidator");

			bag.AddProperty(this, "LargeImage", LocalAPIResources.GetString("PROP_Name_Large_image"), typeof(string),
				LocalAPIResources.GetString("PROP_Category_Large_image"), LocalAPIResources.GetString("PROP_Description_Large_image"),
				LargeImage, "Autodesk.AutoCAD.Customization.ImageFileNameEditor", PropertyConverters.NOCONVERTER, "Autodesk.AutoCAD.Customization.ImageFileNameValidator");

			bag.AddProperty(this, "TooltipTitle", LocalAPIResources.GetString("PROP_Name_TooltipTitle"), typeof(string), Util.PROP_CAT_Access, LocalAPIResources.GetString("PROP_DESC_TooltipTitle"), TooltipTitle);
		}

		#endregion IPropertyContainer Interface

		#region Private helper methods
		private void CopyProperties(RibbonItem source)
		{
			//cast to RibbonSplitButton
			RibbonSplitButton sourceSplitButton = source as RibbonSplitButton;

			if (sourceSplitButton == null)
				return;

			ListStyle = sourceSplitButton.ListStyle;
			// Copying the images raises ImageUpdated for each one that differs.
			SmallImage = sourceSplitButton.SmallImage;
			LargeImage = sourceSplitButton.LargeImage;
			Behavior = sourceSplitButton.Behavior;
			ButtonStyle = sourceSplitButton.ButtonStyle;
			KeyTip = sourceSplitButton.KeyTip;
			Grouping = sourceSplitButton.Grouping;
			// The command is re-parented before copying so it is owned by this button even when
			// built by the parentless constructor.
			mCommand.Parent = this;
			mCommand.CopyFrom(sourceSplitButton.Command);
			TooltipTitle = sourceSplitButton.TooltipTitle;
			// An empty source description is skipped, so this button keeps its own description
			// instead of having it cleared.
			if (!string.IsNullOrEmpty(sourceSplitButton.Description))
				Description = sourceSplitButton.Description.ToString();
		}
		#endregion Private helper methods

		#region ICustomizable Interface

		/// <summary>
		/// Copy from source object (this object must be an upcast to <a href="ms-its:acstart.chm::/WorkingWithObjects.htm#RibbonSplitButtonDC">RibbonSplitButton</a> type).
		/// </summary>
		/// <param name="source">
		/// Source object.
		/// </param>
		public override void CopyFrom(RibbonItem source)
		{
			base.CopyFrom(source);

			//cast to RibbonSplitButton
			RibbonSplitButton sourceSplitButton = source as RibbonSplitButton;

			// For a non-split-button source only the base fields are copied, and no child items
			// are added.
			if (sourceSplitButton == null)
				return;

			CopyProperties(source);

			// now copy RibbonItems to the this.items
			RibbonItem ribbonItem;
			// Child items are appended, not replacing existing ones, so copying into a button that
			// already has items keeps them as well.
			foreach (RibbonItem sourceRibbonItem in sourceSplitButton.Items)
			{
				// create a new item of the source item's type
				ribbonItem = Activator.CreateInstance(sourceRibbonItem.GetType(), true) as RibbonItem;

				// if split button has a parent, set the new item's parent
				if (Parent != null)
					ribbonItem.Parent = this;

				// now call copy from
				ribbonItem.CopyFrom(sourceRibbonItem);

				Items.Add(ribbonItem);
			}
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
			RibbonSplitButton source = element as RibbonSplitButton;
			if (source == null)
				throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));

			// Replace copies the properties but clears the children, leaving the button with no
			// items rather than the source's items.
			CopyProperties(source);

			//now delete the items
			Items.Clear();
		}

		#endregion ICustomizable Interface

		#region Public Events

		/// <summary>
		/// Notifies of image update
		/// </summary>
		public event ImageUpdatedEventHandler ImageUpdated;

		private void FireImageUpdated(string oldImage, string newImage)
		{
			if (ImageUpdated != null)
				ImageUpdated(this, new ImageUpdatedEventArgs(oldImage, newImage));
		}

		#endregion Public Events

		#region Private Methods

		/// <summary>
		/// Use to add cross reference
		/// </summary>
		/// <param name="parent">
		/// Parrent element of this object
		/// </param>
		internal override void PostProcess(ElementBase parent)
		{
			base.PostProcess(parent);
			// Children are post-processed before the command, each with this button as its parent.
			Items.PostProcessCollection(this);
			mCommand.PostProcess(this);
		}

		#endregion Private Methods

		#region Internal Methods

		internal override void GetMenuMacros(Collection<MenuMacro> menuMacros)
		{
			if (menuMacros == null)
				return;

			// The split button has no macro of its own; it gathers only its children's macros.
			foreach (RibbonItem item in Items)
				item.GetMenuMacros(menuMacros);
		}
		#endregion Internal Methods

	}
}
