using SysGeo = Autodesk.Gis.Map.Platform;

/// <summary>
/// Namespace containing base definitions for the Map self repair container objects.
/// </summary>
namespace Autodesk.Gis.Map.Platform.DataExchange
{
	/// <summary>
	/// PBF definition for event handler delegate for an FDO Feature
	/// delete command to be raised event.
	/// </summary>
	/// <param name="args">IFeatureToBeEventArgs class contains event related information.</param>
	public delegate void FeatureToBeDeletedEventHandler(IFeatureToBeEventArgs args);

	/// <summary>
	/// PBF definition for event handler delegate for an FDO Feature 
	/// insert command to be raised event.
	/// </summary>
	/// <param name="args">IFeatureToBeEventArgs class contains event related information.</param>
	public delegate void FeatureToBeInsertedEventHandler(IFeatureToBeEventArgs args);

	/// <summary>
	/// PBF definition for event handler delegate for an FDO Feature 
	/// update command to be raised event.
	/// </summary>
	/// <param name="args">IFeatureToBeEventArgs class contains event related information.</param>
	public delegate void FeatureToBeUpdatedEventHandler(IFeatureToBeEventArgs args);
}
