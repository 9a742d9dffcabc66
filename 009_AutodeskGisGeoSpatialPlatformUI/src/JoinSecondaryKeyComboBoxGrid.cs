using System;
using System.ComponentModel;
using System.Collections;
using System.Windows.Forms;
using System.Diagnostics;
using System.Drawing;
using OSGeo.FDO.Schema;

namespace Autodesk.Gis.GeoSpatialPlatform.UI
{
	public partial class JoinSecondaryKeyComboBoxGrid : ComboBoxGrid
	{
		#region Attributes

		public event EventHandler AttributeSelectionChanged;
		
		private ClassDefinitionDictionary primaryClasses;
		private ClassDefinition secondaryClass;
		private System.Windows.Forms.ToolTip toolTip;
		private System.ComponentModel.IContainer components;
		
		/// <summary>
		/// Drawn in front of identity items. Its width also offsets every item's text and widens
		/// the drop-down.
		/// </summary>
		private Image image;		
		// "bIsNotificationsProcessing" is the loop arrest flag. 
		// While ComboBox_SelChanged processes a notification, further
		// notifications are ignored.
		private bool bIsNotificationsProcessing;

		#endregion


		#region Events

		protected  void raise_AttributeSelectionChanged(object value0, EventArgs value1)
		{
			EventHandler eh = AttributeSelectionChanged;
			if (eh != null)
				eh(value0, value1);
		}

		#endregion

		#region Inner Classes
		/// <summary>
		/// Column 0 is the primary (left) list, column 1 the secondary (right).
		/// </summary>
		public class AttributeSelectionChangedArgs : EventArgs
		{
			public AttributeSelectionChangedArgs (int rowIndex, int columnIndex)
			{
				mColumnIndex = columnIndex;
				mRowIndex = rowIndex;
			}
			public int rowIndex
			{
				get {return mRowIndex;}
			}
			public int columnIndex
			{
				get {return mColumnIndex;}
			}
			private int mColumnIndex;
			private int mRowIndex;
		}
		#endregion

		#region Public Methods

		public JoinSecondaryKeyComboBoxGrid()
		{
			try {
				// This call is required by the Windows.Forms Designer.
				InitializeComponent();
			}
			catch {
				Dispose();
				throw;
			}
			this.bIsNotificationsProcessing = false;
		}

		#endregion

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.toolTip = new System.Windows.Forms.ToolTip(this.components);
			this.SuspendLayout();

			// 
			// JoinSecondaryKeyComboBoxGrid
			//
			this.Name = "JoinSecondaryKeyComboBoxGrid";
			this.ResumeLayout(false);
		}
		#endregion

		#region Public Properties

		/// <summary>
		/// Owner drawing allows the key image, and unsorted lists keep the empty entry first. These
		/// must be set before base.AddRow hooks selection changes and raises RowCountChanged.
		/// </summary>
		public override void AddRow(ComboBoxGridRow row)
		{
			row.ComboBoxPrimary.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
			row.ComboBoxPrimary.DrawItem += new DrawItemEventHandler(ComboBox_DrawItem);
			
			row.ComboBoxSecondary.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
			row.ComboBoxSecondary.DrawItem += new DrawItemEventHandler(ComboBox_DrawItem);
			
			row.ComboBoxPrimary.MouseHover += new EventHandler(ComboBox_MouseHover);
			row.ComboBoxSecondary.MouseHover += new EventHandler(ComboBox_MouseHover);
			
			row.ComboBoxPrimary.Sorted = false;
			row.ComboBoxSecondary.Sorted = false;
			
			base.AddRow(row);
		}

