using System;
using SysGeo = Autodesk.Gis.Map.Platform;

/// <summary>
/// Namespace containing base definitions for the Map Platform data exchange container objects.
/// </summary>
namespace Autodesk.Gis.Map.Platform.DataExchange
{
	/// <summary>
	/// PBF defninition for IFeatureEventArgs class of the Map DataExchange
	/// system. Provides connection and feature data for events related to 
	/// insert and update of features.
	/// </summary>
	public interface IFeatureEventArgs : IDisposable
	{
		/// <summary>
		/// FDO connection object.
		/// </summary>
		OSGeo.FDO.Connections.IConnection Connection { get; }

		/// <summary>
		/// Feature that underwent the event.
		/// </summary>
		Feature Feature { get; }
	}
}
