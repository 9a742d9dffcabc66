/*
 * Turns a FileType value into its display name from the resource strings for one-way bindings, and
 * ConvertBack throws; GeoTiff and ESRIAsc are the only values mapped.
 */
using System;
using System.Windows;
using System.Windows.Data;
using Autodesk.Gis.Map.PointCloud.Manager;

namespace Autodesk.Gis.Map.PointCloud.UI
{
    class OutputTypeToDisplayConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            string strDisplay = null;
            FileType? ft = value as FileType?;
            if(! ft.HasValue)
            {
                strDisplay = null;
            }
            else
            {
                // A null, a value of another type, or any FileType other than these two leaves
                // strDisplay null, so the bound target receives null.
                switch(ft.Value)
                {
                    case FileType.GeoTiff:
                        strDisplay = Properties.Resources.GeoTiff;
                        break;
                    case FileType.ESRIAsc:
                        strDisplay = Properties.Resources.ESRIASC;
                        break;
                }
            }
            return strDisplay;
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
}
