// Stand-in for the feature data access library's filter API (OSGeo.FDO.Filter): logical operators,
// comparison, IN, NULL and spatial conditions; text form and parsing.
using System;
using OSGeo.FDO.Expression;

namespace OSGeo.FDO.Filter
{
    public enum BinaryLogicalOperations { BinaryLogicalOperations_And, BinaryLogicalOperations_Or }
    public enum UnaryLogicalOperations { UnaryLogicalOperations_Not }
    public enum ComparisonOperations
    {
        ComparisonOperations_EqualTo, ComparisonOperations_NotEqualTo, ComparisonOperations_GreaterThan,
        ComparisonOperations_GreaterThanOrEqualTo, ComparisonOperations_LessThan, ComparisonOperations_LessThanOrEqualTo,
        ComparisonOperations_Like
    }
    public enum SpatialOperations
    {
        SpatialOperations_Contains, SpatialOperations_Crosses, SpatialOperations_Disjoint, SpatialOperations_Equals,
        SpatialOperations_Intersects, SpatialOperations_Overlaps, SpatialOperations_Touches, SpatialOperations_Within,
        SpatialOperations_CoveredBy, SpatialOperations_Inside, SpatialOperations_EnvelopeIntersects
    }

    public abstract class Filter : IDisposable
    {
        public static Filter Parse(string filterText) { return new Parsing.TextParser(filterText).WholeFilter(); }
        /// <summary>
        /// Dispose does nothing in this stub, unlike the library's managed filter classes, which
        /// release the native filter object they wrap.
        /// </summary>
        public void Dispose() { }
    }

    public class BinaryLogicalOperator : Filter
    {
        public BinaryLogicalOperator() { }
        public BinaryLogicalOperator(Filter left, BinaryLogicalOperations operation, Filter right) { LeftOperand = left; Operation = operation; RightOperand = right; }
        public Filter LeftOperand { get; set; }
        public Filter RightOperand { get; set; }
        public BinaryLogicalOperations Operation { get; set; }
        public override string ToString()
        {
            return "(" + LeftOperand + ") " + (Operation == BinaryLogicalOperations.BinaryLogicalOperations_And ? "AND" : "OR") + " (" + RightOperand + ")";
        }
    }

    public class UnaryLogicalOperator : Filter
    {
        public UnaryLogicalOperator() { }
        public UnaryLogicalOperator(Filter operand, UnaryLogicalOperations operation) { Operand = operand; Operation = operation; }
        public Filter Operand { get; set; }
        public UnaryLogicalOperations Operation { get; set; }
        public override string ToString() { return "NOT (" + Operand + ")"; }
    }

    public abstract class SearchCondition : Filter { }
    public abstract class GeometricCondition : SearchCondition
    {
        public Identifier PropertyName { get; set; }
    }

    public class ComparisonCondition : SearchCondition
    {
        public ComparisonCondition() { }
        public ComparisonCondition(Expression.Expression left, ComparisonOperations operation, Expression.Expression right) { LeftExpression = left; Operation = operation; RightExpression = right; }
        public Expression.Expression LeftExpression { get; set; }
        public Expression.Expression RightExpression { get; set; }
        public ComparisonOperations Operation { get; set; }
        internal static readonly string[] Words = { "=", "<>", ">", ">=", "<", "<=", "LIKE" };
        public override string ToString() { return LeftExpression + " " + Words[(int)Operation] + " " + RightExpression; }
    }

    public class InCondition : SearchCondition
    {
        public InCondition() { Values = new ValueExpressionCollection(); }
        public InCondition(Identifier propertyName, ValueExpressionCollection values) { PropertyName = propertyName; Values = values; }
        public Identifier PropertyName { get; set; }
        public ValueExpressionCollection Values { get; private set; }
        public override string ToString() { return PropertyName + " IN (" + string.Join(", ", Values) + ")"; }
    }

    public class NullCondition : SearchCondition
    {
        public NullCondition() { }
        public NullCondition(Identifier propertyName) { PropertyName = propertyName; }
        public NullCondition(string propertyName) { PropertyName = new Identifier(propertyName); }
        public Identifier PropertyName { get; set; }
        public override string ToString() { return PropertyName + " NULL"; }
    }

    public class SpatialCondition : GeometricCondition
    {
        public SpatialCondition() { }
        public SpatialCondition(string propertyName, SpatialOperations operation, Expression.Expression geometry) : this(new Identifier(propertyName), operation, geometry) { }
        public SpatialCondition(Identifier propertyName, SpatialOperations operation, Expression.Expression geometry) { PropertyName = propertyName; Operation = operation; Geometry = geometry; }
        public SpatialOperations Operation { get; set; }
        public Expression.Expression Geometry { get; set; }
        public override string ToString() { return PropertyName + " " + Operation.ToString().Substring("SpatialOperations_".Length).ToUpperInvariant() + " " + Geometry; }
    }
}
