/*
 * Turns an FDO filter into a flat list of FilterCondition rows by walking the logical tree left to
 * right. An AND/OR node sets the join word on its right side's first row and may add brackets, a
 * NOT toggles a row's Not flag, and each leaf becomes one row through Condition, SetProperty and
 * SetValue. Problems collect in the static Problems list, which each call resets. Outcome, which
 * the expression parser also calls, turns them into the result.
 */
using System;
using System.Collections;
using System.Globalization;
using OSGeo.FDO.Expression;
using OSGeo.FDO.Filter;

namespace Autodesk.Spatial.Studio.Fdo
{
    public partial class FdoFilterParser
    {
        /// <summary>
        /// Splits a filter into its condition rows (join word, NOT, brackets, property, operator,
        /// value). Property names not in <paramref name="propertyNames"/> (when given) are problems
        /// of kind MissingProperty; constructs the rows cannot hold (spatial conditions, functions,
        /// NOT before a group, a property on the right, ...) are problems too and make the result
        /// AdvancedSyntax unless advanced syntax is allowed.
        /// </summary>
        public static ParsingResult ParseFilter(string filterText, ArrayList propertyNames, ArrayList conditions, bool allowAdvanced)
        {
            Problems = new ArrayList();
            AllowAdvanced = allowAdvanced;
            conditions.Clear();
            if (string.IsNullOrEmpty(filterText) || filterText.Trim().Length == 0)
                return ParsingResult.Success;
            Filter filter;
            try
            {
                filter = Filter.Parse(filterText);
            }
            catch (Exception)
            {
                return ParsingResult.SyntaxError;
            }
            Split(filter, null, propertyNames, conditions);
            return (ParsingResult)Outcome(Problems, AllowAdvanced);
        }

        /// <summary>
        /// The parsing result the problems give (shared with FdoExpressionParser, whose results
        /// have the same numbers): a missing property makes it InvalidProperties, any other
        /// problem AdvancedSyntax unless advanced syntax is allowed.
        /// </summary>
        internal static int Outcome(ArrayList problems, bool allowAdvanced)
        {
            bool advanced = false;
            foreach (FdoProblem p in problems)
            {
                // The first missing property decides at once, whatever came before it and whatever
                // allowAdvanced says: [NoFunctions, MissingProperty] gives InvalidProperties,
                // while an empty list gives Success.
                if (p.Code == FdoProblem.ProblemCode.MissingProperty)
                    return (int)ParsingResult.InvalidProperties;
                advanced = true;
            }
            return (int)(advanced && !allowAdvanced ? ParsingResult.AdvancedSyntax : ParsingResult.Success);
        }

        static void Split(Filter filter, BinaryLogicalOperator parent, ArrayList propertyNames, ArrayList conditions)
        {
            int first = conditions.Count;
            if (filter is BinaryLogicalOperator op)
            {
                // Example: "a = 1 AND (b = 2 OR c = 3)" gives a with "", b with "And" and an open
                // bracket, and c with "Or" and a close bracket; a nested group with the same
                // operator gets no brackets.
                Split(op.LeftOperand, op, propertyNames, conditions);
                // The right side's first row takes this node's join word; the left side's first
                // row keeps the word an enclosing node sets, or "" at the start.
                int right = conditions.Count;
                Split(op.RightOperand, op, propertyNames, conditions);
                ((FilterCondition)conditions[right]).AndOr = op.Operation == BinaryLogicalOperations.BinaryLogicalOperations_And ? "And" : "Or";
                // An OR inside an AND (or the reverse) was bracketed in the text.
                if (parent != null && parent.Operation != op.Operation)
                    Bracket(conditions, first);
                return;
            }
            if (filter is UnaryLogicalOperator not)
            {
                // The operand is split with no parent, so a group under NOT is bracketed by the
                // check below rather than by the AND/OR rule.
                Split(not.Operand, null, propertyNames, conditions);
                FilterCondition c = (FilterCondition)conditions[first];
                if (not.Operand is BinaryLogicalOperator)
                {
                    Problems.Add(new FdoProblem(FdoProblem.ProblemCode.NoGroupedNot, filter.ToString()));
                    Bracket(conditions, first);
                }
                // Toggled rather than set, so "NOT NOT a = 1" leaves it false; for a group only
                // the first row carries it.
                c.Not = !c.Not;
                return;
            }
            conditions.Add(Condition(filter, propertyNames));
        }

