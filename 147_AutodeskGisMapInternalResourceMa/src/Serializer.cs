/*
 * Writes a Model out as RDF/XML: an rdf:RDF root gets one rdf:Description per statement, with the
 * subject as rdf:about and a single child element for the predicate. Statements come from
 * Model.ToStream, whose lazy query reads the table during this loop, and the finished tree is
 * saved to the file in one step at the end.
 */
using System;
using System.Text;
using System.Xml;
using System.Xml.Linq;

namespace Autodesk.Gis.Map.Internal.ResourceManager
{
    public class Serializer
    {
        /// <summary>
        /// Serialize this instance to file
        /// </summary>
        /// <param name="file">Target file for XML serialization</param>
        public void SerializeModel(string file, Model model)
        {
            // Find the type and Store in RDF format
            XElement rdfModel =
                new XElement(Namespaces.RdfNS + "RDF",
                        new XAttribute(XNamespace.Xmlns + "rdf", Namespaces.RdfNS)
                        );
            foreach (Statement statement in model.ToStream().Statements)
            {
                Node rdfSubject = statement.Subject;
                Node rdfPredicate = statement.Predicate;
                Node rdfObject = statement.Object;
                
                // Deconstruct the Predicate NameSpace
                string predicateName = rdfPredicate.ToString();
                // Splitting at '/' and '#' makes the last piece the local name and everything
                // before its last occurrence the namespace; for example a/b#title gives namespace
                // a/b# and name title.
                string[] words = rdfPredicate.ToString().Split('/', '#');
                StringBuilder predicateNameSpace = new StringBuilder(predicateName);
                if (words.Length > 0)
                {
                    string name = words[words.Length - 1];
                    predicateNameSpace =
                        new StringBuilder(predicateName.Substring(0, predicateName.LastIndexOf(name)));
                    predicateName = name;
                
                }
                /////////////////////////////////////////////////////////////////////////
                ///               START RDF/XML TEXT GENERATION
                /////////////////////////////////////////////////////////////////////////
                XNamespace predicateNS = (XNamespace)predicateNameSpace.ToString();
                XElement description =
                    new XElement(Namespaces.RdfNS + Constants.Description,
                        new XAttribute(Namespaces.RdfNS + Constants.About, rdfSubject.ToString()));
                  // Each predicate element declares its own ns0 prefix for its namespace.
                  XElement value =
                    new XElement(predicateNS + predicateName,
                        new XAttribute(XNamespace.Xmlns + "ns0", predicateNS));
                if (NodeType.Literal == rdfObject.Type)
                {
                    object parsed = null;
                    // Text starting with '<' is parsed as XML and embedded as a child element, so
                    // such a literal must be well-formed; other text is added as the node's
                    // ToString value.
                    if (rdfObject.ToString().StartsWith("<"))
                    {
                        parsed = XElement.Parse(rdfObject.ToString(), LoadOptions.None);
                    }
                    else
                        parsed = rdfObject;
                    // The parseType attribute takes the enum's name, giving Literal.
                    value.Add(
                        new XAttribute(XNamespace.Xml + "lang", rdfObject.Language),
                        new XAttribute(Namespaces.RdfNS + Constants.ParseType, NodeType.Literal),
                                        parsed);
                }
                else if (NodeType.Resource == rdfObject.Type)
                {
                    // A resource predicate whose local name is type is rewritten as rdf:type with
                    // rdf:resource, dropping its own namespace; this matches how Parser reads
                    // elements named type.
                    if (predicateName == Constants.Type)
                    {
                        value = new XElement(Namespaces.RdfNS + predicateName,
                        new XAttribute(Namespaces.RdfNS + Constants.Resource,
                            rdfObject.ToString()));
                    }
                    else
                        value.Add(new XAttribute(Namespaces.RdfNS + Constants.Resource,
                            rdfObject.ToString()));
                }
                // Add the value to the description
                description.Add(value);
                // Add the description to the RDF.
                rdfModel.Add(description);
                /////////////////////////////////////////////////////////////////////////
                ///                END RDF/XML TEXT GENERATION
                /////////////////////////////////////////////////////////////////////////
            }
            // Document is complete. Save it
            rdfModel.Save(file, SaveOptions.None);
        }
    }
}
