/*
 * Owner-drawn combo boxes that draw a line under chosen items. SeparatorComboBox keeps a list of
 * separator positions, and its draw handler renders each item's text, taken from a string or from
 * the first column of a DataRowView, then adds the line. CategorySelector fills that list itself.
 * It inserts one entry per named vertical starting at index 2, recomputes the separators after
 * each insert, and maps combo positions to CommandListFilter command groups and filters.
 */
using System;
using System.Collections;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.AutoCAD.Internal;

namespace Autodesk.AutoCAD.Customization
{
	public partial class SeparatorComboBox : OwnerDrawComboBox
	{
		/// <summary>
		/// Separator positions: non-negative values are item indexes, and negative values count
		/// from the end of the list.
		/// </summary>
		private ArrayList	m_separators;

		public SeparatorComboBox()
		{
			InitializeComponent();
		}

		public void SetSeparator(int index)
		{
			m_separators.Add(index);
		}

		public void ClearSeparators()
		{
			m_separators.Clear();
		}

		/// <summary>
		/// With 10 items, a separator of 3 marks item 3 and a separator of -1 marks item 8, since
		/// -1 + 10 - 1 = 8.
		/// </summary>
		private bool drawLineForIndex(int index)
		{
			int numItems = Items.Count;

			foreach (int separator in m_separators )
			{
				bool separatorIsAfterEnd = (0 <= separator) && (index == separator);
				bool separatorIsBeforeEnd = (0 >  separator) && (index == separator + numItems - 1);
				if (separatorIsAfterEnd || separatorIsBeforeEnd)
				{
					return true;
				}
			}

			return false;
		}

		protected void JeremyDrawItem( object sender, DrawItemEventArgs e )
		{
			int index							 = e.Index;
			Rectangle bounds			 = e.Bounds;

			//**** Handle strange input.
			if (( index < 0 )||( index > Items.Count ))
			{
				return;
			}

			//**** Get the string to act on.
			string currString=Items[index] as string;

			// A non-string item that is a DataRowView uses its first column's value as text;
			// otherwise currString stays null.
			if (null == currString)
			{
				DataRowView rowView = Items[index] as DataRowView;

				if ((null != rowView) && 
					(0 < rowView.Row.ItemArray.Length) &&
					(null != rowView.Row.ItemArray[0]))
				{
					currString = rowView.Row.ItemArray[0].ToString();
				}
			}

			Brush kStrokeBrush = new SolidBrush(e.ForeColor);

			// The background is left unpainted only for the edit portion under the Vista theme.
			if (!IsInEdit(e.State) || !VistaTheme)
			{
				//****  First, fill the background.
				using (Brush kBackBrush = new SolidBrush(e.BackColor))
				{
					e.Graphics.FillRectangle(kBackBrush, bounds.Left, bounds.Top + 1, bounds.Width, bounds.Height-1);
				}
			}

			//**** Now, draw the text.
			e.Graphics.DrawString(currString, e.Font, kStrokeBrush, bounds);
			kStrokeBrush.Dispose();

			//**** Now, draw a separator, if necessary.
			if (!IsInEdit(e.State) && drawLineForIndex(index))
			{
				Pen pSeparator=new Pen(e.ForeColor,1.0f);
				e.Graphics.DrawLine(pSeparator,bounds.Left + 2,bounds.Bottom,bounds.Right - 4,bounds.Bottom);
				pSeparator.Dispose();
			}
		}
	} // End of class

	public class CategorySelector : SeparatorComboBox
	{	
		/// <summary>
		/// Vertical entries start at combo index 2, and kNumberOfControlTypes items follow them
		/// before the second separator.
		/// </summary>
		private const int		kFirstVerticalIndex			 =  2;
		private const int		kNumberOfControlTypes		 =  2;
		private string			kAllCommands;
		private string			kAllCommandsAndControls;

		private ArrayList		m_verticals;

		//=======================================================================
		//																										CategorySelector
		//=======================================================================
		public CategorySelector() {
			System.Resources.ResourceManager manager = new System.Resources.ResourceManager(typeof(CommandListControl));
			kAllCommands            = manager.GetString("categorySelector.AllCommands");
			kAllCommandsAndControls = manager.GetString("categorySelector.AllCommandsAndControls");
			setSeparators();
			Reset();
		}

