/*
 * Builds metadata values for catalog resources from three sources: file paths, FDO connections and
 * native coordinate systems. The file helpers work out a presentation form, a format label, a size
 * and version details from a path, mostly by case-insensitive extension matching. The connection
 * helpers ask FdoUtil for a schema-to-class map, geometry bitmasks and row counts, then wrap the
 * results in spdoinfoType, ptvctinfType and eainfoType objects. GetHorizontalCS turns a CSUtil
 * pointer into a horizsysType and then deletes it, so it must be the pointer's last use. Every
 * member is static, and the only shared state is three unit factors.
 */
using System;
using System.IO;
using System.Collections.Generic;

using Autodesk.Map.Metadata;
using Autodesk.Map.Catalog.Resource;
using Autodesk.Map.Metadata.Common;

namespace Autodesk.Map.Catalog.Resource.Utility
{
    /// <summary>
    /// Stateless helper set. Callers pass in paths, connection handles or a coordinate system
    /// pointer, and each method builds its result fresh on every call.
    /// </summary>
    public class AutoGenUtil
    {
        /// <summary>
        /// Unit factors give meters per linear unit. The UTM branch of GetHorizontalCS divides
        /// meter constants by one of them to restate false easting and northing in the system's own
        /// unit. A meter-based system uses 1, so the constants stay unchanged.
        /// </summary>
        private static double MeterUnitFactor = 1;
        /// <summary>
        /// Factor used when the unit code is treated as a foot that is not the international foot.
        /// It matches the "survey feet" label that ConvertToFGDCUnit gives such codes.
        /// </summary>
        private static double FootUnitFactor = 0.3048006096012192;
        /// <summary>
        /// Factor for international-foot unit codes. GetHorizontalCS tests for this case before the
        /// plain foot case, because an "IF" suffix also ends with "F".
        /// </summary>
        private static double InchFootUnitFactor = 0.3048;
        #region Public Method

        /// <summary>
        /// Returns the user name of the account the process runs under, as reported by the
        /// environment.
        /// </summary>
        public static string GetCurrentSystemUser()
        {
            return Environment.UserName;
        }

        /// <summary>
        /// Reads the file's version resource. GetVersionInfo throws FileNotFoundException for a
        /// missing path, and FileVersion is null when the file carries no version information.
        /// </summary>
        public static string GetFileEdition(string filePath)
        {
            System.Diagnostics.FileVersionInfo info = System.Diagnostics.FileVersionInfo.GetVersionInfo(filePath);
            return info.FileVersion;
        }

        /// <summary>
        /// Same lookup as GetFileEdition, but returns the description field of the version
        /// resource. That field can also be null or empty when the file has none.
        /// </summary>
        public static string GetFileDescription(string filePath)
        {
            System.Diagnostics.FileVersionInfo info = System.Diagnostics.FileVersionInfo.GetVersionInfo(filePath);
            return info.FileDescription;
        }

        /// <summary>
        /// Maps a path to a presentation-form label. The groups are tested in a fixed order and the
        /// first match returns, so an extension that appears in more than one group gets the
        /// earlier group's label. A path with no match, including one with no extension, yields an
        /// empty string.
        /// </summary>
        public static string GetPresentationFormFromFile(string filePath)
        {
            FileInfo file = new FileInfo(filePath);
            // FileInfo.Extension includes the leading dot, which is why every literal below starts
            // with '.'. Comparisons pass ignoreCase true, so ".Mp3" and ".MP3" match ".mp3".
            string extension = file.Extension;

            // atlas
            if (string.Compare(extension, ".AGF", true) == 0 ||
                string.Compare(extension, ".AN1", true) == 0 ||
                string.Compare(extension, ".ANR", true) == 0 ||
                string.Compare(extension, ".ATL", true) == 0)
            {
                return "atlas";
            }

            // audio
            if (string.Compare(extension, ".mp3", true) == 0 ||
                string.Compare(extension, ".mp2", true) == 0 ||
                string.Compare(extension, ".aac", true) == 0 ||
                string.Compare(extension, ".ac3", true) == 0 ||
                string.Compare(extension, ".aif", true) == 0 ||
                string.Compare(extension, ".aiff", true) == 0 ||
                string.Compare(extension, ".ogg", true) == 0 ||
                string.Compare(extension, ".ogm", true) == 0 ||
                string.Compare(extension, ".ram", true) == 0 ||
                string.Compare(extension, ".wav", true) == 0 ||
                string.Compare(extension, ".wma", true) == 0)
            {
                return "audio";
            }

            // document
            if (string.Compare(extension, ".doc", true) == 0 ||
                string.Compare(extension, ".txt", true) == 0 ||
                string.Compare(extension, ".xml", true) == 0 ||
                string.Compare(extension, ".csv", true) == 0)
            {
                return "document";
            }

            // map
            if (string.Compare(extension, ".dwg", true) == 0 ||
                string.Compare(extension, ".layer", true) == 0 ||
                string.Compare(extension, ".FSD", true) == 0)
            {
                return "map";
            }

            // raster digital data
            if (Util.IsRasterFile(filePath))
            {
                return "raster digital data";
            }

            // spreadsheet
            if (string.Compare(extension, ".xls", true) == 0)
            {
                return "spreadsheet";
            }

            // vector digital data
            if (string.Compare(extension, ".SDF", true) == 0 ||
                string.Compare(extension, ".SHP", true) == 0)
            {
                return "vector digital data";
            }

            // video
            if (string.Compare(extension, ".asf", true) == 0 ||
                string.Compare(extension, ".avi", true) == 0 ||
                string.Compare(extension, ".divx", true) == 0 ||
                string.Compare(extension, ".dv", true) == 0 ||
                string.Compare(extension, ".m1v", true) == 0 ||
                string.Compare(extension, ".m2p", true) == 0 ||
                string.Compare(extension, ".m2v", true) == 0 ||
                string.Compare(extension, ".mov", true) == 0 ||
                string.Compare(extension, ".moov", true) == 0 ||
                string.Compare(extension, ".mpa", true) == 0 ||
                string.Compare(extension, ".mpg", true) == 0 ||
                string.Compare(extension, ".mpeg", true) == 0 ||
                string.Compare(extension, ".mp1", true) == 0 ||
                string.Compare(extension, ".mp2", true) == 0 ||
                string.Compare(extension, ".mp3", true) == 0 ||
                string.Compare(extension, ".mp4", true) == 0 ||
                string.Compare(extension, ".mpv", true) == 0 ||
                string.Compare(extension, ".omf", true) == 0 ||
                string.Compare(extension, ".qt", true) == 0 ||
                string.Compare(extension, ".rm", true) == 0 ||
                string.Compare(extension, ".swf", true) == 0 ||
                string.Compare(extension, ".vob", true) == 0 ||
                string.Compare(extension, ".wmv", true) == 0)
            {
                return "video";
            }

            // no matching
            return string.Empty;
        }

