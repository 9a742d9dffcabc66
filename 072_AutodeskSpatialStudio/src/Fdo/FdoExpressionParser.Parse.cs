/*
 * Turns an FDO arithmetic expression into a flat list of ExpressionComponent rows (operator, sign,
 * bracket counts, operand) by walking the parsed tree left to right. Problems met on the way
 * collect in the static Problems list, which each call resets, and FdoFilterParser.Outcome turns
 * them into the result.
 */
using System;
using System.Collections;
using OSGeo.FDO.Expression;

namespace Autodesk.Spatial.Studio.Fdo
{
    public partial class FdoExpressionParser
    {
        /// <summary>
        /// Splits an arithmetic expression into its operand steps (operator, brackets, sign,
        /// property or constant). Property names not in <paramref name="propertyNames"/> (when
        /// given) are problems of kind MissingProperty; functions, geometry values and a minus
        /// before a bracketed group are problems too and make the result AdvancedSyntax unless
        /// advanced syntax is allowed.
        /// </summary>
        public static ParsingResult ParseExpression(string expressionText, ArrayList propertyNames, ArrayList components, bool allowAdvanced)
        {
            Problems = new ArrayList();
            AllowAdvanced = allowAdvanced;
            // Cleared first, so a syntax error or blank text leaves the caller with no components.
            components.Clear();
            if (string.IsNullOrEmpty(expressionText) || expressionText.Trim().Length == 0)
                return ParsingResult.Success;
            Expression expression;
            try
            {
                expression = Expression.Parse(expressionText);
            }
            catch (Exception)
            {
                return ParsingResult.SyntaxError;
            }
            Split(expression, null, propertyNames, components);
            return (ParsingResult)FdoFilterParser.Outcome(Problems, AllowAdvanced);
        }

        static int Precedence(BinaryOperations op)
        {
            // Multiply and divide bind tighter (2) than add and subtract (1); SplitChild compares
            // these values to decide on brackets.
            return op == BinaryOperations.BinaryOperations_Add || op == BinaryOperations.BinaryOperations_Subtract ? 1 : 2;
        }

        /// <summary>
        /// Indexed by the numeric value of BinaryOperations, so its order must match Add, Subtract,
        /// Multiply, Divide.
        /// </summary>
        static readonly string[] OperatorText = { "+", "-", "*", "/" };

        static void Split(Expression e, string op, ArrayList propertyNames, ArrayList components)
        {
            int first = components.Count;
            if (e is BinaryExpression b)
            {
                SplitChild(b.LeftExpression, b, false, op, propertyNames, components);
                // Each component carries the operator written before it: the left side inherits
                // the operator before the whole group and the right side gets this node's own.
                // Example: "a - (b + c)" gives a with no operator, b with "-" and an open bracket,
                // and c with "+" and a close bracket.
                SplitChild(b.RightExpression, b, true, OperatorText[(int)b.Operation], propertyNames, components);
                return;
            }
            ExpressionComponent c = new ExpressionComponent();
            c.Operator = op;
            if (e is UnaryExpression u)
            {
                // A minus before a group or before another sign cannot sit on one row. The problem
                // is recorded, the group's first component is made negative and the group is
                // bracketed, so "-(a + b)" gives a, negative with an open bracket, then b with a
                // close bracket.
                if (u.Expressions is BinaryExpression || u.Expressions is UnaryExpression)
                {
                    Problems.Add(new FdoProblem(FdoProblem.ProblemCode.BadUnaryMinus, e.ToString()));
                    Split(u.Expressions, op, propertyNames, components);
                    ((ExpressionComponent)components[first]).Negative = true;
                    ((ExpressionComponent)components[first]).OpenBrackets++;
                    ((ExpressionComponent)components[components.Count - 1]).CloseBrackets++;
                    return;
                }
                c.Negative = true;
                e = u.Expressions;
            }
            if (e is Identifier id)
            {
                c.Operand = id.Text;
                if (propertyNames != null && !NameFoundInList(id.Text, propertyNames))
                    Problems.Add(new FdoProblem(FdoProblem.ProblemCode.MissingProperty, id.Text));
            }
            else if (e is DataValue v)
            {
                c.IsConstant = true;
                c.Operand = v is StringValue s ? s.String : v.ToString();
                // A numeric constant whose text starts with "-" moves that sign into Negative by
                // flipping it, so a minus before the constant "-5" gives Operand "5" with Negative
                // false; string constants keep their text.
                if (c.Operand.StartsWith("-") && !(v is StringValue))
                {
                    c.Negative = !c.Negative;
                    c.Operand = c.Operand.Substring(1);
                }
            }
            else
            {
                Problems.Add(new FdoProblem(e is Function ? FdoProblem.ProblemCode.NoFunctions : FdoProblem.ProblemCode.NoGeometricValues, e.ToString()));
                c.Operand = e.ToString();
            }
            components.Add(c);
        }

        /// <summary>A group of lower precedence (or of equal precedence on the right) was bracketed in the text.</summary>
        static void SplitChild(Expression child, BinaryExpression parent, bool right, string op, ArrayList propertyNames, ArrayList components)
        {
            // The group's first index is taken before splitting, so the brackets land on the first
            // and last components of this child alone.
            int first = components.Count;
            Split(child, op, propertyNames, components);
            BinaryExpression b = child as BinaryExpression;
            // A tree (a - b) - c stays unbracketed because its same-precedence group is on the
            // left, while in a * (b + c) the lower-precedence right group is bracketed.
            if (b != null && (Precedence(b.Operation) < Precedence(parent.Operation) || (right && Precedence(b.Operation) == Precedence(parent.Operation))))
            {
                ((ExpressionComponent)components[first]).OpenBrackets++;
                ((ExpressionComponent)components[components.Count - 1]).CloseBrackets++;
            }
        }
    }
}
