// Stand-in for the map add-on's utility library (Autodesk.Gis.Utility): DataConversion, numbers
// typed in the user's locale read as doubles (NaN when the text is no number) and doubles written
// in the invariant form.
using System.Globalization;

namespace Autodesk.Gis.Utility
{
    public static class DataConversion
    {
        public static double LocaleSpecificStringToDouble(string text)
        {
            double value;
            return double.TryParse(text, NumberStyles.Float, CultureInfo.CurrentCulture, out value) ? value : double.NaN;
        }

        public static string DoubleToLocaleIndependentString(double value)
        {
            return value.ToString("R", CultureInfo.InvariantCulture);
        }
    }
}
