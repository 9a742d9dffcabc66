// Stand-in for the feature data access library's expression API (OSGeo.FDO.Expression): identifiers,
// literal values, arithmetic, functions; text form and parsing.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;
using OSGeo.FDO.Schema;

namespace OSGeo.FDO.Expression
{
    public enum BinaryOperations { BinaryOperations_Add, BinaryOperations_Subtract, BinaryOperations_Multiply, BinaryOperations_Divide }
    public enum UnaryOperations { UnaryOperations_Negate }
    public enum ExpressionItemType
    {
        ExpressionItemType_Identifier, ExpressionItemType_ComputedIdentifier, ExpressionItemType_SubSelectExpression,
        ExpressionItemType_Parameter, ExpressionItemType_Function, ExpressionItemType_BinaryExpression,
        ExpressionItemType_UnaryExpression, ExpressionItemType_DataValue, ExpressionItemType_GeometryValue
    }

    public abstract class Expression : IDisposable
    {
        public static Expression Parse(string expressionText) { return new Parsing.TextParser(expressionText).WholeExpression(); }
        public abstract ExpressionItemType ExpressionType { get; }
        /// <summary>
        /// Dispose does nothing for any expression here. FDO's expression objects release the
        /// native object they wrap.
        /// </summary>
        public void Dispose() { }
    }

    public class ExpressionCollection : List<Expression> { }

    public class Identifier : Expression
    {
        public Identifier() { }
        public Identifier(string name) { Text = name; }
        public string Text { get; set; }
        /// <summary>The last part of a scoped name ("a.b" gives "b").</summary>
        public string Name { get { int i = Text == null ? -1 : Text.LastIndexOf('.'); return i < 0 ? Text : Text.Substring(i + 1); } }
        public override ExpressionItemType ExpressionType { get { return ExpressionItemType.ExpressionItemType_Identifier; } }
        public override string ToString() { return Regex.IsMatch(Text ?? "", @"^[A-Za-z_][A-Za-z0-9_]*$") ? Text : "\"" + Text + "\""; }
    }

    public class Parameter : ValueExpression
    {
        public Parameter() { }
        public Parameter(string name) { Name = name; }
        public string Name { get; set; }
        public override ExpressionItemType ExpressionType { get { return ExpressionItemType.ExpressionItemType_Parameter; } }
        public override string ToString() { return ":" + Name; }
    }

    public class BinaryExpression : Expression
    {
        public BinaryExpression() { }
        public BinaryExpression(Expression left, BinaryOperations operation, Expression right) { LeftExpression = left; Operation = operation; RightExpression = right; }
        public Expression LeftExpression { get; set; }
        public Expression RightExpression { get; set; }
        public BinaryOperations Operation { get; set; }
        public override ExpressionItemType ExpressionType { get { return ExpressionItemType.ExpressionItemType_BinaryExpression; } }
        public override string ToString() { return "(" + LeftExpression + " " + "+-*/"[(int)Operation] + " " + RightExpression + ")"; }
    }

    public class UnaryExpression : Expression
    {
        public UnaryExpression() { }
        public UnaryExpression(UnaryOperations operation, Expression expression) { Operation = operation; Expressions = expression; }
        public UnaryOperations Operation { get; set; }
        public Expression Expressions { get; set; }
        public override ExpressionItemType ExpressionType { get { return ExpressionItemType.ExpressionItemType_UnaryExpression; } }
        public override string ToString() { return "-(" + Expressions + ")"; }
    }

    public class Function : Expression
    {
        public Function() { Arguments = new ExpressionCollection(); }
        public Function(string name, ExpressionCollection arguments) { Name = name; Arguments = arguments ?? new ExpressionCollection(); }
        public Function(string name, Expression[] arguments) : this(name, (ExpressionCollection)null) { Arguments.AddRange(arguments); }
        public string Name { get; set; }
        public ExpressionCollection Arguments { get; private set; }
        public override ExpressionItemType ExpressionType { get { return ExpressionItemType.ExpressionItemType_Function; } }
        public override string ToString() { return Name + "(" + string.Join(", ", Arguments) + ")"; }
    }

    public abstract class ValueExpression : Expression { }
    public class ValueExpressionCollection : List<ValueExpression> { }
    public abstract class LiteralValue : ValueExpression { }

