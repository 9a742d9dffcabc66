using SysGeo = Autodesk.Gis.Map.Platform;

/// <summary>
/// Namespace containing base definitions for the Map Platform data exchange
/// container objects. This is common for all inbox service providers.
/// </summary>
namespace Autodesk.Gis.Map.Platform.DataExchange
{
	/// <summary>
	/// PBF definition for event handler delegate for FDO FeatureUpdate
	/// command canceled event.
	/// </summary>
	/// <param name="args">IFeatureEventArgs class contains event related information.</param>
	public delegate void FeatureUpdateCancelledEventHandler(IFeatureEventArgs args);

	/// <summary>
	/// PBF definition for event handler delegate for FDO FeatureUpdate 
	/// command event, invoked on the successful execution of the command.
	/// </summary>
	/// <param name="args">IFeatureEventArgs class contains event related information.</param>
	public delegate void FeatureUpdatedEventHandler(IFeatureEventArgs args);
}
