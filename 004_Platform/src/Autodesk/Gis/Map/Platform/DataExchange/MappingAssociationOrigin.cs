using System;
using SysGeo = Autodesk.Gis.Map.Platform;


/// <summary>
/// Namespace containing base definitions for the Map Platform data exchange container objects.
/// This is common for all inbox service providers.
/// </summary>
namespace Autodesk.Gis.Map.Platform.DataExchange
{
	/// <summary>
	/// PBF defninition for a flag that indicates the source or target
	/// of a feature class mapping.
	/// </summary>
	[Flags]
	public enum MappingAssociationOrigin
	{
		/// <summary>
		/// Indicates that the attribute origin is source object of a mapping.
		/// </summary>
		MappingAssociationOrigin_Source,

		/// <summary>
		/// Indicates that the attribute origin is target object of a mapping.
		/// </summary>
		MappingAssociationOrigin_Target,
	};
}
