/*
 * Exceptions that report a rejected property value. Each carries the proposed value and a
 * ReportOnUI flag, which defaults to true.
 */
using System ;

namespace Autodesk.AutoCAD.LayerManager
{
	#region InvalidPropertyValueException
	abstract class InvalidPropertyValueException : System.Exception
	{
		private object proposedValue_ ;
		private bool reportOnUI_ ;
		public InvalidPropertyValueException(string message, object proposedValue)
			: base(message)
		{
			proposedValue_ = proposedValue ;
			reportOnUI_ = true ;
		}
		public InvalidPropertyValueException(string message, object proposedValue, bool reportOnUI)
			: base(message)
		{
			proposedValue_ = proposedValue ;
			reportOnUI_ = reportOnUI ;
		}
		public object ProposedValue
		{
			get
			{
				return proposedValue_ ;
			}
		}
		public bool ReportOnUI
		{
			get
			{
				return reportOnUI_ ;
			}
		}
	}
	#endregion

	#region CurrentLayerFreezeException
	/// <summary>
	/// Uses the two-argument base constructor, so ReportOnUI is true.
	/// </summary>
	class CurrentLayerFreezeException : InvalidPropertyValueException
	{
		public CurrentLayerFreezeException(string message, object proposedValue) : base(message, proposedValue) {}
	}
	#endregion

	#region CurrentLayerOffAbortedException
	class CurrentLayerOffAbortedException : InvalidPropertyValueException
	{
		/// <summary>
		/// Passes a null message and sets ReportOnUI to false.
		/// </summary>
		public CurrentLayerOffAbortedException(object proposedValue) : base(null, proposedValue, false) {}
	}
	#endregion
}
