using System;

/// <summary>
/// Namespace containing base definitions for the Map Platform data exchange container objects.
/// This is common for all inbox service providers.
/// </summary>
namespace Autodesk.Gis.Map.Platform.DataExchange
{
	/// <summary>
	/// PBF defninition for a continue and commit status flag. Data exchange 
	/// service provider uses this flag to indicate if it should continue or
	/// commit on a certain event or command execution.
	/// </summary>
	[Flags]
	public enum ProgressStatus
	{
		/// <summary>
		/// Instructs the data exchange processor to continue reading data into
		/// the cache.
		/// </summary>
		ProgressStatus_Continue,

		/// <summary>
		/// Instructs the data exchange processor to cease data insertion into 
		/// the destination and start the rollback procedure, rollbacking the last
		/// insert transaction. 
		/// </summary>
		ProgressStatus_InterruptRollback,

		/// <summary>
		/// Instructs the data exchange processor to cease data insertion into 
		/// the destination and start the commit procedure, committing the inserts
		/// that has happened up to the point this status is returned.
		/// </summary>
		ProgressStatus_InterruptCommit,
	};
}