    public abstract class DataValue : LiteralValue
    {
        public abstract DataType DataType { get; }
        internal abstract object Raw { get; }
        public bool IsNull() { return Raw == null; }
        public void SetNull() { SetRaw(null); }
        internal abstract void SetRaw(object value);
        public override ExpressionItemType ExpressionType { get { return ExpressionItemType.ExpressionItemType_DataValue; } }
        public override string ToString()
        {
            object v = Raw;
            if (v == null) return "NULL";
            if (v is string s) return "'" + s.Replace("'", "''") + "'";
            if (v is bool b) return b ? "TRUE" : "FALSE";
            if (v is DateTime d) return "TIMESTAMP '" + d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) + "'";
            if (v is double dv)
            {
                // The pattern gives 15 digits: a double that needs more (3562323.7249266002) takes the store's text.
                string t = dv.ToString("0.0##############", CultureInfo.InvariantCulture);
                return double.Parse(t, CultureInfo.InvariantCulture) == dv ? t : Connections.Store.ValueText(dv);
            }
            return Convert.ToString(v, CultureInfo.InvariantCulture);
        }
    }

    public abstract class DataValue<T> : DataValue where T : struct
    {
        protected T? value;
        internal override object Raw { get { return value; } }
        internal override void SetRaw(object v)
        {
            value = v == null || v is DBNull ? (T?)null : (T)Convert.ChangeType(v, typeof(T), CultureInfo.InvariantCulture);
        }
    }

    public class BooleanValue : DataValue<bool>
    {
        public BooleanValue() { }
        public BooleanValue(bool value) { this.value = value; }
        /// <summary>
        /// Reading a typed value that is null throws the nullable's InvalidOperationException here,
        /// and so does each typed value class below. FDO throws its own expression exception
        /// instead.
        /// </summary>
        public bool Boolean { get { return value.Value; } set { this.value = value; } }
        public override DataType DataType { get { return DataType.DataType_Boolean; } }
    }

    public class ByteValue : DataValue<byte>
    {
        public ByteValue() { }
        public ByteValue(byte value) { this.value = value; }
        public byte Byte { get { return value.Value; } set { this.value = value; } }
        public override DataType DataType { get { return DataType.DataType_Byte; } }
    }

    public class DateTimeValue : DataValue<DateTime>
    {
        public DateTimeValue() { }
        public DateTimeValue(DateTime value) { this.value = value; }
        public DateTime DateTime { get { return value.Value; } set { this.value = value; } }
        public override DataType DataType { get { return DataType.DataType_DateTime; } }
    }

    public class DecimalValue : DataValue<double>
    {
        public DecimalValue() { }
        public DecimalValue(double value) { this.value = value; }
        public double Decimal { get { return value.Value; } set { this.value = value; } }
        public override DataType DataType { get { return DataType.DataType_Decimal; } }
    }

    public class DoubleValue : DataValue<double>
    {
        public DoubleValue() { }
        public DoubleValue(double value) { this.value = value; }
        public double Double { get { return value.Value; } set { this.value = value; } }
        public override DataType DataType { get { return DataType.DataType_Double; } }
    }

    public class Int16Value : DataValue<short>
    {
        public Int16Value() { }
        public Int16Value(short value) { this.value = value; }
        public short Int16 { get { return value.Value; } set { this.value = value; } }
        public override DataType DataType { get { return DataType.DataType_Int16; } }
    }

    public class Int32Value : DataValue<int>
    {
        public Int32Value() { }
        public Int32Value(int value) { this.value = value; }
        public int Int32 { get { return value.Value; } set { this.value = value; } }
        public override DataType DataType { get { return DataType.DataType_Int32; } }
    }

    public class Int64Value : DataValue<long>
    {
        public Int64Value() { }
        public Int64Value(long value) { this.value = value; }
        public long Int64 { get { return value.Value; } set { this.value = value; } }
        public override DataType DataType { get { return DataType.DataType_Int64; } }
    }

    public class SingleValue : DataValue<float>
    {
        public SingleValue() { }
        public SingleValue(float value) { this.value = value; }
        public float Single { get { return value.Value; } set { this.value = value; } }
        public override DataType DataType { get { return DataType.DataType_Single; } }
    }

    public class StringValue : DataValue
    {
        private string value;
        public StringValue() { }
        public StringValue(string value) { this.value = value; }
        public string String { get { return value; } set { this.value = value; } }
        internal override object Raw { get { return value; } }
        internal override void SetRaw(object v) { value = v == null || v is DBNull ? null : Convert.ToString(v, CultureInfo.InvariantCulture); }
        public override DataType DataType { get { return DataType.DataType_String; } }
    }

    /// <summary>A geometry as FGF bytes.</summary>
    public class GeometryValue : LiteralValue
    {
        public GeometryValue() { }
        public GeometryValue(byte[] geometry) { Geometry = geometry; }
        public byte[] Geometry { get; set; }
        public bool IsNull() { return Geometry == null; }
        public void SetNull() { Geometry = null; }
        public override ExpressionItemType ExpressionType { get { return ExpressionItemType.ExpressionItemType_GeometryValue; } }
        public override string ToString()
        {
            if (Geometry == null) return "NULL";
            return "GeomFromText('" + new Geometry.FgfGeometryFactory().CreateGeometryFromFgf(Geometry).Text + "')";
        }
    }
}
