using System;
using System.IO;
using System.Windows.Media;
using System.Windows.Data;

namespace Autodesk.Gis.Map.PointCloud.UI
{
    class OutputToEllipsisDisplayConverter : IMultiValueConverter
    {
        public static readonly string EllipsisChars = "...";

        public object Convert(object[] values, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // Add the control, so that we could calcuate the text width
            if (4 != values.Length)
            {
                return string.Empty;
            }

            string strOutput = values[0] as string;
            // Width and font size must arrive as boxed doubles, or these casts throw.
            double actualWidth = (double)values[1];
            double fontSize = (double)values[2];
            FontFamily fontFamily = values[3] as FontFamily;

            return Compact(strOutput, actualWidth, fontSize, fontFamily);
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new System.NotSupportedException();
        }

        /// <summary>
        /// Returns the text as is when it fits. Otherwise the file name is always kept whole and
        /// only the leading part of the path is shortened.
        /// </summary>
        private static string Compact(string text, double actualWidth, double fontSize, FontFamily fontFamily)
        {
            if (string.IsNullOrEmpty(text))
            {
                return text;
            }

            // 1. If there are enough space to show the whole file path with full file name, 
            //    or there are enough space to show the full file name, then return it as is.
            if (MeasureTextWidth(text, fontSize, fontFamily) <= actualWidth)
            {
                // The text can be completely drawn
                return text;
            }

            // 2. We have to compact the text here, but what paths should be compacted? They are the folder paths.
            //    We always show the full file name here to make it convinient for user to analyze.
            //    We try to show as much of the start of the path as we can using binary search method. 
            //    So if there's enough space for "c:\Folder.1\Folder.2\Folder.3\Folder.4"\"FullFileName.abc",
            //    then we show it, otherwise we keep shorten the folder path until we find
            //    a result that there's enough space for it.

            string temp = text;
            string fileName = String.Empty;
            fileName = Path.GetFileName(text);

            int lo = 0, hi = temp.Length;
            string result = String.Empty;

            // Binary search over the prefix length. The step hi halves each round, so a 40
            // character path tries steps 20, 10, 5, 3, 2, 1. lo grows by the step whenever prefix
            // + "..." + file name still fits.
            while (hi > 1)
            {
                hi = hi - hi / 2;
                int next = lo + hi;
                
                int originalStringLength = temp.Length;
                // A candidate longer than the text is skipped without measuring. hi has already
                // shrunk, so the loop still ends.
                if (next > originalStringLength)
                {
                    continue;
                }

                // "temp.Substring(0, next)" + "EllipsisChars" + "temp.Substring(sourceStringLength)"
                string result1 = temp.Substring(0, next) +
                         EllipsisChars + temp.Substring(originalStringLength);
                result1 = System.IO.Path.Combine(result1, fileName);

                if (MeasureTextWidth(result1, fontSize, fontFamily) <= actualWidth)
                {
                    lo = lo + hi;
                    result = result1;
                }
            }

            // We cannot show the filename if there is no space, so we return just the ellipsis followed by the filename.
            // The part of the file path is cut off.
            if (lo == 0)
            {
                // None of the middle portion of the path, even with the filename included was too long to fit into 
                // the available space, so we'll just return the ellipsis + filename 
                result = System.IO.Path.Combine(EllipsisChars, fileName);
            }

            return result;
        }

        private static double MeasureTextWidth(string text, double fontSize, FontFamily fontFamily)
        {
            // Measured with invariant culture and left-to-right flow. Trailing spaces count
            // towards the width.
            System.Windows.Media.FormattedText formattedText = new System.Windows.Media.FormattedText(
                text,
                System.Globalization.CultureInfo.InvariantCulture,
                System.Windows.FlowDirection.LeftToRight,
                new Typeface(fontFamily.ToString()),
                fontSize,
                Brushes.Black);

            return formattedText.WidthIncludingTrailingWhitespace;
        }
    }
}