        /// <summary>
        /// Result is whatever CommonUtility.LocalPathToUNC produces for the local path. No
        /// extension or existence check is made here.
        /// </summary>
        public static string GetOnlineLinkFromFile(string filePath)
        {
            return CommonUtility.LocalPathToUNC(filePath);
        }

        /// <summary>
        /// Concatenates platform name, build number and service-pack text, then appends a fixed
        /// product suffix. Example shape: "Win32NT(Build N)Service Pack S;" followed by the suffix.
        /// When ServicePack is empty, ')' runs straight into ';'.
        /// </summary>
        public static string GetNativeEnvironment()
        {
            int build = Environment.OSVersion.Version.Build;
            string result = Environment.OSVersion.Platform.ToString()
                + "(Build " + build.ToString() + ")" + Environment.OSVersion.ServicePack + ";"
                + "AutoCAD Map 3D ";
            return result;
        }

        /// <summary>
        /// Maps an extension to a format-name label through a first-match chain that is also
        /// case-insensitive. Any extension that matches nothing, including an empty one, falls
        /// through to "SDTS", so this method never returns an empty string.
        /// </summary>
        public static string GetFormatNameFromFile(string filePath)
        {
            FileInfo file = new FileInfo(filePath);
            string extension = file.Extension;

            if (string.Compare(extension, ".arc", true) == 0)
            {
                return "ARCE";
            }

            if (string.Compare(extension, ".txt", true) == 0)
            {
                return "ASCII";
            }

            // All three extensions map to one label. ".hdr" and ".blw" are companion files of
            // ".bil" data and are reported as the same format.
            if (string.Compare(extension, ".bil", true) == 0 ||
                string.Compare(extension, ".hdr", true) == 0 ||
                string.Compare(extension, ".blw", true) == 0)
            {
                return "BIL";
            }

            if (string.Compare(extension, ".bip", true) == 0)
            {
                return "BIP";
            }

            if (string.Compare(extension, ".bsq", true) == 0)
            {
                return "BSQ";
            }

            if (string.Compare(extension, ".cdf", true) == 0)
            {
                return "CDF";
            }

            if (string.Compare(extension, ".cff", true) == 0)
            {
                return "CFF";
            }

            if (string.Compare(extension, ".dem", true) == 0)
            {
                return "DEM";
            }

            if (string.Compare(extension, ".dgn", true) == 0)
            {
                return "DGN";
            }

            if (string.Compare(extension, ".dlg", true) == 0)
            {
                return "DLG";
            }

            // DTED data is recognized both by the long ".dted" extension and by the level-numbered
            // ".dt0" to ".dt2" forms.
            if (string.Compare(extension, ".dted", true) == 0 ||
                string.Compare(extension, ".dt0", true) == 0 ||
                string.Compare(extension, ".dt1", true) == 0 ||
                string.Compare(extension, ".dt2", true) == 0)
            {
                return "DTED";
            }

            if (string.Compare(extension, ".dwg", true) == 0)
            {
                return "DWG";
            }

            if (string.Compare(extension, ".dxf", true) == 0)
            {
                return "DXF";
            }

            if (string.Compare(extension, ".rrd", true) == 0)
            {
                return "ERDAS";
            }

            if (string.Compare(extension, ".hdf", true) == 0)
            {
                return "HDF";
            }

            if (string.Compare(extension, ".dgn", true) == 0)
            {
                return "IGDS";
            }

            if (string.Compare(extension, ".iges", true) == 0)
            {
                return "IGES";
            }

            if (string.Compare(extension, ".netcdf", true) == 0 ||
                string.Compare(extension, ".cdf", true) == 0)
            {
                return "netCDF";
            }

            if (string.Compare(extension, ".nitf", true) == 0)
            {
                return "NITF";
            }

            if (string.Compare(extension, ".rpf", true) == 0)
            {
                return "RPF";
            }

            if (string.Compare(extension, ".rvc", true) == 0)
            {
                return "RVC";
            }

            if (string.Compare(extension, ".rvf", true) == 0)
            {
                return "RVF";
            }

            if (string.Compare(extension, ".sif", true) == 0)
            {
                return "SIF";
            }

            if (string.Compare(extension, ".slf", true) == 0)
            {
                return "SLF";
            }

            // Both the four-letter and three-letter TIFF spellings give "TIFF". Matching is on the
            // extension only, so the file content is never checked.
            if (string.Compare(extension, ".tiff", true) == 0 ||
                string.Compare(extension, ".tif", true) == 0)
            {
                return "TIFF";
            }

            if (string.Compare(extension, ".vpf", true) == 0)
            {
                return "VPF";
            }
            return "SDTS";
        }

        /// <summary>
        /// Reports the size in decimal megabytes, formatted with the current culture's number
        /// format. Example: 2,500,000 bytes gives 2500000 / 1000000.0 = 2.5, written "2.5", or
        /// "2,5" under a comma-decimal culture. FileInfo.Length throws FileNotFoundException when
        /// the file does not exist.
        /// </summary>
        public static string GetFileSize(string filePath)
        {
            FileInfo file = new FileInfo(filePath);
            string CurrentCulture = System.Threading.Thread.CurrentThread.CurrentCulture.ToString();
            // A fresh CultureInfo is built from the current culture's name, and only its
            // NumberFormat is used. Both ToString calls below therefore share one decimal
            // separator.
            System.Globalization.NumberFormatInfo FormatInfo = new System.Globalization.CultureInfo(System.Globalization.CultureInfo.CurrentCulture.ToString()).NumberFormat;
            if (null != file)
            {
                // The "g" format drops trailing zeros, so exactly 1,000,000 bytes prints as "1"
                // rather than "1.0".
                return (file.Length / 1000000.0).ToString("g", FormatInfo);
            }
            return (0.0).ToString("g", FormatInfo);
        }

        #endregion

