// Stand-in for the map server's feature service over feature source extensions (the Extension elements of a
// FeatureSource document, as 007's joins and calculations store them): an extension is served as a class of
// its base class's schema, named by the extension: the base class's rows with each join's properties (named
// join name + delimiter + property of the joined class) and each calculated property.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Commands.Feature;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Expression;
using OSGeo.FDO.Parsing;
using Fdo = OSGeo.FDO.Schema;

namespace OSGeo.MapGuide
{
    public partial class MgFeatureService
    {
        private static IEnumerable<XElement> ExtensionsOf(MgResourceIdentifier resource)
        {
            return XDocument.Parse(Resources.GetResourceContent(resource).ToString()).Root.Elements().Where(e => e.Name.LocalName == "Extension");
        }

        private static string Child(XElement e, string name)
        {
            return e.Elements().Where(c => c.Name.LocalName == name).Select(c => c.Value).FirstOrDefault() ?? string.Empty;
        }

        private static string Unqualified(string name) { return name.Substring(name.IndexOf(':') + 1); }

        /// <summary>The classes the source's extensions over classes of the schema make.</summary>
        private static IEnumerable<Fdo.ClassDefinition> ExtensionClasses(MgResourceIdentifier resource, Fdo.FeatureSchema schema)
        {
            foreach (XElement extension in ExtensionsOf(resource))
            {
                string baseClass = Child(extension, "FeatureClass");
                if (baseClass.IndexOf(':') < 0 || baseClass.Substring(0, baseClass.IndexOf(':')) == schema.Name)
                    yield return ExtensionClass(schema, extension, null);
            }
        }

        /// <summary>The extension's class; with rows given (the base class's), they are joined and calculated in place.</summary>
        private static Fdo.ClassDefinition ExtensionClass(Fdo.FeatureSchema schema, XElement extension, List<Dictionary<string, object>> rows)
        {
            Fdo.ClassDefinition cls = SchemaXml.Copy(schema).Classes[Unqualified(Child(extension, "FeatureClass"))];
            cls.Name = Child(extension, "Name");
            foreach (XElement relate in extension.Elements().Where(e => e.Name.LocalName == "AttributeRelate"))
            {
                string prefix = Child(relate, "Name") + Child(relate, "AttributeNameDelimiter");
                var keys = relate.Elements().Where(e => e.Name.LocalName == "RelateProperty")
                    .Select(p => Tuple.Create(Child(p, "FeatureClassProperty"), Child(p, "AttributeClassProperty"))).ToList();
                List<Dictionary<string, object>> joined;
                Fdo.ClassDefinition attributes = Rows(new MgResourceIdentifier(Child(relate, "ResourceId")), Child(relate, "AttributeClass"), out joined);
                foreach (Fdo.DataPropertyDefinition p in Store.AllProperties(attributes).OfType<Fdo.DataPropertyDefinition>())
                    cls.Properties.Add(new Fdo.DataPropertyDefinition(prefix + p.Name, p.Description) { DataType = p.DataType, Length = p.Length, Precision = p.Precision, Scale = p.Scale, ReadOnly = true });
                if (rows == null)
                    continue;
                bool inner = Child(relate, "RelateType") == "Inner", one = Child(relate, "ForceOneToOne") != "false";
                var result = new List<Dictionary<string, object>>();
                foreach (Dictionary<string, object> row in rows)
                {
                    var matches = joined.Where(j => keys.All(k => row.TryGetValue(k.Item1, out object a) && a != null
                        && j.TryGetValue(k.Item2, out object b) && b != null && Evaluator.Compare(a, b) == 0)).ToList();
                    if (matches.Count == 0 && !inner)
                        result.Add(row);
                    foreach (Dictionary<string, object> match in one ? matches.Take(1) : matches)
                    {
                        var combined = new Dictionary<string, object>(row);
                        foreach (KeyValuePair<string, object> value in match)
                            combined[prefix + value.Key] = value.Value;
                        result.Add(combined);
                    }
                }
                rows.Clear();
                rows.AddRange(result);
            }
            foreach (XElement calculation in extension.Elements().Where(e => e.Name.LocalName == "CalculatedProperty"))
            {
                string name = Child(calculation, "Name");
                Expression expression = Expression.Parse(Child(calculation, "Expression"));
                var types = Store.AllProperties(cls).OfType<Fdo.DataPropertyDefinition>().ToDictionary(p => p.Name, p => p.DataType);
                // The calculated property's type is guessed here from the expression's shape, so a
                // calculation such as ABS(Population) becomes Double whatever Population's own
                // type is, while MapGuide takes the type its expression engine gives the
                // expression over the class.
                cls.Properties.Add(new Fdo.DataPropertyDefinition(name, string.Empty) { DataType = TypeOf(expression, types), ReadOnly = true });
                if (rows != null)
                    foreach (Dictionary<string, object> row in rows)
                        row[name] = Evaluator.Value(expression, n => row.TryGetValue(n, out object v) ? v : null);
            }
            return cls;
        }

