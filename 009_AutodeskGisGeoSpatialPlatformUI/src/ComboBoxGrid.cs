/*
 * Stacks ComboBoxGridRow controls vertically, each row filling the control's width, and keeps the
 * control's height equal to row height times row count. Rows are added and removed through AddRow,
 * DeleteRow and the RowCount setter, and each of these raises RowCountChanged. StartBatchAdd and
 * EndBatchAdd must be called as a pair: between them, height updates are skipped and layout is
 * suspended. Both combo boxes in every added row report their selection changes to an overridable
 * handler.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace Autodesk.Gis.GeoSpatialPlatform.UI
{
	public class ComboBoxGrid : System.Windows.Forms.UserControl
	{
		#region Attributes
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		
		// flag to speed up batch row additions
		private bool batchAdding;
		#endregion

		#region Inner Classes
		/// <summary>
		/// Carries the row count before and after a single add or delete.
		/// </summary>
		public class RowCountChangedArgs : EventArgs
		{
			public RowCountChangedArgs (int oldRowNumber, int newRowNumber)
			{
				mNewRowNumber = newRowNumber;
				mOldRowNumber = oldRowNumber;
			}
            
			public int newRowNumber
			{
				get {return mNewRowNumber;}
			}
            
			public int oldRowNumber
			{
				get {return mOldRowNumber;}
			}
            
			private int mNewRowNumber;
			private int mOldRowNumber;
		}
		#endregion

		public ComboBoxGrid()
		{
			try {
				// This call is required by the Windows.Forms Designer.
				InitializeComponent();
				
				batchAdding = false;
			}
			catch {
				Dispose();
				throw;
			}
		}

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.SuspendLayout();
			
			// 
			// ComboBoxGrid
			// 
			this.Name = "ComboBoxGrid";
			this.Size = new System.Drawing.Size(280, 140);
			this.ResumeLayout(false);
		}
		#endregion

		#region Private Implementation

		/// <summary>
		/// Uses the first row's height for all rows, so rows are assumed equal in height: 3 rows of
		/// 22 pixels give 66, and no rows give 0.
		/// </summary>
		private int GridHeight
		{
			get
			{
				int Height = 0;
				if (this.Controls.Count > 0)
				{
					int RowHeight = ((ComboBoxGridRow)Controls[0]).Height;
					Height = RowHeight * this.Controls.Count;
				}
				return Height;
			}
		}

		#endregion
        

		#region Public Methods
		public void StartBatchAdd()
		{
			this.SuspendLayout();
			batchAdding = true;
		}
        
		/// <summary>
		/// Applies the height once for every row added or removed during the batch.
		/// </summary>
		public void EndBatchAdd()
		{
			this.Height = this.GridHeight;
			this.ResumeLayout();
			batchAdding = false;
		}
		public virtual void AddRow(ComboBoxGridRow row)
		{
			RowCountChangedArgs args;
            
			row.Width = this.Width;
			// GridHeight is read before the row is added, so the new row lands at the bottom: with
			// 2 rows of 22 pixels, y is 44.
			row.Location = new System.Drawing.Point(0, GridHeight);
			row.Anchor = (((System.Windows.Forms.AnchorStyles.Top |
				System.Windows.Forms.AnchorStyles.Left) |
				System.Windows.Forms.AnchorStyles.Right));
            
			Controls.Add(row);
            
			if (!batchAdding )
			{
				Height = GridHeight;
			}
			// RowCount now includes the new row, so row n gets tab indices 2n-1 and 2n; the first
			// row gets 1 and 2.
			row.ComboBoxPrimary.TabIndex = RowCount * 2 - 1;
			row.ComboBoxSecondary.TabIndex = RowCount * 2;
			
			row.ComboBoxPrimary.SelectedIndexChanged+=new EventHandler(ComboBox_SelChanged);
			row.ComboBoxSecondary.SelectedIndexChanged+=new EventHandler(ComboBox_SelChanged);
			
			args = new RowCountChangedArgs(RowCount-1, RowCount);
			raise_RowCountChanged(this, args);
		}

		public ComboBoxGridRow GetRow(int i)
		{
			return ((ComboBoxGridRow)Controls[i]);
		}
        
		public int RowCount
		{
			get { return Controls.Count; }
			set
			{
				// The outer check guarantees count is at least 1, so the do-while adds exactly
				// value minus cnt rows; going from 2 to 5 adds 3.
				if (Controls.Count < value)
				{
					int cnt = Controls.Count;
					if (cnt < value)
					{
						int count = value - cnt;
						do
						{
							AddRow(new ComboBoxGridRow());
						} while(--count > 0);
					}
				}
				else if (Controls.Count > value)
				{
					// make it smaller
					while (Controls.Count > value)
					{
						// Shrinking removes rows from the end, one event per row.
						DeleteRow(Controls.Count - 1);
					} 
				} 
			} 
		} 

		public void DeleteRow(int i)
		{
			Control removed = Controls[i];
			Controls.RemoveAt(i);
            
			if (!batchAdding)
			{
				Height = GridHeight;
			}
			// The event fires before the removed row is disposed.
			RowCountChangedArgs args = new RowCountChangedArgs(RowCount + 1, RowCount);
			raise_RowCountChanged(this, args);
			removed.Dispose();
		}

		/// <summary>
		/// Shifts the contents of every row after i up by one and clears each source, so the last
		/// row ends empty. The row count does not change.
		/// </summary>
		public void ReplaceRow(int i)
		{
			for ( int j= i ; j < RowCount - 1; j++)
			{
				GetRow(j).ResetFrom(GetRow(j+1));
				GetRow(j+1).ClearSelection();
			}
		}

		public void Clear()
		{
			// Rows are copied out first so they can be disposed after removal. No RowCountChanged
			// is raised.
			Control[] removed = new Control[this.Controls.Count];
			this.Controls.CopyTo(removed, 0);
			this.Controls.Clear();
			foreach (Control c in removed)
				c.Dispose();
			if (!batchAdding)
				this.Height = GridHeight;
		}
		
		public void ClearSelection()
		{
			for (int i = 0 ; i < RowCount ; i++)
			{
				ComboBoxGridRow row = GetRow(i);
				row.ClearSelection();
			}
		}

		public event  EventHandler RowCountChanged;


		protected void raise_RowCountChanged(object value0, EventArgs value1)
		{
			EventHandler eh = RowCountChanged;
			if (eh != null)
				eh(value0, value1);
		}
		
		/// <summary>
		/// Empty hook that subclasses override; AddRow subscribes it to both combo boxes of every
		/// row.
		/// </summary>
		protected virtual void ComboBox_SelChanged(object sender, System.EventArgs e)
		{

		}
		

		#endregion

		
	}
}
