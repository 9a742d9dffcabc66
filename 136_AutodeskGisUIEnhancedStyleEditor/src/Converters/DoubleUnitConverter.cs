using System;
using System.Globalization;
using System.Windows.Data;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.Converters
{
    /// <summary>
    /// A length shown in the editor: the number written with at most four decimals, and the text
    /// typed read back as a number (unchanged where it is no number, an expression).
    /// </summary>
    public class DoubleUnitConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            if (value is double)
                return ((double)value).ToString("0.####", culture);
            return value;
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            double number;
            string text = value as string;
            if (text != null && double.TryParse(text, NumberStyles.Float, culture, out number))
                return number;
            return value;
        }
    }
}