		public ArrayList SelectedAttributesPairs
		{
			// Configure all rows based on the passed-in array list. Parameter is an
			// arraylist of join pairs, where each join pair is defined as an array
			// of two strings. Row 0 in the UI will be joinPairs[0], row1 in UI will
			// be joinPairs[1], and so on.
			// For "Simple" joins, the passed-in arraylist will have ONE element, 
			// which will define  the join pair. For (limited) "complex" joins, 
			// the passed-in arraylist will have MORE THAN ONE element, each one
			// a join pair.
			set
			{
				// value.Count must not exceed RowCount, because rows are fetched by index. The
				// primary is populated and selected first because the secondary list depends on
				// the primary attribute.
				for (int i = 0 ; i < value.Count ; i++)
				{
					ComboBoxGridRow row = GetRow(i);
					string[] joinPairAsArray = (string[])value[i];
					
					// Validate the array has two strings.
					Debug.Assert(joinPairAsArray.Length == 2);
					
					// update values in combo boxes
					PopulatePrimaryComboBox(i);
					
					// set primary SourceAttribute
					this.SetSelectedItem(row.ComboBoxPrimary, joinPairAsArray[0]);
					
					// pass on the primary property in case it needs to know
					// its type
					PropertyDefinition attribute = FindProperty(this.primaryClasses, joinPairAsArray[0]);
					
					// update values in combo boxes
					PopulateSecondaryComboBox(i, attribute);
					
					// set secondary secondaryAttribute to selection
					this.SetSelectedItem(row.ComboBoxSecondary, joinPairAsArray[1]);
				}
			}
			
			// Selected pairs are defined by the selected items in the first two
			// combo boxes. Return the full set as a string arraylist. If any 
			// primary and/or secondary are NOT selected, return null.
			get
			{
				ArrayList attributes = null;
				if (this.RowCount != 0)
				{
					attributes = new ArrayList(this.RowCount);
					for (int i = 0; i < this.RowCount; i++)
					{
						// Stops at the first row lacking either selection, so only the leading
						// complete pairs are returned. With no rows the result is null.
						string[] pair = SelectedValues(i);
						if (null == pair)
						{
							break;
						}
						attributes.Add(pair);
					}
				}
				
				return attributes;
			}
		}

		/// <summary>
		/// Acts only on the first row missing a selection, working top-down. It repopulates that
		/// row's primary, or its secondary when the primary is set.
		/// </summary>
		public void Reset()
		{
			if (null == primaryClasses || null == secondaryClass)
			{
				ClearSelection();
			}
			int rowCount = RowCount;

			// Initialize the first two drop-down combo boxes.
			for (int i = 0 ; i < rowCount ; i++)
			{
				ComboBoxGridRow row = GetRow(i);

				if( -1 == row.ComboBoxPrimary.SelectedIndex)
				{
					// If this row's primary is not set, then repopulate the 
					// combobox. All lower-level comboboxes are already repopulated.
					this.PopulatePrimaryComboBox(i);
					break ; // get out of for
				} 
				else if (-1 == row.ComboBoxSecondary.SelectedIndex)
				{
					// If this row's primary IS set, but the secondary IS NOT set
					// repopulate the secondary combobox.

					object objPrimarySelectedItem = row.ComboBoxPrimary.SelectedItem;
					Debug.Assert(null != objPrimarySelectedItem);
					// Removes everything up to the first '.', e.g. "Parcels.ID" becomes "ID".
					string selected = StripPrefix(((ComboBoxAttributeItem)objPrimarySelectedItem).Tag);
					PropertyDefinition attribute = FindProperty(primaryClasses, selected);

					this.PopulateSecondaryComboBox(i, attribute);
					
					// if already was set to an identity, on re-population
					// auto-set back to that value
					this.SetSelectedItem(row.ComboBoxSecondary, selected);
									
					// A new empty row is appended only when the incomplete row is the last one.
					// With three rows, no row is added if the third secondary is the empty entry.
					if ( i == rowCount - 1 )
					{
						bool bAddLastRow = true;
						// only add another row if it isn't the last empty
						// attribute of a four join
						if( rowCount == 3 && i == 2)
						{
							if( row.ComboBoxSecondary.SelectedIndex == 0)
								bAddLastRow = false;
						}
						if( bAddLastRow)
						{
							AddRow(new ComboBoxGridRow());
							// The recursive pass ends, because the new row has no primary
							// selection and the first branch breaks.
							this.Reset(); // call again to make sure everything's properly populated.
						}
					}
					break ; // get out of for
				}
			}
			this.SetVisibility();
		}

