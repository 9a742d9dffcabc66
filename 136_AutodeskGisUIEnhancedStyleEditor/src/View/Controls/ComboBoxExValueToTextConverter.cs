/*
 * Provides a pair of strings that links a stored data value to its displayed text. It also
 * provides a one-way converter that shows Expression instances as a localized resource label and
 * every other value as its ToString text.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.View.Controls
{
    public class DataToUIPair
    {
        public DataToUIPair(string dataString, string uiString)
        {
            this.DataString = dataString;
            this.UIString = uiString;
        }

        public string DataString
        {
            get;
            set;
        }

        public string UIString
        {
            get;
            set;
        }
    }

    internal class ComboBoxExValueToTextConverter : IValueConverter
    {
        #region IValueConverter Members

        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // Every Expression instance shows the same resource label, whatever its content.
            if (value is Expression)
            {
                return Converters.ConverterResource.Expression;
            }
            
            return value.ToString();
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // One-way only. Any binding that writes back through this converter throws.
            throw new NotSupportedException();
        }

        #endregion
    }
}
