/*
 * Maps any non-null value to Visibility.Visible and null to Visibility.Collapsed, so the bound
 * element disappears and gives up its layout space while the source is null. One-way only.
 */
namespace Autodesk.Gis.UI.EnhancedStyleEditor.Converters
{
    using System;
    using System.Windows;
    using System.Windows.Data;
    using System.Globalization;


    internal class NullToVisibilityCollapsedConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            return value != null ? Visibility.Visible : Visibility.Collapsed;
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }
}
