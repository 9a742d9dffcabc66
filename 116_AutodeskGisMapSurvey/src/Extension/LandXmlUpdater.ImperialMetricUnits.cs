/*
 * Copies unit-of-measure settings between the survey's SurveyUnitsIo object and the unit classes
 * of the LandXML schemas. It handles LandXML 1.0 and 1.1 Imperial in both directions, and LandXML
 * 1.2 Metric only from SurveyUnitsIo. Every unit goes through UnivTypeConverter.ConvertToType:
 * into the schema's enum type when writing LandXML, and into string when reading it back. A unit
 * is assigned only when the conversion result is non-null. When writing LandXML, units that
 * from.IsNull reports by name are skipped, and units whose schema field has a companion Specified
 * flag get that flag set with the value. No state is kept between calls; each method only changes
 * the target it is given.
 */
using Autodesk.Gis.Map.Survey.ImportExport;
using Autodesk.Gis.Map.Survey.ImportExport.Utils;
using LandXML10 = Autodesk.Gis.Map.Survey.ImportExport.LandXML10;
using LandXML11 = Autodesk.Gis.Map.Survey.ImportExport.LandXML11;
using LandXML12 = Autodesk.Gis.Map.Survey.ImportExport.LandXML12;

namespace Autodesk.Gis.Map.Survey.Extension
{
  public abstract partial class LandXmlUpdater
  {
    #region LandXML
    #region To ElementsIo

    #endregion

    #region From ElementsIo
    #region LandXML_1_0

    /// <summary>
    /// Writes each available unit of a SurveyUnitsIo into a LandXML 1.0 Imperial object. Units that
    /// IsNull reports, or whose conversion returns null, are skipped, and the target keeps whatever
    /// it held for them. For example, if AreaUnit is reported null but LinearUnit has a value, only
    /// linearUnit is written and areaUnit is untouched.
    /// </summary>
    public static void UpdateFromTo(Autodesk.Gis.Map.Survey.ImportExport.SurveyUnitsIo from,
                                    Autodesk.Gis.Map.Survey.ImportExport.LandXML10.Imperial to)
    {
      // obj is shared by every block below. Each block assigns it right before testing it, so a
      // result from one unit is never seen by the next.
      object obj = null;
      // The string passed to IsNull names the same SurveyUnitsIo property that is read inside the
      // block.
      if (!from.IsNull("AngularUnit"))
      {
        // AngularUnit and DirectionUnit both convert into LandXML10.angularType, so both accept
        // the same set of values.
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML10.angularType), from.AngularUnit);
        if (obj != null)
          to.angularUnit = (LandXML10.angularType)obj;
      }

