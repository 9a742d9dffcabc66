/*
 * Copies survey instrument details and unit-of-measure settings between XML document objects and
 * the survey IO objects, one UpdateFromTo overload per direction and XML variant. Reading from
 * XML, a member is copied only when it is present, either because its companion Specified flag is
 * true or because the reference is not null. Writing to XML, a member is copied only when the IO
 * object's IsNull check for that property name is false, and the matching Specified flag is then
 * raised. Unit members are moved through UnivTypeConverter.ConvertToType, turning enum values into
 * strings on the way in and strings back into enum values on the way out. A null conversion result
 * leaves the target member unchanged, so each call merges into the target rather than replacing
 * it.
 */
#region using

using Autodesk.Gis.Map.Survey.ImportExport;

using API = Autodesk.Gis.Map.Survey;
using IMPORTEXPORT = Autodesk.Gis.Map.Survey.ImportExport;
using SHAREDMODELS = Autodesk.Gis.Map.Survey.ImportExport.SharedModels;
using XML12 = Autodesk.Gis.Map.Survey.ImportExport.LandXML12;
using XML11 = Autodesk.Gis.Map.Survey.ImportExport.LandXML11;
using XML10 = Autodesk.Gis.Map.Survey.ImportExport.LandXML10;
using I = Autodesk.Gis.Map.Survey.ImportExport;
using LXMLIO = Autodesk.Gis.Map.Survey.ImportExport.LandXmlSubIo;
#endregion

namespace Autodesk.Gis.Map.Survey.Extension
{
    public abstract partial class LandXmlUpdater
    {
        /// <summary>
        /// Fills the IO instrument record from an XML12 instrument element. It only overwrites;
        /// members absent from the XML keep whatever the IO object already held, so calling this on
        /// a reused IO object merges two sources.
        /// </summary>
        public static void UpdateFromTo(XML12.InstrumentDetails x, SurveyInstrumentDetailsIo s)
        {
            // Value-type members carry a companion Specified flag; without this guard an absent
            // element would still hold its type's default value and would overwrite a real value
            // in s.
            if (x.carrierWavelengthSpecified) s.CarrierWavelength = x.carrierWavelength;
            if (x.edmAccuracyConstantSpecified) s.EdmAccuracyConstant = x.edmAccuracyConstant;
            if (x.edmAccuracyppmSpecified) s.EdmAccuracyPPM = x.edmAccuracyppm;
            if (x.edmVertOffsetSpecified) s.EdmVerticalOffset = x.edmVertOffset;
            if (x.horizAnglePrecisionSpecified) s.HorizontalAnglePrecision = x.horizAnglePrecision;
            if (x.horizCollimationSpecified) s.HorizontalCollimation = x.horizCollimation;
            // String members have no Specified flag, so a null reference is what marks them absent
            // here.
            if (x.manufacturer != null) s.Manufacturer = x.manufacturer;
            if (x.model != null) s.Model = x.model;
            if (x.refractiveIndexSpecified) s.RefractiveIndex = x.refractiveIndex;
            if (x.stadiaFactorSpecified) s.StadiaFactor = x.stadiaFactor;
            if (x.zenithAnglePrecisionSpecified) s.ZenithAnglePrecision = x.zenithAnglePrecision;
            if (x.vertCollimationSpecified) s.VerticalCollimation = x.vertCollimation;
            // The XML id lands in OriginalId rather than in any identity of s, which keeps the
            // source document's identifier separate from the IO object itself.
            if (x.id != null) s.OriginalId = x.id;
            if (x.serialNumber != null) s.SerialNumber = x.serialNumber;


            return;
        }


