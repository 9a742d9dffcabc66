/*
 * Maps a bool to a text brush for one-way bindings: true gives Brushes.White and false gives
 * Brushes.Black; ConvertBack is not implemented and throws.
 */
using System;
using System.Windows;
using System.Windows.Data;
using System.Windows.Media;

namespace Autodesk.Gis.Map.PointCloud.UI
{
    class ForegroundColorConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // The direct cast throws if the bound value is null or not a bool.
            bool b = (bool)value;
            if (b)
            {
                return Brushes.White;
            }
            else
            {
                return Brushes.Black;
            }
        }
        
        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotImplementedException();
        }
    }
}
