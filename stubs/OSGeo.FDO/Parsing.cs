// Stand-in for the feature data access library's text parser of filters and expressions, and the
// evaluation of them on one feature's values (used by the in-memory provider).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using OSGeo.FDO.Expression;
using OSGeo.FDO.Filter;
using OSGeo.FDO.Geometry;
using Expr = OSGeo.FDO.Expression.Expression;

namespace OSGeo.FDO.Parsing
{
    /// <summary>Recursive-descent parser of filter and expression text.</summary>
    internal class TextParser
    {
        enum Kind { Word, Quoted, String, Number, Symbol, Param, End }
        struct Token { public Kind Kind; public string Text; public int Pos; }

        private readonly string text;
        private readonly List<Token> tokens = new List<Token>();
        private int at;

        internal TextParser(string text)
        {
            this.text = text ?? "";
            Tokenize();
        }

        /// <summary>
        /// Parse errors here are plain System.Exception objects, whereas the library's parser
        /// raises its own OSGeo.FDO.Common.Exception.
        /// </summary>
        Exception Error(string what) { return new Exception("Cannot parse '" + text + "': " + what + " at position " + Peek.Pos + "."); }

        void Tokenize()
        {
            string s = text;
            int i = 0;
            while (true)
            {
                while (i < s.Length && char.IsWhiteSpace(s[i])) i++;
                if (i >= s.Length) break;
                int start = i;
                char c = s[i];
                if (char.IsLetter(c) || c == '_')
                {
                    while (i < s.Length && (char.IsLetterOrDigit(s[i]) || s[i] == '_' || s[i] == '.' || s[i] == ':')) i++;
                    tokens.Add(new Token { Kind = Kind.Word, Text = s.Substring(start, i - start), Pos = start });
                }
                else if (char.IsDigit(c) || (c == '.' && i + 1 < s.Length && char.IsDigit(s[i + 1])))
                {
                    while (i < s.Length && (char.IsDigit(s[i]) || s[i] == '.')) i++;
                    if (i < s.Length && (s[i] == 'e' || s[i] == 'E'))
                    {
                        i++;
                        if (i < s.Length && (s[i] == '+' || s[i] == '-')) i++;
                        while (i < s.Length && char.IsDigit(s[i])) i++;
                    }
                    tokens.Add(new Token { Kind = Kind.Number, Text = s.Substring(start, i - start), Pos = start });
                }
                else if (c == '\'' || c == '"')
                {
                    var sb = new StringBuilder();
                    i++;
                    while (true)
                    {
                        if (i >= s.Length) throw new Exception("Cannot parse '" + text + "': unterminated quote at position " + start + ".");
                        if (s[i] == c)
                        {
                            if (i + 1 < s.Length && s[i + 1] == c) { sb.Append(c); i += 2; continue; }
                            i++;
                            break;
                        }
                        sb.Append(s[i++]);
                    }
                    tokens.Add(new Token { Kind = c == '\'' ? Kind.String : Kind.Quoted, Text = sb.ToString(), Pos = start });
                }
                else if (c == ':' && i + 1 < s.Length && (char.IsLetter(s[i + 1]) || s[i + 1] == '_'))
                {
                    i++;
                    while (i < s.Length && (char.IsLetterOrDigit(s[i]) || s[i] == '_')) i++;
                    tokens.Add(new Token { Kind = Kind.Param, Text = s.Substring(start + 1, i - start - 1), Pos = start });
                }
                else
                {
                    string two = i + 1 < s.Length ? s.Substring(i, 2) : "";
                    if (two == "<>" || two == "<=" || two == ">=" || two == "!=") { tokens.Add(new Token { Kind = Kind.Symbol, Text = two == "!=" ? "<>" : two, Pos = i }); i += 2; }
                    else if ("=<>()+-*/,".IndexOf(c) >= 0) { tokens.Add(new Token { Kind = Kind.Symbol, Text = c.ToString(), Pos = i }); i++; }
                    else throw new Exception("Cannot parse '" + text + "': unexpected '" + c + "' at position " + i + ".");
                }
            }
            tokens.Add(new Token { Kind = Kind.End, Text = "", Pos = s.Length });
        }

