/*
 * Static helpers for the point cloud UI. Source point clouds (LAS, text, XYZ, ISD) and grid
 * outputs (GeoTiff, ESRI ASCII) are told apart by their lowercased extension through the suffix
 * constants, output and temporary names are built from those suffixes, and output paths are
 * checked before use. Filter text such as "1,3-5" is parsed by ParseFilterRangeStatement and
 * TryParseRange into Range lists, turned into SelectionDef filters by BuildAttributeFilter, read
 * back by BuildAttributeRanges and written out again by GetCurrentFilterText. Coordinate systems
 * are translated between catalog codes and EPSG numbers, with 0 and the NoCSToShow text both
 * meaning none. The four status bitmaps are static and shared by every row header image built
 * here.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Globalization;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using Microsoft.Windows.Controls;
using Autodesk.Gis.Map.PointCloud.UI.Properties;
using Autodesk.AutoCAD.Windows;
using Autodesk.AutoCAD.Utilities.PointCloud;
using Autodesk.Gis.Map.PointCloud.Manager;
using OSGeo.MapGuide;
using Microsoft.Win32;
using Autodesk.AutoCAD.DatabaseServices;
using System.Windows.Media.Imaging;

namespace Autodesk.Gis.Map.PointCloud.UI
{
    public static class Utility
    {
        // File suffix
        public const string TxtSuffix		= ".txt";
        public const string CsvSuffix		= ".csv";
        public const string PrnSuffix		= ".prn";
        public const string IsdSuffix		= ".isd";
        public const string LasSuffix		= ".las";
        public const string XyzSuffix		= ".xyz";

        /// <summary>
        /// TryGetGridFileType accepts both .tif and .tiff as GeoTiff, while GetDefaultOutput always
        /// appends .tif. The suffixes are lowercase because extensions are lowercased before they
        /// are matched against them.
        /// </summary>
        public const string TifSuffix		= ".tif";
        public const string TiffSuffix      = ".tiff";
        public const string AscSuffix		= ".asc";

        //For display
        public static string StrMergeGroup = Properties.Resources.MergeGroup;

        //Private members
        private static System.Uri ProcessingJobUri = new Uri("/Autodesk.Map.PointCloud.UI;component/Resources/processing_14x14.ico", UriKind.RelativeOrAbsolute);
        /// <summary>
        /// Each status bitmap is created once, when the class is initialized, and the same instance
        /// becomes the Source of every Image that CreateImage returns; only the Image element is
        /// new on each call.
        /// </summary>
        private static BitmapImage ProcessingJobImg = new BitmapImage(ProcessingJobUri);
        private static System.Uri JobCompletedUri = new Uri("/Autodesk.Map.PointCloud.UI;component/Resources/success.ico", UriKind.RelativeOrAbsolute);
        private static BitmapImage JobCompletedImg = new BitmapImage(JobCompletedUri);
        private static System.Uri JobInQueueUri = new Uri("/Autodesk.Map.PointCloud.UI;component/Resources/processing_gray_14x14.ico", UriKind.RelativeOrAbsolute);
        private static BitmapImage JobInQueueImg = new BitmapImage(JobInQueueUri);
        private static System.Uri ProcessingErrorUri = new Uri("/Autodesk.Map.PointCloud.UI;component/Resources/problem.ico", UriKind.RelativeOrAbsolute);
        private static BitmapImage ProcessingErrorImg = new BitmapImage(ProcessingErrorUri);

        /// <summary>
        /// initialize datum wrapper information
        /// </summary>
        /// <param name="sourceFile">point cloud file name</param>
        /// <param name="datum">optimize editing point cloud</param>
        public static void InitDatumWrapper(string sourceFile, IDatumWrapper datum)
        {
            // ISD and LAS files have their EPSG code and elevation and intensity ranges read
            // through ISDFileInfo and LASFileInfo. Every other type gets EPSG 0, which
            // EPSGCodeToMentorCode shows as the no-coordinate-system text, and 0..0 ranges, which
            // GetRangeText shows as unavailable because min equals max.
            switch (GetSourceFileType(sourceFile))
            {
                case SourceFileType.ISD:
                    ISDFileInfo isdInfo = new ISDFileInfo(sourceFile);
                    datum.EmbeddedEPSGCode = isdInfo.EPSG;
                    datum.ElevationRange = new Utility.Range(isdInfo.ZMin, isdInfo.ZMax);
                    datum.IntensityRange = new Utility.Range(isdInfo.IntensityMin, isdInfo.IntensityMax);
                    break;
                case SourceFileType.LAS:
                    LASFileInfo lasInfo = new LASFileInfo(sourceFile);
                    datum.EmbeddedEPSGCode = lasInfo.EPSG;
                    datum.ElevationRange = new Utility.Range(lasInfo.ZMin, lasInfo.ZMax);
                    datum.IntensityRange = new Utility.Range(lasInfo.IntensityMin, lasInfo.IntensityMax);
                    break;
                case SourceFileType.XYZ:
                case SourceFileType.TXT:
                    datum.EmbeddedEPSGCode = 0;
                    datum.ElevationRange = new Range(0.0, 0.0);
                    datum.IntensityRange = new Range(0.0, 0.0);
                    break;
                default:
                    datum.EmbeddedEPSGCode = 0;
                    datum.ElevationRange = new Range(0.0, 0.0);
                    datum.IntensityRange = new Range(0.0, 0.0);
                    break;
            }
        }


        /// <summary>
        /// Check whether the output file name is invalid or its directory does not exist
        /// This function is for output file
        /// </summary>
        public static bool OutputfileDirectoryInvalid(string sFileName)
        {
            // Returns true, meaning unusable, for null or empty input, an empty base name such as
            // "C:\out\.isd", a name with no folder part such as "scan.isd", a trailing separator,
            // a folder that does not exist, or any exception from the Path methods. Only the
            // folder has to exist; the file itself may be new.
            try
            {
                if (string.IsNullOrEmpty(sFileName))
                {
                    return true;
                }
                
                string strFileName = Path.GetFileNameWithoutExtension(sFileName);
                if (string.IsNullOrEmpty(strFileName))
                {
                    return true;
                }

                string dirPath = Path.GetDirectoryName(sFileName);
                if (string.IsNullOrEmpty(dirPath))
                {
                    return true;
                }
                if (sFileName.EndsWith("\\") || sFileName.EndsWith("/"))
                {
                    return true;
                }
                return (!Directory.Exists(dirPath));
            }
            catch (Exception)
            {
                return true;
            }
        }

        /// <summary>
        /// Check whether output file exists
        /// </summary>
        public static bool OutputfileExists(string sFileName)
        {
            // Invalid names give false rather than an exception, so false means either no such
            // file or a path that could not be written.
            if (OutputfileDirectoryInvalid(sFileName))
            {
                return false;
            }
            return File.Exists(sFileName);
        }

        /// <summary>
        /// Get optimized point cloud (ISD) creation time
        /// </summary>
        /// <param name="path">ISD path</param>
        /// <returns>creation time</returns>
        public static DateTime? GetPCCreationTime(string path)
        {
            // Null means the path is empty, fails OutputfileDirectoryInvalid, or names no existing
            // file.
            if (string.IsNullOrEmpty(path) || !OutputfileExists(path))
            {
                return null;
            }

            // The later of the two timestamps is returned. A copied file, for example, can have a
            // creation time newer than its last write time, and then the creation time wins.
            DateTime dt1 = File.GetLastWriteTime(path);
            DateTime dt2 = File.GetCreationTime(path);
           
            return (dt1 < dt2 ? dt2 : dt1);
        }


        /// <summary>
        /// Convert from MentorCode to EPSG
        /// This function will verify whether the csCode returned is valid in Ambercore
        /// </summary>
        public static ushort MentorCodeToEPSGCode(string strMentorCode)
        {
            // 0 stands for no coordinate system. It is returned for empty input, for the
            // NoCSToShow text (the input is lowercased first and compared with the resource string
            // as stored), for a code the MapGuide dictionary does not hold, and for an EPSG code
            // that the MapPCUtil validity check rejects.
            ushort uRes = 0;
            string strUnknownCS = Resources.NoCSToShow;

            if ((string.IsNullOrEmpty(strMentorCode))
                || (strMentorCode.ToLowerInvariant().Equals( strUnknownCS ) ))
            {
                uRes = 0;
            }
            else
            {
                MgCoordinateSystemFactory csFactory = new MgCoordinateSystemFactory();
                MgCoordinateSystemCatalog csCatalog = csFactory.GetCatalog();
                MgCoordinateSystemDictionary csDictionary = csCatalog.GetCoordinateSystemDictionary();

                // Has is checked before GetCoordinateSystem, so an unknown code leaves uRes at 0
                // without reaching the lookup.
                if (csDictionary.Has(strMentorCode))
                {
                    MgCoordinateSystem cs = csDictionary.GetCoordinateSystem(strMentorCode);
                    if (cs != null)
                    {
                        uRes = (ushort)cs.EpsgCode;
                    }
                }
            }
            // The validity check runs only on a nonzero result, so a code found in the dictionary
            // can still be turned back into 0 here.
            if (0 != uRes)
            {
                if (!MapPCUtil.IsAmbercoreValidEPSG(uRes))
                {
                    uRes = 0;
                }
            }
            return uRes;
        }

        /// <summary>
        /// Convert EPSGCode to MentorCode
        /// </summary>
        public static string EPSGCodeToMentorCode(ushort EPSGCode)
        {
            string strCodeToShow = null;
            string strUnknownCS = Resources.NoCSToShow;
            // EPSG 0 is never sent to the converter; it maps straight to the NoCSToShow text, the
            // same text that MentorCodeToEPSGCode turns back into 0.
            if (EPSGCode == 0)
            {
                strCodeToShow = strUnknownCS;
            }
            else
            {
                MgCoordinateSystemFactory csFactory = new MgCoordinateSystemFactory();
                MgCoordinateSystemCatalog csCatalog = csFactory.GetCatalog();
                MgCoordinateSystemFormatConverter converter = csCatalog.GetFormatConverter();
                strCodeToShow = converter.CodeToCode(1, EPSGCode.ToString(), 0);
            }

            // An empty or null answer from the converter also falls back to the NoCSToShow text,
            // so the result is that resource text whenever no code was found.
            if (string.IsNullOrEmpty(strCodeToShow))
            {
                strCodeToShow = strUnknownCS;
            }
            
            return strCodeToShow;
        }

        /// <summary>
        /// generate the row header image according to the image status
        /// </summary>
        public static Image GetRowHeaderImage(RowHeaderImageStatusType imageStatus)
        {
            Image retImage = null;
            // Default and any status not listed give null, meaning no icon. The four problem
            // statuses (processing error, missing source, missing output, no coordinate system)
            // all share the same error icon.
            switch (imageStatus)
            {
                case RowHeaderImageStatusType.Default:
                    retImage = null;
                    break;
                case RowHeaderImageStatusType.JobCompleted:
                    retImage = CreateImage(JobCompletedImg);
                    break;
                case RowHeaderImageStatusType.JobQueued:
                    retImage = CreateImage(JobInQueueImg);
                    break;
                case RowHeaderImageStatusType.ProcessingJob:
                    retImage = CreateImage(ProcessingJobImg);
                    break;
                case RowHeaderImageStatusType.ProcessingError:
                case RowHeaderImageStatusType.SourceFileNotExists:
                case RowHeaderImageStatusType.OutputFileNotExists:
                case RowHeaderImageStatusType.NoCS:
                    retImage = CreateImage(ProcessingErrorImg);
                    break;
                default:
                    retImage = null;
                    break;
            }
            return retImage;
        }

        private static Image CreateImage(BitmapImage bitImage)
        {
            // Every image is sized 16 by 16 and centered, whatever the pixel size of the bitmap,
            // so all status icons line up in the row header.
            Image image = new Image()
            {
                Width = 16,
                Height = 16,
                HorizontalAlignment = HorizontalAlignment.Center,
                VerticalAlignment = VerticalAlignment.Center,
                Source = bitImage
            };
            return image;
        }

        /// <summary>
        /// Get output file name with specified extension from file name;
        /// </summary>
        /// <param name="fileName">File name</param>
        /// <param name="ext">Extension we what</param>
        /// <returns>Output file name</returns>
        public static string GetOutputFileNameWithExt(string fileName, string ext)
        {
            // Keeps the folder and base name and swaps the extension, which must include its dot:
            // "C:\data\scan.las" with ".isd" gives "C:\data\scan.isd". A bare "scan.las" has an
            // empty folder part and gives "\scan.isd".
            if (string.IsNullOrEmpty(fileName) || string.IsNullOrEmpty(ext))
            {
                return string.Empty;
            }
            string sourceFileName = Path.GetFileNameWithoutExtension(fileName);
            string sourceDir = Path.GetDirectoryName(fileName);
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            sb.Append(sourceDir);
            sb.Append("\\");
            sb.Append(sourceFileName);
            sb.Append(ext);
            return sb.ToString();
        }

        /// <summary>
        /// Get default output file name
        /// </summary>
        public static string GetDefaultOutput(string src, bool isPointCloud)
        {
            // Point cloud sources default to an .isd next to the source and anything else to a
            // .tif; both go through GetOutputFileNameWithExt, so a null or empty src gives an
            // empty string.
            return isPointCloud ? GetOutputFileNameWithExt(src, IsdSuffix) : GetOutputFileNameWithExt(src, TifSuffix);
        }

        /// <summary>
        /// Get source file type
        /// </summary>
        /// <param name="sourceName">source projcet file name</param>
        /// <returns>source file type</returns>
        public static SourceFileType GetSourceFileType(string sourceName)
        {
            // Matching ignores case because the extension is lowercased, so "A.LAS" is LAS. The
            // extensions .txt, .csv and .prn all count as TXT; a null or empty name, or any other
            // extension, gives NotSupported.
            SourceFileType ty = SourceFileType.NotSupported;
            if (!string.IsNullOrEmpty(sourceName))
            {
                string ext = Path.GetExtension(sourceName).ToLowerInvariant();
                switch (ext)
                {
                    case LasSuffix:
                        ty = SourceFileType.LAS;
                        break;
                    case TxtSuffix:
                    case CsvSuffix:
                    case PrnSuffix:
                        ty = SourceFileType.TXT;
                        break;
                    case XyzSuffix:
                        ty = SourceFileType.XYZ;
                        break;
                    case IsdSuffix:
                        ty = SourceFileType.ISD;
                        break;
                    default:
                        ty = SourceFileType.NotSupported;
                        break;
                }
            }
            return ty;
        }

        /// <summary>
        /// Get file type from source file name;
        /// </summary>
        /// <param name="sourceName">sourceName File name</param>
        /// <param name="ft">source file type</param>
        public static bool TryGetGridFileType(string sourceName, out FileType ft)
        {
            // ft is set to GeoTiff even when false is returned, so only the return value says
            // whether ft is meaningful.
            bool isOK = false;
            ft = FileType.GeoTiff;
            string ext = string.Empty;
            try
            {
                // For a null name GetExtension returns null and ToLowerInvariant throws; the catch
                // turns that into false, as it does for any other exception here.
                ext = Path.GetExtension(sourceName).ToLowerInvariant();
            }
            catch(Exception)
            {
                return false;
            }
            switch (ext)
            {
                case AscSuffix:
                    ft = FileType.ESRIAsc;
                    isOK = true;
                    break;
                case TiffSuffix:
                case TifSuffix:
                    ft = FileType.GeoTiff;
                    isOK = true;
                    break;
                default:
                    isOK = false;
                    break;
            };
            return isOK;
        }

        /// <summary>
        /// Get temporary file name
        /// </summary>
        /// <returns>file name</returns>
        private static string GetTempFileName(string suffix)
        {
            // The MAPPOINTCLOUDTEMPDIR system variable is tried first. If reading it throws,
            // including when a null value reaches ToString, the empty string sends the code to the
            // system temp fallback below.
            string sTempPath = "";

            // First check sys var MAPPOINTCLOUDTEMPDIR
            try
            {
                sTempPath = Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("MAPPOINTCLOUDTEMPDIR").ToString();
            }
            catch (Exception) { }

            // The folder must exist. A trailing backslash is added if missing, then 32-digit GUID
            // names plus the suffix are tried until one does not exist; no file is created in this
            // branch.
            if (sTempPath.Length > 0 && Directory.Exists(sTempPath))
            {
                if (!sTempPath.EndsWith("\\"))
                {
                    sTempPath += "\\";
                }
                string file;
                do
                {
                    file = sTempPath;
                    file += Guid.NewGuid().ToString("N");
                    file += suffix;
                } while (File.Exists(file));

                return file;
            }

            // Path.GetTempFileName creates an empty .tmp file on disk, which is deleted again. The
            // name returned here is that name plus the suffix, e.g. "tmp1A2.tmp.isd".
            string tempFile = Path.GetTempFileName();
            File.Delete(tempFile);
            return tempFile + suffix;
        }

        /// <summary>
        /// Get temp file name for generated optimted point cloud
        /// </summary>
        /// <returns>Temp file name</returns>
        public static string GetTempISDFileName()
        {
            return GetTempFileName(IsdSuffix);
        }

        /// <summary>
        /// Get temp file name for generated optimted point cloud
        /// </summary>
        /// <returns>Temp file name</returns>
        public static string GetTempXYZFileName()
        {
            return GetTempFileName(XyzSuffix);
        }

        /// <summary>
        /// A plain mutable pair whose constructor neither orders nor checks the bounds. Ranges
        /// parsed by TryParseRange come out with min &lt;= max, while ranges from other sources
        /// keep the order they were given in.
        /// </summary>
        public class Range
        {
            public Range(double min, double max)
            {
                this.min = min;
                this.max = max;
            }
            public double min;
            public double max;
        }

        /// <summary>
        /// NotSupported is what GetSourceFileType returns for every unknown extension, and
        /// InitDatumWrapper handles it the same way as XYZ and TXT.
        /// </summary>
        public enum SourceFileType
        {
            LAS = 0,
            XYZ = 1,
            ISD = 2,
            TXT = 3,
            NotSupported = 4,
        }

        /// <summary>
        /// The element itself is tested first, so passing a T returns it. The walk ends with null
        /// at the root, at a null start, or at the first parent that is not a UIElement.
        /// </summary>
        public static T FindVisualParent<T>(UIElement element) where T : UIElement
        {
            UIElement parent = element;
            while (parent != null)
            {
                T correctlyTyped = parent as T;
                if (correctlyTyped != null)
                {
                    return correctlyTyped;
                }
                parent = VisualTreeHelper.GetParent(parent) as UIElement;
            }
            return null;
        }

        /// <summary>
        /// Depth-first search that tests each child before descending into it and returns the first
        /// match. The parent itself is never tested, and default(T), which is null, means nothing
        /// below matched.
        /// </summary>
        public static T FindVisualChild<T>(Visual parent) where T : Visual
        {
            T child = default(T);

            int numVisuals = VisualTreeHelper.GetChildrenCount(parent);
            for (int i = 0; i < numVisuals; i++)
            {
                Visual v = (Visual)VisualTreeHelper.GetChild(parent, i);
                child = v as T;
                if (child == null)
                {
                    child = FindVisualChild<T>(v);
                }
                if (child != null)
                {
                    break;
                }
            }

            return child;
        }

        /// <summary>
        /// Retrieve the BaseDataGrid control from an event happen in it's child's context;
        /// </summary>
        /// <param name="e">event args</param>
        /// <returns>DataGrid control</returns>
        public static BaseDataGrid GetDataGridOnEvent(RoutedEventArgs e)
        {
            // Only the nearest DataGrid above the event source is considered; if it is not a
            // BaseDataGrid the result is null, even when a BaseDataGrid sits further up. A source
            // that is not a FrameworkElement also gives null.
            Microsoft.Windows.Controls.DataGrid parent = FindVisualParent<Microsoft.Windows.Controls.DataGrid>(e.OriginalSource as FrameworkElement);
            return parent as BaseDataGrid;
        }

        /// <summary>
        /// Retrieve the DataGridRow control from a mouse event happen in it's child's context;
        /// </summary>
        /// <param name="e">event args</param>
        /// <returns>DataGridRow control</returns>
        public static Microsoft.Windows.Controls.DataGridRow GetDataGridRowOnEvent(System.Windows.Input.MouseEventArgs e)
        {
            // Null when the event source is not a FrameworkElement or no DataGridRow lies above
            // it.
            Microsoft.Windows.Controls.DataGridRow res = FindVisualParent<Microsoft.Windows.Controls.DataGridRow>(e.OriginalSource as FrameworkElement);
            return res;
        }

        /// <summary>
        /// Splits on '-', so a leading dash marks a negative number. "5" gives 5..5, "-5" gives
        /// -5..-5 and "-5-3" gives -5..3. "2--4" gives -4..2 after the swap, and "-5--3" gives
        /// -5..-3. Any other split fails, so "1e-5" is rejected because "1e" does not parse. A null
        /// range throws and an empty one returns false. Numbers parse with the invariant culture.
        /// </summary>
        public static bool TryParseRange(string range, out double min, out double max)
        {
            // min and max are set to 0 first, but after a failure they may hold a partly parsed
            // value, so read them only when true is returned.
            bool ret = false;
            min = max = 0.0;
            string[] arr = range.Split(new char[] { '-' });
            double dd;
            // No dash means a single value. TryParseNumber accepts leading and trailing spaces, so
            // " 4 " gives 4..4.
            if (1 == arr.Length)
            {
                if (TryParseNumber(arr[0], out dd))
                {
                    ret = true;
                    min = max = dd;
                }
            }
            else if (2 == arr.Length)
            {
                // An empty first part means the text began with a dash, as in "-5". "5-" has an
                // empty second part, which fails to parse and returns false.
                if (string.IsNullOrEmpty(arr[0]))
                {
                    if (TryParseNumber(arr[1], out dd))
                    {
                        ret = true;
                        min = max = -dd;
                    }
                }
                else
                {
                    // Two plain numbers, as in "2-7".
                    if (TryParseNumber(arr[0], out min) && TryParseNumber(arr[1], out max))
                    {
                        ret = true;
                    }
                }
            }
            else if (3 == arr.Length)
            {
                // Three parts with the first one empty give a negative lower bound, as in "-5-3".
                // Text like "--5" also lands here and fails because the middle part is empty.
                if (string.IsNullOrEmpty(arr[0]))
                {
                    if (TryParseNumber(arr[1], out min) && TryParseNumber(arr[2], out max))
                    {
                        ret = true;
                        min = -min;
                    }
                }
                else if (string.IsNullOrEmpty(arr[1]))
                {
                    // Three parts with the middle one empty give a negative upper bound, as in
                    // "2--4", which gives 2 and -4 before the swap. Three non-empty parts, as in
                    // "1-2-3", match neither branch and return false.
                    if (TryParseNumber(arr[0], out min) && TryParseNumber(arr[2], out max))
                    {
                        ret = true;
                        max = -max;
                    }
                }
            }
            else if (4 == arr.Length)
            {
                // Four parts need both the first and the third to be empty, the "-5--3" form. Any
                // other four-part split returns false, as does any text with five or more parts.
                if (string.IsNullOrEmpty(arr[0]) && string.IsNullOrEmpty(arr[2]))
                {
                    if (TryParseNumber(arr[1], out min) && TryParseNumber(arr[3], out max))
                    {
                        ret = true;
                        min = -min;
                        max = -max;
                    }
                }
            }

            // Ordering is applied to every successful form, so "7-2" gives 2..7.
            if (ret && (min > max))
            {
                double temp = min;
                min = max;
                max = temp;
            }

            return ret;
        }
        
        public static bool ParseFilterRangeStatement(string statement, out List<Range> ranges)
        {
            // A null or empty statement is a success with an empty list. One unparsable piece
            // clears the whole list and returns false, so callers never get a partial filter;
            // "1,,3" and a trailing "1," fail because the empty piece does not parse. Duplicate
            // and overlapping ranges are kept as given.
            bool ret = true;
            ranges = new List<Range>();
            if (!string.IsNullOrEmpty(statement))
            {
                string[] arr = statement.Split(new char[]{','});
                double min, max;
                foreach (string s in arr)
                {
                    if (TryParseRange(s, out min, out max))
                    {
                        ranges.Add(new Utility.Range(min, max));
                    }
                    else
                    {
                        ranges.Clear();
                        ret = false;
                        break;
                    }
                }
            }
            return ret;
        }

        public static List<SelectionDef> BuildAttributeFilter(SelType st, List<Range> ranges)
        {
            // One SelectionDef is made per range, in list order. Classification bounds are cast to
            // byte, which drops the fraction (2.7 becomes 2), and intensity bounds are cast to
            // float. For any other SelType a SelectionDef is still added for each range, with no
            // Init call made.
            List<SelectionDef> sds = new List<SelectionDef>();

            SelectionDef def;
            foreach (Utility.Range r in ranges)
            {
                def = new SelectionDef();
                switch (st)
                {
                    case SelType.Classification:
                        def.InitClass((byte)r.min, (byte)r.max);
                        break;
                    case SelType.Elevation:
                        def.InitElevation(r.min, r.max);
                        break;
                    case SelType.Intensity:
                        def.InitIntensity((float)r.min, (float)r.max);
                        break;
                    default:
                        break;
                }
                sds.Add(def);
            }
            return sds; 
        }

        public static List<Range> BuildAttributeRanges(List<SelectionDef> filter, SelType st)
        {
            List<Range> ranges = new List<Range>();
            foreach (SelectionDef sd in filter)
            {
                // Only definitions whose own type equals st are read back, so one mixed filter
                // list can be passed in once per SelType. Classification bytes and intensity
                // floats widen to double without loss before GetCurrentFilterText formats them.
                if (sd.GetType() == st)
                {
                    switch (sd.GetType())
                    {
                        case SelType.Classification:
                            byte bclsmin = 0;
                            byte bclsmax = 0;
                            sd.GetClassificationParams(ref bclsmin, ref bclsmax);
                            ranges.Add(new Range(bclsmin, bclsmax));
                            break;
                        case SelType.Elevation:
                            double dmin = 0;
                            double dmax = 0;
                            sd.GetElevationParams(ref dmin, ref dmax);
                            ranges.Add(new Range(dmin, dmax));
                            break;
                        case SelType.Intensity:
                            float fmin = 0;
                            float fmax = 0;
                            sd.GetIntensityParams(ref fmin, ref fmax);
                            ranges.Add(new Range(fmin, fmax));
                            break;
                        default:
                            break;

                    }
                }
            }
            return ranges; 
        }

        public static bool GetTotalRange(SelType st, out double min, out double max)
        {
            bool ret = false;
            Stylization cs = null, es = null, iss = null;
            min = max = 0.0;
            // All three stylization objects are fetched in one call. The result is true only when
            // that call succeeds and the object for st is non-null; otherwise min and max stay 0.
            if (MapPCUtil.GetStylizationData(ref cs, ref es, ref iss))
            {
                switch (st)
                {
                    case SelType.Classification:
                        if (cs != null)
                        {
                            max = cs.maxValue;
                            min = cs.minValue;
                            ret = true;
                        }
                        break;
                    case SelType.Elevation:
                        if (es != null)
                        {
                            max = es.maxValue;
                            min = es.minValue;
                            ret = true;
                        }
                        break;
                    case SelType.Intensity:
                        if (iss != null)
                        {
                            max = iss.maxValue;
                            min = iss.minValue;
                            ret = true;
                        }
                        break;
                    default:
                        break;
                }
            }
            return ret;
        }

        public static string GetRangeText(SelType st)
        {
            // Falls back to the Unavailable text when no total range exists for st.
            string txt = Resources.Unavailable;
            double min, max;
            if (GetTotalRange(st, out min, out max))
            {
                txt = GetRangeText(st, min, max);
            }
            return txt;
        }

        private static string GetRangeText(SelType st, double min, double max)
        {
            string txt = Resources.Unavailable;

            // Equal bounds, including the 0..0 defaults set by InitDatumWrapper, show as
            // unavailable. Otherwise both bounds use two decimals and the invariant culture,
            // joined by a dash: 1.5 and 80 give "1.50-80.00", and -5 and 3 give "-5.00-3.00",
            // which TryParseRange would read back as -5..3.
            if (min == max)
            {
                txt = Resources.Unavailable;
            }
            else
            {
                txt = min.ToString(Precision, CultureInfo.InvariantCulture) + '-' + max.ToString(Precision, CultureInfo.InvariantCulture);
            }
            return txt;
        }

        public static string GetRangeText(DataGridItem dataGridItem, SelType st)
        {
            string txt = Resources.Unavailable;
            if (dataGridItem != null)
            {
                double min = 0.0;
                double max = 0.0;
                
                // For a group, the range returned by GetMergeGroupRange is stored into the datum
                // wrapper, replacing the range held there, before it is read. Any SelType other
                // than elevation or intensity leaves min and max at 0, so the text is Unavailable.
                IDatumWrapper impl = dataGridItem._imp._datumImp;
                if(SelType.Elevation == st)
                {
                    if (dataGridItem.IsGroup)
                    {
                        impl.ElevationRange = (dataGridItem._imp as ItemImp_Group).GetMergeGroupRange(st);
                    }

                    min = impl.ElevationRange.min;
                    max = impl.ElevationRange.max;
                }
                else if(SelType.Intensity == st)
                {
                    if (dataGridItem.IsGroup)
                    {
                        impl.IntensityRange = (dataGridItem._imp as ItemImp_Group).GetMergeGroupRange(st);
                    }

                    min = impl.IntensityRange.min;
                    max = impl.IntensityRange.max;
                }
                
                txt = GetRangeText(st, min, max);
            }
            return txt;
        }

        /// <summary>
        /// Writes ranges back in the syntax ParseFilterRangeStatement reads, e.g. 1..1 and 3..5
        /// give "1,3-5", and the last comma is trimmed. A null list gives an empty string. Numbers
        /// are written with the invariant culture and without exponents.
        /// </summary>
        public static string GetCurrentFilterText(List<Range> ranges, SelType st)
        {
            if (ranges == null)
            {
                return string.Empty;
            }

            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            foreach (Utility.Range r in ranges)
            {
                // A single value such as 4..4 is written as "4". Negative bounds keep their sign,
                // so -5..-3 gives "-5--3", the form that TryParseRange reads back.
                if (r.min == r.max)
                {
                    sb.Append(FormatFilterNumber(r.min));
                    sb.Append(Comma);
                }
                else
                {
                    sb.Append(FormatFilterNumber(r.min));
                    sb.Append(Dash);
                    sb.Append(FormatFilterNumber(r.max));
                    sb.Append(Comma);
                }
            }
            // The guard keeps an empty list from calling Remove at index -1, which would throw; an
            // empty list gives an empty string.
            if (0 < sb.Length)
            {
                sb.Remove(sb.Length - 1, 1);
            }
            return sb.ToString();
        }

        // Enough decimal places for the smallest double, so no exponent is written.
        private static string FormatFilterNumber(double d)
        {
            // For example, 0.00001 is written as "0.00001", not "1E-05", which TryParseRange would
            // split at its dash; 5.0 is written as "5" because the # places are optional.
            return d.ToString("0." + new string('#', 324), CultureInfo.InvariantCulture);
        }

        private static bool TryParseNumber(string s, out double d)
        {
            // Float allows surrounding spaces, a leading sign, a decimal point and an exponent,
            // and AllowThousands allows group commas. Because ParseFilterRangeStatement splits on
            // commas first, "1,000" arrives here as two pieces, 1 and 000.
            return Double.TryParse(s, NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out d);
        }


        /// <summary>
        /// Dash and Comma are the separators GetCurrentFilterText writes. TryParseRange and
        /// ParseFilterRangeStatement split on the same characters written as literals, so changing
        /// only one side breaks the round trip.
        /// </summary>
        public const char Dash = '-';
        public const char Comma = ',';
        public const string Slash = "\\";
        /// <summary>
        /// Format for the displayed total range in GetRangeText, not for filter text.
        /// </summary>
        public const string Precision = "0.00";
        
        /// <summary>
        /// Check the input string does not contain bad-chars <>='":|\/*%?&,;
        /// </summary>
        public static bool CheckForValidName(string sInputString)
        {
            // Null or empty names are rejected too. The list matches the default list in
            // ReplaceBadChars, except that '.' is allowed here.
            if(string.IsNullOrEmpty(sInputString))
            {
                return false;
            }

            char[] charsNotValid = { '<', '>', '=', ':', '|', '\'', '"', '*', '/', '\\', '%', '?', '&', ',', ';' };

            if(-1 != sInputString.IndexOfAny(charsNotValid))
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Replace all the bad chars to another string
        /// </summary>
        /// <param name="sInputString"></param>
        /// <param name="sReplaceBy"></param>
        public static string ReplaceBadChars(string sInputString, string sReplaceBy, char[] charsToBeReplaced)
        {
            string sRetString = sInputString;
            char[] charsNotValid = charsToBeReplaced;
            if (!string.IsNullOrEmpty(sRetString))
            {
                // A null or empty character list falls back to the default list, which, unlike the
                // one in CheckForValidName, also contains '.'.
                if (null == charsNotValid || 0 == charsNotValid.Length)
                {
                    charsNotValid = new char[] { '<', '>', '=', ':', '|', '\'', '"', '*', '/', '\\', '%', '?', '&', ',', ';', '.' };
                }

                // Each pass finds the first remaining bad character and replaces every occurrence
                // of it, so "a.b:c.d" with "_" becomes "a_b_c_d" in two passes. A null or empty
                // sReplaceBy removes the characters instead.
                int index = sRetString.IndexOfAny(charsNotValid);
                while (-1 != index)
                {
                    string sTheBadChar = sRetString.Substring(index, 1);
                    sRetString = sRetString.Replace(sTheBadChar, sReplaceBy);
                    index = sRetString.IndexOfAny(charsNotValid);
                };
            }
            return sRetString;
        }

        public static string ReplaceBadChars(string sInputString, string sReplaceBy)
        {
            return ReplaceBadChars(sInputString, sReplaceBy, null);
        }

        /// <summary>
        /// Check whether tiff or asc file format is valid
        /// </summary>
        public static bool CheckForValidFormat(string fileName, string filter)
        {
            // Null or empty names fail, while an empty filter accepts any name.
            if (string.IsNullOrEmpty(fileName))
            {
                return false;
            }
            if (string.IsNullOrEmpty(filter))
            {
                return true;
            }
            bool result = false;
            int i = fileName.LastIndexOf('.');
            // The dot must come after the first character, so ".tif" alone has no extension here
            // and fails.
            if (i > 0)
            {
                try
                {
                    string ext = fileName.Substring(i + 1, fileName.Length - i - 1);
                    if (!string.IsNullOrEmpty(ext))
                    {
                        // Matches "*." plus the extension, followed by optional spaces and then
                        // ';' or '|', or by the end of the filter, ignoring case. With the filter
                        // "GeoTIFF|*.tif;*.tiff", the name "a.TIF" matches "*.tif;", while "a.tif"
                        // cannot match inside "*.tiff". The extension is inserted into the pattern
                        // as is; any exception, such as one from an invalid pattern, reaches the
                        // empty catch and gives false.
                        string pattern = @"\*\.((#EXT#\s*[;|])|(#EXT#\s*$))";
                        pattern = pattern.Replace("#EXT#", ext);

                        System.Text.RegularExpressions.Match m = System.Text.RegularExpressions.Regex.Match(filter, pattern, System.Text.RegularExpressions.RegexOptions.IgnoreCase);
                        if (m != null && m.Success)
                        {
                            result = true;
                        }
                    }
                }
                catch
                {

                }
            }
            return result;
        }

        /// <summary>
        /// check whether the palette is opened first time
        /// </summary>
        /// <param name="paletteName"></param>
        public static bool IsPaletteFirstRun(string paletteName)
        {
            try
            {
                // A value named paletteName under the product root key plus
                // \Applications\AcMapPointCloud in HKEY_CURRENT_USER means the palette has run
                // before, and only the value's presence counts. A missing key or value, or any
                // exception, reports a first run.
                string strRegistryName = HostApplicationServices.Current.RegistryProductRootKey;
                strRegistryName += @"\Applications\AcMapPointCloud";
                using (RegistryKey key = Registry.CurrentUser.OpenSubKey(strRegistryName))
                {
                    if (null != key)
                    {
                        object o = key.GetValue(paletteName);
                        if (null != o)
                        {
                            return false;
                        }
                    }
                }
            }
            catch
            {
            }
            return true;
        }

        public static void SetPaletteNotFirstRun(string paletteName)
        {
            try
            {
                string strRegistryName = HostApplicationServices.Current.RegistryProductRootKey;
                strRegistryName += @"\Applications\AcMapPointCloud";
                // CreateSubKey opens the key or creates it, and the value 1 is written under
                // paletteName so that IsPaletteFirstRun finds it. Errors are swallowed, so if this
                // fails the palette is reported as a first run again next time.
                using (RegistryKey key = Registry.CurrentUser.CreateSubKey(strRegistryName))
                {
                    if (null != key)
                    {
                        key.SetValue(paletteName, 1);
                    }
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// The same subkey path that the two palette methods append to the product root key,
        /// written here without the leading backslash.
        /// </summary>
        public const string PointCloudRegistryKey = "Applications\\AcMapPointCloud";

        public static void ShowHelp(string topic)
        {
            // No help file is passed, only the topic, such as one of the HELPTOPIC_ constants
            // below.
            Autodesk.AutoCAD.ApplicationServices.Application.InvokeHelp(null, topic);
        }
        

        public const string SYS_VAR_MAPDMNODETYPE = "MAPDMNODETYPE";


        public const string CONTEXTUAL_RULE_POINTCLOUD = "pointcloud";
        public const string CONTEXTUAL_RULE_POINTCLOUDGROUP = "pointcloudgroup";
        public const string CONTEXTUAL_RULE_GROUPEDPOINTCLOUD = "groupedpointcloud";

        /// <summary>
        /// Pack URI prefix of this assembly's resources, the same prefix that the status icon URIs
        /// above begin with.
        /// </summary>
        public const string ACMAPPOINTCLOUDUI_COMPONENT_PATH = "/Autodesk.Map.PointCloud.UI;component/";

        //Help Topics

        public const string HELPTOPIC_FILTER_DLG = "filter_point_cloud_dialog_box";
        public const string HELPTOPIC_STYLE_DLG = "point_cloud_style_dialog_box";
        public const string HELPTOPIC_GRID_PARA_DLG = "grid_parameters_dialog_box";
        public const string HELPTOPIC_PCM_ESW = "point_cloud_manager_dialog_box";
        public const string HELPTOPIC_GSM_ESW = "surface_manager_dialog_box";
    }
}
