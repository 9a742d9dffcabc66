using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Autodesk.Gis.GeoSpatialPlatform.UI
{
	/// <summary>
	/// Row of two side-by-side drop-down lists. Resizing splits the width between them, primary on
	/// the left.
	/// </summary>
	public class ComboBoxGridRow : System.Windows.Forms.UserControl
	{
		#region Attributes

		private System.Windows.Forms.ComboBox comboBoxPrimary;
		private System.Windows.Forms.ComboBox comboBoxSecondary;

		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		#endregion

		#region Public Methods

		public ComboBoxGridRow()
		{
			try {
				// This call is required by the Windows.Forms Designer.
				InitializeComponent();
			}
			catch {
				// Releases any controls already built before the exception propagates.
				Dispose();
				throw;
			}
		}

		#endregion

		#region Public Properties

		public System.Windows.Forms.ComboBox ComboBoxPrimary
		{
			get
			{
				return this.comboBoxPrimary;
			}
		}

		public System.Windows.Forms.ComboBox ComboBoxSecondary
		{
			get
			{
				return this.comboBoxSecondary;
			}
		}

		#endregion


		#region Private Implementation

		private void InitializeComponent()
		{
			this.comboBoxPrimary = new System.Windows.Forms.ComboBox();
			this.comboBoxSecondary = new System.Windows.Forms.ComboBox();
			this.SuspendLayout();
			// 
			// comboBoxPrimary
			// 
			this.comboBoxPrimary.AllowDrop = true;
			this.comboBoxPrimary.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxPrimary.Location = new System.Drawing.Point(0, 0);
			this.comboBoxPrimary.Name = "comboBoxPrimary";
			this.comboBoxPrimary.Size = new System.Drawing.Size(121, 21);
			this.comboBoxPrimary.TabIndex = 1;
			// 
			// comboBoxSecondary
			// 
			this.comboBoxSecondary.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxSecondary.Location = new System.Drawing.Point(117, 0);
			this.comboBoxSecondary.Name = "comboBoxSecondary";
			this.comboBoxSecondary.Size = new System.Drawing.Size(121, 21);
			this.comboBoxSecondary.TabIndex = 0;
			// 
			// ComboBoxGridRow
			// 
			this.Controls.AddRange(
				new System.Windows.Forms.Control[] 
					{
						comboBoxSecondary,
						comboBoxPrimary
					});
			this.Name = "ComboBoxGridRow";
			this.Size = new System.Drawing.Size(238, 22);
			this.Resize += new System.EventHandler(this.ComboBoxGridRow_Resize);
			this.ResumeLayout(false);
		}

		private void ComboBoxGridRow_Resize(object sender, System.EventArgs e)
		{

			// Integer halving hands the odd pixel to the secondary list so the two always fill the
			// row, e.g. width 239 gives 119 and 120.
			int half = (Width / 2);
			comboBoxPrimary.Width = half;
			Point pt = comboBoxSecondary.Location;
			comboBoxSecondary.Location = new Point(half, pt.Y);
			comboBoxSecondary.Width = Width - half;
		}

		/// <summary>
		/// Items are copied only when the source list has a selection. Otherwise this list stays
		/// empty and its selection becomes -1.
		/// </summary>
		public void ResetFrom(ComboBoxGridRow srcRow)
		{
			System.Windows.Forms.ComboBox.ObjectCollection dstCollection;
			
			//
			// Copy the primary dropdown collection
			//
			comboBoxPrimary.Items.Clear();
			if (srcRow.comboBoxPrimary.SelectedIndex >= 0)
			{
				//
				// There's a valid selection - copy the entire collection (from 0 - count)
				dstCollection = comboBoxPrimary.Items;
				for (int i = 0; i < srcRow.comboBoxPrimary.Items.Count; i++)
				{
					dstCollection.Add(srcRow.comboBoxPrimary.Items[i]);	
				}
			}	
			//
			// Even if there's no valid selection, copy the collection index for the collection
			comboBoxPrimary.SelectedIndex = srcRow.comboBoxPrimary.SelectedIndex;
			
			
			//
			// Copy the secondary drop-down collection
			comboBoxSecondary.Items.Clear();
			if (srcRow.comboBoxSecondary.SelectedIndex >= 0)
			{
				dstCollection = comboBoxSecondary.Items;
				for (int i = 0; i < srcRow.comboBoxSecondary.Items.Count ; i++)
				{
					dstCollection.Add(srcRow.comboBoxSecondary.Items[i]);
				}
			}
			comboBoxSecondary.SelectedIndex = srcRow.comboBoxSecondary.SelectedIndex;
		}
	
		 
		/// <summary>
		/// Empties both lists and leaves neither with a selection.
		/// </summary>
		public void ClearSelection()
		{
			comboBoxPrimary.Items.Clear();
			comboBoxPrimary.SelectedIndex = -1;
			comboBoxSecondary.Items.Clear();
			comboBoxSecondary.SelectedIndex = -1;
		}
		

		// Resize the combobox drop-down if there are any items in the items collection
		// that exceed the width of the combobox.
		// compfunc computes the width of an item to compare against the
		// comboBox's visual width.
		public void ResizeComboBoxDrowDownWidthBasedOnContentLength(ComboBox cbThis,
			ComboBoxItemWidthComputer compfunc)
		{
			// Starting from the box width means the drop-down is never narrower than the box, and
			// an empty list keeps exactly that width.
			int width = cbThis.Width;
			Graphics gr = cbThis.CreateGraphics();
			try
			{
				for (int i = 0 ; i < cbThis.Items.Count ; i++)
				{
					int tmpwidth = compfunc(gr, cbThis, i);
					width = (tmpwidth > width) ? tmpwidth : width;
				}
				cbThis.DropDownWidth = width;
			}
			finally
			{
			// Runs even if compfunc throws, so the Graphics is always released.
			gr.Dispose();
			}
			
			
		}
		//  Calculates length of text and return as width in pixels of string i.
		public static int TextLengthIsWidthOfEntry(Graphics gr, ComboBox cbThis, int iItem)
		{
			SizeF size = gr.MeasureString(cbThis.Items[iItem].ToString(), cbThis.Font);
			
			// Adding 0.9999 before truncating rounds any fraction up, e.g. 80.2 becomes 81 while
			// 80.0 stays 80.
			return (int)(size.Width + 0.9999);
		}

		#endregion
	}
}