        Token Peek { get { return tokens[at]; } }
        Token PeekAt(int k) { return tokens[Math.Min(at + k, tokens.Count - 1)]; }
        Token Take() { return tokens[at++]; }
        bool IsWord(Token t, string w) { return t.Kind == Kind.Word && string.Equals(t.Text, w, StringComparison.OrdinalIgnoreCase); }
        bool IsSym(Token t, string s) { return t.Kind == Kind.Symbol && t.Text == s; }
        bool TakeWord(string w) { if (IsWord(Peek, w)) { at++; return true; } return false; }
        bool TakeSym(string s) { if (IsSym(Peek, s)) { at++; return true; } return false; }
        void ExpectSym(string s) { if (!TakeSym(s)) throw Error("'" + s + "' expected"); }

        internal Filter.Filter WholeFilter()
        {
            var f = Or();
            if (Peek.Kind != Kind.End) throw Error("end of filter expected");
            return f;
        }

        internal Expr WholeExpression()
        {
            var e = Additive();
            if (Peek.Kind != Kind.End) throw Error("end of expression expected");
            return e;
        }

        Filter.Filter Or()
        {
            var left = And();
            while (TakeWord("OR")) left = new BinaryLogicalOperator(left, BinaryLogicalOperations.BinaryLogicalOperations_Or, And());
            return left;
        }

        Filter.Filter And()
        {
            var left = Not();
            while (TakeWord("AND")) left = new BinaryLogicalOperator(left, BinaryLogicalOperations.BinaryLogicalOperations_And, Not());
            return left;
        }

        Filter.Filter Not()
        {
            if (TakeWord("NOT")) return new UnaryLogicalOperator(Not(), UnaryLogicalOperations.UnaryLogicalOperations_Not);
            if (IsSym(Peek, "("))
            {
                // A bracket opens either a nested filter or an expression on the left of a condition.
                int save = at;
                try
                {
                    at++;
                    var inner = Or();
                    ExpectSym(")");
                    if (!IsComparison(Peek)) return inner;
                }
                catch (Exception) { }
                at = save;
            }
            return Condition();
        }

        bool IsComparison(Token t)
        {
            return t.Kind == Kind.Symbol && Array.IndexOf(new[] { "=", "<>", "<", ">", "<=", ">=", "+", "-", "*", "/" }, t.Text) >= 0
                || IsWord(t, "LIKE") || IsWord(t, "IN") || IsWord(t, "NULL");
        }

        static readonly Dictionary<string, SpatialOperations> Spatial = Enum.GetValues(typeof(SpatialOperations)).Cast<SpatialOperations>()
            .ToDictionary(o => o.ToString().Substring("SpatialOperations_".Length).ToUpperInvariant());

        Filter.Filter Condition()
        {
            var left = Additive();
            var t = Peek;
            if (t.Kind == Kind.Symbol)
            {
                int op = Array.IndexOf(ComparisonCondition.Words, t.Text);
                if (op >= 0)
                {
                    at++;
                    return new ComparisonCondition(left, (ComparisonOperations)op, Additive());
                }
            }
            bool not = false;
            if (IsWord(t, "NOT") && (IsWord(PeekAt(1), "LIKE") || IsWord(PeekAt(1), "IN") || IsWord(PeekAt(1), "NULL"))) { at++; not = true; t = Peek; }
            Filter.Filter f = null;
            if (TakeWord("LIKE")) f = new ComparisonCondition(left, ComparisonOperations.ComparisonOperations_Like, Additive());
            else if (TakeWord("IN"))
            {
                var id = left as Identifier ?? throw Error("property name expected before IN");
                var values = new ValueExpressionCollection();
                ExpectSym("(");
                do values.Add(Additive() as ValueExpression ?? throw Error("value expected")); while (TakeSym(","));
                ExpectSym(")");
                f = new InCondition(id, values);
            }
            else if (IsWord(t, "IS") && IsWord(PeekAt(1), "NULL")) { at += 2; f = new NullCondition(AsIdentifier(left)); }
            else if (TakeWord("NULL")) f = new NullCondition(AsIdentifier(left));
            else if (t.Kind == Kind.Word && Spatial.ContainsKey(t.Text.ToUpperInvariant()))
            {
                at++;
                return new SpatialCondition(AsIdentifier(left), Spatial[t.Text.ToUpperInvariant()], Additive());
            }
            // Distance conditions (WITHINDISTANCE, BEYOND) are part of the library's filter
            // grammar but are not parsed here, so they end in this error.
            if (f == null) throw Error("condition expected");
            return not ? new UnaryLogicalOperator(f, UnaryLogicalOperations.UnaryLogicalOperations_Not) : f;
        }

