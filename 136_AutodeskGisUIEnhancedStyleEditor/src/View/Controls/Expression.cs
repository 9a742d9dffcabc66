namespace Autodesk.Gis.UI.EnhancedStyleEditor.View.Controls
{
    /// <summary>
    /// The expression entry of the editor's combos (font, text property): the expression the value
    /// holds when it is no plain choice of the list.
    /// </summary>
    public class Expression
    {
        public Expression(string expressionString)
        {
            ExpressionString = expressionString;
        }

        public string ExpressionString { get; set; }

        public override string ToString()
        {
            return ExpressionString;
        }
    }
}