        #region Private Method
        /// <summary>
        /// Describes one feature class. direct is "Point" whenever the point bit is present in the
        /// class's geometry mask, even if other geometry bits are set too, and "Vector" otherwise.
        /// Item holds a single ptvctinfType entry with the class's SDTS type and row count.
        /// </summary>
        public static spdoinfoType GetSpatialDataOrganizationFromVectorFeatureClass(IntPtr conn, string schemaName, string featureClassName)
        {
            spdoinfoType spdoinfo = new spdoinfoType();
            int geometry = FdoUtil.GetGeometryType(conn, schemaName, featureClassName);
            spdoinfo.direct = (geometry & (int)FdoGeometryType.FdoGeometryType_Point) != 0 ? "Point" : "Vector";
            spdoinfo.Item = GetPointAndVectorObject(conn, schemaName, featureClassName);
            return spdoinfo;
        }

        /// <summary>
        /// Connection-wide form of the method above. The geometry mask covers the whole connection,
        /// and Item gets one sdtstermType for every class in every schema, built by the
        /// one-argument GetPointAndVectorObject.
        /// </summary>
        public static spdoinfoType GetSpatialDataOrganizationFromVectorConnection(IntPtr conn)
        {
            spdoinfoType spdoinfo = new spdoinfoType();
            int geometry = FdoUtil.GetGeometryType(conn);
            spdoinfo.direct = (geometry & (int)FdoGeometryType.FdoGeometryType_Point) != 0 ? "Point" : "Vector";
            spdoinfo.Item = GetPointAndVectorObject(conn);
            return spdoinfo;
        }

        /// <summary>
        /// Wraps the entity description of one class in a one-element Items array. The detailedType
        /// itself comes from FdoUtil.GetEntityFromFeatureClass.
        /// </summary>
        public static eainfoType GetEntityFromFeatureClass(IntPtr conn, String schemaName, String featureClassName)
        {
            eainfoType EA = new eainfoType();
            EA.Items = new detailedType[1];
            EA.Items[0] = FdoUtil.GetEntityFromFeatureClass(conn, schemaName, featureClassName);
            return EA;
        }

        /// <summary>
        /// Flattens FdoUtil's schema-to-class-list map into (schema, class) pairs, then builds one
        /// detailedType per pair. Example: {S1:[A,B], S2:[C]} gives three items in the order
        /// (S1,A), (S1,B), (S2,C). Keys follow dictionary enumeration order. An empty map gives a
        /// zero-length Items array rather than null.
        /// </summary>
        public static eainfoType GetEntityFromConnection(IntPtr conn)
        {
            Dictionary<string, List<string>> dict = FdoUtil.GetStructure(conn);
            string[] keys = new string[dict.Count];
            dict.Keys.CopyTo(keys, 0);
            // Each inner list has exactly two entries: index 0 is the schema and index 1 is the
            // class. The loop below reads them in that order.
            List<List<string>> nameList = new List<List<string>>();
            for (int i = 0; i < dict.Count; i++)
            {
                List<string> classList = dict[keys[i]];
                for (int j = 0; j < classList.Count; j++)
                {
                    List<string> everyClassList = new List<string>();
                    everyClassList.Add(keys[i]);
                    everyClassList.Add(classList[j]);
                    nameList.Add(everyClassList);
                }
            }

            eainfoType EA = new eainfoType();
            EA.Items = new detailedType[nameList.Count];
            for (int i = 0; i < nameList.Count; i++)
            {
                EA.Items[i] = FdoUtil.GetEntityFromFeatureClass(conn, nameList[i][0], nameList[i][1]);
            }
            return EA;
        }

        /// <summary>
        /// Returns fixed metadata keys with their values. Only title, which comes from
        /// resource.DisplayName, depends on the argument. Every key is a distinct literal, so
        /// Dictionary.Add cannot throw on a duplicate here.
        /// </summary>
        public static Dictionary<string, object> GetNonSpatialResourceAttributes(Resource resource)
        {
            Dictionary<string, object> dict = new Dictionary<string, object>();
            dict.Add("title", resource.DisplayName);
            dict.Add("native", GetNativeEnvironment());
            DateTime date = DateTime.Now;
            // The timestamp comes from DateTime.Now, so it is local time, which agrees with the
            // "local time" value stored under mettc. ToString uses the current culture, so the
            // text layout varies by machine.
            dict.Add("metd", date.ToString());
            dict.Add("metstdn", "FGDC Content Standards for Digital Geospatial Metadata");
            dict.Add("metstdv", "FGDC-STD-001-1998");
            dict.Add("mettc", "local time");
            return dict;
        }