		/// <summary>
		/// Boxes that have a non-empty choice follow the enabled state. The first unfilled box, in
		/// row order and primary before secondary, gets focus. Every box after it is disabled, so
		/// pairs are entered in order.
		/// </summary>
		public void SetVisibility()
		{
			bool enabled = null != primaryClasses && null != secondaryClass;
			bool foundOne = false;
			for (int i = 0 ; i < RowCount ; i++)
			{
				ComboBoxGridRow row = GetRow(i);
				if (-1 != row.ComboBoxPrimary.SelectedIndex &&
					string.Empty != row.ComboBoxPrimary.SelectedItem.ToString())
				{
					row.ComboBoxPrimary.Enabled = enabled;
				}
				else if (!foundOne)
				{
					row.ComboBoxPrimary.Focus();
					row.ComboBoxPrimary.Enabled = enabled;
					foundOne = true;
				}
				else
				{
					row.ComboBoxPrimary.Enabled = false;
				}
                            
				if (-1 != row.ComboBoxSecondary.SelectedIndex &&
					string.Empty != row.ComboBoxSecondary.SelectedItem.ToString())
				{
					row.ComboBoxSecondary.Enabled = enabled;
				}
				else if (!foundOne)
				{
					row.ComboBoxSecondary.Focus();
					row.ComboBoxSecondary.Enabled = enabled;
					foundOne = true;
				}
				else
				{
					row.ComboBoxSecondary.Enabled = false;
				}
			}
		}

		/// <summary>
		/// The row is matched by reference. The emptied last row is deleted only when more than
		/// three rows exist.
		/// </summary>
		protected void RemoveRow(ComboBoxGridRow row)
		{
			// go through each row starting at 'row' shifting rows down
			for (int i = 0 ; i < RowCount ; i++)
			{
				if (!row.Equals(GetRow(i)))
					continue;

				ReplaceRow(i);
				if (RowCount > 3)
				{
					DeleteRow(RowCount - 1);
				}
				break; // get out of for

			}
		}

		/// <summary>
		/// Returns unchanged when no secondary class is set. Index 0 is always the empty entry,
		/// which ComboBox_SelChanged treats as clearing the row.
		/// </summary>
		protected void PopulateSecondaryComboBox(int i,
			 PropertyDefinition selectedPrimaryAttribute)
		{
			if(null == secondaryClass )
				return;
			
			ComboBoxGridRow row = GetRow(i);

			row.ComboBoxSecondary.Items.Clear();
			row.ComboBoxSecondary.Items.Add(
				new ComboBoxAttributeItem(string.Empty, string.Empty, false));
				
			DataPropertyDefinitionCollection secondaryIDs = secondaryClass.IdentityProperties;
			PropertyDefinitionCollection secondaryAttributes  = secondaryClass.Properties;

			for (int j = 0 ; j < secondaryAttributes.Count ; j++)
			{
				PropertyDefinition attribute = secondaryAttributes[j];
					
				// Only data properties may be join criteria.
				if ( attribute.PropertyType == PropertyType.PropertyType_DataProperty
					&& Module1.IsComparableDataTypes(attribute, selectedPrimaryAttribute))
				{
					// Filter out what's already in the combobox below
					string currSecAttributeName = secondaryAttributes[j].Name;
					bool alreadySelected = false;
					for (int k = 0 ; k < i ; k++)
					{
						// A row above i without a secondary selection has a null SelectedItem
						// and matches nothing.
						string prevSecAttribute = (null != GetRow(k).ComboBoxSecondary.SelectedItem) ? GetRow(k).ComboBoxSecondary.SelectedItem.ToString() : null;
						if (null != prevSecAttribute &&
							prevSecAttribute.CompareTo(secondaryAttributes[j].Name) == 0)
						{
							alreadySelected = true;
							break;
						}
					}
					if (alreadySelected)
						continue; // let's get to the next attribute
					
					bool isIdentity = false;
					// Identity attributes are flagged so that ComboBox_DrawItem draws the key
					// image beside them.
					isIdentity = (null !=
						FindProperty( secondaryIDs,
							secondaryAttributes[j].Name));

					ComboBoxAttributeItem item =  new
						ComboBoxAttributeItem(currSecAttributeName,
						currSecAttributeName,isIdentity);

					row.ComboBoxSecondary.Items.Add(item);
				}
			}
			
			// resize combobox to node text length if we need to
			row.ResizeComboBoxDrowDownWidthBasedOnContentLength(
				row.ComboBoxSecondary, 
				new ComboBoxItemWidthComputer(MyComboBoxItemWidthComputer)
				);
			
			row.ComboBoxSecondary.MaxDropDownItems = 16;
			
		}

