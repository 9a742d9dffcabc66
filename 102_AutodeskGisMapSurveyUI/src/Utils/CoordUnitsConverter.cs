/*
 * Wraps coordinate-system helpers from the import utilities. CoordUnitsConverter reuses the base
 * unit converter but supplies the shared factory, and SvCoordSysUtils turns survey or LandXML
 * coordinate system descriptions into MgCoordinateSystem objects. Every factory access goes
 * through ImportCoordSysUtils.CoordinateSystemFactory.
 */
using Autodesk.Gis.Map.Survey.ImportExport;
using Autodesk.Gis.Map.AsciiImport.UI;
using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.Survey.UI.Utils
{
  internal class CoordUnitsConverter : CoordUnitsConverterIo
  {
    /// <summary>
    /// The single-argument form passes true as the base isImport flag, matching the two-argument
    /// form called with true.
    /// </summary>
    public CoordUnitsConverter(MgCoordinateSystemTransform transform) :
      base(transform, true)
    {
    }

    public CoordUnitsConverter(MgCoordinateSystemTransform transform, bool isImport) :
        base(transform, isImport)
    { }

    protected override OSGeo.MapGuide.MgCoordinateSystemFactory CoordinateSystemFactory
    {
      get { return ImportCoordSysUtils.CoordinateSystemFactory; }
    }
  }

  /// <summary>
  /// Only static members are used, and the private constructor keeps the class from being
  /// instantiated.
  /// </summary>
  internal abstract class SvCoordSysUtils
  {
    private SvCoordSysUtils()
    {
    }

    public static MgCoordinateSystemFactory CoordinateSystemFactory
    {
      get
      {
        return ImportCoordSysUtils.CoordinateSystemFactory;
      }
    }

    /// <summary>
    /// Converts Survey DWG coord system code to Mentor coord system code
    /// </summary>
    /// <param name="csName">Source Name</param>
    /// <param name="wktValue">Source WKT</param>
    /// <returns>Mapguide coord system code</returns>
    public static MgCoordinateSystem CsCodeToMentorCode(string csName, string wktValue)
    {
      return ImportCoordSysUtils.CsCodeToMentorCode(csName, wktValue);
    }

    /// <summary>
    /// Tries up to five lookups in a fixed order and stops at the first non-null code: name with
    /// WKT, then "EPSG:" plus the EPSG code, then the horizontal, projected and geographic names,
    /// skipping null or empty fields. Returns null if none yields a code.
    /// </summary>
    public static MgCoordinateSystem LandXmlToMentorCoordSys(SvCoordinateSystem coordSys)
    {
      string csCodeMgConversion = null;
      csCodeMgConversion = DataConnect.UI.CoordSysUtils.CoordinateSystemCodeToMentorCode(coordSys.Name, coordSys.WktCode);

      if (csCodeMgConversion == null && !string.IsNullOrEmpty(coordSys.EpsgCode))
      {
        csCodeMgConversion = DataConnect.UI.CoordSysUtils.CoordinateSystemCodeToMentorCode("EPSG:" + coordSys.EpsgCode, null);
      }
      if (csCodeMgConversion == null && !string.IsNullOrEmpty(coordSys.HorizontalCoordSysName))
      {
        csCodeMgConversion = DataConnect.UI.CoordSysUtils.CoordinateSystemCodeToMentorCode(coordSys.HorizontalCoordSysName, null);
      }
      if (csCodeMgConversion == null && !string.IsNullOrEmpty(coordSys.ProjectedCoordinateSystemName))
      {
        csCodeMgConversion = DataConnect.UI.CoordSysUtils.CoordinateSystemCodeToMentorCode(coordSys.ProjectedCoordinateSystemName, null);
      }
      if (csCodeMgConversion == null && !string.IsNullOrEmpty(coordSys.GeographicCoordinateSystemName))
      {
        csCodeMgConversion = DataConnect.UI.CoordSysUtils.CoordinateSystemCodeToMentorCode(coordSys.GeographicCoordinateSystemName, null);
      }

      if (csCodeMgConversion != null)
      {
        return ImportCoordSysUtils.CoordinateSystemFactory.CreateFromCode(
              csCodeMgConversion);
      }

      return null;
    }
  }
}
