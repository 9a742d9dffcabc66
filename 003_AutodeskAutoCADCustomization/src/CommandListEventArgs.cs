/*
 * Carries an EventAction and the affected UidPairs from CommandListControl to subscribers of its
 * event. Selected is null when no uid applies.
 */
using System;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization
{
	public class CommandListEventArgs : EventArgs
	{
		public CommandListEventArgs(
			EventAction action, SelectedUidList selected)
		{
			m_action = action;
			m_selected = selected;
		}

		public CommandListEventArgs(EventAction action, UidPair uidPair)
		{
			m_action = action;
			// A null pair yields a null list rather than a list holding null, so subscribers test
			// Selected for null.
			if (uidPair == null)
				m_selected = null;
			else
			{
				m_selected = new SelectedUidList();
				m_selected.Add(uidPair);
			}
		}

		public CommandListEventArgs(EventAction action)
		{
			m_action = action;
			m_selected = null;
		}

		public EventAction Action
		{
		    get { return m_action; }
		}

		public UidPair SelectedSingle
		{
		    // Returns only the first pair, or null when the list is null.
		    get { return this.m_selected == null ? null : this.m_selected[0]; }
		}

		public SelectedUidList Selected
		{
		    get { return this.m_selected; }
		}

		public override string ToString()
		{
			string uidListStr = m_selected == null ?
				"<none>" : m_selected.ToString();
			return "Action '" + m_action + "', Selection '" +
				uidListStr + "'.";
		}

		private EventAction m_action;
		private SelectedUidList m_selected;
	}
}
