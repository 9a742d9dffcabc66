/*
 * Maps values between the survey object models: LandXML imperial unit records and SurveyUnitsIo,
 * ASCII-import points and SurveyPointIo, Sv coordinate-system and unit objects and their Io
 * counterparts, and same-type merges for survey entities. Every method writes field by field into
 * a target the caller already holds. Any source value judged absent (by a Specified flag, a null
 * reference or an IsNull check by property name) is skipped, so the target keeps whatever it held
 * before. Unit fields pass through UnivTypeConverter.ConvertToType: to string when filling
 * SurveyUnitsIo, and to the target enum when filling Imperial or SvUnits. The overloads are static
 * and touch only their two arguments, so each direction can be called on its own.
 */
using System;

namespace Autodesk.Gis.Map.Survey.Extension
{
	//=================================================================================================
	/// <summary>
	/// Provides Utilty Methods that Updates the object from the Survey related objects
	/// </summary>
	//=================================================================================================
	public abstract partial class LandXmlUpdater
	{
		/// <summary>
		/// Reads each imperial unit into the string-typed unit properties of SurveyUnitsIo. Nine
		/// units are read unconditionally: angular, area, direction, elevation, lat-long angular,
		/// linear, pressure, temperature and volume. Five optional units (diameter, flow, height,
		/// velocity and width) are read only when their Specified flag is true. Any conversion that
		/// returns null leaves the matching target property untouched.
		/// </summary>
		public static void UpdateFromTo(Autodesk.Gis.Map.Survey.ImportExport.LandXML12.Imperial objectToUpdateFrom, Autodesk.Gis.Map.Survey.ImportExport.SurveyUnitsIo objectToUpdateTo)
		{
			// Holds the result of the current conversion; it is set back to null before each field
			// so that each null check only reflects the conversion just made.
			object convObject = null;

			// No Specified flag guards angularUnit, so whatever enum value the field holds,
			// including its default, is converted and written.
			convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(System.String), objectToUpdateFrom.angularUnit);
			// A null result from the converter means no assignment, so the target keeps its
			// previous AngularUnit.
			if(convObject != null)
			{
				objectToUpdateTo.AngularUnit = ( System.String	)convObject;
			}
			convObject = null;
			convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(System.String), objectToUpdateFrom.areaUnit);
			if(convObject != null)
			{
				objectToUpdateTo.AreaUnit = ( System.String	)convObject;
			}
			convObject = null;
			// The diameter unit counts only when its flag is set. For example, an Imperial whose
			// diameterUnitSpecified is false leaves the target's DiameterUnit untouched, even
			// though diameterUnit still holds some enum value. The reverse overload sets this flag
			// whenever it stores a diameter unit.
			if(objectToUpdateFrom.diameterUnitSpecified == true)
			{
				convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(System.String), objectToUpdateFrom.diameterUnit);
				if(convObject != null)
				{
					objectToUpdateTo.DiameterUnit = ( System.String	)convObject;
				}
			}
			convObject = null;
			convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(System.String), objectToUpdateFrom.directionUnit);
			if(convObject != null)
			{
				objectToUpdateTo.DirectionUnit = ( System.String	)convObject;
			}
			convObject = null;
			convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(System.String), objectToUpdateFrom.elevationUnit);
			if(convObject != null)
			{
				objectToUpdateTo.ElevationUnit = ( System.String	)convObject;
			}
			convObject = null;
			// Flow follows the same optional pattern as diameter: it is read only when
			// flowUnitSpecified is true.
			if(objectToUpdateFrom.flowUnitSpecified == true)
			{
				convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(System.String), objectToUpdateFrom.flowUnit);
				if(convObject != null)
				{
					objectToUpdateTo.FlowUnit = ( System.String	)convObject;
				}
			}
			convObject = null;
			// Height is optional in the same way and is read only when heightUnitSpecified is
			// true.
			if(objectToUpdateFrom.heightUnitSpecified == true)
			{
				convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(System.String), objectToUpdateFrom.heightUnit);
				if(convObject != null)
				{
					objectToUpdateTo.HeightUnit = ( System.String	)convObject;
				}
			}
			convObject = null;
			// The lat-long angular unit is unconditional, like angular and direction, and is
			// converted on every call.
			convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(System.String), objectToUpdateFrom.latLongAngularUnit);
			if(convObject != null)
			{
				objectToUpdateTo.LatLongAngularUnit = ( System.String	)convObject;
			}
			convObject = null;
			convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(System.String), objectToUpdateFrom.linearUnit);
			if(convObject != null)
			{
				objectToUpdateTo.LinearUnit = ( System.String	)convObject;
			}
			convObject = null;
			convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(System.String), objectToUpdateFrom.pressureUnit);
			if(convObject != null)
			{
				objectToUpdateTo.PressureUnit = ( System.String	)convObject;
			}
			convObject = null;
			convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(System.String), objectToUpdateFrom.temperatureUnit);
			if(convObject != null)
			{
				objectToUpdateTo.TemperatureUnit = ( System.String	)convObject;
			}
			convObject = null;
			// Velocity is read only when velocityUnitSpecified is true. Otherwise the target's
			// VelocityUnit keeps its earlier value.
			if(objectToUpdateFrom.velocityUnitSpecified == true)
			{
				convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(System.String), objectToUpdateFrom.velocityUnit);
				if(convObject != null)
				{
					objectToUpdateTo.VelocityUnit = ( System.String	)convObject;
				}
			}
			convObject = null;
			convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(System.String), objectToUpdateFrom.volumeUnit);
			if(convObject != null)
			{
				objectToUpdateTo.VolumeUnit = ( System.String	)convObject;
			}
			convObject = null;
			// Width is the last optional unit and follows the same rule, keyed on
			// widthUnitSpecified.
			if(objectToUpdateFrom.widthUnitSpecified == true)
			{
				convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(System.String), objectToUpdateFrom.widthUnit);
				if(convObject != null)
				{
					objectToUpdateTo.WidthUnit = ( System.String	)convObject;
				}
			}
		}
		
		/// <summary>
		/// Writes SurveyUnitsIo units back into an Imperial record, converting each string to the
		/// LandXML enum type of the destination field. A field is written only when IsNull reports
		/// the source property as set and the conversion yields a non-null object. For the five
		/// optional units, the matching Specified flag is raised in the same step, which is exactly
		/// what the first overload checks when reading them back.
		/// </summary>
		public static void UpdateFromTo(Autodesk.Gis.Map.Survey.ImportExport.SurveyUnitsIo objectToUpdateFrom, Autodesk.Gis.Map.Survey.ImportExport.LandXML12.Imperial objectToUpdateTo)
		{
			object convObject = null;

			// The string passed to IsNull names the property read inside the block, so a renamed
			// property needs the string changed with it.
			if(objectToUpdateFrom.IsNull("AngularUnit") == false)
			{
				convObject = null;
				// The string is converted to angularType. Direction later uses this same enum, so
				// both fields accept the same set of values.
				convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(Autodesk.Gis.Map.Survey.ImportExport.LandXML12.angularType), objectToUpdateFrom.AngularUnit);
				if(convObject != null)
				{
					objectToUpdateTo.angularUnit = ( Autodesk.Gis.Map.Survey.ImportExport.LandXML12.angularType	)convObject;
				}
			}
			if(objectToUpdateFrom.IsNull("AreaUnit") == false)
			{
				convObject = null;
				// Area converts to impArea. A failed conversion leaves the target's areaUnit as it
				// was.
				convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(Autodesk.Gis.Map.Survey.ImportExport.LandXML12.impArea), objectToUpdateFrom.AreaUnit);
				if(convObject != null)
				{
					objectToUpdateTo.areaUnit = ( Autodesk.Gis.Map.Survey.ImportExport.LandXML12.impArea	)convObject;
				}
			}
			if(objectToUpdateFrom.IsNull("DiameterUnit") == false)
			{
				convObject = null;
				convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(Autodesk.Gis.Map.Survey.ImportExport.LandXML12.impDiameter), objectToUpdateFrom.DiameterUnit);
				if(convObject != null)
				{
					objectToUpdateTo.diameterUnit = ( Autodesk.Gis.Map.Survey.ImportExport.LandXML12.impDiameter	)convObject;
					// The flag is raised only after a value is stored. A null conversion result
					// therefore leaves both diameterUnit and diameterUnitSpecified unchanged.
					objectToUpdateTo.diameterUnitSpecified = true;
				}
			}
			if(objectToUpdateFrom.IsNull("DirectionUnit") == false)
			{
				convObject = null;
				// DirectionUnit is converted to angularType, the same enum used for AngularUnit,
				// rather than to a direction-specific type.
				convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(Autodesk.Gis.Map.Survey.ImportExport.LandXML12.angularType), objectToUpdateFrom.DirectionUnit);
				if(convObject != null)
				{
					objectToUpdateTo.directionUnit = ( Autodesk.Gis.Map.Survey.ImportExport.LandXML12.angularType	)convObject;
				}
			}
			if(objectToUpdateFrom.IsNull("ElevationUnit") == false)
			{
				convObject = null;
				// Elevation converts to elevationType, which carries no imp prefix, unlike most of
				// the other unit enums here.
				convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(Autodesk.Gis.Map.Survey.ImportExport.LandXML12.elevationType), objectToUpdateFrom.ElevationUnit);
				if(convObject != null)
				{
					objectToUpdateTo.elevationUnit = ( Autodesk.Gis.Map.Survey.ImportExport.LandXML12.elevationType	)convObject;
				}
			}
			if(objectToUpdateFrom.IsNull("FlowUnit") == false)
			{
				convObject = null;
				convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(Autodesk.Gis.Map.Survey.ImportExport.LandXML12.impFlow), objectToUpdateFrom.FlowUnit);
				if(convObject != null)
				{
					objectToUpdateTo.flowUnit = ( Autodesk.Gis.Map.Survey.ImportExport.LandXML12.impFlow	)convObject;
					// The flow flag is set together with the value, so a later
					// Imperial-to-SurveyUnitsIo copy will read this flow unit.
					objectToUpdateTo.flowUnitSpecified = true;
				}
			}
			if(objectToUpdateFrom.IsNull("HeightUnit") == false)
			{
				convObject = null;
				convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(Autodesk.Gis.Map.Survey.ImportExport.LandXML12.impHeight), objectToUpdateFrom.HeightUnit);
				if(convObject != null)
				{
					objectToUpdateTo.heightUnit = ( Autodesk.Gis.Map.Survey.ImportExport.LandXML12.impHeight	)convObject;
					// The height flag is set together with the value, for the same round-trip
					// reason as diameter and flow.
					objectToUpdateTo.heightUnitSpecified = true;
				}
			}
			if(objectToUpdateFrom.IsNull("LatLongAngularUnit") == false)
			{
				convObject = null;
				// The lat-long angular unit has its own enum, latLongAngularType, which is
				// separate from angularType.
				convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(Autodesk.Gis.Map.Survey.ImportExport.LandXML12.latLongAngularType), objectToUpdateFrom.LatLongAngularUnit);
				if(convObject != null)
				{
					objectToUpdateTo.latLongAngularUnit = ( Autodesk.Gis.Map.Survey.ImportExport.LandXML12.latLongAngularType	)convObject;
				}
			}
			if(objectToUpdateFrom.IsNull("LinearUnit") == false)
			{
				convObject = null;
				// The linear unit converts to impLinear and has no Specified flag, so it is simply
				// assigned on success.
				convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(Autodesk.Gis.Map.Survey.ImportExport.LandXML12.impLinear), objectToUpdateFrom.LinearUnit);
				if(convObject != null)
				{
					objectToUpdateTo.linearUnit = ( Autodesk.Gis.Map.Survey.ImportExport.LandXML12.impLinear	)convObject;
				}
			}
			if(objectToUpdateFrom.IsNull("PressureUnit") == false)
			{
				convObject = null;
				convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(Autodesk.Gis.Map.Survey.ImportExport.LandXML12.impPressure), objectToUpdateFrom.PressureUnit);
				if(convObject != null)
				{
					objectToUpdateTo.pressureUnit = ( Autodesk.Gis.Map.Survey.ImportExport.LandXML12.impPressure	)convObject;
				}
			}
			if(objectToUpdateFrom.IsNull("TemperatureUnit") == false)
			{
				convObject = null;
				convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(Autodesk.Gis.Map.Survey.ImportExport.LandXML12.impTemperature), objectToUpdateFrom.TemperatureUnit);
				if(convObject != null)
				{
					objectToUpdateTo.temperatureUnit = ( Autodesk.Gis.Map.Survey.ImportExport.LandXML12.impTemperature	)convObject;
				}
			}
			if(objectToUpdateFrom.IsNull("VelocityUnit") == false)
			{
				convObject = null;
				convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(Autodesk.Gis.Map.Survey.ImportExport.LandXML12.impVelocity), objectToUpdateFrom.VelocityUnit);
				if(convObject != null)
				{
					objectToUpdateTo.velocityUnit = ( Autodesk.Gis.Map.Survey.ImportExport.LandXML12.impVelocity	)convObject;
					// The velocity flag is set with the value, matching the guard the first
					// overload applies to velocityUnit.
					objectToUpdateTo.velocityUnitSpecified = true;
				}
			}
			if(objectToUpdateFrom.IsNull("VolumeUnit") == false)
			{
				convObject = null;
				convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(Autodesk.Gis.Map.Survey.ImportExport.LandXML12.impVolume), objectToUpdateFrom.VolumeUnit);
				if(convObject != null)
				{
					objectToUpdateTo.volumeUnit = ( Autodesk.Gis.Map.Survey.ImportExport.LandXML12.impVolume	)convObject;
				}
			}
			if(objectToUpdateFrom.IsNull("WidthUnit") == false)
			{
				convObject = null;
				convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(Autodesk.Gis.Map.Survey.ImportExport.LandXML12.impWidth), objectToUpdateFrom.WidthUnit);
				if(convObject != null)
				{
					objectToUpdateTo.widthUnit = ( Autodesk.Gis.Map.Survey.ImportExport.LandXML12.impWidth	)convObject;
					// Width is the final optional unit. Its flag is raised only when a converted
					// value is actually stored.
					objectToUpdateTo.widthUnitSpecified = true;
				}
			}
		}
		
		/// <summary>
		/// Copies an ASCII-import point into SurveyPointIo without any type conversion. Each member
		/// is guarded by its own Specified flag, and the two string members also need a non-null
		/// value.
		/// </summary>
		public static void UpdateFromTo(Autodesk.Gis.Map.Shared.AsciiImport.AsciiPoint objectToUpdateFrom, Autodesk.Gis.Map.Survey.ImportExport.SurveyPointIo objectToUpdateTo)
		{
			// Coordinates are copied independently of each other. For example, a point with
			// XSpecified and YSpecified true and ZSpecified false updates X and Y and leaves the
			// target's Z unchanged.
			if(objectToUpdateFrom.XSpecified == true)
			{
				objectToUpdateTo.X = ( objectToUpdateFrom.X	);
			}
			if(objectToUpdateFrom.YSpecified == true)
			{
				objectToUpdateTo.Y = ( objectToUpdateFrom.Y	);
			}
			if(objectToUpdateFrom.ZSpecified == true)
			{
				objectToUpdateTo.Z = ( objectToUpdateFrom.Z	);
			}
			// Name needs both NameSpecified and a non-null Name. A specified but null name does
			// not clear the target's Name.
			if(objectToUpdateFrom.NameSpecified == true)
			{
				if(objectToUpdateFrom.Name != null)
				{
					objectToUpdateTo.Name = ( objectToUpdateFrom.Name	);
				}
			}
			// Description uses the same double guard as Name, so a null source value never
			// overwrites an existing description.
			if(objectToUpdateFrom.DescriptionSpecified == true)
			{
				if(objectToUpdateFrom.Description != null)
				{
					objectToUpdateTo.Description = ( objectToUpdateFrom.Description	);
				}
			}
		}
		
		public static void UpdateFromTo(Autodesk.Gis.Map.Survey.ImportExport.SurveyPointIo objectToUpdateFrom, Autodesk.Gis.Map.Shared.AsciiImport.AsciiPoint objectToUpdateTo)
		{
		}
		
		/// <summary>
		/// Copies SvCoordinateSystem into SurveyCoordinateSystemIo, skipping source members that
		/// are null. Several members change name on the way: WktCode goes to OgcWktCode, Ellipsoid
		/// to EllipsoidName, GeographicCoordinateSystemName to GeographicCoordSysName, and
		/// ProjectedCoordinateSystemName to ProjectedCoordSysName.
		/// </summary>
		public static void UpdateFromTo(Autodesk.Gis.Map.Survey.ImportExport.SvCoordinateSystem objectToUpdateFrom, Autodesk.Gis.Map.Survey.ImportExport.SurveyCoordinateSystemIo objectToUpdateTo)
		{
			if(objectToUpdateFrom.Name != null)
			{
				objectToUpdateTo.Name = ( objectToUpdateFrom.Name	);
			}
			if(objectToUpdateFrom.Description != null)
			{
				objectToUpdateTo.Description = ( objectToUpdateFrom.Description	);
			}
			if(objectToUpdateFrom.EpsgCode != null)
			{
				objectToUpdateTo.EpsgCode = ( objectToUpdateFrom.EpsgCode	);
			}
			// WktCode lands in OgcWktCode. The reverse overload checks IsNull("OgcWktCode") to
			// carry it back.
			if(objectToUpdateFrom.WktCode != null)
			{
				objectToUpdateTo.OgcWktCode = ( objectToUpdateFrom.WktCode	);
			}
			if(objectToUpdateFrom.Datum != null)
			{
				objectToUpdateTo.Datum = ( objectToUpdateFrom.Datum	);
			}
			if(objectToUpdateFrom.FileLocation != null)
			{
				objectToUpdateTo.FileLocation = ( objectToUpdateFrom.FileLocation	);
			}
			// Ellipsoid becomes EllipsoidName on the Io side.
			if(objectToUpdateFrom.Ellipsoid != null)
			{
				objectToUpdateTo.EllipsoidName = ( objectToUpdateFrom.Ellipsoid	);
			}
			// GeographicCoordinateSystemName maps to the shorter GeographicCoordSysName property.
			if(objectToUpdateFrom.GeographicCoordinateSystemName != null)
			{
				objectToUpdateTo.GeographicCoordSysName = ( objectToUpdateFrom.GeographicCoordinateSystemName	);
			}
			// HorizontalCoordSysName has the same name on both sides.
			if(objectToUpdateFrom.HorizontalCoordSysName != null)
			{
				objectToUpdateTo.HorizontalCoordSysName = ( objectToUpdateFrom.HorizontalCoordSysName	);
			}
			// ProjectedCoordinateSystemName maps to ProjectedCoordSysName, which is the name the
			// reverse overload passes to IsNull.
			if(objectToUpdateFrom.ProjectedCoordinateSystemName != null)
			{
				objectToUpdateTo.ProjectedCoordSysName = ( objectToUpdateFrom.ProjectedCoordinateSystemName	);
			}
		}
		
		/// <summary>
		/// Reverse of the previous overload. Presence is judged by IsNull on the Io-side property
		/// names, and each value is copied to the Sv-side member under its Sv name.
		/// </summary>
		public static void UpdateFromTo(Autodesk.Gis.Map.Survey.ImportExport.SurveyCoordinateSystemIo objectToUpdateFrom, Autodesk.Gis.Map.Survey.ImportExport.SvCoordinateSystem objectToUpdateTo)
		{
			if(objectToUpdateFrom.IsNull("Name") == false)
			{
					objectToUpdateTo.Name = ( objectToUpdateFrom.Name	);
			}
			if(objectToUpdateFrom.IsNull("Description") == false)
			{
					objectToUpdateTo.Description = ( objectToUpdateFrom.Description	);
			}
			if(objectToUpdateFrom.IsNull("EpsgCode") == false)
			{
					objectToUpdateTo.EpsgCode = ( objectToUpdateFrom.EpsgCode	);
			}
			// The IsNull string uses the Io name OgcWktCode, while the value goes to WktCode. Both
			// names must change together with their properties.
			if(objectToUpdateFrom.IsNull("OgcWktCode") == false)
			{
					objectToUpdateTo.WktCode = ( objectToUpdateFrom.OgcWktCode	);
			}
			if(objectToUpdateFrom.IsNull("Datum") == false)
			{
					objectToUpdateTo.Datum = ( objectToUpdateFrom.Datum	);
			}
			if(objectToUpdateFrom.IsNull("FileLocation") == false)
			{
					objectToUpdateTo.FileLocation = ( objectToUpdateFrom.FileLocation	);
			}
			// Checks EllipsoidName on the Io object and writes the value to Ellipsoid on the Sv
			// object.
			if(objectToUpdateFrom.IsNull("EllipsoidName") == false)
			{
					objectToUpdateTo.Ellipsoid = ( objectToUpdateFrom.EllipsoidName	);
			}
			// The Io GeographicCoordSysName fills the Sv member GeographicCoordinateSystemName.
			if(objectToUpdateFrom.IsNull("GeographicCoordSysName") == false)
			{
					objectToUpdateTo.GeographicCoordinateSystemName = ( objectToUpdateFrom.GeographicCoordSysName	);
			}
			if(objectToUpdateFrom.IsNull("HorizontalCoordSysName") == false)
			{
					objectToUpdateTo.HorizontalCoordSysName = ( objectToUpdateFrom.HorizontalCoordSysName	);
			}
			// The last rename: ProjectedCoordSysName is written to ProjectedCoordinateSystemName.
			if(objectToUpdateFrom.IsNull("ProjectedCoordSysName") == false)
			{
					objectToUpdateTo.ProjectedCoordinateSystemName = ( objectToUpdateFrom.ProjectedCoordSysName	);
			}
		}

		/// <summary>
		/// Fills only the angular, linear and elevation units of SurveyUnitsIo from SvUnits,
		/// converting each enum to string. All other unit properties on the target are left as they
		/// were.
		/// </summary>
		public static void UpdateFromTo(Autodesk.Gis.Map.Survey.ImportExport.SvUnits objectToUpdateFrom, Autodesk.Gis.Map.Survey.ImportExport.SurveyUnitsIo objectToUpdateTo)
		{
			object convObject = null;

			// AngularType is converted to string and stored in AngularUnit. A null result skips
			// the assignment.
			convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(System.String), objectToUpdateFrom.AngularType);
			if(convObject != null)
			{
				objectToUpdateTo.AngularUnit = ( System.String	)convObject;
			}
			convObject = null;
			// LinearType goes to LinearUnit. The source type comes from the AsciiImport namespace,
			// as the reverse overload shows.
			convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(System.String), objectToUpdateFrom.LinearType);
			if(convObject != null)
			{
				objectToUpdateTo.LinearUnit = ( System.String	)convObject;
			}
			convObject = null;
			convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(System.String), objectToUpdateFrom.ElevationType);
			if(convObject != null)
			{
				objectToUpdateTo.ElevationUnit = ( System.String	)convObject;
			}
		}
		
		/// <summary>
		/// Reverse of the SvUnits overload. Only AngularUnit, LinearUnit and ElevationUnit are
		/// examined, and each is converted to its Sv-side enum only when IsNull reports it set.
		/// </summary>
		public static void UpdateFromTo(Autodesk.Gis.Map.Survey.ImportExport.SurveyUnitsIo objectToUpdateFrom, Autodesk.Gis.Map.Survey.ImportExport.SvUnits objectToUpdateTo)
		{
			object convObject = null;

			if(objectToUpdateFrom.IsNull("AngularUnit") == false)
			{
				convObject = null;
				// The string is converted to SvAngularType. When the conversion returns null,
				// AngularType keeps its value.
				convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(Autodesk.Gis.Map.Survey.ImportExport.SvAngularType), objectToUpdateFrom.AngularUnit);
				if(convObject != null)
				{
					objectToUpdateTo.AngularType = ( Autodesk.Gis.Map.Survey.ImportExport.SvAngularType	)convObject;
				}
			}
			if(objectToUpdateFrom.IsNull("LinearUnit") == false)
			{
				convObject = null;
				// The linear unit converts to LinearType from the Shared.AsciiImport namespace,
				// not to an Sv-prefixed type like the other two.
				convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(Autodesk.Gis.Map.Shared.AsciiImport.LinearType), objectToUpdateFrom.LinearUnit);
				if(convObject != null)
				{
					objectToUpdateTo.LinearType = ( Autodesk.Gis.Map.Shared.AsciiImport.LinearType	)convObject;
				}
			}
			if(objectToUpdateFrom.IsNull("ElevationUnit") == false)
			{
				convObject = null;
				// Elevation converts to SvElevationType and is stored only on a non-null result.
				convObject = Autodesk.Gis.Map.Survey.ImportExport.Utils.UnivTypeConverter.ConvertToType(typeof(Autodesk.Gis.Map.Survey.ImportExport.SvElevationType), objectToUpdateFrom.ElevationUnit);
				if(convObject != null)
				{
					objectToUpdateTo.ElevationType = ( Autodesk.Gis.Map.Survey.ImportExport.SvElevationType	)convObject;
				}
			}
		}

		/// <summary>
		/// Merges one Survey into another of the same type. Each property that IsNull reports as
		/// set on the source overwrites the target, and unset properties leave the target's value
		/// in place. For example, a source with only Name set changes nothing on the target except
		/// Name.
		/// </summary>
		public static void UpdateFromTo(Survey objectToUpdateFrom, Survey objectToUpdateTo)
		{
			// Each block pairs an IsNull name string with the property it guards. The pairing is
			// by text, so the two must stay identical.
			if(objectToUpdateFrom.IsNull("VerticalAccuracy") == false)
			{
				objectToUpdateTo.VerticalAccuracy = objectToUpdateFrom.VerticalAccuracy;
			}
			if(objectToUpdateFrom.IsNull("Type") == false)
			{
				objectToUpdateTo.Type = objectToUpdateFrom.Type;
			}
			if(objectToUpdateFrom.IsNull("Temperature") == false)
			{
				objectToUpdateTo.Temperature = objectToUpdateFrom.Temperature;
			}
			// The IsNull string is spelled exactly as the property it guards, SuveyorFirm, and
			// must keep matching it.
			if(objectToUpdateFrom.IsNull("SuveyorFirm") == false)
			{
				objectToUpdateTo.SuveyorFirm = objectToUpdateFrom.SuveyorFirm;
			}
			if(objectToUpdateFrom.IsNull("SurveyorRegistration") == false)
			{
				objectToUpdateTo.SurveyorRegistration = objectToUpdateFrom.SurveyorRegistration;
			}
			if(objectToUpdateFrom.IsNull("SurveyorReference") == false)
			{
				objectToUpdateTo.SurveyorReference = objectToUpdateFrom.SurveyorReference;
			}
			if(objectToUpdateFrom.IsNull("Surveyor") == false)
			{
				objectToUpdateTo.Surveyor = objectToUpdateFrom.Surveyor;
			}
			if(objectToUpdateFrom.IsNull("SurveyStatus") == false)
			{
				objectToUpdateTo.SurveyStatus = objectToUpdateFrom.SurveyStatus;
			}
			if(objectToUpdateFrom.IsNull("SurveyPurpose") == false)
			{
				objectToUpdateTo.SurveyPurpose = objectToUpdateFrom.SurveyPurpose;
			}
			if(objectToUpdateFrom.IsNull("SurveyFormat") == false)
			{
				objectToUpdateTo.SurveyFormat = objectToUpdateFrom.SurveyFormat;
			}
			// Dates and times such as SubmissionDate are copied by plain assignment with no
			// conversion.
			if(objectToUpdateFrom.IsNull("SubmissionDate") == false)
			{
				objectToUpdateTo.SubmissionDate = objectToUpdateFrom.SubmissionDate;
			}
			if(objectToUpdateFrom.IsNull("State") == false)
			{
				objectToUpdateTo.State = objectToUpdateFrom.State;
			}
			if(objectToUpdateFrom.IsNull("StartTime") == false)
			{
				objectToUpdateTo.StartTime = objectToUpdateFrom.StartTime;
			}
			// Numeric factors such as SeaLevelCorrectionFactor are copied as-is, with no
			// recalculation of CombinedFactor from ScaleFactor or the others.
			if(objectToUpdateFrom.IsNull("SeaLevelCorrectionFactor") == false)
			{
				objectToUpdateTo.SeaLevelCorrectionFactor = objectToUpdateFrom.SeaLevelCorrectionFactor;
			}
			if(objectToUpdateFrom.IsNull("ScaleFactor") == false)
			{
				objectToUpdateTo.ScaleFactor = objectToUpdateFrom.ScaleFactor;
			}
			if(objectToUpdateFrom.IsNull("Purpose") == false)
			{
				objectToUpdateTo.Purpose = objectToUpdateFrom.Purpose;
			}
			if(objectToUpdateFrom.IsNull("Pressure") == false)
			{
				objectToUpdateTo.Pressure = objectToUpdateFrom.Pressure;
			}
			if(objectToUpdateFrom.IsNull("Name") == false)
			{
				objectToUpdateTo.Name = objectToUpdateFrom.Name;
			}
			if(objectToUpdateFrom.IsNull("Jurisdiction") == false)
			{
				objectToUpdateTo.Jurisdiction = objectToUpdateFrom.Jurisdiction;
			}
			if(objectToUpdateFrom.IsNull("HorizontalAccuracy") == false)
			{
				objectToUpdateTo.HorizontalAccuracy = objectToUpdateFrom.HorizontalAccuracy;
			}
			if(objectToUpdateFrom.IsNull("HeadOfPower") == false)
			{
				objectToUpdateTo.HeadOfPower = objectToUpdateFrom.HeadOfPower;
			}
			if(objectToUpdateFrom.IsNull("EndTime") == false)
			{
				objectToUpdateTo.EndTime = objectToUpdateFrom.EndTime;
			}
			if(objectToUpdateFrom.IsNull("DocumentStatus") == false)
			{
				objectToUpdateTo.DocumentStatus = objectToUpdateFrom.DocumentStatus;
			}
			if(objectToUpdateFrom.IsNull("Description") == false)
			{
				objectToUpdateTo.Description = objectToUpdateFrom.Description;
			}
			if(objectToUpdateFrom.IsNull("DateTime") == false)
			{
				objectToUpdateTo.DateTime = objectToUpdateFrom.DateTime;
			}
			if(objectToUpdateFrom.IsNull("County") == false)
			{
				objectToUpdateTo.County = objectToUpdateFrom.County;
			}
			if(objectToUpdateFrom.IsNull("CommunityTitleSchemeNo") == false)
			{
				objectToUpdateTo.CommunityTitleSchemeNo = objectToUpdateFrom.CommunityTitleSchemeNo;
			}
			if(objectToUpdateFrom.IsNull("CommunityTitleSchemeName") == false)
			{
				objectToUpdateTo.CommunityTitleSchemeName = objectToUpdateFrom.CommunityTitleSchemeName;
			}
			if(objectToUpdateFrom.IsNull("CombinedFactor") == false)
			{
				objectToUpdateTo.CombinedFactor = objectToUpdateFrom.CombinedFactor;
			}
			if(objectToUpdateFrom.IsNull("Class") == false)
			{
				objectToUpdateTo.Class = objectToUpdateFrom.Class;
			}
			// The two correction switches are copied like any other property. Whether they are set
			// decides only whether the target value changes.
			if(objectToUpdateFrom.IsNull("ApplySeaLevelCorrection") == false)
			{
				objectToUpdateTo.ApplySeaLevelCorrection = objectToUpdateFrom.ApplySeaLevelCorrection;
			}
			if(objectToUpdateFrom.IsNull("ApplyAtmosphericCorrection") == false)
			{
				objectToUpdateTo.ApplyAtmosphericCorrection = objectToUpdateFrom.ApplyAtmosphericCorrection;
			}
		}
		
		/// <summary>
		/// Merges GPS receiver details of the same type. Only properties that IsNull reports as set
		/// on the source overwrite the target.
		/// </summary>
		public static void UpdateFromTo(SurveyGPSReceiverDetails objectToUpdateFrom, SurveyGPSReceiverDetails objectToUpdateTo)
		{
			if(objectToUpdateFrom.IsNull("SerialNumber") == false)
			{
				objectToUpdateTo.SerialNumber = objectToUpdateFrom.SerialNumber;
			}
			if(objectToUpdateFrom.IsNull("OriginalId") == false)
			{
				objectToUpdateTo.OriginalId = objectToUpdateFrom.OriginalId;
			}
			if(objectToUpdateFrom.IsNull("Model") == false)
			{
				objectToUpdateTo.Model = objectToUpdateFrom.Model;
			}
			if(objectToUpdateFrom.IsNull("Manufacturer") == false)
			{
				objectToUpdateTo.Manufacturer = objectToUpdateFrom.Manufacturer;
			}
		}
		
		/// <summary>
		/// Merges SurveyApplication properties, overwriting only those that IsNull reports as set
		/// on the source.
		/// </summary>
		public static void UpdateFromTo(SurveyApplication objectToUpdateFrom, SurveyApplication objectToUpdateTo)
		{
			if(objectToUpdateFrom.IsNull("VersionInfo") == false)
			{
				objectToUpdateTo.VersionInfo = objectToUpdateFrom.VersionInfo;
			}
			if(objectToUpdateFrom.IsNull("TimeStamp") == false)
			{
				objectToUpdateTo.TimeStamp = objectToUpdateFrom.TimeStamp;
			}
			if(objectToUpdateFrom.IsNull("Name") == false)
			{
				objectToUpdateTo.Name = objectToUpdateFrom.Name;
			}
			if(objectToUpdateFrom.IsNull("ManufacturerUrl") == false)
			{
				objectToUpdateTo.ManufacturerUrl = objectToUpdateFrom.ManufacturerUrl;
			}
			if(objectToUpdateFrom.IsNull("Manufacturer") == false)
			{
				objectToUpdateTo.Manufacturer = objectToUpdateFrom.Manufacturer;
			}
			if(objectToUpdateFrom.IsNull("Description") == false)
			{
				objectToUpdateTo.Description = objectToUpdateFrom.Description;
			}
		}
		
		/// <summary>
		/// Merges a field note, copying its single Note property only when it is set on the source.
		/// </summary>
		public static void UpdateFromTo(SurveyFieldNote objectToUpdateFrom, SurveyFieldNote objectToUpdateTo)
		{
			if(objectToUpdateFrom.IsNull("Note") == false)
			{
				objectToUpdateTo.Note = objectToUpdateFrom.Note;
			}
		}
		
		/// <summary>
		/// Merges GPS antenna details using the same IsNull-guarded copy. Position members such as
		/// Latitude, Longitude and Altitude are each copied on their own.
		/// </summary>
		public static void UpdateFromTo(SurveyGPSAntennaDetails objectToUpdateFrom, SurveyGPSAntennaDetails objectToUpdateTo)
		{
			if(objectToUpdateFrom.IsNull("SerialNumber") == false)
			{
				objectToUpdateTo.SerialNumber = objectToUpdateFrom.SerialNumber;
			}
			if(objectToUpdateFrom.IsNull("OrthometricHeight") == false)
			{
				objectToUpdateTo.OrthometricHeight = objectToUpdateFrom.OrthometricHeight;
			}
			if(objectToUpdateFrom.IsNull("OriginalId") == false)
			{
				objectToUpdateTo.OriginalId = objectToUpdateFrom.OriginalId;
			}
			if(objectToUpdateFrom.IsNull("Model") == false)
			{
				objectToUpdateTo.Model = objectToUpdateFrom.Model;
			}
			if(objectToUpdateFrom.IsNull("Manufacturer") == false)
			{
				objectToUpdateTo.Manufacturer = objectToUpdateFrom.Manufacturer;
			}
			if(objectToUpdateFrom.IsNull("Longitude") == false)
			{
				objectToUpdateTo.Longitude = objectToUpdateFrom.Longitude;
			}
			if(objectToUpdateFrom.IsNull("Latitude") == false)
			{
				objectToUpdateTo.Latitude = objectToUpdateFrom.Latitude;
			}
			// The string EllipsiodalHeight matches the property name exactly as it is spelled and
			// has to stay in step with it.
			if(objectToUpdateFrom.IsNull("EllipsiodalHeight") == false)
			{
				objectToUpdateTo.EllipsiodalHeight = objectToUpdateFrom.EllipsiodalHeight;
			}
			if(objectToUpdateFrom.IsNull("Altitude") == false)
			{
				objectToUpdateTo.Altitude = objectToUpdateFrom.Altitude;
			}
		}
		
		/// <summary>
		/// Merges SurveyProject properties. ReadOnly and CRC are copied like the other fields, with
		/// no special handling.
		/// </summary>
		public static void UpdateFromTo(SurveyProject objectToUpdateFrom, SurveyProject objectToUpdateTo)
		{
			if(objectToUpdateFrom.IsNull("VersionInfo") == false)
			{
				objectToUpdateTo.VersionInfo = objectToUpdateFrom.VersionInfo;
			}
			if(objectToUpdateFrom.IsNull("TimeStamp") == false)
			{
				objectToUpdateTo.TimeStamp = objectToUpdateFrom.TimeStamp;
			}
			if(objectToUpdateFrom.IsNull("State") == false)
			{
				objectToUpdateTo.State = objectToUpdateFrom.State;
			}
			if(objectToUpdateFrom.IsNull("ReadOnly") == false)
			{
				objectToUpdateTo.ReadOnly = objectToUpdateFrom.ReadOnly;
			}
			if(objectToUpdateFrom.IsNull("Name") == false)
			{
				objectToUpdateTo.Name = objectToUpdateFrom.Name;
			}
			if(objectToUpdateFrom.IsNull("Language") == false)
			{
				objectToUpdateTo.Language = objectToUpdateFrom.Language;
			}
			if(objectToUpdateFrom.IsNull("LandXmlId") == false)
			{
				objectToUpdateTo.LandXmlId = objectToUpdateFrom.LandXmlId;
			}
			if(objectToUpdateFrom.IsNull("FileName") == false)
			{
				objectToUpdateTo.FileName = objectToUpdateFrom.FileName;
			}
			if(objectToUpdateFrom.IsNull("Description") == false)
			{
				objectToUpdateTo.Description = objectToUpdateFrom.Description;
			}
			if(objectToUpdateFrom.IsNull("CRC") == false)
			{
				objectToUpdateTo.CRC = objectToUpdateFrom.CRC;
			}
		}
		
		/// <summary>
		/// Merges SurveyPoint properties one by one under IsNull guards, covering position,
		/// identity, order and error members.
		/// </summary>
		public static void UpdateFromTo(SurveyPoint objectToUpdateFrom, SurveyPoint objectToUpdateTo)
		{
			if(objectToUpdateFrom.IsNull("Latitude") == false)
			{
				objectToUpdateTo.Latitude = objectToUpdateFrom.Latitude;
			}
			if(objectToUpdateFrom.IsNull("Longitude") == false)
			{
				objectToUpdateTo.Longitude = objectToUpdateFrom.Longitude;
			}
			if(objectToUpdateFrom.IsNull("ZoneNumber") == false)
			{
				objectToUpdateTo.ZoneNumber = objectToUpdateFrom.ZoneNumber;
			}
			if(objectToUpdateFrom.IsNull("TimeStamp") == false)
			{
				objectToUpdateTo.TimeStamp = objectToUpdateFrom.TimeStamp;
			}
			if(objectToUpdateFrom.IsNull("SurveyVerticalOrder") == false)
			{
				objectToUpdateTo.SurveyVerticalOrder = objectToUpdateFrom.SurveyVerticalOrder;
			}
			if(objectToUpdateFrom.IsNull("SurveyPointType") == false)
			{
				objectToUpdateTo.SurveyPointType = objectToUpdateFrom.SurveyPointType;
			}
			if(objectToUpdateFrom.IsNull("SurveyOrder") == false)
			{
				objectToUpdateTo.SurveyOrder = objectToUpdateFrom.SurveyOrder;
			}
			if(objectToUpdateFrom.IsNull("SurveyHorizontalOrder") == false)
			{
				objectToUpdateTo.SurveyHorizontalOrder = objectToUpdateFrom.SurveyHorizontalOrder;
			}
			if(objectToUpdateFrom.IsNull("State") == false)
			{
				objectToUpdateTo.State = objectToUpdateFrom.State;
			}
			if(objectToUpdateFrom.IsNull("RoleType") == false)
			{
				objectToUpdateTo.RoleType = objectToUpdateFrom.RoleType;
			}
			if(objectToUpdateFrom.IsNull("PositionalUncertainity") == false)
			{
				objectToUpdateTo.PositionalUncertainity = objectToUpdateFrom.PositionalUncertainity;
			}
			if(objectToUpdateFrom.IsNull("OriginalObjectId") == false)
			{
				objectToUpdateTo.OriginalObjectId = objectToUpdateFrom.OriginalObjectId;
			}
			if(objectToUpdateFrom.IsNull("NorthingStdError") == false)
			{
				objectToUpdateTo.NorthingStdError = objectToUpdateFrom.NorthingStdError;
			}
			if(objectToUpdateFrom.IsNull("Name") == false)
			{
				objectToUpdateTo.Name = objectToUpdateFrom.Name;
			}
			if(objectToUpdateFrom.IsNull("LocalUncertainity") == false)
			{
				objectToUpdateTo.LocalUncertainity = objectToUpdateFrom.LocalUncertainity;
			}
			// X, Y and Z are guarded separately. A source with only Z set updates the target's Z
			// and keeps its X and Y.
			if(objectToUpdateFrom.IsNull("X") == false)
			{
				objectToUpdateTo.X = objectToUpdateFrom.X;
			}
			if(objectToUpdateFrom.IsNull("Y") == false)
			{
				objectToUpdateTo.Y = objectToUpdateFrom.Y;
			}
			if(objectToUpdateFrom.IsNull("Z") == false)
			{
				objectToUpdateTo.Z = objectToUpdateFrom.Z;
			}
			// Standard-error members (elevation, easting and northing) are copied independently of
			// the coordinates they qualify.
			if(objectToUpdateFrom.IsNull("ElevationStdError") == false)
			{
				objectToUpdateTo.ElevationStdError = objectToUpdateFrom.ElevationStdError;
			}
			if(objectToUpdateFrom.IsNull("EastingStdError") == false)
			{
				objectToUpdateTo.EastingStdError = objectToUpdateFrom.EastingStdError;
			}
			if(objectToUpdateFrom.IsNull("DeterminedTimeStamp") == false)
			{
				objectToUpdateTo.DeterminedTimeStamp = objectToUpdateFrom.DeterminedTimeStamp;
			}
			if(objectToUpdateFrom.IsNull("Description") == false)
			{
				objectToUpdateTo.Description = objectToUpdateFrom.Description;
			}
			if(objectToUpdateFrom.IsNull("DTMAttribute") == false)
			{
				objectToUpdateTo.DTMAttribute = objectToUpdateFrom.DTMAttribute;
			}
			if(objectToUpdateFrom.IsNull("Code") == false)
			{
				objectToUpdateTo.Code = objectToUpdateFrom.Code;
			}
		}
		
		/// <summary>
		/// Merges SurveyPointGroup properties, copying each only when IsNull reports it set on the
		/// source.
		/// </summary>
		public static void UpdateFromTo(SurveyPointGroup objectToUpdateFrom, SurveyPointGroup objectToUpdateTo)
		{
			if(objectToUpdateFrom.IsNull("ZoneNumber") == false)
			{
				objectToUpdateTo.ZoneNumber = objectToUpdateFrom.ZoneNumber;
			}
			if(objectToUpdateFrom.IsNull("State") == false)
			{
				objectToUpdateTo.State = objectToUpdateFrom.State;
			}
			if(objectToUpdateFrom.IsNull("Name") == false)
			{
				objectToUpdateTo.Name = objectToUpdateFrom.Name;
			}
			if(objectToUpdateFrom.IsNull("Description") == false)
			{
				objectToUpdateTo.Description = objectToUpdateFrom.Description;
			}
			if(objectToUpdateFrom.IsNull("DTMAttribute") == false)
			{
				objectToUpdateTo.DTMAttribute = objectToUpdateFrom.DTMAttribute;
			}
			if(objectToUpdateFrom.IsNull("Code") == false)
			{
				objectToUpdateTo.Code = objectToUpdateFrom.Code;
			}
		}
		
		/// <summary>
		/// Merges SurveyCoordinateSystem properties of the same type, so no names change here. Each
		/// of the eighteen members is copied only when IsNull reports it set.
		/// </summary>
		public static void UpdateFromTo(SurveyCoordinateSystem objectToUpdateFrom, SurveyCoordinateSystem objectToUpdateTo)
		{
			if(objectToUpdateFrom.IsNull("VerticalDatum") == false)
			{
				objectToUpdateTo.VerticalDatum = objectToUpdateFrom.VerticalDatum;
			}
			if(objectToUpdateFrom.IsNull("VerticalCoordSysName") == false)
			{
				objectToUpdateTo.VerticalCoordSysName = objectToUpdateFrom.VerticalCoordSysName;
			}
			if(objectToUpdateFrom.IsNull("ProjectedCoordSysName") == false)
			{
				objectToUpdateTo.ProjectedCoordSysName = objectToUpdateFrom.ProjectedCoordSysName;
			}
			if(objectToUpdateFrom.IsNull("OgcWktCode") == false)
			{
				objectToUpdateTo.OgcWktCode = objectToUpdateFrom.OgcWktCode;
			}
			if(objectToUpdateFrom.IsNull("Name") == false)
			{
				objectToUpdateTo.Name = objectToUpdateFrom.Name;
			}
			if(objectToUpdateFrom.IsNull("LocalCoordSysName") == false)
			{
				objectToUpdateTo.LocalCoordSysName = objectToUpdateFrom.LocalCoordSysName;
			}
			if(objectToUpdateFrom.IsNull("HorizontalDatum") == false)
			{
				objectToUpdateTo.HorizontalDatum = objectToUpdateFrom.HorizontalDatum;
			}
			if(objectToUpdateFrom.IsNull("HorizontalCoordSysName") == false)
			{
				objectToUpdateTo.HorizontalCoordSysName = objectToUpdateFrom.HorizontalCoordSysName;
			}
			if(objectToUpdateFrom.IsNull("GeographicCoordSysName") == false)
			{
				objectToUpdateTo.GeographicCoordSysName = objectToUpdateFrom.GeographicCoordSysName;
			}
			if(objectToUpdateFrom.IsNull("GeocentricCoordSysName") == false)
			{
				objectToUpdateTo.GeocentricCoordSysName = objectToUpdateFrom.GeocentricCoordSysName;
			}
			if(objectToUpdateFrom.IsNull("FittedCoordSysName") == false)
			{
				objectToUpdateTo.FittedCoordSysName = objectToUpdateFrom.FittedCoordSysName;
			}
			if(objectToUpdateFrom.IsNull("FileLocation") == false)
			{
				objectToUpdateTo.FileLocation = objectToUpdateFrom.FileLocation;
			}
			if(objectToUpdateFrom.IsNull("EpsgCode") == false)
			{
				objectToUpdateTo.EpsgCode = objectToUpdateFrom.EpsgCode;
			}
			if(objectToUpdateFrom.IsNull("EllipsoidName") == false)
			{
				objectToUpdateTo.EllipsoidName = objectToUpdateFrom.EllipsoidName;
			}
			if(objectToUpdateFrom.IsNull("Description") == false)
			{
				objectToUpdateTo.Description = objectToUpdateFrom.Description;
			}
			if(objectToUpdateFrom.IsNull("Datum") == false)
			{
				objectToUpdateTo.Datum = objectToUpdateFrom.Datum;
			}
			if(objectToUpdateFrom.IsNull("CompoundCoordSysName") == false)
			{
				objectToUpdateTo.CompoundCoordSysName = objectToUpdateFrom.CompoundCoordSysName;
			}
			// RotationAngle is copied last. Its value is assigned directly, with no unit
			// conversion.
			if(objectToUpdateFrom.IsNull("RotationAngle") == false)
			{
				objectToUpdateTo.RotationAngle = objectToUpdateFrom.RotationAngle;
			}
		}
	}
}