		/// <summary>
		/// Returns the first match in key enumeration order. Hashtable order is not defined, so a
		/// name shared by two classes may resolve to either.
		/// </summary>
		protected PropertyDefinition FindProperty(ClassDefinitionDictionary classes, string name)
		{
			PropertyDefinition fndProp = null;
			string localName = StripPrefix(name);
			// Just quickly search each property collection in each class, top to bottom
			IEnumerator myEnumerator = primaryClasses.Keys.GetEnumerator();
			while ( myEnumerator.MoveNext())
			{
				string fdoClassName = (string)myEnumerator.Current;
				ClassDefinition fdoClass = classes[fdoClassName];
				fndProp = FindProperty(fdoClass.Properties, localName);
				if (null != fndProp)
					break;
			}
			return fndProp;
		}

		/// <summary>
		/// Null entries are skipped. The match uses culture-sensitive, case-sensitive CompareTo.
		/// </summary>
		protected PropertyDefinition FindProperty(IList attributes, string name)
		{
			PropertyDefinition foundProperty = null;
			for (int i = 0 ; i < attributes.Count ; i++)
			{
				PropertyDefinition attribute = (PropertyDefinition) attributes[i];
				if (null == attribute)
					continue;
				if (name.CompareTo(attribute.Name) == 0)
				{
					foundProperty = attribute;
					break;
				}
			}
			return foundProperty;
		}

		/// <summary>
		/// Text before the first '|', or empty when there is none, e.g. "A|B" gives "A".
		/// </summary>
		protected string GetPrefix(string AttributeName)
		{
			string prefix = string.Empty;
			int index = AttributeName.IndexOf('|');
			if (-1 != index)
			{
				prefix = AttributeName.Substring(0,index);
			}
			return prefix;
		}

		protected string StripPrefix(string AttributeName)
		{
			string suffix = AttributeName;
			int index = AttributeName.IndexOf('.');
			if (-1 != index)
			{
				suffix = AttributeName.Substring(index + 1);
			}
			return suffix;
		}


		/// <summary>
		/// Null unless both lists have a selection. The empty entry at index 0 counts as a
		/// selection with an empty tag.
		/// </summary>
		protected string[] SelectedValues(int i)
		{
			ComboBoxGridRow row = GetRow(i);
			string[] values = null;
			if (-1 != row.ComboBoxPrimary.SelectedIndex
				&& -1 != row.ComboBoxSecondary.SelectedIndex)
			{
				values = new string[2];
				ComboBoxAttributeItem primary =
					(ComboBoxAttributeItem)row.ComboBoxPrimary.SelectedItem;
				values.SetValue(primary.Tag,0);
				ComboBoxAttributeItem secondary =
					(ComboBoxAttributeItem)row.ComboBoxSecondary.SelectedItem;
				values.SetValue(secondary.Tag,1);
			}
			return values;
		}

		/// <summary>
		/// Matches on the tag or the display text. With no match, the current selection is left as
		/// is.
		/// </summary>
		protected void SetSelectedItem(ComboBox comboBox, string value)
		{
			if (comboBox.Items.Count != 0)
			{
				for (int i = 0 ; i < comboBox.Items.Count ; i++)
				{
					ComboBoxAttributeItem item =
						(ComboBoxAttributeItem)comboBox.Items[i];

					if (item.Tag.CompareTo(value) == 0 ||
						item.ToString().CompareTo(value) == 0)
					{
						// Select (by index) the item that matches the value
						comboBox.SelectedIndex = i;
						break; // get out of for
					}
				}
			}
			else
			{
				// If the combo was not yet populated, then there is no such
				// thing as "index". So just add value to combo and set the
				// "selected item" based on the item.
				comboBox.Items.Add(value);
				comboBox.SelectedItem = value;
			}
		}
		#endregion

