using SysGeo = Autodesk.Gis.Map.Platform;

namespace Autodesk.Gis.Map.Platform.DataExchange
{
	/// <summary>
	/// PBF definition for event handler delegate for an FDO FeatureInsert
	/// command canceled event.
	/// </summary>
	/// <param name="args">IFeatureEventArgs class contains event related information.</param>
	public delegate void FeatureInsertCancelledEventHandler(IFeatureEventArgs args);

	/// <summary>
	/// PBF definition for event handler delegate for an FDO FeatureInsert 
	/// command event, invoked on the successful execution of the command.
	/// </summary>
	/// <param name="args">IFeatureEventArgs class contains event related information.</param>
	public delegate void FeatureInsertedEventHandler(IFeatureEventArgs args);
}
