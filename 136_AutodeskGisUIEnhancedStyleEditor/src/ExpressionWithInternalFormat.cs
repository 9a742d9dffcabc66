namespace Autodesk.Gis.UI.EnhancedStyleEditor
{
    using global::System;
    using global::System.Text.RegularExpressions;

    class ExpressionWithInternalFormat
    {
        /// <summary>
        /// Marker value placed in "(expr) * (5.4321 + m - 5.4321)" so that multiplier m evaluates
        /// unchanged and can still be found and read back by the patterns at the bottom.
        /// </summary>
        const string MagicSentinel = "5.4321";
        const string MagicSentinelForRegex = @"5\.4321";// for Regex need to add '\' before '.'.

        internal ExpressionWithInternalFormat(string inputExpression)
        {
            Parse(inputExpression);
        }

        #region DataProperty

        /// <summary>
        /// indicate if inputExpression is InternalFormat?
        /// </summary>
        bool IsInternalFormat
        {
            get
            {
                // The expression is in internal format only if the pattern matched and the
                // multiplier text parsed; a failed parse leaves the multiplier at 0, not NaN, so
                // it still counts as internal.
                return !string.IsNullOrEmpty(_userExpression) && !(Double.IsNaN(_multiplier));
            }
        }

        /// <summary>
        /// property for _userExpression
        /// </summary>
        string UserExpression
        {
            get { return _userExpression; }
        }

        /// <summary>
        /// property for _multiplier
        /// </summary>
        double Multiplier
        {
            get { return _multiplier; }
        }
        string _userExpression = null;
        double _multiplier = double.NaN;
        #endregion DataProperty

        /// <summary>
        /// parse inputExpression to specific DataProperty( _userExpression and _multiplier ).
        /// </summary>
        private void Parse(string inputExpression)
        {
            // The pattern is anchored at both ends, so text before the parenthesised user
            // expression means the input is not internal format.
            string pattern = String.Format(@"^{0}$", PatternForInternalFormat);
            Regex regerrex = new Regex(pattern, RegexOptions.IgnoreCase | RegexOptions.Singleline);
            MatchCollection mc = regerrex.Matches(inputExpression);
            if (1 == mc.Count)
            {
                GroupCollection gc = mc[0].Groups;
                if (3 == gc.Count)
                {
                    _userExpression = gc[1].Value;
                    double.TryParse(gc[2].Value, out _multiplier);
                }
            }
        }

        /// <summary>
        /// parse to ExpressionWithInternalFormat class object
        /// </summary>
        /// <param name="inputExpression"></param>
        /// <returns></returns>
        static ExpressionWithInternalFormat ParseToInternalFormat(string inputExpression)
        {
            return new ExpressionWithInternalFormat(inputExpression);
        }
       
        /// <summary>
        /// Conver exporession to internal format
        /// </summary>
        /// <returns></returns>
        public static string ToInternalFormat(string expressionString, double multiplier)
        {
            // For "FeatId + 2" and 2.3 this yields "(FeatId + 2) * (5.4321 + 2.3 - 5.4321)";
            // numbers use the current culture, so with a comma decimal separator they may not read
            // back the same way.
            return String.Format(@"({0}) * ({1} + {2} - {1})", expressionString, MagicSentinel, multiplier);
        }

        /// <summary>
        /// Convert dValue divide scaleExpression to data for _SCALE_EXPRESSION in symbol definition.
        /// </summary>
        /// <param name="dValue"></param>
        /// <param name="scaleExpression"></param>
        /// <returns></returns>
        public static string DoubleDivideScaleExpressionToData(double dValue, string scaleExpression)
        {
            // for scaleFactor express only has scale without FeatId. (1) /(scaleX)
            return String.Format(@"({0}) / ({1})", dValue, scaleExpression);
        }

        /// <summary>
        /// Multiply unitFactor to Expression, then Divide scaleExpression
        /// </summary>
        /// <param name="expression"></param>
        /// <param name="unitFactor"></param>
        /// <param name="scaleExpression"></param>
        /// <returns></returns>
        public static string ExpressionMultiplyUnitfactorAndDivideScaleExpressionToData(string expression, double unitFactor, string scaleExpression)
        {
            // When the expression is the scale expression itself, dividing by it leaves only the
            // unit factor, e.g. 2.
            if (expression.Trim() == scaleExpression.Trim())
                return unitFactor.ToString();
            ExpressionWithInternalFormat ewifScale = ParseToInternalFormat(scaleExpression);
            // When the scale expression is internal format wrapping the same expression, the
            // result is unitFactor over its multiplier, e.g. 2 / 2.3.
            if (ewifScale.IsInternalFormat && ewifScale._userExpression.Trim() == expression.Trim())
                return (unitFactor / ewifScale.Multiplier).ToString();
            string internalFormat = ToInternalFormat(expression, unitFactor);
            return String.Format(@"({0}) / ({1})", internalFormat, scaleExpression);
        }

        /// <summary>
        /// Multiply double Value to Expression
        /// </summary>
        /// <param name="expression"></param>
        /// <param name="dValue"></param>
        /// <returns></returns>
        public static string ExpressionMultiplyDoubleVauleToUI(string expression, double dValue)
        {
            string result = string.Empty;
            ExpressionWithInternalFormat ewifScale = ParseToInternalFormat(expression);
            if (ewifScale.IsInternalFormat)
            {
                // if expression is InternalFormat, then convert it to UserExpression
                expression = ewifScale.UserExpression;
                dValue = ewifScale.Multiplier * dValue;
                result = ExpressionMultiplyDoubleSimply(expression, dValue);
            }
            else
            {
                result = ExpressionMultiplyDoubleSimply(RemoveMagicSentinel(expression), dValue);
            }
            // Any remaining "* (5.4321 + m - 5.4321)" is turned into "* m", or dropped when m is
            // 1.
            return RemoveMagicSentinel(result);
        }

        /// <summary>
        /// Multiply scaleExpression and unitfactor to inputExpression, give us value for UI.
        /// unitfactor : 1 INCH = 0.0254 METER
        /// </summary>
        /// <param name="inputExpression"></param>
        /// <param name="scaleExpression"></param>
        /// <param name="unitFactor"></param>
        /// <returns></returns>
        public static string ExpressionMultiplyScaleExpressionAndUnitfactorToUI(string inputExpression, string scaleExpression, double unitFactor)
        {
            // if inputExpress : (3)/(scaleX) scaleX is 0.5 the result is '3)/(scaleX. Return (3)/(scaleX) for UI.
            // If scaleExpression : (1)
            string result = MultiplyScaleExpressionAndUnitfactor(inputExpression, scaleExpression, unitFactor);
            // if result does not contain magic pattern, then return result itself.
            return RemoveMagicSentinel(result);
        }

        /// <summary>
        /// Remove Magic Sentinel
        /// </summary>
        /// <param name="result"></param>
        /// <returns></returns>
        private static string RemoveMagicSentinel(string result)
        {
            MatchEvaluator eval = new MatchEvaluator(ReplaceMagicSentinel);
            Regex regerrex = new Regex(PatternForMultiplyMagicSentinel, RegexOptions.IgnoreCase | RegexOptions.Singleline);
            return regerrex.Replace(result, eval);
        }

        /// <summary>
        /// for match and replace callback function
        /// </summary>
        /// <param name="match"></param>
        /// <returns></returns>
        private static string ReplaceMagicSentinel(Match match)
        {
            if (match.Success)
            {
                if (match.Groups.Count == 2)
                {
                    // if no unitfactor, return string.Empty.
                    if (match.Groups[1].Value.EqualsValue(1))
                        return string.Empty;
                    double dValue = double.NaN;
                    bool b = Double.TryParse(match.Groups[1].Value, out dValue);
                    // Text that matched the digit pattern but fails to parse under the current
                    // culture is returned as it stood.
                    if (b) return String.Format(@"* {0}", dValue);
                }
                return match.Value;
            }
            return string.Empty;
        }

        /// <summary>
        /// Muplitply scaleExpression and unitfactor to inputExpression
        /// </summary>
        /// <param name="scaleExpression"></param>
        /// <param name="inputExpression"></param>
        /// <returns>inputExpression * scaleExpression * unitfactor</returns>
        static string MultiplyScaleExpressionAndUnitfactor(string inputExpression, string scaleExpression, double unitFactor)
        {
            // Empty input or scale gives an empty result rather than a product.
            if (string.IsNullOrEmpty(inputExpression) || string.IsNullOrEmpty(scaleExpression))
                return string.Empty;
            inputExpression = inputExpression.Trim();
            scaleExpression = scaleExpression.Trim();
            ExpressionWithInternalFormat ewifScale = ParseToInternalFormat(scaleExpression);
            if (ewifScale.IsInternalFormat)
            {
                // if scaleExpression is InternalFormat, inputExpression has only has scale without FeatId'
                string ExHasPatternRegex = string.Format(@"^\((.+)\)\s*/\s*\(\s*({0})\s*\)$", PatternForInternalFormat);
                Match match = Regex.Match(inputExpression, ExHasPatternRegex);
                if (match.Success)
                {
                    ExpressionWithInternalFormat exHasPattern = ParseToInternalFormat(match.Groups[2].Value);
                    // if the user expression of exHasPattern equal with the user expression of scaleExpression, and the Multiplier equal too
                    if (exHasPattern.UserExpression == ewifScale.UserExpression
                        && exHasPattern.Multiplier.EqualsValue(ewifScale.Multiplier))
                    {
                        string exOmitScale = match.Groups[1].Value;
                        string exOmitScaleOmitUnitFactor = OmitScaleMultiplyUnitfactor(exOmitScale, unitFactor);
                        if (!string.IsNullOrEmpty(exOmitScaleOmitUnitFactor))
                            return exOmitScaleOmitUnitFactor;
                    }
                }
                else
                {
                    // Otherwise the scale multiplier folds into the unit factor, e.g. 2.3 times a
                    // unit factor of 2 gives 4.6.
                    unitFactor = unitFactor * ewifScale.Multiplier;
                    if (unitFactor.EqualsValue(1))
                        return string.Format(@"({0}) * ({1})", inputExpression, ewifScale._userExpression);
                    else return string.Format(@"({0}) * ({1}) * {2}", inputExpression, ewifScale._userExpression, unitFactor);
                }
            }
            else
            {
                // for scaleExpression (1) : '2/(1)'
                int indexMatch = inputExpression.LastIndexOf(scaleExpression);
                int dValueLenignth = inputExpression.Length - indexMatch - scaleExpression.Length;
                // The scale must be neither at the very start nor at the very end, so that text
                // remains on both sides.
                if (indexMatch > 0 && dValueLenignth > 0)
                {
                    string ExConverToWithMagicSentinel =
                        String.Format(@"{1} {0}{0}{0} {2}", MagicSentinel, inputExpression.Substring(0, indexMatch), inputExpression.Substring(indexMatch + scaleExpression.Length, dValueLenignth));
                    string pattern = String.Format(@"^\((.+)\)\s*/\s*\(\s* {0}{0}{0} \s*\)$", MagicSentinelForRegex);
                    // convert to '(2)/( 5.43215.43215.4321 )'
                    Match match = Regex.Match(ExConverToWithMagicSentinel, pattern);
                    if (match.Success)
                    {
                        string exOmitScale = match.Groups[1].Value;
                        string exOmitScaleOmitUnitFactor = OmitScaleMultiplyUnitfactor(exOmitScale, unitFactor);
                        if (!string.IsNullOrEmpty(exOmitScaleOmitUnitFactor))
                            return exOmitScaleOmitUnitFactor;
                    }
                }
            }
            // Fallback when no division could be cancelled: the expression is multiplied back by
            // the scale and, if not 1, by the unit factor.
            if (unitFactor.EqualsValue(1))
                return String.Format(@"({0}) * ({1})", inputExpression, scaleExpression);
            else
                return String.Format(@"({0}) * ({1}) * {2}", inputExpression, scaleExpression, unitFactor);
        }

        /// <summary>
        /// if exOmitScale is double then multiply ex unitFactor and return the double value
        /// else try parse to ewifScale then multilpy multiplier and unitFactor and return expression value.
        /// </summary>
        /// <param name="exOmitScale"></param>
        /// <param name="unitFactor"></param>
        /// <returns></returns>
        static string OmitScaleMultiplyUnitfactor(string exOmitScale, double unitFactor)
        {
            // A plain number is simply scaled, e.g. 5 with unit factor 2 gives 10.
            if (exOmitScale.IsDouble())
                return (exOmitScale.ToDouble() * unitFactor).ToString();
            ExpressionWithInternalFormat ewifScale = ParseToInternalFormat(exOmitScale);
            double dValue;
            if (ewifScale.IsInternalFormat)
            {
                // when exOmitScale is InternalFormat
                dValue = ewifScale.Multiplier * unitFactor;
                return ExpressionMultiplyDoubleSimply(ewifScale.UserExpression, dValue);
            }
            // An empty result tells callers to fall back to multiplying by the scale expression.
            return string.Empty;
        }
       
        /// <summary>
        /// expression multiply dValue
        /// </summary>
        /// <param name="expression"></param>
        /// <param name="dValue"></param>
        /// <returns></returns>
        private static string ExpressionMultiplyDoubleSimply(string expression, double dValue)
        {
            // A factor of 1 leaves the expression untouched, with no brackets added.
            if (dValue.EqualsValue(1)) return expression;
            return String.Format(@"({0}) * {1}", expression, dValue);
        }

        /// <summary>
        /// for TestCompositeRuleViewModelMethod
        /// </summary>
        private static void UnitTest()
        {
            //store
            string scaleExpressiont = ToInternalFormat("FeatId + 2", 2.3);
            string exStore = DoubleDivideScaleExpressionToData(5, scaleExpressiont);
            // read
            ExpressionMultiplyScaleExpressionAndUnitfactorToUI(exStore, scaleExpressiont, 2);

            exStore = ExpressionMultiplyUnitfactorAndDivideScaleExpressionToData("repeat", 2, scaleExpressiont);
            ExpressionMultiplyScaleExpressionAndUnitfactorToUI(exStore, scaleExpressiont, 5.0);

            scaleExpressiont = @"(5.4321 + 3 - 5.4321)";
            exStore = ExpressionMultiplyUnitfactorAndDivideScaleExpressionToData("repeat", 2, scaleExpressiont);
            ExpressionMultiplyScaleExpressionAndUnitfactorToUI(exStore, scaleExpressiont, 0.5);

            scaleExpressiont = @"(eref";
            exStore = ExpressionMultiplyUnitfactorAndDivideScaleExpressionToData(ToInternalFormat("FeatId + 2", 2.3), 2, scaleExpressiont);
            ExpressionMultiplyScaleExpressionAndUnitfactorToUI(exStore, scaleExpressiont, 0.5);

            scaleExpressiont = @"scaleX";
            string inputExpression = "(3)/(scaleX)";
            ExpressionMultiplyScaleExpressionAndUnitfactorToUI(inputExpression, scaleExpressiont, 0.5);
        }

        // Regex pattern to match MagicSentinel.
        static string PatternForMultiplyMagicSentinel = String.Format(@"\*\s*\({0}\s*\+\s*(-?\d+(?:[\.,']\d+)*(?:[eE][-+]?\d+)?)\s*-\s*{0}\)", MagicSentinelForRegex);

        // match pattern ' ( ederw ) * (5.4321 + 3 - 5.4321)'
        static string PatternForInternalFormat = string.Format(@"\s*\((.+)\)\s*{0}", PatternForMultiplyMagicSentinel);
    }
}
