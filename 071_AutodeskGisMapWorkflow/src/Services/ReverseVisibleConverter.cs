/*
 * One-way WPF value converters for bindings; each ConvertBack returns its input unchanged. Each
 * Convert casts value directly, so it expects a Visibility or a double as that converter requires.
 */
using System;
using System.Windows;
using System.Windows.Data;
using System.Globalization;

namespace Autodesk.Gis.Map.Workflow.Services
{
    public class ReverseVisibleConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // Visible maps to Collapsed; Hidden and Collapsed both map to Visible.
            Visibility v = (Visibility)value;
            if (v == Visibility.Visible)
                return Visibility.Collapsed;
            else
                return Visibility.Visible;
        }

        public object ConvertBack(object value, Type type, object parameter, CultureInfo culture)
        {
            return value;
        }
    }

    public class PlusPercentToTextConverter : IValueConverter
    {

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            double d = (double)value;
            // Maps 10..100 onto 1%..100% and truncates toward zero. For example, 10 gives 1%, 55
            // gives 45*99/90+1 = 50.5 shown as 50%, and 100 gives 100%.
            string result = ((int)((d - 10) * 99.0 / 90 + 1)).ToString() + "%";
     
            return result;
        }

        public object ConvertBack(object value, Type type, object parameter, CultureInfo culture)
        {
            return value;
        }
    }

    public class DropDownBindEditorColumnTwoWidthConverter : IValueConverter
    {

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            Visibility v = (Visibility)value;
            // Returns a boxed int: 25 when visible and 0 otherwise.
            if (v == Visibility.Visible)
                return 25;
            else
                return 0;
        }

        public object ConvertBack(object value, Type type, object parameter, CultureInfo culture)
        {
            return value;
        }
    }

    public class BindTreeWidthConverter : IValueConverter
    {

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            double d = (double)value;
            // Adds a margin of five units, so 200 gives 205.
            return d+5;
        }

        public object ConvertBack(object value, Type type, object parameter, CultureInfo culture)
        {
            return value;
        }
    }
}