        /// <summary>
        /// Builds the horizontal coordinate-system description from a native CSUtil object, then
        /// unloads the EPSG database and deletes cs. The caller gives up ownership, and every read
        /// from cs has to happen before the cleanup at the end. Items always holds exactly one
        /// object, either geographType or planarType.
        /// </summary>
        private static unsafe horizsysType GetHorizontalCS(CSUtil* cs)
        {
            horizsysType horizsys = new horizsysType();
            // The CS code string drives the branch choice. A code containing "LL" anywhere is
            // treated as geographic, and the test is case-sensitive. Every other code goes to the
            // planar branch.
            String horizsysStr = new String(cs->getCSCode());
            if (horizsysStr.Contains("LL")) /// Geographic Coordinate System
            {
                horizsys.Items = new object[1];
                geographType horizsysGeographic = new geographType();
                horizsys.Items[0] = horizsysGeographic;
                // Both resolutions are rounded to CommonUtility.PRECISION decimal places, as is
                // every numeric parameter written below.
                horizsysGeographic.latres = Math.Round(cs->getNativeLatLengthFactor(), CommonUtility.PRECISION);
                horizsysGeographic.longres = Math.Round(cs->getNativeLonLengthFactor(), CommonUtility.PRECISION);
                // Only five angular units are mapped. Any other enum value leaves geogunit unset.
                EpSgAngularUnits unit = (EpSgAngularUnits)cs->getAngularUnitEnum();
                if (unit == EpSgAngularUnits.epSgAngularUnitDegree)
                {
                    horizsysGeographic.geogunit = "Decimal degrees";
                }
                else if (unit == EpSgAngularUnits.epSgAngularUnitGradian)
                {
                    horizsysGeographic.geogunit = "Grads";
                }
                else if (unit == EpSgAngularUnits.epSgAngularUnitMinutes)
                {
                    horizsysGeographic.geogunit = "Decimal minutes";
                }
                else if (unit == EpSgAngularUnits.epSgAngularUnitRadian)
                {
                    horizsysGeographic.geogunit = "Radians";
                }
                else if (unit == EpSgAngularUnits.epSgAngularUnitSecond)
                {
                    horizsysGeographic.geogunit = "Decimal seconds";
                }
            }
            else /// Planar Coordinate System
            {
                horizsys.Items = new object[1];
                planarType horizsysPlanar = new planarType();
                horizsys.Items[0] = horizsysPlanar;

                #region mapproj
                // A projection is chosen in one of two ways. Some branches compare the whole CS
                // code with a name, case-insensitively. Others test the numeric projection type
                // read here. The chain stops at the first match, so its order decides which branch
                // wins. If nothing matches, horizsysPlanar.Item stays unset, but planci is still
                // filled in afterwards.
                int cmprjTypeEnum = cs->getPrjTypeEnum();
                // This is an equality test on the whole code, not a substring test. A code that
                // only starts with "AE" does not take this branch.
                if (0 == String.Compare(horizsysStr, "AE", true))/// Albers Conical Equal Area
                {
                    mapprojType mapproj = new mapprojType();
                    horizsysPlanar.Item = mapproj;
                    mapproj.mapprojn = "Albers Conical Equal Area";
                    albersType albers = new albersType();
                    mapproj.Item = albers;
                    albers.stdparll = new double[2];
                    albers.stdparll[0] = Math.Round((cs->getPrjParam(MapPrj.MapPrjStdP1)), CommonUtility.PRECISION);
                    albers.stdparll[1] = Math.Round((cs->getPrjParam(MapPrj.MapPrjStdP2)), CommonUtility.PRECISION);
                    albers.longcm = Math.Round((cs->getPrjParam(MapPrj.MapPrjCentM)), CommonUtility.PRECISION);
                    albers.latprjo = Math.Round((cs->getPrjParam(MapPrj.MapPrjOriginLat)), CommonUtility.PRECISION);
                    albers.feast = Math.Round((cs->getPrjParam(MapPrj.MapPrjFE)), CommonUtility.PRECISION);
                    albers.fnorth = Math.Round((cs->getPrjParam(MapPrj.MapPrjFN)), CommonUtility.PRECISION);
                }
                else if (0 == String.Compare(horizsysStr, "AZMED", true))/// Azimuthal Equidistant
                {
                    mapprojType mapproj = new mapprojType();
                    horizsysPlanar.Item = mapproj;
                    mapproj.mapprojn = "Azimuthal Equidistant";
                    azimequiType azimequi = new azimequiType();
                    mapproj.Item = azimequi;
                    azimequi.longcm = Math.Round((cs->getPrjParam(MapPrj.MapPrjCentM)), CommonUtility.PRECISION);
                    azimequi.latprjo = Math.Round((cs->getPrjParam(MapPrj.MapPrjOriginLat)), CommonUtility.PRECISION);
                    azimequi.feast = Math.Round((cs->getPrjParam(MapPrj.MapPrjFE)), CommonUtility.PRECISION);
                    azimequi.fnorth = Math.Round((cs->getPrjParam(MapPrj.MapPrjFN)), CommonUtility.PRECISION);
                }
                else if (12 == cmprjTypeEnum) /// Equidistant Conic
                {
                    mapprojType mapproj = new mapprojType();
                    horizsysPlanar.Item = mapproj;
                    mapproj.mapprojn = "Equidistant Conic";
                    equiconType equicon = new equiconType();
                    mapproj.Item = equicon;
                    equicon.stdparll = new double[2];
                    equicon.stdparll[0] = Math.Round((cs->getPrjParam(MapPrj.MapPrjStdP1)), CommonUtility.PRECISION);
                    equicon.stdparll[1] = Math.Round((cs->getPrjParam(MapPrj.MapPrjStdP2)), CommonUtility.PRECISION);
                    // longcm is read from the central meridian parameter.
                    equicon.longcm = Math.Round((cs->getPrjParam(MapPrj.MapPrjCentM)), CommonUtility.PRECISION);
                    equicon.latprjo = Math.Round((cs->getPrjParam(MapPrj.MapPrjOriginLat)), CommonUtility.PRECISION);
                    equicon.feast = Math.Round((cs->getPrjParam(MapPrj.MapPrjFE)), CommonUtility.PRECISION);
                    equicon.fnorth = Math.Round((cs->getPrjParam(MapPrj.MapPrjFN)), CommonUtility.PRECISION);
                }
                else if (0 == String.Compare(horizsysStr, "EDCYL", true)) /// Equirectangular
                {
                    mapprojType mapproj = new mapprojType();
                    horizsysPlanar.Item = mapproj;
                    mapproj.mapprojn = "Equirectangular";
                    equirectType equirect = new equirectType();
                    mapproj.Item = equirect;
                    equirect.stdparll = Math.Round((cs->getPrjParam(MapPrj.MapPrjStdP1)), CommonUtility.PRECISION);
                    equirect.longcm = Math.Round((cs->getPrjParam(MapPrj.MapPrjCentM)), CommonUtility.PRECISION);
                    equirect.feast = Math.Round((cs->getPrjParam(MapPrj.MapPrjFE)), CommonUtility.PRECISION);
                    // The central meridian here is read from CentM, apart from the standard
                    // parallel.
                    equirect.fnorth = Math.Round((cs->getPrjParam(MapPrj.MapPrjFN)), CommonUtility.PRECISION);
                }
                else if (19 == cmprjTypeEnum)/// Gnomonic
                {
                    mapprojType mapproj = new mapprojType();
                    horizsysPlanar.Item = mapproj;
                    mapproj.mapprojn = "Gnomonic";
                    gnomonicType gnomonic = new gnomonicType();
                    mapproj.Item = gnomonic;
                    gnomonic.longpc = Math.Round((cs->getPrjParam(MapPrj.MapPrjCentM)), CommonUtility.PRECISION);
                    gnomonic.latprjc = Math.Round((cs->getPrjParam(MapPrj.MapPrjOriginLat)), CommonUtility.PRECISION);
                    gnomonic.feast = Math.Round((cs->getPrjParam(MapPrj.MapPrjFE)), CommonUtility.PRECISION);
                    gnomonic.fnorth = Math.Round((cs->getPrjParam(MapPrj.MapPrjFN)), CommonUtility.PRECISION);
                }
                else if (0 == String.Compare(horizsysStr, "AZMEA", true)) /// Lambert Azimuthal Equal Area
                {
                    mapprojType mapproj = new mapprojType();
                    horizsysPlanar.Item = mapproj;
                    mapproj.mapprojn = "Lambert Azimuthal Equal Area";
                    lambertaType lambert = new lambertaType();
                    mapproj.Item = lambert;
                    lambert.longpc = Math.Round((cs->getPrjParam(MapPrj.MapPrjStdP1)), CommonUtility.PRECISION);
                    lambert.latprjc = Math.Round((cs->getPrjParam(MapPrj.MapPrjOriginLat)), CommonUtility.PRECISION);
                    lambert.feast = Math.Round((cs->getPrjParam(MapPrj.MapPrjFE)), CommonUtility.PRECISION);
                    lambert.fnorth = Math.Round((cs->getPrjParam(MapPrj.MapPrjFN)), CommonUtility.PRECISION);
                }
                else if (0 == String.Compare(horizsysStr, "LM", true) || 0 == String.Compare(horizsysStr, "LM1SP", true)) /// Lambert Conformal Conic
                {
                    mapprojType mapproj = new mapprojType();
                    horizsysPlanar.Item = mapproj;
                    mapproj.mapprojn = "Lambert Conformal Conic";
                    lambertcType lambert = new lambertcType();
                    mapproj.Item = lambert;
                    lambert.stdparll = new double[2];
                    lambert.stdparll[0] = Math.Round((cs->getPrjParam(MapPrj.MapPrjStdP1)), CommonUtility.PRECISION);
                    lambert.stdparll[1] = Math.Round((cs->getPrjParam(MapPrj.MapPrjStdP2)), CommonUtility.PRECISION);
                    lambert.longcm = Math.Round((cs->getPrjParam(MapPrj.MapPrjCentM)), CommonUtility.PRECISION);
                    lambert.latprjo = Math.Round((cs->getPrjParam(MapPrj.MapPrjOriginLat)), CommonUtility.PRECISION);
                    lambert.feast = Math.Round((cs->getPrjParam(MapPrj.MapPrjFE)), CommonUtility.PRECISION);
                    lambert.fnorth = Math.Round((cs->getPrjParam(MapPrj.MapPrjFN)), CommonUtility.PRECISION);
                }
                else if (0 == String.Compare(horizsysStr, "MRCAT", true)) /// Mercator
                {
                    mapprojType mapproj = new mapprojType();
                    horizsysPlanar.Item = mapproj;
                    mapproj.mapprojn = "Mercator";
                    mercatorType mercator = new mercatorType();
                    mapproj.Item = mercator;
                    // ItemElementName tells the serializer which choice Item stands for. In this
                    // branch Item is a standard parallel taken from StdP2, while longcm comes from
                    // StdP1.
                    mercator.ItemElementName = ItemChoiceType.stdparll;
                    mercator.Item = Math.Round(cs->getPrjParam(MapPrj.MapPrjStdP2), CommonUtility.PRECISION);
                    mercator.longcm = Math.Round((cs->getPrjParam(MapPrj.MapPrjStdP1)), CommonUtility.PRECISION);
                    mercator.feast = Math.Round((cs->getPrjParam(MapPrj.MapPrjFE)), CommonUtility.PRECISION);
                    mercator.fnorth = Math.Round((cs->getPrjParam(MapPrj.MapPrjFN)), CommonUtility.PRECISION);
                }
                else if (49 == cmprjTypeEnum) /// Mercator
                {
                    mapprojType mapproj = new mapprojType();
                    horizsysPlanar.Item = mapproj;
                    mapproj.mapprojn = "Mercator";
                    mercatorType mercator = new mercatorType();
                    mapproj.Item = mercator;
                    // This Mercator variant writes a scale factor and a fixed central meridian of
                    // 0. The factor is rounded to CommonUtility.PRECISION digits.
                    mercator.ItemElementName = ItemChoiceType.factor;
                    mercator.Item = Math.Round((cs->getPrjParam(MapPrj.MapPrjScaleFactor)), CommonUtility.PRECISION);
                    mercator.longcm = 0;
                    mercator.feast = Math.Round((cs->getPrjParam(MapPrj.MapPrjFE)), CommonUtility.PRECISION);
                    mercator.fnorth = Math.Round((cs->getPrjParam(MapPrj.MapPrjFN)), CommonUtility.PRECISION);
                }
                else if (15 == cmprjTypeEnum) /// Modified Stereographic for Alaska
                {
                    mapprojType mapproj = new mapprojType();
                    horizsysPlanar.Item = mapproj;
                    mapproj.mapprojn = "Modified Stereographic for Alaska";
                    modsakType modsak = new modsakType();
                    mapproj.Item = modsak;
                    modsak.feast = Math.Round((cs->getPrjParam(MapPrj.MapPrjFE)), CommonUtility.PRECISION);
                    modsak.fnorth = Math.Round((cs->getPrjParam(MapPrj.MapPrjFN)), CommonUtility.PRECISION);
                }
                else if (0 == String.Compare(horizsysStr, "MILLER", true)) /// Miller Cylindrical
                {
                    mapprojType mapproj = new mapprojType();
                    horizsysPlanar.Item = mapproj;
                    mapproj.mapprojn = "Miller Cylindrical";
                    millerType miller = new millerType();
                    mapproj.Item = miller;
                    miller.longcm = Math.Round((cs->getPrjParam(MapPrj.MapPrjStdP1)), CommonUtility.PRECISION);
                    miller.feast = Math.Round((cs->getPrjParam(MapPrj.MapPrjFE)), CommonUtility.PRECISION);
                    miller.fnorth = Math.Round((cs->getPrjParam(MapPrj.MapPrjFN)), CommonUtility.PRECISION);
                }
                else if (0 == String.Compare(horizsysStr, "HOM1XY", true)) /// Oblique Mercator (Hotine)
                {
                    mapprojType mapproj = new mapprojType();
                    horizsysPlanar.Item = mapproj;
                    mapproj.mapprojn = "Oblique Mercator";
                    obqmercType obqmerc = new obqmercType();
                    mapproj.Item = obqmerc;
                    // For this Hotine branch, Item is filled from StdP3 and latprjo from StdP2. No
                    // ItemElementName is set.
                    obqmerc.Item = Math.Round((cs->getPrjParam(MapPrj.MapPrjStdP3)), CommonUtility.PRECISION);
                    obqmerc.latprjo = Math.Round((cs->getPrjParam(MapPrj.MapPrjStdP2)), CommonUtility.PRECISION);
                    obqmerc.feast = Math.Round((cs->getPrjParam(MapPrj.MapPrjFE)), CommonUtility.PRECISION);
                    obqmerc.fnorth = Math.Round((cs->getPrjParam(MapPrj.MapPrjFN)), CommonUtility.PRECISION);
                }
                else if (18 == cmprjTypeEnum) /// Orthographic
                {
                    mapprojType mapproj = new mapprojType();
                    horizsysPlanar.Item = mapproj;
                    mapproj.mapprojn = "Orthographic";
                    orthogrType orthogr = new orthogrType();
                    mapproj.Item = orthogr;
                    // Orthographic center longitude and latitude are read from cs.
                    orthogr.longpc = Math.Round((cs->getPrjParam(MapPrj.MapPrjCentM)), CommonUtility.PRECISION);
                    orthogr.latprjc = Math.Round((cs->getPrjParam(MapPrj.MapPrjOriginLat)), CommonUtility.PRECISION);
                    orthogr.feast = Math.Round((cs->getPrjParam(MapPrj.MapPrjFE)), CommonUtility.PRECISION);
                    orthogr.fnorth = Math.Round((cs->getPrjParam(MapPrj.MapPrjFN)), CommonUtility.PRECISION);
                }
                else if (53 == cmprjTypeEnum) /// Polar Stereographic
                {
                    mapprojType mapproj = new mapprojType();
                    horizsysPlanar.Item = mapproj;
                    mapproj.mapprojn = "Polar Stereographic";
                    polarstType polarst = new polarstType();
                    mapproj.Item = polarst;
                    // Both polar stereographic branches fix svlong at 0. This one writes the
                    // standard parallel from StdP1. The branch below writes the scale factor instead,
                    // and ItemElementName records which of the two was written.
                    polarst.svlong = 0;
                    polarst.Item = Math.Round((cs->getPrjParam(MapPrj.MapPrjStdP1)), CommonUtility.PRECISION);
                    polarst.ItemElementName = ItemChoiceType1.stdparll;
                    polarst.feast = Math.Round((cs->getPrjParam(MapPrj.MapPrjFE)), CommonUtility.PRECISION);
                    polarst.fnorth = Math.Round((cs->getPrjParam(MapPrj.MapPrjFN)), CommonUtility.PRECISION);
                }
                else if (33 == cmprjTypeEnum) /// Polar Stereographic
                {
                    mapprojType mapproj = new mapprojType();
                    horizsysPlanar.Item = mapproj;
                    mapproj.mapprojn = "Polar Stereographic";
                    polarstType polarst = new polarstType();
                    mapproj.Item = polarst;
                    polarst.svlong = 0;
                    polarst.Item = Math.Round((cs->getPrjParam(MapPrj.MapPrjScaleFactor)), CommonUtility.PRECISION);
                    polarst.ItemElementName = ItemChoiceType1.factor;
                    polarst.feast = Math.Round((cs->getPrjParam(MapPrj.MapPrjFE)), CommonUtility.PRECISION);
                    polarst.fnorth = Math.Round((cs->getPrjParam(MapPrj.MapPrjFN)), CommonUtility.PRECISION);
                }
                else if (0 == String.Compare(horizsysStr, "PLYCN", true)) /// Polyconic
                {
                    mapprojType mapproj = new mapprojType();
                    horizsysPlanar.Item = mapproj;
                    mapproj.mapprojn = "Polyconic";
                    polyconType polycon = new polyconType();
                    mapproj.Item = polycon;
                    polycon.longcm = Math.Round((cs->getPrjParam(MapPrj.MapPrjStdP1)), CommonUtility.PRECISION);
                    polycon.latprjo = Math.Round((cs->getPrjParam(MapPrj.MapPrjOriginLat)), CommonUtility.PRECISION);
                    polycon.feast = Math.Round((cs->getPrjParam(MapPrj.MapPrjFE)), CommonUtility.PRECISION);
                    polycon.fnorth = Math.Round((cs->getPrjParam(MapPrj.MapPrjFN)), CommonUtility.PRECISION);
                }
                else if (0 == String.Compare(horizsysStr, "ROBINSON", true)) /// Robinson
                {
                    mapprojType mapproj = new mapprojType();
                    horizsysPlanar.Item = mapproj;
                    mapproj.mapprojn = "Robinson";
                    robinsonType robinson = new robinsonType();
                    mapproj.Item = robinson;
                    robinson.longpc = Math.Round((cs->getPrjParam(MapPrj.MapPrjStdP1)), CommonUtility.PRECISION);
                    robinson.feast = Math.Round((cs->getPrjParam(MapPrj.MapPrjFE)), CommonUtility.PRECISION);
                    robinson.fnorth = Math.Round((cs->getPrjParam(MapPrj.MapPrjFN)), CommonUtility.PRECISION);
                }
                else if (0 == String.Compare(horizsysStr, "SINUS", true)) /// Sinusoidal
                {
                    mapprojType mapproj = new mapprojType();
                    horizsysPlanar.Item = mapproj;
                    mapproj.mapprojn = "Sinusoidal";
                    sinusoidType sinusoid = new sinusoidType();
                    mapproj.Item = sinusoid;
                    sinusoid.longcm = Math.Round((cs->getPrjParam(MapPrj.MapPrjStdP1)), CommonUtility.PRECISION);
                    sinusoid.feast = Math.Round((cs->getPrjParam(MapPrj.MapPrjFE)), CommonUtility.PRECISION);
                    sinusoid.fnorth = Math.Round((cs->getPrjParam(MapPrj.MapPrjFN)), CommonUtility.PRECISION);
                }
                else if (34 == cmprjTypeEnum) /// Space Oblique Mercator (Landsat)
                {
                    mapprojType mapproj = new mapprojType();
                    horizsysPlanar.Item = mapproj;
                    mapproj.mapprojn = "Space Oblique Mercator (Landsat)";
                    spaceobqType spaceobq = new spaceobqType();
                    mapproj.Item = spaceobq;
                    // The Landsat number and path number are not read from cs. Both are written as
                    // the fixed text "0".
                    spaceobq.landsat = "0";
                    spaceobq.pathnum = "0";
                    spaceobq.feast = Math.Round((cs->getPrjParam(MapPrj.MapPrjFE)), CommonUtility.PRECISION);
                    spaceobq.fnorth = Math.Round((cs->getPrjParam(MapPrj.MapPrjFN)), CommonUtility.PRECISION);
                }
                else if (0 == String.Compare(horizsysStr, "OSTERO", true)) /// Stereographic
                {
                    mapprojType mapproj = new mapprojType();
                    horizsysPlanar.Item = mapproj;
                    mapproj.mapprojn = "Stereographic";
                    stereoType stereo = new stereoType();
                    mapproj.Item = stereo;
                    stereo.longpc = Math.Round((cs->getPrjParam(MapPrj.MapPrjCentM)), CommonUtility.PRECISION);
                    stereo.latprjc = Math.Round((cs->getPrjParam(MapPrj.MapPrjOriginLat)), CommonUtility.PRECISION);
                    stereo.feast = Math.Round((cs->getPrjParam(MapPrj.MapPrjFE)), CommonUtility.PRECISION);
                    stereo.fnorth = Math.Round((cs->getPrjParam(MapPrj.MapPrjFN)), CommonUtility.PRECISION);
                }
                else if (0 == String.Compare(horizsysStr, "TM", true)) /// Transverse Mercator
                {
                    mapprojType mapproj = new mapprojType();
                    horizsysPlanar.Item = mapproj;
                    mapproj.mapprojn = "Transverse Mercator";
                    transmerType transmer = new transmerType();
                    mapproj.Item = transmer;
                    transmer.sfctrmer = Math.Round((cs->getPrjParam(MapPrj.MapPrjScaleFactor)), CommonUtility.PRECISION);
                    transmer.longcm = Math.Round((cs->getPrjParam(MapPrj.MapPrjStdP1)), CommonUtility.PRECISION);
                    transmer.latprjo = Math.Round((cs->getPrjParam(MapPrj.MapPrjOriginLat)), CommonUtility.PRECISION);
                    transmer.feast = Math.Round((cs->getPrjParam(MapPrj.MapPrjFE)), CommonUtility.PRECISION);
                    transmer.fnorth = Math.Round((cs->getPrjParam(MapPrj.MapPrjFN)), CommonUtility.PRECISION);
                }
                else if (0 == String.Compare(horizsysStr, "VDGRNTN", true)) /// van der Grinten
                {
                    mapprojType mapproj = new mapprojType();
                    horizsysPlanar.Item = mapproj;
                    mapproj.mapprojn = "van der Grinten";
                    vdgrinType vdgrin = new vdgrinType();
                    mapproj.Item = vdgrin;
                    vdgrin.longcm = Math.Round((cs->getPrjParam(MapPrj.MapPrjStdP1)), CommonUtility.PRECISION);
                    vdgrin.feast = Math.Round((cs->getPrjParam(MapPrj.MapPrjFE)), CommonUtility.PRECISION);
                    vdgrin.fnorth = Math.Round((cs->getPrjParam(MapPrj.MapPrjFN)), CommonUtility.PRECISION);
                }
                else if (0 == String.Compare(horizsysStr, "UTM", true)) /// Universal Transverse Mercator
                {
                    // UTM is written as a grid system instead of a map projection. Its transverse
                    // Mercator parameters are derived from the zone number rather than read one by
                    // one.
                    gridsysType gridsys = new gridsysType();
                    horizsysPlanar.Item = gridsys;
                    gridsys.gridsysn = "Universal Transverse Mercator";
                    utmType utm = new utmType();
                    gridsys.Item = utm;
                    // The zone is StdP1 converted to text with Convert.ToString, without rounding.
                    // A zone of 10 is written as "10".
                    utm.utmzone = Convert.ToString(cs->getPrjParam(MapPrj.MapPrjStdP1));
                    utm.transmer = new transmerType();
                    utm.transmer.sfctrmer = 0.9996;
                    // Central meridian = zone * 6 - 183. Zone 10 gives -123 and zone 31 gives 3,
                    // the middle of each 6-degree band counted east from -180.
                    utm.transmer.longcm = Math.Round(cs->getPrjParam(MapPrj.MapPrjStdP1) * 6 - 183, CommonUtility.PRECISION);
                    utm.transmer.latprjo = 0;

                    // Defaults to meters. The "IF" or "IFOOT" test must come before the foot test,
                    // because a code ending in "IF" would also pass EndsWith("F"). The suffix
                    // tests are case-sensitive, and the substring tests run on the upper-cased
                    // code.
                    double unitFactor = MeterUnitFactor;
                    String unitStr = new String(cs->getUnitCode());
                    if (unitStr.EndsWith("IF") || unitStr.ToUpper().Contains("IFOOT"))
                    {
                        unitFactor = InchFootUnitFactor;
                    }
                    else if (unitStr.EndsWith("F") || unitStr.ToUpper().Contains("FOOT"))
                    {
                        unitFactor = FootUnitFactor;
                    }

                    // 500000 m is restated in the system's unit. Meters give 500000, the
                    // survey-foot factor gives about 1640416.667, and the international foot gives
                    // about 1640419.948.
                    utm.transmer.feast = Math.Round(500000.0 / unitFactor, CommonUtility.PRECISION);
                    // StdP2 is used as the hemisphere sign. Zero or positive gives a false
                    // northing of 0. Negative gives 10000000 m, the southern-hemisphere offset,
                    // restated in the linear unit through unitFactor.
                    if (cs->getPrjParam(MapPrj.MapPrjStdP2) >= 0)
                    {
                        utm.transmer.fnorth = 0;
                    }
                    else
                    {
                        // 10000000 m is restated in the system's linear unit.
                        utm.transmer.fnorth = Math.Round(10000000.0 / unitFactor, CommonUtility.PRECISION);
                    }
        
                }
                #endregion
                // Unit naming is left to ConvertToFGDCUnit, which checks only for FOOT and IFOOT
                // substrings and does not apply the suffix rules used for unitFactor above.
                horizsysPlanar.planci = new planciType();
                horizsysPlanar.planci.plandu = ConvertToFGDCUnit(new string(cs->getUnitCode()));
            }

            // The geodetic block is filled for geographic and planar systems alike, from the datum
            // and spheroid ids and the semi-major axis.
            horizsys.geodetic = new geodeticType();
            horizsys.geodetic.horizdn = new string(cs->getDatumId());
            horizsys.geodetic.ellips = new string(cs->getSpheroidId());
            horizsys.geodetic.semiaxis = Math.Round((cs->getSpheroidAxis()), CommonUtility.PRECISION);
            // The flattening denominator is derived from getSpheroidEccentricSqr as
            // 1 / (1 - sqrt(1 - e^2)). If that value is zero, the division gives Infinity rather
            // than throwing.
            horizsys.geodetic.denflat = Math.Round((1 / (1 - Math.Sqrt(1 - cs->getSpheroidEccentricSqr()))), CommonUtility.PRECISION);

            // Cleanup happens last because every field above reads from cs. After MgCSUtil.delete
            // the pointer is no longer valid for the caller.
            if (null != cs)
            {
                MgCSUtil.unloadEpsgDatabase();
                MgCSUtil.delete(cs);
            }
            return horizsys;
        }