        /// <summary>
        /// Reverse of the overload above: writes the IO instrument record into an XML12 instrument
        /// element. Only members that s reports as non-null are written; others in x are left as
        /// they were.
        /// </summary>
        public static void UpdateFromTo(SurveyInstrumentDetailsIo s, XML12.InstrumentDetails x)
        {
            // Each line sets the value and then raises its Specified flag, so the member will
            // count as present. No line clears a flag, so a member already present in x stays
            // present when s has no value for it.
            if (!s.IsNull("CarrierWavelength")) { x.carrierWavelength = s.CarrierWavelength; x.carrierWavelengthSpecified = true; }
            if (!s.IsNull("EdmAccuracyConstant")) { x.edmAccuracyConstant = s.EdmAccuracyConstant; x.edmAccuracyConstantSpecified = true; }
            if (!s.IsNull("EdmAccuracyPPM")) { x.edmAccuracyppm = s.EdmAccuracyPPM; x.edmAccuracyppmSpecified = true; }
            if (!s.IsNull("EdmVerticalOffset")) { x.edmVertOffset = s.EdmVerticalOffset; x.edmVertOffsetSpecified = true; }
            if (!s.IsNull("HorizontalAnglePrecision")) { x.horizAnglePrecision = s.HorizontalAnglePrecision; x.horizAnglePrecisionSpecified = true; }
            if (!s.IsNull("HorizontalCollimation")) { x.horizCollimation = s.HorizontalCollimation; x.horizCollimationSpecified = true; }
            // Manufacturer, Model, OriginalId and SerialNumber map to XML strings without a
            // Specified flag, so only the value is assigned.
            if (!s.IsNull("Manufacturer")) x.manufacturer = s.Manufacturer;
            if (!s.IsNull("Model")) x.model = s.Model;
            if (!s.IsNull("RefractiveIndex")) { x.refractiveIndex = s.RefractiveIndex; x.refractiveIndexSpecified = true; }
            if (!s.IsNull("StadiaFactor")) { x.stadiaFactor = s.StadiaFactor; x.stadiaFactorSpecified = true; }
            if (!s.IsNull("ZenithAnglePrecision")) { x.zenithAnglePrecision = s.ZenithAnglePrecision; x.zenithAnglePrecisionSpecified = true; }
            if (!s.IsNull("VerticalCollimation")) { x.vertCollimation = s.VerticalCollimation; x.vertCollimationSpecified = true; }
            if (!s.IsNull("OriginalId")) x.id = s.OriginalId;
            if (!s.IsNull("SerialNumber")) x.serialNumber = s.SerialNumber;
            return;
        }

        /// <summary>
        /// Reads an XML10 unit block into the IO units record, converting each enum member to its
        /// string form. Members with no Specified flag are converted on every call; those with a
        /// flag are converted only when it is set.
        /// </summary>
        public static void UpdateFromTo(XML10.Metric x, SurveyUnitsIo s)
        {
            // One scratch variable is shared by every conversion below; it is reset to null before
            // each member so each step begins from the same state.
            object o;

            o = null;
            // A null conversion result skips the assignment, leaving s.AngularUnit at its previous
            // value instead of writing null.
            o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.angularUnit);
            if (o != null) s.AngularUnit = (string)o;

            o = null;
            o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.areaUnit);
            if (o != null) s.AreaUnit = (string)o;

