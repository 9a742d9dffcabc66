using System;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// Derived from the .Net ListView control to allow columns to display 
	/// files in a PaletteSet, etc.
	/// </summary>
	public class ListViewResize : System.Windows.Forms.ListView
	{
		public ListViewResize () : base()
		{
			// Column indexes carry fixed roles (icon 0, keys 2, type 3), so reordering stays off.
			this.AllowColumnReorder = false ;
		}
#region ScrollBar
		private const int kScrollbarWidth = 16 ;
		/// <summary>
		/// Static: a new value applies to every instance at its next resize.
		/// </summary>
		private static int kIconColumnWidth = 18 ;
		public static int IconColumnWidth
		{
			get { return ListViewResize.kIconColumnWidth ; }
			set { ListViewResize.kIconColumnWidth = value ; }
		}

		public void resizeColumns ()
		{
			int i ;
			int columnsCount = this.Columns.Count ;

			// this Column is always for icons -- do not resize
			Columns [0].Width = ListViewResize.kIconColumnWidth ;

			// set all columns to auto-size
			for ( i = 1 ; i < columnsCount ; i++ )
			{
				// Auto-sized widths only set the proportions that the scaling below keeps.
				Columns [i].Width = -1 ; // Header width
			}

			// check for scrollbar, and extra vertical room
			int verticalSize = this.ClientSize.Width - 
				(ListViewResize.kScrollbarWidth +
				 ListViewResize.kIconColumnWidth) ;
			int totalColWidth = 0 ;
			for ( i = 1 ; i < columnsCount ; i++ )
			{
				totalColWidth += Columns [i].Width ;
			}
			// Example: client width 434 leaves 400; auto widths 100 and 150 give ratio 1.6, so
			// column 1 becomes 160.
			float ratio = verticalSize / (float) totalColWidth ;
			totalColWidth = 0 ;
			int lastColumn = columnsCount - 1 ;
			for ( i = 1 ; i < lastColumn ; i++ )
			{
				Columns [i].Width = (int) (ratio * Columns [i].Width) ;
				totalColWidth += Columns [i].Width ;
			}
			// The last column takes the remainder, so int truncation leaves no gap: 400 - 160 =
			// 240.
			Columns [lastColumn].Width = verticalSize - totalColWidth ;
		}

		public void resizeShortcutColumns ()
		{
			int i ;
			int columnsCount = this.Columns.Count ;

			// this Column is always for icons -- do not resize
			Columns [0].Width = ListViewResize.kIconColumnWidth ;
			// Needs four or more columns; keys and type are as wide as their longest text or their heading,
			// whichever is wider, and every loop below skips them.
			Columns[2].Width = -2 ;
			Columns[3].Width = -2 ;

			// set all columns to auto-size
			for ( i = 1 ; i < columnsCount ; i++ )
			{
				switch(i)
				{
					case 2 : continue;
					case 3 : continue;
					default:
					{
						Columns [i].Width = -1 ; // Header width
						break;
					}
				}
			}

			// check for scrollbar, and extra vertical room
			// (okay, this is not an exact science -- it looks good for me)
			int verticalSize = this.ClientSize.Width - 
				(ListViewResize.kScrollbarWidth +
				ListViewResize.kIconColumnWidth +
				Columns[2].Width +
				Columns[3].Width) ;
			int totalColWidth = 0 ;
			for ( i = 1 ; i < columnsCount ; i++ )
			{
				switch(i)
				{
					case 2 : continue;
					case 3 : continue;
					default:
					{
						totalColWidth += Columns [i].Width ;
						break;
					}
				}
			}
			// Example: client width 554 minus 16 + 18 and keys and type widths of 80 + 40 leaves 400
			// for the scaled columns.
			float ratio = verticalSize / (float) totalColWidth ;
			totalColWidth = 0 ;
			int lastColumn = columnsCount > 4 ? columnsCount - 1 : 1 ;
			for ( i = 1 ; i < lastColumn ; i++ )
			{
				switch(i)
				{
					case 2 : continue;
					case 3 : continue;
					default:
					{
						Columns [i].Width = (int) (ratio * Columns [i].Width) ;
						totalColWidth += Columns [i].Width ;
						break;
					}
				}
			}
			Columns [lastColumn].Width = verticalSize - totalColWidth ;
		}
#endregion

		/// <summary>
		/// Returns index of item that should go after a selected item gets deleted 
		/// </summary>
		/// <returns>Index of item that should get selected after delete</returns>
		public int indexToSelectAfterDelete()
		{
			// Needs a selection. Example: items 3 and 4 of five selected; 5 equals Count, so 2 is
			// returned.
			int selItemIdx = SelectedIndices [SelectedIndices.Count - 1] ;

			//try selecting the next item
			selItemIdx++ ;

			//if index was last one in list, try selecting the item _above_ the deleted one
			if (selItemIdx == Items.Count)
			{
				selItemIdx = SelectedIndices [0] ;
				selItemIdx-- ;
			}

			//return selection index--may be -1 if nothing left in the list
			return selItemIdx ;
		}
	} // end class ListViewResize
} // end namespace