        Identifier AsIdentifier(Expr e) { return e as Identifier ?? throw Error("property name expected"); }

        Expr Additive()
        {
            var left = Multiplicative();
            while (IsSym(Peek, "+") || IsSym(Peek, "-"))
                left = new BinaryExpression(left, Take().Text == "+" ? BinaryOperations.BinaryOperations_Add : BinaryOperations.BinaryOperations_Subtract, Multiplicative());
            return left;
        }

        Expr Multiplicative()
        {
            var left = Unary();
            while (IsSym(Peek, "*") || IsSym(Peek, "/"))
                left = new BinaryExpression(left, Take().Text == "*" ? BinaryOperations.BinaryOperations_Multiply : BinaryOperations.BinaryOperations_Divide, Unary());
            return left;
        }

        Expr Unary()
        {
            if (TakeSym("-"))
            {
                var e = Unary();
                if (e is DoubleValue d) return new DoubleValue(-d.Double);
                if (e is Int32Value i) return new Int32Value(-i.Int32);
                if (e is Int64Value l) return new Int64Value(-l.Int64);
                return new UnaryExpression(UnaryOperations.UnaryOperations_Negate, e);
            }
            if (TakeSym("+")) return Unary();
            return Primary();
        }

        Expr Primary()
        {
            var t = Take();
            switch (t.Kind)
            {
                case Kind.Number:
                    if (t.Text.IndexOfAny(new[] { '.', 'e', 'E' }) >= 0) return new DoubleValue(double.Parse(t.Text, CultureInfo.InvariantCulture));
                    long v = long.Parse(t.Text, CultureInfo.InvariantCulture);
                    return v >= int.MinValue && v <= int.MaxValue ? (Expr)new Int32Value((int)v) : new Int64Value(v);
                case Kind.String: return new StringValue(t.Text);
                case Kind.Quoted: return new Identifier(t.Text);
                case Kind.Param: return new Parameter(t.Text);
                case Kind.Symbol:
                    if (t.Text == "(")
                    {
                        var e = Additive();
                        ExpectSym(")");
                        return e;
                    }
                    break;
                case Kind.Word:
                    string w = t.Text.ToUpperInvariant();
                    if (w == "TRUE" || w == "FALSE") return new BooleanValue(w == "TRUE");
                    if ((w == "TIMESTAMP" || w == "DATE" || w == "TIME") && Peek.Kind == Kind.String)
                        return new DateTimeValue(DateTime.Parse(Take().Text, CultureInfo.InvariantCulture));
                    if (w == "GEOMFROMTEXT" && IsSym(Peek, "(") && PeekAt(1).Kind == Kind.String && IsSym(PeekAt(2), ")"))
                    {
                        at++;
                        string wkt = Take().Text;
                        at++;
                        var gf = new FgfGeometryFactory();
                        return new GeometryValue(gf.GetFgf(gf.CreateGeometry(wkt)));
                    }
                    if (IsSym(Peek, "("))
                    {
                        at++;
                        var args = new ExpressionCollection();
                        if (!TakeSym(")"))
                        {
                            do args.Add(Additive()); while (TakeSym(","));
                            ExpectSym(")");
                        }
                        return new Function(t.Text, args);
                    }
                    return new Identifier(t.Text);
            }
            at--;
            throw Error("value, property or '(' expected");
        }
    }