            o = null;
            // Optional unit: when diameterUnitSpecified is false, s.DiameterUnit keeps its prior
            // value even though x.diameterUnit still holds some enum value. For example, if an
            // earlier call set the diameter unit and this x leaves the flag false, that earlier
            // unit survives.
            if (x.diameterUnitSpecified)
            {
                o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.diameterUnit);
                if (o != null) s.DiameterUnit = (string)o;
            }

            o = null;
            o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.directionUnit);
            if (o != null) s.DirectionUnit = (string)o;

            o = null;
            // Flow, height, velocity and width below follow the same optional-unit rule as
            // diameter.
            if (x.flowUnitSpecified)
            {
                o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.flowUnit);
                if (o != null) s.FlowUnit = (string)o;
            }


            o = null;
            if (x.heightUnitSpecified)
            {
                o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.heightUnit);
                if (o != null) s.HeightUnit = (string)o;
            }


            o = null;
            // Linear, pressure, temperature and volume have no Specified flag here, so they are
            // converted unconditionally, like angular and area.
            o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.linearUnit);
            if (o != null) s.LinearUnit = (string)o;

            o = null;
            o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.pressureUnit);
            if (o != null) s.PressureUnit = (string)o;

            o = null;
            o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.temperatureUnit);
            if (o != null) s.TemperatureUnit = (string)o;

            o = null;
            if (x.velocityUnitSpecified)
            {
                o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.velocityUnit);
                if (o != null) s.VelocityUnit = (string)o;
            }

            o = null;
            o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.volumeUnit);
            if (o != null) s.VolumeUnit = (string)o;

            o = null;
            if (x.widthUnitSpecified)
            {
                o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.widthUnit);
                if (o != null) s.WidthUnit = (string)o;
            }

            return;
        }


        /// <summary>
        /// Writes the IO units record into an XML10 unit block, converting each string back to the
        /// member's enum type. Assignment needs both a non-null IO value and a non-null conversion
        /// result.
        /// </summary>
        public static void UpdateFromTo(SurveyUnitsIo s, XML10.Metric x)
        {
            object o;

            // Angular and direction units both convert to angularType, so the same set of string
            // values is valid for both.
            if (!s.IsNull("AngularUnit")) { o = null; o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(XML10.angularType), s.AngularUnit); if (o != null) x.angularUnit = (XML10.angularType)o; }
            if (!s.IsNull("AreaUnit")) { o = null; o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(XML10.metArea), s.AreaUnit); if (o != null) x.areaUnit = (XML10.metArea)o; }
            // The Specified flag is raised only inside the successful-conversion branch, so a
            // string that converts to null leaves both the value and the flag in x untouched.
            if (!s.IsNull("DiameterUnit")) { o = null; o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(XML10.metDiameter), s.DiameterUnit); if (o != null) { x.diameterUnit = (XML10.metDiameter)o; x.diameterUnitSpecified = true; } }
            if (!s.IsNull("DirectionUnit")) { o = null; o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(XML10.angularType), s.DirectionUnit); if (o != null) x.directionUnit = (XML10.angularType)o; }
            if (!s.IsNull("FlowUnit")) { o = null; o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(XML10.metFlow), s.FlowUnit); if (o != null) { x.flowUnit = (XML10.metFlow)o; x.flowUnitSpecified = true; } }
            if (!s.IsNull("HeightUnit")) { o = null; o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(XML10.metHeight), s.HeightUnit); if (o != null) { x.heightUnit = (XML10.metHeight)o; x.heightUnitSpecified = true; } }
            if (!s.IsNull("LinearUnit")) { o = null; o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(XML10.metLinear), s.LinearUnit); if (o != null) x.linearUnit = (XML10.metLinear)o; }
            if (!s.IsNull("PressureUnit")) { o = null; o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(XML10.metPressure), s.PressureUnit); if (o != null) x.pressureUnit = (XML10.metPressure)o; }
            if (!s.IsNull("TemperatureUnit")) { o = null; o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(XML10.metTemperature), s.TemperatureUnit); if (o != null) x.temperatureUnit = (XML10.metTemperature)o; }
            if (!s.IsNull("VelocityUnit")) { o = null; o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(XML10.metVelocity), s.VelocityUnit); if (o != null) { x.velocityUnit = (XML10.metVelocity)o; x.velocityUnitSpecified = true; } }
            if (!s.IsNull("VolumeUnit")) { o = null; o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(XML10.metVolume), s.VolumeUnit); if (o != null) x.volumeUnit = (XML10.metVolume)o; }
            if (!s.IsNull("WidthUnit")) { o = null; o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(XML10.metWidth), s.WidthUnit); if (o != null) { x.widthUnit = (XML10.metWidth)o; x.widthUnitSpecified = true; } }

            return;
        }

        /// <summary>
        /// Same reading pattern as the XML10 overload, with two extra always-converted members,
        /// elevation and latitude/longitude angle units, which the IO record also holds.
        /// </summary>
        public static void UpdateFromTo(XML11.Metric x, SurveyUnitsIo s)
        {
            object o;

            o = null;
            o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.angularUnit);
            if (o != null) s.AngularUnit = (string)o;

            o = null;
            o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.areaUnit);
            if (o != null) s.AreaUnit = (string)o;

            o = null;
            if (x.diameterUnitSpecified)
            {
                o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.diameterUnit);
                if (o != null) s.DiameterUnit = (string)o;
            }

            o = null;
            o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.directionUnit);
            if (o != null) s.DirectionUnit = (string)o;

            o = null;
            // Elevation unit has no Specified flag, so its value is converted on every call.
            o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.elevationUnit);
            if (o != null) s.ElevationUnit = (string)o;

            o = null;
            if (x.flowUnitSpecified)
            {
                o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.flowUnit);
                if (o != null) s.FlowUnit = (string)o;
            }


            o = null;
            if (x.heightUnitSpecified)
            {
                o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.heightUnit);
                if (o != null) s.HeightUnit = (string)o;
            }

            o = null;
            // Latitude/longitude angular unit is converted unconditionally as well and stored
            // separately from AngularUnit.
            o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.latLongAngularUnit);
            if (o != null) s.LatLongAngularUnit = (string)o;

            o = null;
            o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.linearUnit);
            if (o != null) s.LinearUnit = (string)o;

            o = null;
            o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.pressureUnit);
            if (o != null) s.PressureUnit = (string)o;

            o = null;
            o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.temperatureUnit);
            if (o != null) s.TemperatureUnit = (string)o;

            o = null;
            if (x.velocityUnitSpecified)
            {
                o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.velocityUnit);
                if (o != null) s.VelocityUnit = (string)o;
            }

            o = null;
            o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.volumeUnit);
            if (o != null) s.VolumeUnit = (string)o;

            o = null;
            if (x.widthUnitSpecified)
            {
                o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.widthUnit);
                if (o != null) s.WidthUnit = (string)o;
            }

            return;
        }

        /// <summary>
        /// XML11 counterpart of the XML10 writer, adding ElevationUnit and LatLongAngularUnit. Each
        /// line checks IsNull with the name of the property it reads, then converts, then assigns
        /// only on a non-null result.
        /// </summary>
        public static void UpdateFromTo(SurveyUnitsIo s, XML11.Metric x)
        {
            object o;

            if (!s.IsNull("AngularUnit")) { o = null; o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(XML11.angularType), s.AngularUnit); if (o != null) x.angularUnit = (XML11.angularType)o; }
            if (!s.IsNull("AreaUnit")) { o = null; o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(XML11.metArea), s.AreaUnit); if (o != null) x.areaUnit = (XML11.metArea)o; }
            if (!s.IsNull("DiameterUnit")) { o = null; o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(XML11.metDiameter), s.DiameterUnit); if (o != null) { x.diameterUnit = (XML11.metDiameter)o; x.diameterUnitSpecified = true; } }
            if (!s.IsNull("DirectionUnit")) { o = null; o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(XML11.angularType), s.DirectionUnit); if (o != null) x.directionUnit = (XML11.angularType)o; }
            // elevationType has no Specified flag, so a successful conversion just replaces the
            // value.
            if (!s.IsNull("ElevationUnit")) { o = null; o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(XML11.elevationType), s.ElevationUnit); if (o != null) x.elevationUnit = (XML11.elevationType)o; }
            if (!s.IsNull("FlowUnit")) { o = null; o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(XML11.metFlow), s.FlowUnit); if (o != null) { x.flowUnit = (XML11.metFlow)o; x.flowUnitSpecified = true; } }
            if (!s.IsNull("HeightUnit")) { o = null; o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(XML11.metHeight), s.HeightUnit); if (o != null) { x.heightUnit = (XML11.metHeight)o; x.heightUnitSpecified = true; } }
            // LatLongAngularUnit converts to its own latLongAngularType rather than angularType,
            // so its accepted strings follow that enum.
            if (!s.IsNull("LatLongAngularUnit")) { o = null; o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(XML11.latLongAngularType), s.LatLongAngularUnit); if (o != null) x.latLongAngularUnit = (XML11.latLongAngularType)o; }
            if (!s.IsNull("LinearUnit")) { o = null; o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(XML11.metLinear), s.LinearUnit); if (o != null) x.linearUnit = (XML11.metLinear)o; }
            if (!s.IsNull("PressureUnit")) { o = null; o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(XML11.metPressure), s.PressureUnit); if (o != null) x.pressureUnit = (XML11.metPressure)o; }
            if (!s.IsNull("TemperatureUnit")) { o = null; o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(XML11.metTemperature), s.TemperatureUnit); if (o != null) x.temperatureUnit = (XML11.metTemperature)o; }
            // Velocity and width, like diameter, flow and height, raise their Specified flags only
            // after a successful conversion.
            if (!s.IsNull("VelocityUnit")) { o = null; o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(XML11.metVelocity), s.VelocityUnit); if (o != null) { x.velocityUnit = (XML11.metVelocity)o; x.velocityUnitSpecified = true; } }
            if (!s.IsNull("VolumeUnit")) { o = null; o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(XML11.metVolume), s.VolumeUnit); if (o != null) x.volumeUnit = (XML11.metVolume)o; }
            if (!s.IsNull("WidthUnit")) { o = null; o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(XML11.metWidth), s.WidthUnit); if (o != null) { x.widthUnit = (XML11.metWidth)o; x.widthUnitSpecified = true; } }


            return;
        }


        /// <summary>
        /// Reads an XML12 unit block into the IO units record using the same members and presence
        /// rules as the XML11 reader: flagged units only when their flag is set, the rest on every
        /// call.
        /// </summary>
        public static void UpdateFromTo(XML12.Metric x, SurveyUnitsIo s)
        {
            object o;

            o = null;
            o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.angularUnit);
            if (o != null) s.AngularUnit = (string)o;


            o = null;
            o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.areaUnit);
            if (o != null) s.AreaUnit = (string)o;

            o = null;
            // Diameter is optional in this variant too; a false flag leaves s.DiameterUnit
            // unchanged.
            if (x.diameterUnitSpecified)
            {
                o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.diameterUnit);
                if (o != null) s.DiameterUnit = (string)o;
            }

            o = null;
            o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.directionUnit);
            if (o != null) s.DirectionUnit = (string)o;


            o = null;
            // Elevation and latitude/longitude units are converted unconditionally, as in the
            // XML11 reader.
            o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.elevationUnit);
            if (o != null) s.ElevationUnit = (string)o;

            o = null;
            if (x.flowUnitSpecified)
            {
                o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.flowUnit);
                if (o != null) s.FlowUnit = (string)o;
            }

            o = null;
            if (x.heightUnitSpecified)
            {
                o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.heightUnit);
                if (o != null) s.HeightUnit = (string)o;
            }


            o = null;
            o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.latLongAngularUnit);
            if (o != null) s.LatLongAngularUnit = (string)o;


            o = null;
            o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.linearUnit);
            if (o != null) s.LinearUnit = (string)o;

            o = null;
            o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.pressureUnit);
            if (o != null) s.PressureUnit = (string)o;

            o = null;
            o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.temperatureUnit);
            if (o != null) s.TemperatureUnit = (string)o;

            o = null;
            // Velocity and width are read only when their flags are set, so an absent element
            // never clears an existing IO value.
            if (x.velocityUnitSpecified)
            {
                o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.velocityUnit);
                if (o != null) s.VelocityUnit = (string)o;
            }

            o = null;
            o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.volumeUnit);
            if (o != null) s.VolumeUnit = (string)o;

            o = null;
            if (x.widthUnitSpecified)
            {
                o = IMPORTEXPORT.Utils.UnivTypeConverter.ConvertToType(typeof(string), x.widthUnit);
                if (o != null) s.WidthUnit = (string)o;
            }

            // By the time this returns, s holds every unit this block supplied, and every other
            // unit keeps its earlier value.
            return;
        }

    }
}
