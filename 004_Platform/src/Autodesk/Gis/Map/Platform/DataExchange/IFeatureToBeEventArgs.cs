using System;

/// <summary>
/// Namespace containing base definitions for the Map self repair container objects.
/// </summary>
namespace Autodesk.Gis.Map.Platform.DataExchange
{
	/// <summary>
	/// PBF defninition for IFeatureToBeEventArgs class of the Map DataExchange
	/// system. Provides connection and feature data for events raised before the
	/// event, like insert or update of features.
	/// </summary>
	public interface IFeatureToBeEventArgs : IFeatureEventArgs
	{
		/// <summary>
		/// Value that indicates whether the execution of the event is cancelled.
		/// </summary>
		bool Cancelled { get; }

		/// <summary>
		/// Value that indicates whether the execution of the event is handled.
		/// </summary>
		bool Handled { get; }

		/// <summary>
		/// Set the status of the event to cancelled.
		/// </summary>
		void SetCancelled();

		/// <summary>
		/// Set the status of the event to handled. When a event handler 
		/// handles a event, the calls to the other available event handlers
		/// are not made for that event. Instead the event is passed directly
		/// to the next event. This behavior can be circumvented by toggling
		/// the value of EventHandler::HonorHandled member to true. EventHandler::
		/// HonorHandled member is set to false by default.
		/// </summary>
		void SetHandled();
	}
}
