/*
 * WPF value converters that turn file paths, filter lists, dates, booleans and tree levels into
 * display text, visibility or margins. Most are one-way: ConvertBack either throws
 * NotSupportedException or returns the value unchanged. The date converter looks up the user's
 * default Windows culture once and caches it in a static field that all its instances share.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using System.Windows.Data;
using Autodesk.AutoCAD.Utilities.PointCloud;

namespace Autodesk.Gis.Map.PointCloud.UI
{
    public class NameToDisplayConverter: IValueConverter
    {
        #region IValueConverter 成员

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // Keeps only the file name part, so "a\b\scan.rcs" becomes "scan.rcs".
            // Path.GetFileName returns null for a non-string value.
            string name = Path.GetFileName(value as string);
            return name;
        }

        public object ConvertBack(object value, Type type, object parameter, CultureInfo culture)
        {
            return value;
        }

        #endregion
    }

    internal class NameToToolTipConverter : IValueConverter
    {
        #region IValueConverter 成员

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            StringBuilder sb = new StringBuilder();
            string path = value as string;
            // A missing file, or a non-string value that as-casts to null, gives no tooltip.
            if (!File.Exists(path))
            {
                return null;
            }
            FileInfo info = new FileInfo(path);
            DateTime date = info.LastWriteTime;
            sb.AppendLine(string.Format(Autodesk.Gis.Map.PointCloud.UI.Properties.Resources.Path, path));
            // The three resource format strings get the full path, the size in bytes and the last
            // write time, with no line break after the last.
            sb.AppendLine(string.Format(Autodesk.Gis.Map.PointCloud.UI.Properties.Resources.Size, info.Length));
            sb.Append(string.Format(Autodesk.Gis.Map.PointCloud.UI.Properties.Resources.DateTime, date.ToString()));
            return sb.ToString();
        }

        public object ConvertBack(object value, Type type, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }


        #endregion
    }

    public class FilterToDisplayConverter : IValueConverter
    {
        #region IValueConverter 成员

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            string result = null;
            // Only the first entry's selection type decides the category. A null or empty list
            // means no filter, and a type not listed below returns null.
            List<SelectionDef> filter = value as List<SelectionDef>;
            if (null == filter || 0 == filter.Count)
            {
                result = Autodesk.Gis.Map.PointCloud.UI.Properties.Resources.NoFilter;
            }
            else
            {
                switch (filter[0].GetType())
                {
                    case SelType.kClassification:
                        result = Autodesk.Gis.Map.PointCloud.UI.Properties.Resources.Classification;
                        break;
                    case SelType.kElevation:
                        result = Autodesk.Gis.Map.PointCloud.UI.Properties.Resources.Elevation;
                        break;
                    case SelType.kIntensity:
                        result = Autodesk.Gis.Map.PointCloud.UI.Properties.Resources.Intensity;
                        break;
                    case SelType.kCircular:
                    // All geometric selection types share the single spatial label.
                    case SelType.kPolygonal:
                    case SelType.kRange:
                    case SelType.kRectangular:
                    case SelType.kSphere:
                        result = Autodesk.Gis.Map.PointCloud.UI.Properties.Resources.Spatial;
                        break;
                    case SelType.kNoSel:
                        result = Autodesk.Gis.Map.PointCloud.UI.Properties.Resources.NoFilter;
                        break;
                    default:
                        break;
                }
            }

            return result;
        }

        public object ConvertBack(object value, Type type, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }

        #endregion
    }

    public class DateTimeToDisplayConverter : IValueConverter
    {
        #region Local Date Time

        [System.Runtime.InteropServices.DllImport("Kernel32.dll")]
        private static extern int GetUserDefaultLCID();
        
        /// <summary>
        /// Null until the first conversion. It is then filled once and reused by every instance.
        /// </summary>
        private static System.Globalization.CultureInfo cultureInfo;
        #endregion

        #region IValueConverter 成员

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // Anything that is not a DateTime becomes null, and the result is then null as well.
            DateTime? dt = value as DateTime?;
            string timeStr = GetLocalTimeStr(dt);
            return timeStr;
        }

        public static string GetLocalTimeStr(DateTime? dt)
        {
            string timeStr = null;
            if (dt.HasValue)
            {
                // The culture is resolved lazily on first use. SetCultureInfo can also be called
                // to refresh it.
                if (cultureInfo == null)
                    SetCultureInfo();
                if (cultureInfo != null)
                    timeStr = dt.Value.ToString(cultureInfo.DateTimeFormat);
            }
            return timeStr;
        }


        public object ConvertBack(object value, Type type, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }
        #endregion
        public static void SetCultureInfo()
        {
            cultureInfo = GetUserDefaultCulture();
        }

       /// <summary>
        /// Returns the user's default culture.
        /// </summary>
        /// <returns></returns>
        private static System.Globalization.CultureInfo GetUserDefaultCulture()
        {
        // Takes the culture from the Windows user default locale ID. It falls back to the current
        // culture when that ID cannot build a CultureInfo.
        int lcid = GetUserDefaultLCID();
        System.Globalization.CultureInfo ci = null;

        // A culture is built from the ID only when the bits masked by 0x3ff are nonzero. Otherwise
        // it goes straight to the fallback.
        if ((lcid & 0x3ff) != 0)
        {
        try
        {
        ci = new System.Globalization.CultureInfo(lcid);
        }
        catch (System.ArgumentException)
        {
        // can happen if we are not dealing with a neutral culture
        // prevents our program from terminating.
        }
        }
        if (ci == null)
        {
        // There is no default culture set, use the current culture.
        System.Globalization.CultureInfo.CurrentCulture.ClearCachedData();
        ci = System.Globalization.CultureInfo.CurrentCulture;
        }
        return ci;
        }

    }


    public class BoolTrueToVisible : IValueConverter
    {
        #region IValueConverter 成员

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            System.Windows.Visibility ret = System.Windows.Visibility.Visible;
            // Any value whose text is not "True" or "False" (ignoring case), including null,
            // throws and is caught, and the result stays Visible.
            try
            {
                bool b = bool.Parse(value.ToString());
                if (b)
                {
                    ret = System.Windows.Visibility.Visible;
                }
                else
                {
                    ret = System.Windows.Visibility.Collapsed;
                }
            }
            catch (Exception)
            {
                //do Nothing
            }
            return ret;
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            return value;
        }

        #endregion
    }

    /// <summary>
    /// Inverse of BoolTrueToVisible: true hides and false shows. Unparsable input defaults to
    /// Collapsed.
    /// </summary>
    public class BoolTrueToHidden : IValueConverter
    {
        #region IValueConverter 成员

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            System.Windows.Visibility ret = System.Windows.Visibility.Collapsed;
            try
            {
                bool b = bool.Parse(value.ToString());
                if (b)
                {
                    ret = System.Windows.Visibility.Collapsed;
                }
                else
                {
                    ret = System.Windows.Visibility.Visible;
                }
            }
            catch (Exception)
            {
                //do Nothing
            }
            return ret;
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            return value;
        }

        #endregion
    }

    public class LevelToIndentConverter : IValueConverter
    {
        const double c_IndentSize = 19.0;

        #region IValueConverter Members

        public object Convert(object o, Type type, object parameter, CultureInfo culture)
        {
            // Each level indents 19 units on the left, so level 2 gives a left margin of 38. A
            // value that is not a boxed int throws on the cast.
            return new System.Windows.Thickness((int)o * c_IndentSize, 0, 0, 0);
        }

        public object ConvertBack(object o, Type type, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }
        #endregion

    }
}