    /// <summary>Evaluates filters and expressions on one feature (property name to value; geometry as FGF bytes).</summary>
    internal static class Evaluator
    {
        internal static bool Matches(Filter.Filter filter, Func<string, object> row)
        {
            switch (filter)
            {
                case null: return true;
                case BinaryLogicalOperator b:
                    return b.Operation == BinaryLogicalOperations.BinaryLogicalOperations_And
                        ? Matches(b.LeftOperand, row) && Matches(b.RightOperand, row)
                        : Matches(b.LeftOperand, row) || Matches(b.RightOperand, row);
                case UnaryLogicalOperator u: return !Matches(u.Operand, row);
                case NullCondition n: return row(n.PropertyName.Text) == null;
                case InCondition i:
                    {
                        object v = row(i.PropertyName.Text);
                        return v != null && i.Values.Any(x => Compare(v, Value(x, row)) == 0);
                    }
                case ComparisonCondition c:
                    {
                        object l = Value(c.LeftExpression, row), r = Value(c.RightExpression, row);
                        if (l == null || r == null) return false;
                        if (c.Operation == ComparisonOperations.ComparisonOperations_Like)
                            return Regex.IsMatch(Convert.ToString(l, CultureInfo.InvariantCulture), "^" + Regex.Escape(Convert.ToString(r, CultureInfo.InvariantCulture)).Replace("%", ".*").Replace("_", ".") + "$", RegexOptions.Singleline);
                        int k = Compare(l, r);
                        switch (c.Operation)
                        {
                            case ComparisonOperations.ComparisonOperations_EqualTo: return k == 0;
                            case ComparisonOperations.ComparisonOperations_NotEqualTo: return k != 0;
                            case ComparisonOperations.ComparisonOperations_GreaterThan: return k > 0;
                            case ComparisonOperations.ComparisonOperations_GreaterThanOrEqualTo: return k >= 0;
                            case ComparisonOperations.ComparisonOperations_LessThan: return k < 0;
                            default: return k <= 0;
                        }
                    }
                case SpatialCondition s:
                    {
                        var a = row(s.PropertyName.Text) as byte[];
                        var b = Value(s.Geometry, row) as byte[];
                        if (a == null || b == null) return false;
                        var gf = new FgfGeometryFactory();
                        IGeometry ga = gf.CreateGeometryFromFgf(a), gb = gf.CreateGeometryFromFgf(b);
                        var ea = (EnvelopeImpl)ga.Envelope;
                        // Inside, within, covered by and contains test the geometries; the others compare bounding boxes.
                        switch (s.Operation)
                        {
                            case SpatialOperations.SpatialOperations_Disjoint: return !ea.Intersects(gb.Envelope);
                            case SpatialOperations.SpatialOperations_Inside:
                            case SpatialOperations.SpatialOperations_Within:
                            case SpatialOperations.SpatialOperations_CoveredBy:
                                return Within(ga, gb);
                            case SpatialOperations.SpatialOperations_Contains: return Within(gb, ga);
                            default: return ea.Intersects(gb.Envelope);
                        }
                    }
            }
            throw new Exception("Unsupported filter " + filter.GetType().Name + ".");
        }

        /// <summary>Whether a lies in b. In an area (a polygon or multipolygon): every vertex of a inside it (an odd
        /// number of its rings' edges cross the ray to the vertex's right) and no edge of a crosses one of the area's;
        /// in a point or line: within its bounding box.</summary>
        static bool Within(IGeometry a, IGeometry b)
        {
            if (b.DerivedType != Common.GeometryType.GeometryType_Polygon && b.DerivedType != Common.GeometryType.GeometryType_MultiPolygon)
            {
                IEnvelope ea = a.Envelope, eb = b.Envelope;
                return ea.MinX >= eb.MinX && ea.MaxX <= eb.MaxX && ea.MinY >= eb.MinY && ea.MaxY <= eb.MaxY;
            }
            var edges = Parts(b).SelectMany(Edges).ToList();
            return Parts(a).All(part => part.All(p => edges.Count(e => (e.Item1.Y > p.Y) != (e.Item2.Y > p.Y)
                    && p.X < e.Item1.X + (p.Y - e.Item1.Y) * (e.Item2.X - e.Item1.X) / (e.Item2.Y - e.Item1.Y)) % 2 == 1)
                && Edges(part).All(e => !edges.Any(f => Side(e.Item1, e.Item2, f.Item1) * Side(e.Item1, e.Item2, f.Item2) < 0
                    && Side(f.Item1, f.Item2, e.Item1) * Side(f.Item1, f.Item2, e.Item2) < 0)));
        }

        /// <summary>A geometry's point lists: a polygon's rings (closed), an aggregate's members' lists, else its points.</summary>
        static IEnumerable<IList<IDirectPosition>> Parts(IGeometry g)
        {
            if (g is PolygonImpl) return ((PolygonImpl)g).Rings.Select(r => (IList<IDirectPosition>)r.Positions.Concat(r.Positions.Take(1)).ToList());
            if (g is AggregateImpl) return ((AggregateImpl)g).Items.SelectMany(Parts);
            return new[] { ((GeometryBase)g).AllPositions().ToList() };
        }

