using SysGeo = Autodesk.Gis.Map.Platform;

/// <summary>
/// Namespace containing base definitions for Map Platform data exchange container objects.
/// </summary>
namespace Autodesk.Gis.Map.Platform.DataExchange
{
	/// <summary>
	/// PBF defninition for ProgressEventHandler delegate for initial feature reading and insertion.
	/// </summary>
	/// <param name="args">IProgressArgs class contains the events related information.</param> 
	public delegate void ProgressEventHandler(IProgressArgs args);
}
