/*
 * Binding converter for debugging: each call to Convert or ConvertBack triggers
 * System.Diagnostics.Debugger.Break and then returns the value unchanged, so a binding's values
 * can be inspected as they pass.
 */
using System;
using System.Windows;
using System.Windows.Data;

namespace Autodesk.Gis.Map.PointCloud.UI
{
    public class DatabindingDebugConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            System.Diagnostics.Debugger.Break();
            return value;
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            System.Diagnostics.Debugger.Break();
            return value;
        }
    }
}