      if (!from.IsNull("AreaUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML10.impArea), from.AreaUnit);
        if (obj != null)
          to.areaUnit = (LandXML10.impArea)obj;
      }

      // Diameter is the first of the units whose schema field has a companion Specified flag;
      // flow, height, velocity and width follow the same pattern.
      if (!from.IsNull("DiameterUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML10.impDiameter), from.DiameterUnit);
        if (obj != null)
        {
          to.diameterUnit = (LandXML10.impDiameter)obj;
          // The flag is set only after a successful conversion. It is never set back to false
          // here, so a flag that was already true on the target stays true even when this unit is
          // skipped.
          to.diameterUnitSpecified = true;
        }
      }

      if (!from.IsNull("DirectionUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML10.angularType), from.DirectionUnit);
        if (obj != null)
          to.directionUnit = (LandXML10.angularType)obj;
      }

      if (!from.IsNull("FlowUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML10.impFlow), from.FlowUnit);
        if (obj != null)
        {
          to.flowUnit = (LandXML10.impFlow)obj;
          // Same pairing as diameter: the flow value and flowUnitSpecified are set together, and
          // only when the conversion succeeds.
          to.flowUnitSpecified = true;
        }
      }

      if (!from.IsNull("HeightUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML10.impHeight), from.HeightUnit);
        if (obj != null)
        {
          to.heightUnit = (LandXML10.impHeight)obj;
          // heightUnitSpecified marks the height value as given. Skipping the unit leaves the flag
          // as it was.
          to.heightUnitSpecified = true;
        }
      }

      if (!from.IsNull("LinearUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML10.impLinear), from.LinearUnit);
        // linearUnit has no Specified flag, so the assignment alone is the whole update.
        if (obj != null)
          to.linearUnit = (LandXML10.impLinear)obj;
      }

      if (!from.IsNull("PressureUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML10.impPressure), from.PressureUnit);
        if (obj != null)
          to.pressureUnit = (LandXML10.impPressure)obj;
      }

      if (!from.IsNull("TemperatureUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML10.impTemperature), from.TemperatureUnit);
        if (obj != null)
          to.temperatureUnit = (LandXML10.impTemperature)obj;
      }

      if (!from.IsNull("VelocityUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML10.impVelocity), from.VelocityUnit);
        if (obj != null)
        {
          to.velocityUnit = (LandXML10.impVelocity)obj;
          // velocityUnitSpecified is raised together with the value, as for the other flagged
          // units.
          to.velocityUnitSpecified = true;
        }
      }

      if (!from.IsNull("VolumeUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML10.impVolume), from.VolumeUnit);
        if (obj != null)
          to.volumeUnit = (LandXML10.impVolume)obj;
      }

      if (!from.IsNull("WidthUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML10.impWidth), from.WidthUnit);
        if (obj != null)
        {
          to.widthUnit = (LandXML10.impWidth)obj;
          // Width is the last flagged unit. After this block every unit has been either written or
          // left as it was.
          to.widthUnitSpecified = true;
        }
      }
    }

    /// <summary>
    /// Reads a LandXML 1.0 Imperial object back into SurveyUnitsIo as strings. Units without a
    /// Specified flag are converted on every call, so the target receives the string form of
    /// whatever the enum field currently holds, including its default if the source never set it.
    /// Flagged units are copied only when their flag is true.
    /// </summary>
    public static void UpdateFromTo(Autodesk.Gis.Map.Survey.ImportExport.LandXML10.Imperial from,
                                    Autodesk.Gis.Map.Survey.ImportExport.SurveyUnitsIo to)
    {
      object obj = null;

      // The enum is turned into its string form by ConvertToType with typeof(string). A null
      // result leaves AngularUnit on the target unchanged.
      obj = UnivTypeConverter.ConvertToType(typeof(string), from.angularUnit);
      if (obj != null)
        to.AngularUnit = (string)obj;

      obj = UnivTypeConverter.ConvertToType(typeof(string), from.areaUnit);
      if (obj != null)
        to.AreaUnit = (string)obj;

      obj = null;
      // When diameterUnitSpecified is false, DiameterUnit on the target is not cleared; it keeps
      // its previous string.
      if (from.diameterUnitSpecified)
      {
        obj = UnivTypeConverter.ConvertToType(typeof(string), from.diameterUnit);
        if (obj != null)
          to.DiameterUnit = (string)obj;
      }

      // Direction is read without a guard, like angular, area, linear, pressure, temperature and
      // volume.
      obj = UnivTypeConverter.ConvertToType(typeof(string), from.directionUnit);
      if (obj != null)
        to.DirectionUnit = (string)obj;

      obj = null;
      // Flow is copied only when flowUnitSpecified is true. Otherwise the target's FlowUnit stays
      // as it was.
      if (from.flowUnitSpecified)
      {
        obj = UnivTypeConverter.ConvertToType(typeof(string), from.flowUnit);
        if (obj != null)
          to.FlowUnit = (string)obj;
      }

      obj = null;
      if (from.heightUnitSpecified)
      {
        obj = UnivTypeConverter.ConvertToType(typeof(string), from.heightUnit);
        if (obj != null)
          to.HeightUnit = (string)obj;
      }

      obj = UnivTypeConverter.ConvertToType(typeof(string), from.linearUnit);
      if (obj != null)
        to.LinearUnit = (string)obj;

      obj = UnivTypeConverter.ConvertToType(typeof(string), from.pressureUnit);
      if (obj != null)
        to.PressureUnit = (string)obj;

      obj = UnivTypeConverter.ConvertToType(typeof(string), from.temperatureUnit);
      if (obj != null)
        to.TemperatureUnit = (string)obj;

      obj = null;
      // The velocity string is written only when the source marks the value as specified.
      if (from.velocityUnitSpecified)
      {
        obj = UnivTypeConverter.ConvertToType(typeof(string), from.velocityUnit);
        if (obj != null)
          to.VelocityUnit = (string)obj;
      }

      obj = UnivTypeConverter.ConvertToType(typeof(string), from.volumeUnit);
      if (obj != null)
        to.VolumeUnit = (string)obj;

      obj = null;
      // Width completes the flagged units. The unflagged volume unit just above is always
      // converted.
      if (from.widthUnitSpecified)
      {
        obj = UnivTypeConverter.ConvertToType(typeof(string), from.widthUnit);
        if (obj != null)
          to.WidthUnit = (string)obj;
      }

    }

    #endregion

    #region LandXML_1_1

    /// <summary>
    /// Same mapping as the LandXML 1.0 writer, but into LandXML11 types. It adds ElevationUnit and
    /// LatLongAngularUnit, neither of which has a Specified flag.
    /// </summary>
    public static void UpdateFromTo(Autodesk.Gis.Map.Survey.ImportExport.SurveyUnitsIo from,
                                    Autodesk.Gis.Map.Survey.ImportExport.LandXML11.Imperial to)
    {
      object obj = null;
      if (!from.IsNull("AngularUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML11.angularType), from.AngularUnit);
        if (obj != null)
          to.angularUnit = (LandXML11.angularType)obj;
      }

      if (!from.IsNull("AreaUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML11.impArea), from.AreaUnit);
        if (obj != null)
          to.areaUnit = (LandXML11.impArea)obj;
      }

      if (!from.IsNull("DiameterUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML11.impDiameter), from.DiameterUnit);
        if (obj != null)
        {
          to.diameterUnit = (LandXML11.impDiameter)obj;
          to.diameterUnitSpecified = true;
        }
      }

      if (!from.IsNull("DirectionUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML11.angularType), from.DirectionUnit);
        if (obj != null)
          to.directionUnit = (LandXML11.angularType)obj;
      }

      if (!from.IsNull("ElevationUnit"))
      {
        // Elevation converts into LandXML11.elevationType. A successful conversion is stored with
        // no flag to set.
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML11.elevationType), from.ElevationUnit);
        if (obj != null)
          to.elevationUnit = (LandXML11.elevationType)obj;
      }

      if (!from.IsNull("FlowUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML11.impFlow), from.FlowUnit);
        if (obj != null)
        {
          to.flowUnit = (LandXML11.impFlow)obj;
          to.flowUnitSpecified = true;
        }
      }

      if (!from.IsNull("HeightUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML11.impHeight), from.HeightUnit);
        if (obj != null)
        {
          to.heightUnit = (LandXML11.impHeight)obj;
          to.heightUnitSpecified = true;
        }
      }

      if (!from.IsNull("LatLongAngularUnit"))
      {
        // The latitude/longitude angle unit has its own enum, latLongAngularType, separate from
        // the angularType used for angular and direction units.
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML11.latLongAngularType), from.LatLongAngularUnit);
        if (obj != null)
          to.latLongAngularUnit = (LandXML11.latLongAngularType)obj;
      }

      if (!from.IsNull("LinearUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML11.impLinear), from.LinearUnit);
        if (obj != null)
          to.linearUnit = (LandXML11.impLinear)obj;
      }

      if (!from.IsNull("PressureUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML11.impPressure), from.PressureUnit);
        if (obj != null)
          to.pressureUnit = (LandXML11.impPressure)obj;
      }

      if (!from.IsNull("TemperatureUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML11.impTemperature), from.TemperatureUnit);
        if (obj != null)
          to.temperatureUnit = (LandXML11.impTemperature)obj;
      }

      if (!from.IsNull("VelocityUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML11.impVelocity), from.VelocityUnit);
        if (obj != null)
        {
          // Velocity keeps its value and flag in step, as in the 1.0 writer.
          to.velocityUnit = (LandXML11.impVelocity)obj;
          to.velocityUnitSpecified = true;
        }
      }

      if (!from.IsNull("VolumeUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML11.impVolume), from.VolumeUnit);
        if (obj != null)
          to.volumeUnit = (LandXML11.impVolume)obj;
      }

      if (!from.IsNull("WidthUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML11.impWidth), from.WidthUnit);
        if (obj != null)
        {
          to.widthUnit = (LandXML11.impWidth)obj;
          to.widthUnitSpecified = true;
        }
      }
    }

    /// <summary>
    /// Reads a LandXML 1.1 Imperial object back into SurveyUnitsIo. The rules are the same as the
    /// 1.0 reader, plus elevation and lat/long angular units, which are converted on every call
    /// because they have no Specified flag.
    /// </summary>
    public static void UpdateFromTo(Autodesk.Gis.Map.Survey.ImportExport.LandXML11.Imperial from,
                                    Autodesk.Gis.Map.Survey.ImportExport.SurveyUnitsIo to)
    {
      object obj = null;

      obj = UnivTypeConverter.ConvertToType(typeof(string), from.angularUnit);
      if (obj != null)
        to.AngularUnit = (string)obj;

      obj = UnivTypeConverter.ConvertToType(typeof(string), from.areaUnit);
      if (obj != null)
        to.AreaUnit = (string)obj;

      obj = null;
      if (from.diameterUnitSpecified)
      {
        obj = UnivTypeConverter.ConvertToType(typeof(string), from.diameterUnit);
        if (obj != null)
          to.DiameterUnit = (string)obj;
      }

      obj = UnivTypeConverter.ConvertToType(typeof(string), from.directionUnit);
      if (obj != null)
        to.DirectionUnit = (string)obj;

      // elevationUnit is read unconditionally, so a source that never set it still yields the
      // string form of the enum's current value.
      obj = UnivTypeConverter.ConvertToType(typeof(string), from.elevationUnit);
      if (obj != null)
        to.ElevationUnit = (string)obj;

      obj = null;
      if (from.flowUnitSpecified)
      {
        obj = UnivTypeConverter.ConvertToType(typeof(string), from.flowUnit);
        if (obj != null)
          to.FlowUnit = (string)obj;
      }

      obj = null;
      if (from.heightUnitSpecified)
      {
        obj = UnivTypeConverter.ConvertToType(typeof(string), from.heightUnit);
        if (obj != null)
          to.HeightUnit = (string)obj;
      }

      // LatLongAngularUnit is likewise always converted, and overwritten whenever the converter
      // returns non-null.
      obj = UnivTypeConverter.ConvertToType(typeof(string), from.latLongAngularUnit);
      if (obj != null)
        to.LatLongAngularUnit = (string)obj;
      
      obj = UnivTypeConverter.ConvertToType(typeof(string), from.linearUnit);
      if (obj != null)
        to.LinearUnit = (string)obj;

      obj = UnivTypeConverter.ConvertToType(typeof(string), from.pressureUnit);
      if (obj != null)
        to.PressureUnit = (string)obj;

      obj = UnivTypeConverter.ConvertToType(typeof(string), from.temperatureUnit);
      if (obj != null)
        to.TemperatureUnit = (string)obj;

      obj = null;
      // velocityUnitSpecified gates the copy. A false flag leaves VelocityUnit on the target
      // untouched.
      if (from.velocityUnitSpecified)
      {
        obj = UnivTypeConverter.ConvertToType(typeof(string), from.velocityUnit);
        if (obj != null)
          to.VelocityUnit = (string)obj;
      }

      obj = UnivTypeConverter.ConvertToType(typeof(string), from.volumeUnit);
      if (obj != null)
        to.VolumeUnit = (string)obj;

      obj = null;
      if (from.widthUnitSpecified)
      {
        obj = UnivTypeConverter.ConvertToType(typeof(string), from.widthUnit);
        if (obj != null)
          to.WidthUnit = (string)obj;
      }

    }
    #endregion

    #region LandXML_1_2

    /// <summary>
    /// Writes SurveyUnitsIo into a LandXML 1.2 Metric object, so length, area, volume and similar
    /// units convert into the met* enums instead of imp*. A unit string that yields a null
    /// conversion for its metric enum is skipped, and the target keeps its prior value. No reverse
    /// method for 1.2 appears here.
    /// </summary>
    public static void UpdateFromTo(Autodesk.Gis.Map.Survey.ImportExport.SurveyUnitsIo from,
                                    Autodesk.Gis.Map.Survey.ImportExport.LandXML12.Metric to)
    {
      object obj = null;
      if (!from.IsNull("AngularUnit"))
      {
        // Angular, direction, elevation and lat/long units use the same LandXML12 enum types
        // regardless of the metric setting.
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML12.angularType), from.AngularUnit);
        if (obj != null)
          to.angularUnit = (LandXML12.angularType)obj;
      }

      if (!from.IsNull("AreaUnit"))
      {
        // Area converts into metArea. Its value set depends on that enum, not on the imperial one
        // used for 1.0 and 1.1.
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML12.metArea), from.AreaUnit);
        if (obj != null)
          to.areaUnit = (LandXML12.metArea)obj;
      }

      if (!from.IsNull("DiameterUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML12.metDiameter), from.DiameterUnit);
        if (obj != null)
        {
          to.diameterUnit = (LandXML12.metDiameter)obj;
          // As in the imperial writers, diameterUnitSpecified is set only together with a
          // successfully converted value.
          to.diameterUnitSpecified = true;
        }
      }

      if (!from.IsNull("DirectionUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML12.angularType), from.DirectionUnit);
        if (obj != null)
          to.directionUnit = (LandXML12.angularType)obj;
      }

      if (!from.IsNull("ElevationUnit"))
      {
        // elevationType has no Specified flag, so a successful conversion is simply stored.
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML12.elevationType), from.ElevationUnit);
        if (obj != null)
          to.elevationUnit = (LandXML12.elevationType)obj;
      }

      if (!from.IsNull("FlowUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML12.metFlow), from.FlowUnit);
        if (obj != null)
        {
          to.flowUnit = (LandXML12.metFlow)obj;
          // Flow value and flag are written together. A skipped flow unit leaves both as they
          // were.
          to.flowUnitSpecified = true;
        }
      }

      if (!from.IsNull("HeightUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML12.metHeight), from.HeightUnit);
        if (obj != null)
        {
          to.heightUnit = (LandXML12.metHeight)obj;
          // heightUnitSpecified follows the same rule: raised on success, never lowered here.
          to.heightUnitSpecified = true;
        }
      }

      if (!from.IsNull("LatLongAngularUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML12.latLongAngularType), from.LatLongAngularUnit);
        if (obj != null)
          to.latLongAngularUnit = (LandXML12.latLongAngularType)obj;
      }

      if (!from.IsNull("LinearUnit"))
      {
        // linearUnit converts into metLinear and has no flag to maintain.
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML12.metLinear), from.LinearUnit);
        if (obj != null)
          to.linearUnit = (LandXML12.metLinear)obj;
      }

      if (!from.IsNull("PressureUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML12.metPressure), from.PressureUnit);
        if (obj != null)
          to.pressureUnit = (LandXML12.metPressure)obj;
      }

      if (!from.IsNull("TemperatureUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML12.metTemperature), from.TemperatureUnit);
        if (obj != null)
          to.temperatureUnit = (LandXML12.metTemperature)obj;
      }

      if (!from.IsNull("VelocityUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML12.metVelocity), from.VelocityUnit);
        if (obj != null)
        {
          to.velocityUnit = (LandXML12.metVelocity)obj;
          // The velocity flag is raised only once metVelocity conversion has succeeded.
          to.velocityUnitSpecified = true;
        }
      }

      if (!from.IsNull("VolumeUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML12.metVolume), from.VolumeUnit);
        if (obj != null)
          to.volumeUnit = (LandXML12.metVolume)obj;
      }

      if (!from.IsNull("WidthUnit"))
      {
        obj = UnivTypeConverter.ConvertToType(typeof(LandXML12.metWidth), from.WidthUnit);
        if (obj != null)
        {
          to.widthUnit = (LandXML12.metWidth)obj;
          // Width is the last unit written. As with every other unit, a unit that IsNull reports
          // leaves the metric target's existing value and flag in place.
          to.widthUnitSpecified = true;
        }
      }
    }

    #endregion

    #endregion
    #endregion 


  }

}
