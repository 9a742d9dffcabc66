/*
 * Carries a map-switch preview outcome: either an error message or the new boundary as minX, minY,
 * maxX, maxY.
 */
using System;

namespace Renritor.Web.App.MapSwitch
{
	[Serializable]
	public class PreviewSwitchResult
	{
		#region Properties and Fields

		public string ErrorMessage { get; internal set; }

		public bool HasError
		{
			get
			{
				return !string.IsNullOrEmpty(this.ErrorMessage);
			}
		}
		public double[] NewBoundary { get; internal set; }
		#endregion
	}
}
