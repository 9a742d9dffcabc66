using System;
using System.Collections.Generic;
using Autodesk.Gis.ObjectModels.SymbolDefinition;
using Autodesk.MapGuide.Studio.Fdo;
using Autodesk.Gis.UI.ExpressionEditor;
using Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel;
using Autodesk.Gis.Utility;

namespace Autodesk.Gis.UI.EnhancedStyleEditor
{
    /// <summary>
    /// Shared helpers for tolerant number comparison, constant literals, expression detection and
    /// symbol ordering.
    /// </summary>
    static public class ExtensionMethods
    {
        #region Methods for Doubles

        /// <summary>
        /// Check whether this double equals to another double
        /// The difference between doubles is no more than 1e-7
        /// </summary>
        /// <param name="dValue1">the double values to be tested </param>
        /// <param name="dValue2">the double values to be tested with </param>
        /// <returns>Whether these 2 doubles equals or not</returns>
        static public bool EqualsValue(this double dValue1, double dValue2)
        {
            return (dValue1 - dValue2).EqualsZero();
        }

        /// <summary>
        /// Check whether this string equals to a double
        /// The difference between doubles is no more than 1e-7
        /// </summary>
        /// <param name="sValue1">the string to be tested</param>
        /// <param name="dValue2">the double values to be tested with </param>
        /// <returns>Whether these 2 doubles equals or not</returns>
        static public bool EqualsValue(this string sValue1, double dValue2)
        {
            double dValue1;
            // Unparsable, null or empty strings return false instead of throwing. Parsing uses the
            // current culture, unlike IsValueExpression below.
            return double.TryParse(sValue1, out dValue1) && dValue1.EqualsValue(dValue2);
        }

        /// <summary>
        /// Check whether this double equals to zero
        /// The difference to zero is no more than 1e-7
        /// </summary>
        /// <param name="dValue">the double value to be tested </param>
        /// <returns>Whether this doubles equals zero or not</returns>
        static public bool EqualsZero(this double dValue)
        {
            // The tolerance is absolute, not relative. 1e-8 counts as zero and 1e-7 does not.
            // Large values such as 1e9 and 1e9+1 never compare equal. NaN is never zero.
            return Math.Abs(dValue) < 1e-7;
        }

        /// <summary>
        /// Extend the IEquals to double type
        /// </summary>
        /// <param name="dValue1">the double values to be tested</param>
        /// <param name="dValue2">the double values to be compared to</param>
        /// <returns>Whether these 2 doubles equals or not</returns>
        static public bool EqualsEx(this double dValue1, double dValue2)
        {
            return (dValue1 - dValue2).EqualsZero();
        }

        /// <summary>
        /// Extend the IEquals to double type
        /// </summary>
        /// <param name="s">the string to be tested</param>
        /// <param name="dValue">the double values to be compared to</param>
        /// <returns>Whether these 2 doubles equals or not</returns>
        static public bool EqualsEx(this string s, double dValue)
        {
            double dValue1;
            // Works the same as EqualsValue(string, double).
            return double.TryParse(s, out dValue1) && dValue1.EqualsEx(dValue);
        }

        /// <summary>
        /// Check whether this string is double
        /// </summary>
        /// <param name="s">the string to be tested</param>
        /// <returns>Whether this string is double or not</returns>
        static public bool IsDouble(this string s)
        {
            if (string.IsNullOrEmpty(s))
                return false;

            double dValue;
            return double.TryParse(s, out dValue);
        }

        /// <summary>
        /// Convert this string to double
        /// </summary>
        /// <param name="s">the string to be converted</param>
        /// <returns>The double value</returns>
        static public double ToDouble(this string s)
        {
            double dValue;
            if (!string.IsNullOrEmpty(s) &&
                double.TryParse(s, out dValue))
                return dValue;

            // NaN signals a failure to parse. Callers must test with double.IsNaN, because NaN
            // never equals itself.
            return double.NaN;
        }

        /// <summary>
        /// Check whether this string holds a double that equals zero
        /// The difference to zero is no more than 1e-7
        /// </summary>
        /// <param name="s">the string to be tested</param>
        /// <returns>Whether this string equals zero or not</returns>
        static public bool EqualsZero(this string s)
        {
            // "0.00000005" counts as zero. Null or non-numeric text returns false.
            return s.EqualsEx(0);
        }

        #endregion // Methods for Doubles

        #region Methods for Constants

        static public string GetNoColorString(this object obj)
        {
            // ARGB with alpha 00, which means a fully transparent color.
            return "0x00FFFFFF";
        }

        static public string GetTrueString(this object obj)
        {
            return "true";
        }
        static public string GetFalseString(this object obj)
        {
            return "false";
        }
        static public string GetZeroString(this object obj)
        {
            return "0";
        }
        static public string GetOneDoubleString(this object obj)
        {
            return "1.0";
        }

        #endregion // Methods for Constants

        #region Methods for Expression

