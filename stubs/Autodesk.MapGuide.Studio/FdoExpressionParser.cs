// Stand-in for the map server authoring studio's FDO expression helper (Autodesk.MapGuide.Studio.Fdo):
// whether a style value is an expression, read with the feature data library's expression parser.
using System;

namespace Autodesk.MapGuide.Studio.Fdo
{
    public static class FdoExpressionParser
    {
        /// <summary>
        /// True when the text parses as an expression that is not a literal value (a property name, a
        /// function, an operation); a quoted string, a number, a boolean or text that does not parse is not.
        /// </summary>
        public static bool IsExpression(string text)
        {
            if (string.IsNullOrEmpty(text) || text.Trim().Length == 0)
                return false;
            try
            {
                return !(OSGeo.FDO.Expression.Expression.Parse(text) is OSGeo.FDO.Expression.LiteralValue);
            }
            catch (Exception)
            {
                return false;
            }
        }
    }
}
