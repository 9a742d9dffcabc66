using System;
using System.Windows.Data;
using System.Windows.Media;
using System.Globalization;
using System.IO;

namespace Autodesk.Gis.Map.Workflow.Services
{
    internal class OutputToEllipsisDisplayConverter : IMultiValueConverter
    {
        public static readonly string EllipsisChars = "...";

        #region IMultiValueConverter Members

        /// <summary>
        /// Compact the path with "..." to fit the available width
        /// 
        /// For legacy code. (GridView not support template)
        /// </summary>
        /// <param name="values"></param>
        /// <param name="targetType"></param>
        /// <param name="parameter"></param>
        /// <returns></returns>
        public object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            // The XAML MultiBinding supplies exactly four values: the text, the column width, the
            // font size and the font family. Any other count shows an empty cell.
            if (values.Length != 4)
            {
                return string.Empty;
            }

            string text = values[0] as string;
            // For example, a 150-wide column leaves 138 for the text.
            double actualWidth = (double)values[1] - 12; // 12 is the padding for the GrideViewCell
            double fontSize = (double)values[2];
            FontFamily fontFamily = values[3] as FontFamily;

            return Compact(text, actualWidth, fontSize, fontFamily);
        }

        /// <summary>
        /// Not support
        /// </summary>
        /// <param name="value"></param>
        /// <param name="targetTypes"></param>
        /// <param name="parameter"></param>
        /// <returns></returns>
        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }
        #endregion

        /// <summary>
        /// Compact the path with "..."
        /// </summary>
        /// <param name="text">original path</param>
        /// <param name="actualWidth">width in the GridView</param>
        /// <param name="fontSize">font size</param>
        /// <param name="fontFamily">font family</param>
        /// <returns>Compacted path</returns>
        private static string Compact(string text, double actualWidth, double fontSize, FontFamily fontFamily)
        {
            if (string.IsNullOrEmpty(text))
            {
                return text;
            }

            // Text that already fits is returned unchanged, so only text that is too wide gets
            // measured repeatedly.
            if (MeasureTextWidth(text, fontSize, fontFamily) <= actualWidth)
            {
                return text;
            }

            string originalText = text;
            string filename = string.Empty;
            filename = Path.GetFileName(text);

            // The length of the part of text to show, slowly increasing
            int visibleLength = 0;
            // The index at which to split
            int splitIndex = text.Length;
            // incremental step size
            int n = splitIndex;
            string best = string.Empty;
            // This is a binary search on the prefix length. The step halves each pass, so 40
            // characters try steps of 20, 10, 5, 3, 2 and 1. A prefix is kept only if the text
            // measured with the file name appended still fits.
            while (n > 1)
            {
                n -= (n / 2);
                int visibleLength2 = visibleLength + n;
                int length = originalText.Length;
                if (visibleLength2 <= length)
                {
                    string s = originalText.Substring(0, visibleLength2) + EllipsisChars + originalText.Substring(length);
                    s = Path.Combine(s, filename);

                    if (MeasureTextWidth(s, fontSize, fontFamily) <= actualWidth)
                    {
                        visibleLength += n;
                        best = s;
                    }
                }
            }

            // If no prefix fits, the result is just the ellipsis joined to the file name.
            if (visibleLength == 0)
            {
                best = Path.Combine(EllipsisChars, filename);
            }

            return best;
        }

        /// <summary>
        /// Get the measured text width.
        /// </summary>
        /// <param name="text">The string to measure</param>
        /// <param name="fontSize">The font size of the string to measure</param>
        /// <param name="fontFamily">The font family of the string to measure</param>
        /// <returns>Width of the string text</returns>
        private static double MeasureTextWidth(string text, double fontSize, FontFamily fontFamily)
        {
            FormattedText formattedText = new FormattedText(text, CultureInfo.InvariantCulture,
                        System.Windows.FlowDirection.LeftToRight, new Typeface(fontFamily.ToString()),
                        fontSize, System.Windows.Media.Brushes.Black);

            // Trailing spaces count toward the width, so they cannot overflow the column
            // unnoticed.
            return formattedText.WidthIncludingTrailingWhitespace;
        }
    }
}
