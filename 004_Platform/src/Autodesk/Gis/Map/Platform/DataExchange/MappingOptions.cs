using System;
using SysGeo = Autodesk.Gis.Map.Platform;

namespace Autodesk.Gis.Map.Platform.DataExchange
{
	/// <summary>
	/// PBF defninition for options to be applied when adding a feature class
	/// mapping to an existing feature mapping. By default only strict mapping
	/// definition is allowed. This options provides control over the strictness
	/// of the mapping operation performed.
	/// </summary>
	[Flags]
	public enum MappingOptions
	{
		/// <summary>
		/// Default value.
		/// </summary>
		MappingOptions_None,

		/// <summary>
		/// Ignores errors while mapping.
		/// </summary>
		MappingOptions_IgnoreErrors = 0x01,

		/// <summary>
		/// Ignores unsupported data while mapping.
		/// </summary>
		MappingOptions_IgnoreUnsupportedData = 0x02,

		/// <summary>
		/// Ignores when mapping source and target coordinate system type doesn't match.
		/// </summary>
		MappingOptions_IgnoreUnknownCoordSysMismatch = 0x04,
	};
}
