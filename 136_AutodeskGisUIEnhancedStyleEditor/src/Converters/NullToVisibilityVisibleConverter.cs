/*
 * Inverse null check: null gives Visibility.Visible and anything else gives Visibility.Hidden,
 * which hides the element but still reserves its layout space. ConvertBack throws, so bind one-way
 * only.
 */
namespace Autodesk.Gis.UI.EnhancedStyleEditor.Converters
{
    using System;
    using System.Windows;
    using System.Windows.Data;
    using System.Globalization;


    internal class NullToVisibilityVisibleConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            return value == null ? Visibility.Visible : Visibility.Hidden;
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }
}