        /// <summary>
        /// Same rule as the public spatial-organization methods. The point bit wins over any other
        /// geometry bits, and everything else is reported as "Vector".
        /// </summary>
        private static String GetDirectSpatialReference(IntPtr conn)
        {
            int geometry = FdoUtil.GetGeometryType(conn);
            return (geometry & (int)FdoGeometryType.FdoGeometryType_Point) != 0 ? "Point" : "Vector";
        }

        private static String GetDirectSpatialReference(IntPtr conn, string schemaName, string featureClassName)
        {
            int geometry = FdoUtil.GetGeometryType(conn, schemaName, featureClassName);
            return (geometry & (int)FdoGeometryType.FdoGeometryType_Point) != 0 ? "Point" : "Vector";
        }

        /// <summary>
        /// Builds one sdtstermType per class across all schemas. Each carries the class's SDTS
        /// object type and its row count as text. An empty schema map gives an empty Items array.
        /// </summary>
        private static ptvctinfType GetPointAndVectorObject(IntPtr conn)
        {
            Dictionary<string, List<string>> dict = FdoUtil.GetStructure(conn);
            string[] keys = new string[dict.Count];
            dict.Keys.CopyTo(keys, 0);
            List<List<string>> nameList = new List<List<string>>();
            for (int i = 0; i < dict.Count; i++)
            {
                List<string> classList = dict[keys[i]];
                for (int j = 0; j < classList.Count; j++)
                {
                    string className = classList[j];
                    // Counts are taken per class through FdoUtil while the map is being walked, so
                    // the connection must stay open for every class in every schema.
                    int CFOCnt = FdoUtil.GetFeatureClassRowCount(conn, keys[i], className);
                    // Bundle layout is [class, row count, schema]. This differs from the [schema,
                    // class] pairs in GetEntityFromConnection, and the indices read below depend
                    // on it.
                    List<string> bundle = new List<string>();
                    bundle.Add(className);
                    bundle.Add(Convert.ToString(CFOCnt));
                    bundle.Add(keys[i]);
                    nameList.Add(bundle);
                }
            }

            ptvctinfType result = new ptvctinfType();
            sdtstermType[] sdtstermArray = new sdtstermType[nameList.Count];
            result.Items = sdtstermArray;
            for (int i = 0; i < nameList.Count; i++)
            {
                sdtstermArray[i] = new sdtstermType();
                sdtstermArray[i].sdtstype = GetSDTSObjectType(conn, nameList[i][2], nameList[i][0]);
                sdtstermArray[i].ptvctcnt = nameList[i][1];
            }
            return result;
        }