		//===========================================================================
		//																											setSeparators
		//===========================================================================
		private void setSeparators() {
			// With no verticals the separators land at 2 and 4; each added vertical moves both
			// down one, e.g. 3 and 5 with one vertical.
			ClearSeparators();
			int numVerticals = (null == m_verticals) ? 0 : m_verticals.Count;
			SetSeparator(kFirstVerticalIndex + numVerticals + 0);
			SetSeparator(kFirstVerticalIndex + numVerticals + kNumberOfControlTypes);
		}

		//===========================================================================
		//																											commandGroupFromIndex
		//===========================================================================
		public CommandListFilter.CommandGroup commandGroupFromIndex(int comboBoxSelection) {
			// Converts a combo position to a zero-based vertical index, so position 2 asks
			// CommandListFilter for vertical 0.
			int verticalGridIndex = comboBoxSelection - kFirstVerticalIndex;
			return CommandListFilter.verticalCommandGroup(verticalGridIndex);
		}

		//===========================================================================
		//																											Reset
		//===========================================================================
		public void Reset() {
			Text = kAllCommands;
		}

		//===========================================================================
		//																											SetToLegacy
		//===========================================================================
		public void SetToLegacy() {
			// Selects the last item; with an empty list this sets SelectedIndex to -1.
			int index = Items.Count - 1;
			SelectedIndex = index;
		}

		//===========================================================================
		//																											commandGroupFor2
		//===========================================================================
		public CommandListFilter.CommandGroup commandGroupFor2(string verticalName) {
			// ArrayList.IndexOf matches by Equals, so the name must match exactly. An unknown name
			// yields CommandGroup.Any, which commandGroupFor treats as the signal to add it.
			int index = (null == m_verticals) ? -1 : m_verticals.IndexOf(verticalName);

			if (-1 != index) {
				return commandGroupFromIndex(kFirstVerticalIndex + index);
			}
			else {
				return CommandListFilter.CommandGroup.Any;
			}
		}

		//===========================================================================
		//																											commandGroupFor
		//===========================================================================
		public CommandListFilter.CommandGroup commandGroupFor(string verticalName) {
			CommandListFilter.CommandGroup group = commandGroupFor2(verticalName);
			if (group != CommandListFilter.CommandGroup.Any) {
				return group;
			}
			return addCommandGroup(verticalName);
		}

		//===========================================================================
		//																											addCommandGroup
		//===========================================================================
		public CommandListFilter.CommandGroup addCommandGroup(string verticalName) {
			// Creates the list lazily; a name already present is resolved through commandGroupFor
			// instead of being added twice.
			if (null == m_verticals)	{ m_verticals = new ArrayList(); }

			//**** If we've tried adding this once before, don't bother adding it again.
			if (m_verticals.Contains(verticalName))
			{
				return commandGroupFor(verticalName);
			}

			// The new entry goes right after the existing verticals, so a third vertical lands at
			// index 4. Its group is computed from that index before the list grows.
			int firstIndex	     = kFirstVerticalIndex + m_verticals.Count;
			CommandListFilter.CommandGroup group = commandGroupFromIndex(firstIndex);
			m_verticals.Add(verticalName);

			System.Resources.ResourceManager manager = new System.Resources.ResourceManager(typeof(CategorySelector));
			// The resource string is a format pattern that receives the vertical name.
			string vertCommandsSuffix = string.Format(manager.GetString("PROMPT_Vertical_Commands_Suffix"),verticalName);
			Items.Insert(firstIndex,vertCommandsSuffix);

			//**** We need to re-seperate.
			setSeparators();

			return group;
		}

		//===========================================================================
		//																											IsAllCommands
		//===========================================================================
		public bool IsAllCommands {
			// True only while the text equals the All Commands resource string, as Reset sets it.
			get { return kAllCommands == Text; }
		}

		//===========================================================================
		//																										ControlsIncludedInFilter
		//===========================================================================
		public bool ControlsIncludedInFilter {
			get { return filter().IncludesAnyControls; }
		}

		//===========================================================================
		//																												filter
		//===========================================================================
		public CommandListFilter filter() {
			int numVerticals = (null == m_verticals) ? 0 : m_verticals.Count;
			// The filter is rebuilt from the current selection on each call, so it reflects any
			// verticals added since.
			return new CommandListFilter(SelectedIndex,kFirstVerticalIndex,numVerticals);
		}
	} // End of class
}
