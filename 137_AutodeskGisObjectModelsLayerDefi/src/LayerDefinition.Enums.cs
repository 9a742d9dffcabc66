/*
 * Enumerations for layer-definition styling options. Stroke stores LengthUnit and SizeContext
 * values and writes them to XML as their member names; it reads them back through Enum.Parse.
 */
namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
	#region BackgroundStyle
	public enum BackgroundStyle
	{
		Transparent,
		Opaque,
		Ghosted
	}
	#endregion

	#region ElevationType
	public enum ElevationType
	{
		RelativeToGround,
		Absolute
	}
	#endregion

	#region FeatureNameType
	public enum FeatureNameType
	{
		FeatureClass,
		NamedExtension
	}
	#endregion

	#region GeometryContextType
	public enum GeometryContextType
	{
		Unspecified,
		Point,
		LineString,
		Polygon,
		Multi
	}
	#endregion

	#region HorizontalAlignment
	public enum HorizontalAlignment
	{
		Left,
		Center,
		Right
	}
	#endregion

	#region LengthUnit
	public enum LengthUnit
	{
		Millimeters,
		Centimeters,
		Meters,
		Kilometers,
		Inches,
		Feet,
		Yards,
		Miles,
		Points,
		/// <summary>
		/// The singular names are separate members with their own values. Enum.Parse accepts either
		/// the plural or the singular spelling, and ToString writes back whichever member was
		/// stored.
		/// </summary>
		Millimeter, Meter, Inch, Foot, Centimeter, Kiolmeter, Mile
	}
	#endregion

	#region PositioningAlgorithm
	public enum PositioningAlgorithm
	{
		Default,
		EightSurrounding,
		PathLabels
	}
	#endregion

	#region Shape
	public enum Shape
	{
		Square,
		Circle,
		Triangle,
		Star,
		Cross,
		X
	}
	#endregion

	#region SizeContext
	public enum SizeContext
	{
		MappingUnits,
		DeviceUnits,
		None
	}
	#endregion

	#region UsageContextType
	public enum UsageContextType
	{
		Unspecified,
		Point,
		Line,
		Area
	}
	#endregion

	#region VerticalAlignment
	public enum VerticalAlignment
	{
		Baseline,
		Bottom,
		Capline,
		Halfline,
		Top
	}
	#endregion

}