        /// <summary>
        /// Single-class form. It returns a one-element array with the same fields as the
        /// connection-wide overload.
        /// </summary>
        private static ptvctinfType GetPointAndVectorObject(IntPtr conn, string schemaName, string featureClassName)
        {
            ptvctinfType ptvctinf = new ptvctinfType();

            sdtstermType[] sdtstermArray = new sdtstermType[1];
            ptvctinf.Items = sdtstermArray;
            sdtstermArray[0] = new sdtstermType();
            sdtstermArray[0].sdtstype = GetSDTSObjectType(conn, schemaName, featureClassName);
            sdtstermArray[0].ptvctcnt = Convert.ToString(FdoUtil.GetFeatureClassRowCount(conn, schemaName, featureClassName));
            return ptvctinf;
        }

        /// <summary>
        /// Checks bits in the order point, line, region, and the first one set decides the label.
        /// Example: a mask with both line and region bits gives "String". A mask with none of the
        /// three gives an empty string.
        /// </summary>
        private static string GetSDTSObjectType(IntPtr conn)
        {
            string result;
            int geometry = FdoUtil.GetGeometryType(conn);
            if ((geometry & (int)FdoGeometryType.FdoGeometryType_Point) != 0)
            {
                result = "Entity Point";
            }
            else if ((geometry & (int)FdoGeometryType.FdoGeometryType_Line) != 0)
            {
                result = "String";
            }
            else if ((geometry & (int)FdoGeometryType.FdoGeometryType_Region) != 0)
            {
                result = "G-polygon";
            }
            else
            {
                result = string.Empty;
            }
            return result;
        }

