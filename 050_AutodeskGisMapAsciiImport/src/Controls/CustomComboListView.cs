/*
 * A ListView that edits one column through a drop-down list. A mouse-up over a cell in ComboColumn
 * raises RequestComboValues to get the choices. It then loads them into a hidden CustomListBox,
 * places that box below the cell and focuses it. Enter or a click on an entry writes the chosen
 * text into the cell and raises ItemTextChanged. Escape or losing focus hides the box and leaves
 * the cell unchanged. Scrolling, resizing and header drags move focus back to the view, which
 * closes an open box through its Leave handler; selLvItem holds the edited row between opening and
 * closing.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Drawing;

using Autodesk.Gis.Map.AsciiImport.Utils;

namespace Autodesk.Gis.Map.AsciiImport.Controls
{
	internal class CustomComboListView : ListView
	{
		/// <summary>
		/// When the drop list is open, these messages pull focus back to the view so the list
		/// closes instead of staying at a stale position.
		/// </summary>
		private const int WM_SIZE = 0x0005;
		private const int WM_NOTIFY = 0x004E;
		private const int WM_HSCROLL = 0x0114;
		private const int WM_VSCROLL = 0x0115;

		/// <summary>
		/// Header notification codes, matched against NMHDR.code inside WM_NOTIFY; item-changing
		/// arrives in both ANSI and Unicode forms, so both codes are listed.
		/// </summary>
		private const int HDN_ITEMCHANGINGA = -300;
		private const int HDN_BEGINDRAG = -310;
		private const int HDN_ITEMCHANGINGW = -320;

		/// <summary>
		/// Returns column indexes in display order, which stops matching the Columns order once
		/// headers are dragged.
		/// </summary>
		private const int LVM_GETCOLUMNORDERARRAY = 0x1000 + 59;

		/// <summary>
		/// Caps the rows used to size the drop list; a value of 0 is sized as 2 rows.
		/// </summary>
		private int visibleListBoxItems = 6;

		private CustomListBox cboListBox;
		private int comboColumn;
		/// <summary>
		/// The row being edited, set when the list opens and cleared by EndEdit.
		/// </summary>
		private ListViewItem selLvItem;

		/// <summary>
		/// EndEdit clears this while it hides the list, so that a Leave raised by hiding does not
		/// re-enter EndEdit.
		/// </summary>
		private bool processLeave = true;

        #region Events

        public delegate void RequestComboValuesEventHandler(object sender, RequestComboValuesEventArgs e);
        [System.ComponentModel.Category("Action")]
        public event RequestComboValuesEventHandler RequestComboValues;

        protected virtual void OnRequestComboValues(RequestComboValuesEventArgs e)
        {
            if (RequestComboValues != null)
                RequestComboValues(this, e);
        }

        public delegate void ItemTextChangedEventHandler(object sender, ItemTextChangedEventArgs e);
        [System.ComponentModel.Category("Action")]
        public event ItemTextChangedEventHandler ItemTextChanged;

        protected virtual void OnItemTextChanged(ItemTextChangedEventArgs e)
        {
            if (ItemTextChanged != null)
                ItemTextChanged(this, e);
        }

        #endregion

        #region Constructors

        public CustomComboListView()
			: base()
		{
            InitializeComponent();
		}

        #endregion

        #region Properties

        /// <summary>
		/// Gets or sets the number of items to be displayed in the combo
		/// </summary>
		[System.ComponentModel.DefaultValue(6)]
		public int VisibleListBoxItems
		{
			get
			{
				return visibleListBoxItems;
			}
			set
			{
				visibleListBoxItems = value;
			}
		}

		/// <summary>
		/// Gets or sets the column index of the item where the combo is located in the ListView.
		/// </summary>
		[System.ComponentModel.DefaultValue(0)]
		public int ComboColumn
		{
			get
			{
				return comboColumn;
			}
			set
			{
				// Negative values are clamped to 0, so column 0 is the lowest combo column.
				comboColumn = value < 0 ? 0 : value;
			}
		}

        #endregion

        #region Siting

        private void InitializeComponent()
        {
            this.cboListBox = new CustomListBox();
            this.SuspendLayout();

            this.cboListBox.FormattingEnabled = true;
            this.cboListBox.Location = new System.Drawing.Point(108, 66);
            this.cboListBox.Size = new System.Drawing.Size(261, 90);
            this.cboListBox.TabIndex = 0;
            this.cboListBox.Visible = false;
            this.cboListBox.Leave += new System.EventHandler(this.cboListBox_Leave);
            this.cboListBox.MouseDown += new System.Windows.Forms.MouseEventHandler(this.cboListBox_MouseDown);
            this.cboListBox.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.cboListBox_KeyPress);

            this.FullRowSelect = true;
            this.HideSelection = false;
            this.MultiSelect = false;
            this.MouseUp += new System.Windows.Forms.MouseEventHandler(this.CustomListView_MouseUp);

            this.ResumeLayout(false);
        }

        #endregion

        #region Operation Override

        protected override void WndProc(ref Message msg)
		{
			switch(msg.Msg)
			{
				case WM_SIZE:
				case WM_HSCROLL:
				case WM_VSCROLL:
                    if (cboListBox.Visible)
                        Focus();
					break;
				case WM_NOTIFY:
					NMHDR nmhdr = (NMHDR)Marshal.PtrToStructure(msg.LParam, typeof(NMHDR));
					switch(nmhdr.code)
					{
						case HDN_BEGINDRAG:
						case HDN_ITEMCHANGINGA:
						case HDN_ITEMCHANGINGW:
                            Focus();
							break;
					}
					break;
			}

			base.WndProc (ref msg);
        }

        /// <summary>
        /// Allocates an unmanaged buffer of Columns.Count ints for the list view to fill, copies it
        /// into a managed array and frees the buffer on both the success and failure paths.
        /// </summary>
        internal int[] GetColumnOrder()
        {
            IntPtr lpi = Marshal.AllocHGlobal(Marshal.SizeOf(typeof(int)) * Columns.Count);
            IntPtr res = UnsafeNativeMethods.SendMessage(Handle, LVM_GETCOLUMNORDERARRAY, new IntPtr(Columns.Count), lpi);

            // A zero reply means the list view did not fill the buffer, so null is returned.
            if (res.ToInt32() == 0)
            {
                Marshal.FreeHGlobal(lpi);
                return null;
            }

            int[] lret = new int[Columns.Count];
            Marshal.Copy(lpi, lret, 0, Columns.Count);
            Marshal.FreeHGlobal(lpi);
            return lret;
        }

        /// <summary>
        /// Walks the columns in display order, adding widths from the row's left edge, and returns
        /// the Index of the first column whose right edge lies past x. For example, with order
        /// [1,0], column 1 80 wide and x=60, it returns 1. It returns -1 when no row is under the
        /// point.
        /// </summary>
        internal int GetSubItemAt(int x, int y, out ListViewItem item)
        {
            item = GetItemAt(x, y);
            if (item != null)
            {
                int[] order = GetColumnOrder();
                Rectangle rcItem = item.GetBounds(ItemBoundsPortion.Entire);
                // The row's left edge is negative when the view is scrolled horizontally, so the
                // offsets still match the client-area x.
                int iLeft = rcItem.Left;
                for (int i = 0; i < order.Length; i++)
                {
                    ColumnHeader colHdr = Columns[order[i]];
                    if (x < iLeft + colHdr.Width)
                        return colHdr.Index;
                    iLeft += colHdr.Width;
                }
            }
            return -1;
        }

        /// <summary>
        /// Adds the widths of the columns shown before SubItem, in display order, to find the
        /// cell's left edge; it returns Rectangle.Empty for a null item or an out-of-range index.
        /// </summary>
        internal Rectangle GetSubItemBounds(ListViewItem Item, int SubItem)
        {
            int[] order = GetColumnOrder();
            Rectangle lp = Rectangle.Empty;
            if (SubItem >= order.Length || Item == null)
                return lp;

            Rectangle rcItem = Item.GetBounds(ItemBoundsPortion.Entire);
            int iLeft = rcItem.Left;

            ColumnHeader colHdr;
            int i = 0;
            for (; i < order.Length; i++)
            {
                colHdr = Columns[order[i]];
                if (colHdr.Index == SubItem)
                    break;
                iLeft += colHdr.Width;
            }

            lp = new Rectangle(iLeft, rcItem.Top, Columns[order[i]].Width, rcItem.Height);
            return lp;
        }

        #endregion


        #region Event Handling Methods

        /// <summary>
        /// Only a click on a row within comboColumn opens the list, and only when a handler
        /// supplies at least one value.
        /// </summary>
        private void CustomListView_MouseUp(object sender, MouseEventArgs e)
        {
            int col = -1;
            ListViewItem lvwItem = null;

            col = GetSubItemAt(e.X, e.Y, out lvwItem);
            if (col != comboColumn || lvwItem == null)
                return;

            RequestComboValuesEventArgs args = new RequestComboValuesEventArgs(lvwItem);
            OnRequestComboValues(args);

            if (args.ComboValues == null || args.ComboValues.Length == 0)
                return;

            cboListBox.Items.Clear();
            cboListBox.Items.AddRange(args.ComboValues);

            EnsureVisible(lvwItem.Index);

            Rectangle rcCell = GetSubItemBounds(lvwItem, col);
            // The cell is clipped to the view; a cell at X=-20 and 100 wide becomes X=0 and 80
            // wide.
            if (rcCell.X < 0)
            {
                rcCell.Width += rcCell.X;
                rcCell.X = 0;
            }
            if (rcCell.X + rcCell.Width > Width)
                rcCell.Width = Width - rcCell.Left;
            // The box is a sibling in the parent's Controls, so the cell is moved into parent
            // coordinates.
            rcCell.Offset(Left, Top);

            string curText = lvwItem.SubItems[col].Text;

            int curIndex = cboListBox.FindStringExact(curText);
            // If the cell text is not among the values, the first value is preselected.
            cboListBox.SelectedIndex = curIndex >= 0 ? curIndex : 0;
            // The height is the row count held between 2 and visibleListBoxItems, plus one, times
            // the cell height. For example, 10 values with a cap of 6 and 17-pixel rows give
            // 7*17=119.
            int controlheight = cboListBox.Items.Count;
            if (controlheight < 2)
                controlheight = 2;
            else if (controlheight > visibleListBoxItems)
            {
                if (visibleListBoxItems == 0)
                    controlheight = 2;
                else
                    controlheight = visibleListBoxItems;
            }
            controlheight = (controlheight + 1)*rcCell.Height;
            Rectangle rcComboBox = new Rectangle(rcCell.X + 2, rcCell.Y + rcCell.Height, rcCell.Width, controlheight);
            rcComboBox.Inflate(-2, 0);

            // The box is added to the parent once, on the first open.
            if (cboListBox.Parent == null)
                Parent.Controls.Add(cboListBox);

            selLvItem = lvwItem;
            cboListBox.Bounds = rcComboBox;
            cboListBox.Visible = true;
            cboListBox.BringToFront();
            cboListBox.Focus();
        }

        /// <summary>
        /// Commits cboListBox.Text to the edited row's combo cell when update is true, then always
        /// hides the list and forgets the row.
        /// </summary>
        private void EndEdit(bool update)
        {
            processLeave = false;
            if (update && selLvItem != null)
            {
                selLvItem.SubItems[comboColumn].Text = cboListBox.Text;
                OnItemTextChanged(new ItemTextChangedEventArgs(selLvItem));
            }
            cboListBox.Visible = false;
            selLvItem = null;
            processLeave = true;
        }

        /// <summary>
        /// This handles focus moving elsewhere, which cancels the edit.
        /// </summary>
        private void cboListBox_Leave(object sender, EventArgs e)
        {
            if (processLeave)
                EndEdit(false);
        }

        private void cboListBox_KeyPress(object sender, KeyPressEventArgs e)
        {
            // 27 is Escape, which cancels the edit; 13 is Enter, which commits it.
            if (e.KeyChar == (char)27)
            {
                EndEdit(false);
                return;
            }
            if (e.KeyChar == (char)13)
                EndEdit(true);
        }

        private void cboListBox_MouseDown(object sender, MouseEventArgs e)
        {
            // A click on blank space below the entries returns -1 and leaves the list open.
            int index = cboListBox.IndexFromPoint(e.Location);
            if (index != -1)
                EndEdit(true);
        }

        #endregion
    }
}
