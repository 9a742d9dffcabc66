using System;

namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// Encapsulates panel that folds and expands between two item sizes on ribbon when ribbon is resized.
	/// </summary>
	public class RibbonFoldPanel : AbstractRibbonSubPanel
	{
		#region Constructors

		/// <summary>
		/// Default Constructor
		/// </summary>
		internal RibbonFoldPanel()
			: base(null)
		{
			// Both constructors start at Large within [Small, Large], so every size setter's range
			// check already passes on a fresh panel.
			mDefaultSize = RibbonFoldPanelItemSize.Large;
			mMinimumSize = RibbonFoldPanelItemSize.Small;
			mMaximumSize = RibbonFoldPanelItemSize.Large;
			mResizeStyle = RibbonFoldPanelResizeStyle.None;
		}

		/// <summary>
		/// Constructor that takes a parent as a parameter.
		/// </summary>
		/// <param name="ribbonItem">
		/// Parent
		/// </param>
		public RibbonFoldPanel(RibbonItem ribbonItem)
			: base(ribbonItem)
		{
			mDefaultSize = RibbonFoldPanelItemSize.Large;
			mMinimumSize = RibbonFoldPanelItemSize.Small;
			mMaximumSize = RibbonFoldPanelItemSize.Large;
			mResizeStyle = RibbonFoldPanelResizeStyle.None;
		}

		#endregion Constructors

		#region Private helper methods

		/// <summary>
		/// Returns true only when minSize &lt;= defaultSize &lt;= maxSize; equal values pass, so
		/// min = default = max is allowed.
		/// </summary>
		internal static bool ValidateMinMaxDefaultSize(RibbonFoldPanelItemSize minSize, RibbonFoldPanelItemSize maxSize, RibbonFoldPanelItemSize defaultSize)
		{
			// Compares enum values by their underlying order, so RibbonFoldPanelItemSize members
			// must stay declared from smallest to largest.
			if (minSize > defaultSize)
				return false;

			if (defaultSize > maxSize)
				return false;

			return true;
		}

		#endregion Private helper methods

		#region Public Properties

		/// <summary>
		/// Gets or sets the <see cref="RibbonFoldPanelItemSize"/>.
		/// <para>This property check for if new default size is between min and max sizes, throw an exception if not.</para>
		/// </summary>
		public RibbonFoldPanelItemSize DefaultSize
		{
			get { return mDefaultSize; }
			set
			{
				if (value != mDefaultSize)
				{
					bool isValid = ValidateMinMaxDefaultSize(MinimumSize, MaximumSize, value);
					// While the customization file is being parsed, an out-of-range value is
					// silently dropped instead of throwing, so loading keeps the earlier default.
					if (!isValid && !CustomizationSection.IsParsing)
						throw new InvalidOperationException("The DefaultSize should be in range of [MinimumSize,MaximumSize].");
					if (isValid)
					{
						mDefaultSize = value;
						UpdateRevision();
					}
				}
			}
		} private RibbonFoldPanelItemSize mDefaultSize;

		/// <summary>
		/// Gets or sets the <see cref="RibbonFoldPanelItemSize"/>.
		/// <para>This property check for if new miminum size is smaller than default and max, throw an exception if not.</para>
		/// </summary>
		public RibbonFoldPanelItemSize MinimumSize
		{
			get { return mMinimumSize; }
			set
			{
				if (value != mMinimumSize)
				{
					// The new minimum is checked against the current default and maximum; setting
					// it above the default is rejected even if the default changes later.
					bool isValid = ValidateMinMaxDefaultSize(value, MaximumSize, DefaultSize);
					if (!isValid && !CustomizationSection.IsParsing)
						throw new InvalidOperationException("The MinimumSize should smaller than DefaultSize and MaximumSize.");
					if (isValid)
					{
						mMinimumSize = value;
						UpdateRevision();
					}
				}
			}
		} private RibbonFoldPanelItemSize mMinimumSize;

		/// <summary>
		/// Gets or sets the <see cref="RibbonFoldPanelItemSize"/>.
		/// <para>This property check for if new maximun size is larger than default and min, throw an exception if not.</para>
		/// </summary>
		public RibbonFoldPanelItemSize MaximumSize
		{
			get { return mMaximumSize; }
			set
			{
				if (value != mMaximumSize)
				{
					// A maximum below the current default fails, so to shrink the range lower the
					// default first; to widen it upward raise the maximum first.
					bool isValid = ValidateMinMaxDefaultSize(MinimumSize, value, DefaultSize);
					if (!isValid && !CustomizationSection.IsParsing)
						throw new InvalidOperationException("The MaximumSize should larger than DefaultSize and MinimumSize.");
					if (isValid)
					{
						mMaximumSize = value;
						UpdateRevision();
					}
				}
			}
		} private RibbonFoldPanelItemSize mMaximumSize;

		/// <summary>
		/// Gets or sets the <see cref="RibbonFoldPanelResizeStyle"/>.
		/// <para>This property specifies how the panel folds and expands between two item sizes.</para>
		/// </summary>
		public RibbonFoldPanelResizeStyle ResizeStyle
		{
			get { return mResizeStyle; }
			set
			{
				if (value != mResizeStyle)
				{
					mResizeStyle = value;
					UpdateRevision();
				}
			}
		} private RibbonFoldPanelResizeStyle mResizeStyle;
		#endregion Public Properties

		#region Private helper methods
		private void CopyProperties(RibbonItem source)
		{
			RibbonFoldPanel sourcePanel = source as RibbonFoldPanel;

			if (sourcePanel == null)
				return;

			// Order matters: DefaultSize is set before the bounds are widened, so copying from a
			// panel whose default lies outside this panel's current range throws (or is dropped
			// while parsing).
			DefaultSize = sourcePanel.DefaultSize;
			MinimumSize = sourcePanel.MinimumSize;
			MaximumSize = sourcePanel.MaximumSize;
			ResizeStyle = sourcePanel.ResizeStyle;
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
			// A non-fold-panel element yields null here, and CopyProperties then returns without
			// copying the size settings.
			CopyProperties(element as RibbonItem);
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
			// The three size properties share one editor validator, so cross-field range checks in
			// the editor apply as well as the setter checks.
			bag.AddProperty(this, "ResizeStyle", LocalAPIResources.GetString("PROP_Name_ResizeStyle"), typeof(RibbonFoldPanelResizeStyle), Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_Description_FoldPanel_ResizeStyle"), ResizeStyle, string.Empty, PropertyConverters.RibbonFoldPanelResizeStyleConverter);
			bag.AddProperty(this, "DefaultSize", LocalAPIResources.GetString("PROP_Name_DefaultSize"), typeof(RibbonFoldPanelItemSize), Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_Description_DefaultSize"), DefaultSize, "", PropertyConverters.RibbonFoldPanelItemSizeConverter, "Autodesk.AutoCAD.Customization.RibbonFoldSizeValidator");
			bag.AddProperty(this, "MaximumSize", LocalAPIResources.GetString("PROP_Name_MaximumSize"), typeof(RibbonFoldPanelItemSize), Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_Description_MaximumSize"), MaximumSize, "", PropertyConverters.RibbonFoldPanelItemSizeConverter, "Autodesk.AutoCAD.Customization.RibbonFoldSizeValidator");
			bag.AddProperty(this, "MinimumSize", LocalAPIResources.GetString("PROP_Name_MinimumSize"), typeof(RibbonFoldPanelItemSize), Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_Description_MinimumSize"), MinimumSize, "", PropertyConverters.RibbonFoldPanelItemSizeConverter, "Autodesk.AutoCAD.Customization.RibbonFoldSizeValidator");
		}

		#endregion IPropertyContainer Interface

		#region IChildItem Interface

		// RibbonFoldPanel can contain
		// RibbonButton, RibbonCommandButton, RibbonSplitButton, RibbonToggleButton and RibbonDataBoundDropDown.
		/// <summary>
		/// Checks if specified RibbonItem is of a type that is valid candidate for a child to panel.
		/// </summary>
		/// <param name="item">
		/// The RibbonItem to be added as child.
		/// </param>
		/// <returns>
		/// true if item's type may be a child of this panel else false.
		/// </returns>
		public static bool IsValidChildType(RibbonItem item)
		{
			// RibbonFoldPanel itself is not in this list, so fold panels cannot be nested inside
			// each other.
			return (item is RibbonButton) ||
			(item is RibbonCommandButton) ||
			(item is RibbonSplitButton) ||
			(item is RibbonToggleButton) ||
			(item is RibbonDataBoundDropDown);
		}

		/// <summary>
		/// Implements IChildItem contract
		/// </summary>
		/// <param name="itemCandidate"></param>
		/// <returns></returns>
		public override bool IsAllowedChildType(RibbonItem itemCandidate)
		{
			return IsValidChildType(itemCandidate);
		}
		#endregion IChildItem Interface
	}
}
