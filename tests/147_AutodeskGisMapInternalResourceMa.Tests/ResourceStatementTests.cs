/*
 * Tests an RDF statement store built from Node, Statement and Model, together with a Serializer
 * that writes a model to an RDF/XML file and a Parser that loads one back. Nodes are either
 * resources wrapping a Uri or literals carrying text. Round-trip tests write to GUID-named
 * temporary files and delete them in finally. Query tests cover GetTarget, which returns the
 * object for a subject and predicate or null, and FindStatements and RemoveStatement, which take
 * null parts as wildcards. They also cover which malformed statements and missing files are
 * rejected.
 */
using System;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Autodesk.Gis.Map.Internal.ResourceManager;
using Xunit;
using Uri = Autodesk.Gis.Map.Internal.ResourceManager.Uri;

public class ResourceStatementTests
{
    /// <summary>
    /// Predicates are built under this namespace, and the serializer test looks for them under
    /// Namespaces.JalranixNS, so the two must agree.
    /// </summary>
    const string Defs = "http://www.mapvendor.example/gis/resource/definitions/";
    /// <summary>
    /// The RDF type predicate, which the serializer writes as rdf:type with an rdf:resource
    /// attribute.
    /// </summary>
    const string RdfType = "http://www.w3.org/1999/02/22-rdf-syntax-ns#type";

    static Node Res(string s) { return new Node(new Uri(s)); }