        /// <summary>
        /// True when sValue cannot be read as a literal of the data type, so it is treated as an
        /// expression. Null or empty input is never an expression.
        /// </summary>
        static public bool IsValueExpression(this object obj, DataType dataType, string sValue)
        {
            if (string.IsNullOrEmpty(sValue))
                return false;

            switch (dataType)
            {
                case DataType.Boolean:
                case DataType.Bold:
                case DataType.Italic:
                case DataType.Underlined:
                case DataType.Overlined:
                    // A case-insensitive match against true or false, so "TRUE" is a literal and
                    // anything else is an expression.
                    return string.Compare(sValue, obj.GetTrueString(), true) != 0 &&
                            string.Compare(sValue, obj.GetFalseString(), true) != 0;

                case DataType.Color:
                case DataType.FillColor:
                case DataType.LineColor:
                case DataType.TextColor:
                case DataType.GhostColor:
                case DataType.FrameLineColor:
                case DataType.FrameFillColor:
                    // Any string that StringToColor cannot turn into a color is treated as an
                    // expression.
                    return Utility.DataConversion.StringToColor(sValue) == System.Drawing.Color.Empty;

                case DataType.Integer:
                    int dummy;
                    // Integers use the invariant culture, so "1,000" fails and is treated as an
                    // expression.
                    return !int.TryParse(sValue, System.Globalization.NumberStyles.Integer,
                                System.Globalization.NumberFormatInfo.InvariantInfo, out dummy);

                case DataType.Real:
                case DataType.Angle:
                case DataType.LineWeight:
                case DataType.ObliqueAngle:
                case DataType.TrackSpacing:
                case DataType.FontHeight:
                case DataType.LineSpacing:
                case DataType.StartOffset:
                case DataType.EndOffset:
                case DataType.RepeatX:
                case DataType.RepeatY:
                    double dummyReal;
                    // Float style with the invariant culture: "1.5" and "1e3" are literals, while
                    // "1,5" is an expression.
                    return !double.TryParse(sValue, System.Globalization.NumberStyles.Float,
                                System.Globalization.NumberFormatInfo.InvariantInfo, out dummyReal);

                case DataType.String:
                default:
                    // Strings and any type not listed defer to the FDO parser.
                    return FdoExpressionParser.IsExpression(sValue);
            }
        }

        /// <summary>
        /// Sets the result type and option set the expression editor expects for a parameter's data
        /// type.
        /// </summary>
        static public void SetExpressionEditorEvaluatorContext(this ExpressionEditorUI expressionEditor, DataType dataType)
        {
            switch (dataType)
            {
                case DataType.Boolean:
                case DataType.Bold:
                case DataType.Italic:
                case DataType.Underlined:
                case DataType.Overlined:
                    expressionEditor.EvaluatorContext.ExpectedResultType = ExpectedResultType.BOOL;
                    expressionEditor.EvaluatorContext.UIOptions = OptionsInterfaceType.eOptions_Expression;
                    break;

                case DataType.Integer:
                case DataType.Real:
                case DataType.Color:
                case DataType.Angle:
                case DataType.FillColor:
                case DataType.LineColor:
                case DataType.LineWeight:
                case DataType.ObliqueAngle:
                case DataType.TrackSpacing:
                case DataType.FontHeight:
                case DataType.LineSpacing:
                case DataType.TextColor:
                case DataType.GhostColor:
                case DataType.FrameLineColor:
                case DataType.FrameFillColor:
                case DataType.StartOffset:
                case DataType.EndOffset:
                case DataType.RepeatX:
                case DataType.RepeatY:
                    // Colors are grouped with the numeric types here, so a color expression is
                    // expected to produce a number.
                    expressionEditor.EvaluatorContext.ExpectedResultType = ExpectedResultType.NUMBER;
                    expressionEditor.EvaluatorContext.UIOptions = OptionsInterfaceType.eOptions_Math;
                    break;

                case DataType.String:
                case DataType.Markup:
                case DataType.FontName:
                case DataType.HorizontalAlignment:
                case DataType.VerticalAlignment:
                case DataType.Justification:
                    expressionEditor.EvaluatorContext.ExpectedResultType = ExpectedResultType.STRING;
                    expressionEditor.EvaluatorContext.UIOptions = OptionsInterfaceType.eOptions_Math;
                    break;
                case DataType.Content:
                    // Content is mapped to the STRING result type.
                    expressionEditor.EvaluatorContext.ExpectedResultType = ExpectedResultType.STRING;
                    expressionEditor.EvaluatorContext.UIOptions = OptionsInterfaceType.eOptions_Math;
                    break;

                default:
                    // Unlisted types leave the editor context as it was.
                    break;
            }
        }

        #endregion // Methods for Expression

        #region Methods for Symbol position movement

        /// <summary>
        /// Position is found by reference. A null item, or one not in the collection, gives -1.
        /// </summary>
        public static int IndexOfEx(this ICollection<SymbolInstanceViewModel> items, SymbolInstanceViewModel item)
        {
            if (null == item)   //not exist
                return -1;
            int indexCurrent = 0;
            foreach (var current in items)
            {
                if (item == current) //Object.ReferenceEquals() as EqualityComparer<SymbolInstanceViewModel>.Default.Equals() 
                {
                    return indexCurrent;
                }
                indexCurrent++;
            }
            return -1;
        }

        /// <summary>
        /// A missing item counts as the last position. Example: with 3 items, moving the last item
        /// onto an item not in the list gives 2 versus 2, so no move is needed.
        /// </summary>
        public static bool IsMoveNeeded(this ICollection<SymbolInstanceViewModel> items, SymbolInstanceViewModel itemFrom, SymbolInstanceViewModel itemTo)
        {
            // The same reference, or both null, never needs a move.
            if (itemFrom == itemTo)   //same item
                return false;
            //means last
            int indexFrom = items.IndexOfEx(itemFrom);
            int indexTo = items.IndexOfEx(itemTo);
            if (-1 == indexFrom)
                indexFrom = items.Count - 1;
            if (-1 == indexTo)
                indexTo = items.Count - 1;
            return (indexFrom != indexTo);
        }

        #endregion // Methods for Symbol position movement
    }
}
