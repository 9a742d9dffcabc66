/*
 * Turns a combo item into a TextBlock for display. A FontFamily shows its Source name in the
 * default typeface. Anything else, such as null or a non-font entry, shows the
 * ConverterResource.Expression text. Converting back is not supported.
 */
namespace Autodesk.Gis.UI.EnhancedStyleEditor.Converters
{
    using System;
    using System.Windows;
    using System.Windows.Data;
    using System.Globalization;
    using System.Windows.Media;
    using System.Windows.Controls;


    internal class FontToPlainStringConverter : IValueConverter
    {
        #region IValueConverter Members

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            FontFamily fontFamily = value as FontFamily;
            if (fontFamily != null)
            {
                return new TextBlock() { Text = fontFamily.Source };
            }

            return new TextBlock() { Text = ConverterResource.Expression };
        }

        // No need to implement converting back on a one-way binding 
        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }
        #endregion
    }
}