        /// <summary>
        /// Same precedence as the connection-level overload, applied to one class's geometry mask.
        /// </summary>
        private static string GetSDTSObjectType(IntPtr conn, string schemaName, string featureClassName)
        {
            string result;
            int geometry = FdoUtil.GetGeometryType(conn, schemaName, featureClassName);
            if ((geometry & (int)FdoGeometryType.FdoGeometryType_Point) != 0)
            {
                result = "Entity Point";
            }
            else if ((geometry & (int)FdoGeometryType.FdoGeometryType_Line) != 0)
            {
                result = "String";
            }
            else if ((geometry & (int)FdoGeometryType.FdoGeometryType_Region) != 0)
            {
                result = "G-polygon";
            }
            else
            {
                result = string.Empty;
            }
            return result;
        }

        /// <summary>
        /// Tests for "IFOOT" before "FOOT" because "IFOOT" contains "FOOT". Matching runs on the
        /// upper-cased code, so case does not matter. Any code with neither substring, including an
        /// empty one, is reported as "meters".
        /// </summary>
        private static string ConvertToFGDCUnit(string unit)
        {
            if (unit.ToUpper().Contains("IFOOT"))
            {
                return "international feet";
            }
            else if (unit.ToUpper().Contains("FOOT"))
            {
                return "survey feet";
            }
            else
            {
                return "meters";
            }
        }

        /// <summary>
        /// Pure form of the Point-or-Vector rule. It works on a mask the caller already holds
        /// instead of querying a connection.
        /// </summary>
        private static string ConvertGeometryTypeToDirectSpatialReference(int geometryType)
        {
            if ((geometryType & (int)FdoGeometryType.FdoGeometryType_Point) != 0)
            {
                return "Point";
            }
            return "Vector";
        }

        /// <summary>
        /// Pure form of the SDTS label rule, with the same point, line, region precedence. It
        /// returns an empty string when none of those bits is set.
        /// </summary>
        private static string ConvertGeometryTypeToSDTSObjectType(int geometryType)
        {
            if ((geometryType & (int)FdoGeometryType.FdoGeometryType_Point) != 0)
            {
                return "Entity Point";
            }
            else if ((geometryType & (int)FdoGeometryType.FdoGeometryType_Line) != 0)
            {
                return "String";
            }
            else if ((geometryType & (int)FdoGeometryType.FdoGeometryType_Region) != 0)
            {
                return "G-polygon";
            }
            return string.Empty;
        }
        #endregion
    }
}
