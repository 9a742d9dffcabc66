using System;
using System.Diagnostics;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// Derived from the .Net ListView control to sort (a subset of) 
	/// files in a PaletteSet by any field.
	/// for display in a user interface.
	/// </summary>
	public class ListViewSort : ListViewResize
	{
		/// <summary>
		/// -1 means no sort yet, so the first click on any column sorts ascending.
		/// </summary>
		protected int m_column ;
		protected bool m_ascending ;

		public ListViewSort() : base()
		{
			m_column = -1 ;
			m_ascending = true ;
			this.ColumnClick +=
				new ColumnClickEventHandler(ColumnClickSort);
			this.SelectedIndexChanged += 
				new System.EventHandler(this.ListViewSort_SelectedIndexChanged) ;
		}

		public virtual void sortColumn(int column, bool ascending)
		{
			m_column = column ; 
			m_ascending = ascending ;

			// the first column is sorted in Populate,
			// any other column gets sorted here
			if (m_column != 0)
			{
				// Assigning a new comparer re-sorts the items, even for an unchanged column.
				this.ListViewItemSorter = new 
					ListViewItemComparer(m_column, m_ascending) ;
			}
		}

		public void repopulate2(ListViewItem [] items)
		{
			// add them to the ListView
			this.BeginUpdate() ;
			this.Items.AddRange(items) ;
			// Re-applies the stored sort to the added items inside the update block, so the list
			// redraws once.
			sortColumn(m_column, m_ascending) ;
			this.EndUpdate() ;
		}

		const string kSortOrderSubKey = "SortOrder" ;
		const string kColumnIndex = "Column" ;
		const string kAscending = "Ascending" ;

		public void StoreToRegistry(string name)
		{
			using (Preferences prefs = new Preferences("CustomizeDialog"))
			{
				// Each list keeps its own key; load and store must get the same name.
				string appname = kSortOrderSubKey + name ;
				prefs.WriteProperty(appname, kColumnIndex, m_column);
				prefs.WriteProperty(appname, kAscending, m_ascending);
			}
		}

		public void LoadFromRegistry(string name)
		{
			using (Preferences prefs = new Preferences("CustomizeDialog"))
			{
				try
				{
					string appname = kSortOrderSubKey + name ;
					// Missing values default to column 1 ascending. Loading only sets the fields;
					// sorting waits for sortColumn or repopulate2.
					m_column = (int)prefs.ReadProperty(appname, kColumnIndex, 1) ;
					m_ascending = (bool)prefs.ReadProperty(appname, kAscending, true) ;
				}
				catch(Exception ex)
				{
					System.Diagnostics.Debug.WriteLine(
					  "\nException in ListViewSort::LoadFromRegistry: " + ex) ;
				}
			}
		}

		//sort the list when one of the column buttons is clicked
		private void ColumnClickSort(object o, ColumnClickEventArgs e) 
		{
			// Determine if clicked column is already the column that is 
			// being sorted.
			if ( e.Column == m_column )
			{
			// Reverse the current sort direction for this column.
				if (m_ascending)
				{
					m_ascending = false ;
				}
				else
				{
					m_ascending = true ;
				}//end remembering new direction
			}
			else
			{
				// Set the column number that is to be sorted; default to ascending.
				m_column = e.Column;
				// A newly clicked column always starts ascending.
				m_ascending = true ;
			}//end was different column
			sortColumn(m_column, m_ascending) ;
		}// end ColumnClickSort

		/// <summary>
		/// Only traces the selection, e.g. "2: 0 3" for rows 0 and 3.
		/// </summary>
		private void ListViewSort_SelectedIndexChanged(object sender, EventArgs e)
		{
			int count = SelectedIndices.Count ;
			string s = count.ToString() + ":" ;
			foreach(int selected in SelectedIndices)
			{
				s += " " + selected.ToString() ;
			}
			System.Diagnostics.Debug.WriteLine("\nMyListView selection: " + s) ;
		}

	} // end class
} // end namespace