        /// <summary>The edges between a point list's consecutive points.</summary>
        static IEnumerable<Tuple<IDirectPosition, IDirectPosition>> Edges(IList<IDirectPosition> part)
        {
            return Enumerable.Range(1, Math.Max(0, part.Count - 1)).Select(i => Tuple.Create(part[i - 1], part[i]));
        }

        /// <summary>Which side of the line o-p the point q is on (positive left, negative right, zero on it).</summary>
        static double Side(IDirectPosition o, IDirectPosition p, IDirectPosition q)
        {
            return (p.X - o.X) * (q.Y - o.Y) - (p.Y - o.Y) * (q.X - o.X);
        }

        /// <summary>Hands every property name of the filter, in each of its conditions, to the check.</summary>
        internal static void Names(Filter.Filter filter, Action<string> check)
        {
            Func<string, object> named = n => { check(n); return null; };
            switch (filter)
            {
                case BinaryLogicalOperator b: Names(b.LeftOperand, check); Names(b.RightOperand, check); break;
                case UnaryLogicalOperator u: Names(u.Operand, check); break;
                case NullCondition n: check(n.PropertyName.Text); break;
                case InCondition i: check(i.PropertyName.Text); break;
                case SpatialCondition s: check(s.PropertyName.Text); break;
                case ComparisonCondition c: Value(c.LeftExpression, named); Value(c.RightExpression, named); break;
            }
        }

        static bool IsNumber(object o) { return o is int || o is long || o is short || o is byte || o is double || o is float || o is decimal; }

        internal static int Compare(object a, object b)
        {
            if (IsNumber(a) && IsNumber(b)) return Convert.ToDouble(a).CompareTo(Convert.ToDouble(b));
            if (a is DateTime da && b is DateTime db) return da.CompareTo(db);
            if (a is bool ba && b is bool bb) return ba.CompareTo(bb);
            return string.CompareOrdinal(Convert.ToString(a, CultureInfo.InvariantCulture), Convert.ToString(b, CultureInfo.InvariantCulture));
        }

        internal static object Value(Expr e, Func<string, object> row)
        {
            switch (e)
            {
                case null: return null;
                case Identifier id: return row(id.Text);
                case DataValue dv: return dv.Raw;
                case GeometryValue gv: return gv.Geometry;
                case UnaryExpression u: { var v = Value(u.Expressions, row); return v == null ? null : (object)(-Convert.ToDouble(v)); }
                case BinaryExpression b:
                    {
                        object l = Value(b.LeftExpression, row), r = Value(b.RightExpression, row);
                        if (l == null || r == null) return null;
                        if (b.Operation == BinaryOperations.BinaryOperations_Add && (l is string || r is string))
                            return Convert.ToString(l, CultureInfo.InvariantCulture) + Convert.ToString(r, CultureInfo.InvariantCulture);
                        double x = Convert.ToDouble(l, CultureInfo.InvariantCulture), y = Convert.ToDouble(r, CultureInfo.InvariantCulture);
                        switch (b.Operation)
                        {
                            case BinaryOperations.BinaryOperations_Add: return x + y;
                            case BinaryOperations.BinaryOperations_Subtract: return x - y;
                            case BinaryOperations.BinaryOperations_Multiply: return x * y;
                            default: return x / y;
                        }
                    }
                case Function f:
                    {
                        var args = f.Arguments.Select(a => Value(a, row)).ToList();
                        switch (f.Name.ToUpperInvariant())
                        {
                            // Only these four functions are evaluated, and any other name throws
                            // below; the library's expression engine also evaluates further
                            // functions, such as Ceil, Floor and Round.
                            case "CONCAT": return string.Concat(args.Select(a => Convert.ToString(a, CultureInfo.InvariantCulture)));
                            case "UPPER": return args[0] == null ? null : Convert.ToString(args[0], CultureInfo.InvariantCulture).ToUpperInvariant();
                            case "LOWER": return args[0] == null ? null : Convert.ToString(args[0], CultureInfo.InvariantCulture).ToLowerInvariant();
                            case "ABS": return args[0] == null ? null : (object)Math.Abs(Convert.ToDouble(args[0], CultureInfo.InvariantCulture));
                        }
                        throw new Exception("Function " + f.Name + " is not supported by this provider.");
                    }
            }
            throw new Exception("Unsupported expression " + e.GetType().Name + ".");
        }
    }
}
