/*
 * Turns a Justification enum value into its localized display text from ConverterResource, for
 * bindings that only read.
 */
using System;
using System.Windows.Data;
using System.Globalization;
using Autodesk.Gis.ObjectModels.SymbolDefinition;
using Autodesk.Gis.UI.EnhancedStyleEditor;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.Converters
{
    class TextParameterToStringConverter : IValueConverter
    {
        #region IValueConverter Members

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // A boxed value of any other type skips the switch and falls through to null.
            if (value is Justification)
            {
                Justification type = (Justification)value;
                switch (type)
                {
                    case Justification.Left:
                        return ConverterResource.Justification_Left;
                    case Justification.Center:
                        return ConverterResource.Justification_Center;
                    case Justification.Right:
                        return ConverterResource.Justification_Right;
                    case Justification.Justified:
                        return ConverterResource.Justification_Justified;
                    case Justification.FromAlignment:
                        return ConverterResource.Justification_FromAlignment;
                }
            }             
            // Null is also returned for any Justification value that none of the five cases
            // matches.
            return null;
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // Display text is never parsed back, so a two-way binding that writes a value back
            // throws NotSupportedException.
            throw new NotSupportedException();
        }

        #endregion
    }
}