		#region Public Properties
		public ClassDefinitionDictionary PrimaryClasses
		{
			set
			{
				primaryClasses = value;
			}
		}
        
		public ClassDefinition SecondaryClass
		{
			set
			{
				secondaryClass = value;
				// Changing the secondary class empties every row. Setting PrimaryClasses does not.
				ClearSelection(); // clear contents in object
			}
		}

		public Image KeyImage 
		{
			get { return image; }
			set { image = value; }
		}

        #endregion
        
		
		#region Event Listeners

		/// <summary>
		/// ComboBox_SelChanged is the notification handler
		/// for a combo in a grid row. Column 0 is the left combo box
		/// and column 1 is the right combo box.
		/// <para>Methodology:</para>
		/// Notifications raised while one is being processed are ignored.
		/// </summary>
		protected override void ComboBox_SelChanged(object sender, System.EventArgs e)
		{


			bool bCanProcessNotifications = true;

			if ( bCanProcessNotifications != this.bIsNotificationsProcessing)
			{
				// Handling this change selects, clears and removes rows in code, which raises
				// SelectedIndexChanged again. The flag makes those nested calls return at once.
				this.bIsNotificationsProcessing = true;

				AttributeSelectionChangedArgs args = null;
				ComboBox objComboBox = (ComboBox) sender;

				// Figure out which row and combo box combination raised the event
				for (int i = 0 ; i < RowCount ; i++)
				{
					ComboBoxGridRow row = GetRow(i);

					if (row.ComboBoxPrimary != objComboBox &&
						row.ComboBoxSecondary != objComboBox)
						continue;

					// an empty choice removes the row from the display,
					// unless it is the trailing empty row
					bool bRedraw = false;
					// Index 0 is the empty entry. An index of -1 still counts as a valid choice.
					bool bChoiceIsValid = ! (objComboBox.SelectedIndex == 0);

					if (!bChoiceIsValid)
					{
						// only allow at most four rows
						if( (RowCount == 3 && i == 2) ||
							(RowCount == 4 && i == 3 && row.ComboBoxPrimary.SelectedIndex == 0))
						{
							break;		// from loop
						}

						// we have an empty selection, wipe out the row.
						bRedraw = true;
						// After the shift, row still refers to the same control, which now holds
						// the next row's contents.
						this.RemoveRow(row);
					}

					if (row.ComboBoxPrimary == objComboBox)
					{
						// the change occurs in the left row of a(ny) combo box
						// verify this entry is valid and if so repopulate
						// the left combo entry

						if (objComboBox.SelectedIndex >= 0)
						{
							if (! bRedraw)
							{
								// Clears the secondary because its list depends on the primary
								// choice. This is skipped when the row was just shifted.
								row.ComboBoxSecondary.SelectedIndex = -1;
							}
							
							// only the first row affects the other rows.
							if (0 == i)
							{
								string currAttrPrefix =
									GetPrefix(row.ComboBoxPrimary.SelectedItem.ToString());
								

								// prefix of second row must match (except in empty case)
								if (RowCount > 1 && GetRow(1).ComboBoxPrimary.SelectedIndex >= 0)
								{
									// Applies only when a second row exists. A changed prefix on
									// row 0 clears every later row.
									string nextAttrPrefix =
										GetPrefix(GetRow(1).ComboBoxPrimary.SelectedItem.ToString());

									if (currAttrPrefix != nextAttrPrefix)
									{
										//  the change in the left box
										//  affects the rest of the rows.
										// (restart at 2nd row)
										for(int j = 1; j < RowCount ; j++)
										{
											GetRow(j).ClearSelection();
										}
									}
								}
							}
						}

						args = new AttributeSelectionChangedArgs(i,0);
					}
					else
					{
						// no repopulation required for right combo box
						args = new AttributeSelectionChangedArgs(i,1);
					}

					break; // from outer loop
				}

				// The flag is cleared before Reset, so selection changes that Reset makes are
				// handled as new notifications.
				bIsNotificationsProcessing = false;

				// post change--if needed
                Reset();
				if (bCanProcessNotifications)
					raise_AttributeSelectionChanged(this, args);
			}
		}

