/*
 * Renders a FontFamily as a TextBlock that shows its Source name drawn in that very font, so each
 * entry previews its typeface. Any other value, including null, yields a TextBlock with the
 * ConverterResource.Expression text. The result is a UI element, not a string, and ConvertBack
 * throws.
 */
namespace Autodesk.Gis.UI.EnhancedStyleEditor.Converters
{
    using System;
    using System.Windows;
    using System.Windows.Data;
    using System.Globalization;
    using System.Windows.Media;
    using System.Windows.Controls;


    internal class FontToStringConverter : IValueConverter
    {
        #region IValueConverter Members

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            FontFamily fontFamily = value as FontFamily;
            if (fontFamily != null)
            {
                // *** Special handling FontFamily
                return new TextBlock() { Text = fontFamily.Source, FontFamily = fontFamily };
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
