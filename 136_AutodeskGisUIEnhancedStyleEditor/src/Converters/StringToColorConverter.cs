using System;
using System.Globalization;
using System.Windows.Data;
using System.Windows.Media;
using Autodesk.Gis.Utility;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.Converters
{
    /// <summary>
    /// A colour parameter's text ("0xAARRGGBB") to the colour shown, and back. Text that is no
    /// colour (an expression) shows as transparent.
    /// </summary>
    public class StringToColorConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            System.Drawing.Color color = DataConversion.StringToColor(value as string);
            if (color.IsEmpty)
                return Colors.Transparent;
            return Color.FromArgb(color.A, color.R, color.G, color.B);
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            return ColorExtension.ToHexString((Color)value);
        }
    }
}
