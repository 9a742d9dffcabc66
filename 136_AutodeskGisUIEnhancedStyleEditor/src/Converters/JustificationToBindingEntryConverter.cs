/*
 * Turns a justification value into the matching entry of the shared
 * ParameterEnumerations.Instance.Justifications list so a binding can show it, and turns an entry
 * back into its Value.
 */
using System;
using System.Linq;
using System.Windows.Data;
using System.Globalization;
using Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.Converters
{
    class JustificationToBindingEntryConverter : IValueConverter
    {
        #region IValueConverter Members

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            var target = ParameterEnumerations.Instance.Justifications.
                Where(obj => obj.Value.Equals(value));
            // If no entry's Value equals the input, the binding gets null; if several match, the
            // first is used.
            if (target.Count() <= 0)
                return null;
            return target.First();
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            return ((ParameterEnumerationEntry)value).Value;
        }

        #endregion
    }
}