		protected virtual void ComboBox_DrawItem(object sender, DrawItemEventArgs e)
		{
			e.DrawBackground();

			if (( e.State & DrawItemState.Disabled ) == DrawItemState.Disabled)
			{
				e.Graphics.FillRectangle(SystemBrushes.Control, e.Bounds);
			}
			
			bool isSelected = ((e.State & DrawItemState.Selected) == DrawItemState.Selected);
			bool isDisabled = ((e.State & DrawItemState.Disabled) == DrawItemState.Disabled);

			if (e.Index >= 0)
			{
				ComboBoxAttributeItem item = (ComboBoxAttributeItem)((ComboBox)sender).Items[e.Index];
				string s = item.ToString();
				Brush MyBrush = isSelected ? SystemBrushes.HighlightText :
					isDisabled ? SystemBrushes.GrayText : SystemBrushes.WindowText;

				// The text is always shifted by the image width, so labels line up whether or not
				// the image is drawn.
				float ImageOffset;
				if( image != null )
					ImageOffset = image.Width;
				else
					ImageOffset = 0;
				
				// draw image only if item.IsPrimary
				if( image != null && item.IsPrimary  )
					e.Graphics.DrawImage(image,
						e.Bounds.Left,
						e.Bounds.Top);
				
				e.Graphics.DrawString(s, e.Font, MyBrush,
					e.Bounds.Left + ImageOffset,
					e.Bounds.Top + 1, new StringFormat());
				
			}
			if ((e.State & DrawItemState.Focus) == DrawItemState.Focus)
			{
				e.DrawFocusRectangle();
			}
		}

		protected virtual void ComboBox_MouseHover(
			object sender, System.EventArgs mouseEventArgs)
		{
			ComboBox comboBox = (ComboBox)sender;
			Point p = comboBox.PointToClient(Control.MousePosition);
			string s = null;
			if (comboBox.DroppedDown)
			{
				float h = comboBox.DropDownHeight;
				float elementh = h / comboBox.Items.Count;
				Point cp = new Point(0, comboBox.Height);
				// Estimates the hovered item by assuming equal item heights spread over
				// DropDownHeight. Out-of-range results show no tooltip.
				int index = (int)Math.Floor((p.Y - cp.Y) / elementh);
				if (index >= 0 && index < comboBox.Items.Count)
				{
					s = comboBox.Items[index].ToString();
				}
			}
			else if (comboBox.SelectedIndex != -1)
			{
				s = comboBox.SelectedItem.ToString();
			}

			if (null != s)
			{
				toolTip.SetToolTip((Control)sender, s);
			}
        }
        int MyComboBoxItemWidthComputer(Graphics gr,  ComboBox cbThis, int iItem)
		{
			// Computes the width in pixels of a string associated
			// with a drop-down cell.
			// Return full width = two image icon widths
			//        + width of string in the string.   
			int iImageWidth = (null != this.image) ? this.image.Width
				+ this.image.Width : 0;
			// For example, a 16-pixel image and 80-pixel text give 112.
			int iItemWidth = ComboBoxGridRow.TextLengthIsWidthOfEntry(gr, cbThis, iItem);
			return iItemWidth + iImageWidth;
		}
		#endregion // Event Listeners 
		#region Protected Methods
        protected override void Dispose(bool disposing)
		{
			if( disposing == true)
			{
				try
				{
					if (components != null)
						components.Dispose();
					
				}
				finally
				{
					base.Dispose( disposing );
				}	
			}
			else
				base.Dispose(false);
		}
		#endregion Protected Methods
	}
}
