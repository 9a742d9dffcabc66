using System;

/// <summary>
/// Namespace containing base definitions for the Map Platform data exchange container objects.
/// </summary>
namespace Autodesk.Gis.Map.Platform.DataExchange
{
	/// <summary>
	/// PBF defninition for IProgressArgs class of the Map DataExchange
	/// system. Provides progress information for feature reading and insertion.
	/// </summary>
	public interface IProgressArgs : IDisposable
	{
		/// <summary>
		/// Number of features read.
		/// </summary>
		int NumberRead { get; }

		/// <summary>
		/// Number of features inserted.
		/// </summary>
		int NumberInserted { get; }

		/// <summary>
		/// Status of the current transaction.
		/// </summary>
		ProgressStatus Status { set; }
	}
}
