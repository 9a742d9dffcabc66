/*
 * Event data carrying a HeavyOperationType fixed at construction, plus a StateHolder object that
 * handlers may freely read or replace.
 */
using System;

namespace Autodesk.Gis.Map.Survey
{
	public class HeavyOperationEventArgs : EventArgs
	{
		private Object stateHolder;
		private HeavyOperationType action;

		public HeavyOperationEventArgs( HeavyOperationType action )
		{
			this.action = action;
		}

		public HeavyOperationType Action
		{
			get { return action; }
		}

		public Object StateHolder
		{
			get { return stateHolder; }
			set { stateHolder = value; }
		}
	}
}