    static string TempFile(string text = null)
    {
        string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".rdf");
        // With no text, no file is created; the last test relies on this to get a path that does
        // not exist.
        if (text != null) File.WriteAllText(path, text);
        return path;
    }

    [Fact]
    public void SerializesParsesAndQueriesStatements()
    {
        // Built as the resource manager builds its metadata: resources, a literal and a type.
        var model = new Model();
        // This node is read back as a literal with text "Parcels".
        model.AddStatement(new Statement(Res("Library://Parcels.LayerDefinition"), Res(Defs + "name"), new Node("Parcels", "en", true)));
        model.AddStatement(new Statement(Res("Library://Parcels.LayerDefinition"), Res(Defs + "source"), Res("Library://Data/Parcels.FeatureSource")));
        model.AddStatement(new Statement(Res(Defs + "version"), Res(RdfType), Res(Defs + "Schema")));
        string file = TempFile();
        try
        {
            new Serializer().SerializeModel(file, model);
            Model loaded = new Parser().Load(file);

            // Assert.Equal compares the sequences element by element, so the round trip must keep
            // all three statements in their original order.
            Assert.Equal(model.ToStatements(), loaded.ToStatements());
            Node name = loaded.GetTarget(Res("Library://Parcels.LayerDefinition"), Res(Defs + "name"));
            Assert.Equal(NodeType.Literal, name.Type);
            Assert.Equal("Parcels", name.Literal);
            Assert.Equal(NodeType.Resource, loaded.GetTarget(Res("Library://Parcels.LayerDefinition"), Res(Defs + "source")).Type);
            // An unknown subject gives null rather than an exception.
            Assert.Null(loaded.GetTarget(Res("Library://Other"), Res(Defs + "name")));
        }
        finally { File.Delete(file); }
    }

    [Fact]
    public void ParserReadsLiteralsResourcesTypesAndNestedMarkup()
    {
        // d:ignored carries plain text with neither parseType nor rdf:resource, so the parser
        // produces no statement for it.
        string file = TempFile(
            "<rdf:RDF xmlns:rdf='http://www.w3.org/1999/02/22-rdf-syntax-ns#' xmlns:d='" + Defs + "'>" +
            "<rdf:Description rdf:about='s1'><d:title rdf:parseType='Literal'>Roads</d:title><d:ignored>x</d:ignored></rdf:Description>" +
            "<rdf:Description rdf:about='s2'><d:link rdf:resource='s1'/></rdf:Description>" +
            "<rdf:Description rdf:about='s3'><rdf:type rdf:resource='" + Defs + "Layer'/></rdf:Description>" +
            "<rdf:Description rdf:about='s4'><d:style rdf:parseType='Literal'><Style><Color>Red</Color></Style></d:style></rdf:Description>" +
            "</rdf:RDF>");
        try
        {
            Model m = new Parser().Load(file);
            var all = m.ToStream().Statements.ToList();
            // The four statements are title, link, type and style.
            Assert.Equal(4, all.Count);
            Assert.Equal("Roads", m.GetTarget(Res("s1"), Res(Defs + "title")).Literal);
            Assert.Null(m.GetTarget(Res("s1"), Res(Defs + "ignored")));
            Assert.Equal(NodeType.Resource, m.GetTarget(Res("s2"), Res(Defs + "link")).Type);
            // rdf:type is read as a resource whose string form is the full URI.
            Assert.Equal(Defs + "Layer", m.GetTarget(Res("s3"), Res(RdfType)).ToString());
            Node style = m.GetTarget(Res("s4"), Res(Defs + "style"));
            Assert.Equal(NodeType.Literal, style.Type);
            // Markup inside a Literal parse type is kept as XML text that parses with Style as its
            // root.
            Assert.Equal("Red", XElement.Parse(style.Literal).Element("Color").Value);
        }
        finally { File.Delete(file); }
    }

    [Fact]
    public void SerializerWritesMarkupLiteralsAsElementsAndTypesInTheRdfNamespace()
    {
        var model = new Model();
        model.AddStatement(new Statement(Res("s"), Res(Defs + "style"), new Node("<Style><Color>Red</Color></Style>", "en", true)));
        model.AddStatement(new Statement(Res("s"), Res(RdfType), Res(Defs + "Layer")));
        string file = TempFile();
        try
        {
            new Serializer().SerializeModel(file, model);
            // Statements are read back in order, so d[0] holds the style and d[1] the type, even
            // though both share subject "s".
            XElement[] d = XDocument.Load(file).Root.Elements(Namespaces.RdfNS + "Description").ToArray();
            XElement style = d[0].Element(Namespaces.JalranixNS + "style");
            Assert.Equal("Literal", (string)style.Attribute(Namespaces.RdfNS + "parseType"));
            Assert.Equal("Red", style.Element("Style").Element("Color").Value);
            XElement type = d[1].Element(Namespaces.RdfNS + "type");
            Assert.Equal(Defs + "Layer", (string)type.Attribute(Namespaces.RdfNS + "resource"));
        }
        finally { File.Delete(file); }
    }

    [Fact]
    public void QueriesTreatNullPartsAsWildcardsAndRemoveTakesOneDuplicate()
    {
        var model = new Model();
        model.AddStatement(new Statement(Res("a"), Res("p"), Res("x")));
        model.AddStatement(new Statement(Res("a"), Res("q"), Res("x")));
        model.AddStatement(new Statement(Res("b"), Res("p"), Res("x")));
        model.AddStatement(new Statement(Res("b"), Res("p"), Res("x")));

        // A null part matches anything; subject "a" has two statements.
        Assert.Equal(2, model.FindStatements(Res("a"), null, null).Count());
        // The duplicate b-p-x statement is stored twice and counted twice, giving 3.
        Assert.Equal(3, model.FindStatements(null, Res("p"), Res("x")).Count());
        Assert.Equal(1, model.FindStatements(Res("a"), null, Res("x")).Count(s => s.Predicate.ToString() == "q"));
        // An empty Statement matches all four.
        Assert.Equal(4, model.FindStatements(new Statement()).Count());

        // Removing the b-p-x statement takes out only one of its two copies.
        model.RemoveStatement(new Statement(Res("b"), Res("p"), Res("x")));
        Assert.Single(model.FindStatements(Res("b"), null, null));
        // A pattern with null parts also removes only one matching statement, leaving one for "a".
        model.RemoveStatement(new Statement(Res("a"), null, null));
        Assert.Single(model.FindStatements(Res("a"), null, null));
    }

    [Fact]
    public void RejectsStatementsWithoutSubjectOrPredicateAndMissingFiles()
    {
        var model = new Model();
        Assert.Throws<InvalidDataException>(() => model.AddStatement(new Statement(null, Res("p"), Res("o"))));
        Assert.Throws<InvalidDataException>(() => model.AddStatement(new Statement(Res("s"), null, Res("o"))));
        // A null object is accepted, unlike a null subject or predicate, and is read back as a
        // literal node.
        model.AddStatement(new Statement(Res("s"), Res("p"), null));
        Assert.Equal(NodeType.Literal, model.GetTarget(Res("s"), Res("p")).Type);
        // Loading a path that was never written throws FileNotFoundException.
        Assert.Throws<FileNotFoundException>(() => new Parser().Load(TempFile()));
    }
}
