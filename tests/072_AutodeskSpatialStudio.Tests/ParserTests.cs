/*
 * Exercises the FDO filter and expression parsers. Each one splits a text into entries added to an
 * ArrayList the caller passes in, checks property names against Names, and returns a
 * ParsingResult. The problem tests also read FdoFilterParser.Problems, whose first entry after a
 * parse tells why the text was not plain success. One rows list is reused across those calls,
 * since only results and problems are checked there.
 */
using System.Collections;
using Autodesk.Spatial.Studio.Fdo;
using Xunit;

public class ParserTests
{
    /// <summary>
    /// Only these count as properties, so Owner and Depth give InvalidProperties.
    /// </summary>
    static readonly ArrayList Names = new ArrayList { "Name", "Area", "Width", "Type" };

    [Fact]
    public void FilterSplitsIntoConditionRows()
    {
        var rows = new ArrayList();
        // The doubled quote in 'O''Hara' is an escaped quote, and the Value holds it as a single
        // quote.
        var result = FdoFilterParser.ParseFilter("(Name = 'O''Hara' OR Area >= 10.5) AND NOT Type NULL", Names, rows, false);

        Assert.Equal(FdoFilterParser.ParsingResult.Success, result);
        Assert.Equal(3, rows.Count);
        var a = (FilterCondition)rows[0]; var b = (FilterCondition)rows[1]; var c = (FilterCondition)rows[2];
        // The first row has no AndOr and opens the only bracket. The bracket closes on the second
        // row, so the NOT on the third row applies outside it.
        Assert.Equal(("", 1, "Name", "=", "O'Hara", FilterCondition.ConditionPropertyType.StringProperty), (a.AndOr, a.OpenBrackets, a.Property, a.Operator, a.Value, a.PropertyType));
        Assert.Equal(("Or", "Area", ">=", "10.5", 1, FilterCondition.ConditionPropertyType.NumberProperty), (b.AndOr, b.Property, b.Operator, b.Value, b.CloseBrackets, b.PropertyType));
        Assert.Equal(("And", true, "Type", "NULL"), (c.AndOr, c.Not, c.Property, c.Operator));
    }

    [Fact]
    public void FilterProblemsDecideTheResult()
    {
        var rows = new ArrayList();
        // A comparison with nothing on its right is a syntax error.
        Assert.Equal(FdoFilterParser.ParsingResult.SyntaxError, FdoFilterParser.ParseFilter("Name = ", Names, rows, false));
        Assert.Equal(FdoFilterParser.ParsingResult.InvalidProperties, FdoFilterParser.ParseFilter("Owner = 'x'", Names, rows, false));
        Assert.Equal(FdoProblem.ProblemCode.MissingProperty, ((FdoProblem)FdoFilterParser.Problems[0]).Code);
        // A property on the right of a comparison is beyond the row form, so the result is
        // AdvancedSyntax and the problem is DataOnRight.
        Assert.Equal(FdoFilterParser.ParsingResult.AdvancedSyntax, FdoFilterParser.ParseFilter("Name = Type", Names, rows, false));
        Assert.Equal(FdoProblem.ProblemCode.DataOnRight, ((FdoProblem)FdoFilterParser.Problems[0]).Code);
        // With the last argument true, a NOT before a bracketed group still returns Success but
        // records NoGroupedNot.
        Assert.Equal(FdoFilterParser.ParsingResult.Success, FdoFilterParser.ParseFilter("NOT (Area > 1 OR Area < 0)", Names, rows, true));
        Assert.Equal(FdoProblem.ProblemCode.NoGroupedNot, ((FdoProblem)FdoFilterParser.Problems[0]).Code);
    }

    [Fact]
    public void ExpressionSplitsIntoComponents()
    {
        var parts = new ArrayList();
        // The unary minus becomes Negative on the Width component rather than a component of its
        // own, which is why there are four parts.
        var result = FdoExpressionParser.ParseExpression("(Area + 2) * -Width / 4", Names, parts, false);

        Assert.Equal(FdoExpressionParser.ParsingResult.Success, result);
        Assert.Equal(4, parts.Count);
        var p = new ExpressionComponent[4]; parts.CopyTo(p);
        Assert.Equal((null, 1, "Area", false, 0), (p[0].Operator, p[0].OpenBrackets, p[0].Operand, p[0].IsConstant, p[0].CloseBrackets));
        Assert.Equal(("+", "2", true, 1), (p[1].Operator, p[1].Operand, p[1].IsConstant, p[1].CloseBrackets));
        Assert.Equal(("*", true, "Width"), (p[2].Operator, p[2].Negative, p[2].Operand));
        Assert.Equal(("/", "4"), (p[3].Operator, p[3].Operand));

        // A function call such as Concat cannot be split into components and gives AdvancedSyntax.
        Assert.Equal(FdoExpressionParser.ParsingResult.AdvancedSyntax, FdoExpressionParser.ParseExpression("Area - Concat(Name, 'x')", Names, parts, false));
        Assert.Equal(FdoExpressionParser.ParsingResult.InvalidProperties, FdoExpressionParser.ParseExpression("Depth * 2", Names, parts, false));
    }
}