        /// <summary>A calculation's type: text where it makes text, a property's own type, else a number.</summary>
        private static Fdo.DataType TypeOf(Expression expression, Dictionary<string, Fdo.DataType> types)
        {
            if (expression is Identifier)
                return types.TryGetValue(((Identifier)expression).Text, out Fdo.DataType type) ? type : Fdo.DataType.DataType_String;
            if (expression is StringValue || (expression is Function && new[] { "CONCAT", "UPPER", "LOWER" }.Contains(((Function)expression).Name.ToUpperInvariant())))
                return Fdo.DataType.DataType_String;
            var binary = expression as BinaryExpression;
            if (binary != null && (TypeOf(binary.LeftExpression, types) == Fdo.DataType.DataType_String || TypeOf(binary.RightExpression, types) == Fdo.DataType.DataType_String))
                return Fdo.DataType.DataType_String;
            return Fdo.DataType.DataType_Double;
        }

        /// <summary>All rows of a class of a feature source, with the class.</summary>
        private static Fdo.ClassDefinition Rows(MgResourceIdentifier resource, string className, out List<Dictionary<string, object>> rows)
        {
            using (IConnection connection = Connect(resource))
            using (var select = (ISelect)connection.CreateCommand(CommandType.CommandType_Select))
            {
                select.SetFeatureClassName(className);
                var reader = (FeatureReader)select.Execute();
                rows = reader.Rows;
                return reader.GetClassDefinition();
            }
        }

        /// <summary>The features of the extension of that name (qualified or not), filtered; null where no extension has it.</summary>
        private static MgFeatureReader SelectExtension(MgResourceIdentifier resource, string className, MgFeatureQueryOptions options)
        {
            XElement extension = ExtensionsOf(resource).FirstOrDefault(e => Child(e, "Name") == Unqualified(className ?? string.Empty));
            if (extension == null)
                return null;
            List<Dictionary<string, object>> rows;
            Fdo.ClassDefinition baseClass = Rows(resource, Child(extension, "FeatureClass"), out rows);
            Fdo.ClassDefinition cls = ExtensionClass((Fdo.FeatureSchema)baseClass.Parent, extension, rows);
            if (options != null && !string.IsNullOrEmpty(options.Filter))
            {
                var filter = OSGeo.FDO.Filter.Filter.Parse(options.Filter);
                var names = new HashSet<string>(Store.AllProperties(cls).Select(p => p.Name));
                Evaluator.Names(filter, n => { if (!names.Contains(n)) throw new MgException("Property '" + n + "' is not a property of class '" + cls.Name + "'."); });
                rows = rows.Where(r => Evaluator.Matches(filter, n => r.TryGetValue(n, out object v) ? v : null)).ToList();
            }
            // The reader always holds every property of the extension class. The feature
            // properties asked for through AddFeatureProperty are not applied here, unlike
            // MapGuide, which returns only the properties asked for. The filter is the only option
            // this method reads.
            return new MgFeatureReader(null, new FeatureReader(cls, rows), SchemaConversion.ToMg(cls));
        }
    }
}