        static void Bracket(ArrayList conditions, int first)
        {
            ((FilterCondition)conditions[first]).OpenBrackets++;
            ((FilterCondition)conditions[conditions.Count - 1]).CloseBrackets++;
        }

        /// <summary>
        /// Indexed by the numeric value of ComparisonOperations, so its order must match EqualTo,
        /// NotEqualTo, GreaterThan, GreaterThanOrEqualTo, LessThan, LessThanOrEqualTo, Like.
        /// </summary>
        static readonly string[] OperatorText = { "=", "<>", ">", ">=", "<", "<=", "LIKE" };

        static FilterCondition Condition(Filter filter, ArrayList propertyNames)
        {
            FilterCondition c = new FilterCondition();
            c.AndOr = "";
            if (filter is ComparisonCondition cmp)
            {
                SetProperty(c, cmp.LeftExpression, propertyNames);
                c.Operator = OperatorText[(int)cmp.Operation];
                SetValue(c, cmp.RightExpression);
            }
            else if (filter is InCondition inc)
            {
                SetProperty(c, inc.PropertyName, propertyNames);
                c.Operator = "IN";
                // SetValue overwrites c.Value on each call, so each value is copied out and the
                // values are joined afterwards; PropertyType ends as that of the last value.
                // Example: IN ('x', 'y') gives Value "x, y" and StringProperty.
                string[] values = new string[inc.Values.Count];
                for (int i = 0; i < values.Length; i++)
                {
                    SetValue(c, inc.Values[i]);
                    values[i] = c.Value;
                }
                c.Value = string.Join(", ", values);
            }
            else if (filter is NullCondition nul)
            {
                SetProperty(c, nul.PropertyName, propertyNames);
                c.Operator = "NULL";
                c.Value = "";
            }
            else
            {
                // Any other condition kind, such as a spatial condition, becomes one row that
                // holds the whole condition text as an expression.
                Problems.Add(new FdoProblem(FdoProblem.ProblemCode.NoGeometricConditions, filter.ToString()));
                c.IsExpression = true;
                c.Property = filter.ToString();
                c.Operator = "";
                c.Value = "";
            }
            return c;
        }

        static void SetProperty(FilterCondition c, Expression left, ArrayList propertyNames)
        {
            Identifier id = left as Identifier;
            if (id != null)
            {
                c.Property = id.Text;
                // A name equal to USER_VARIABLE_NAME is recorded as UserVariable and is not
                // checked against the property list.
                if (USER_VARIABLE_NAME != null && id.Text == USER_VARIABLE_NAME)
                    Problems.Add(new FdoProblem(FdoProblem.ProblemCode.UserVariable, id.Text));
                else if (propertyNames != null && !NameFoundInList(id.Text, propertyNames))
                    Problems.Add(new FdoProblem(FdoProblem.ProblemCode.MissingProperty, id.Text));
                return;
            }
            // A left side that is not a plain property is kept as expression text; only a function
            // adds a problem here.
            if (left is Function)
                Problems.Add(new FdoProblem(FdoProblem.ProblemCode.NoFunctionOnLeft, left.ToString()));
            c.IsExpression = true;
            c.Property = left.ToString();
        }

        static void SetValue(FilterCondition c, Expression right)
        {
            c.Value = right.ToString();
            // String, boolean and date-time values are tested before the general DataValue, so
            // they are not typed as numbers. A string's value is its bare text without quotes.
            // Anything on the right that is neither a value, a geometry nor a function is a
            // DataOnRight problem.
            if (right is StringValue s)
            {
                c.Value = s.String;
                c.PropertyType = FilterCondition.ConditionPropertyType.StringProperty;
            }
            else if (right is BooleanValue)
                c.PropertyType = FilterCondition.ConditionPropertyType.BooleanProperty;
            else if (right is DateTimeValue d)
            {
                // A culture-independent format, so the text is the same whatever the user's
                // locale.
                c.Value = d.DateTime.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
                c.PropertyType = FilterCondition.ConditionPropertyType.DateTimeProperty;
            }
            else if (right is DataValue)
                c.PropertyType = FilterCondition.ConditionPropertyType.NumberProperty;
            else if (right is GeometryValue)
                Problems.Add(new FdoProblem(FdoProblem.ProblemCode.NoGeometricValues, c.Value));
            else if (right is Function)
                Problems.Add(new FdoProblem(FdoProblem.ProblemCode.NoFunctions, c.Value));
            else
                Problems.Add(new FdoProblem(FdoProblem.ProblemCode.DataOnRight, c.Value));
        }
    }
}
