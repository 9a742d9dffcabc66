using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;
using System.IO;
using System.Xml.XPath;

namespace Autodesk.Gis.Map.Internal.ResourceManager
{
    /// <summary>
    /// Reads rdf:Description elements under a root rdf:RDF into a model.
    /// </summary>
    public class Parser
    {
        /// <summary>
        /// Loads a model from the RDF descriptions in a file
        /// </summary>
        /// <param name="layerFile">File desctiptor</param>
        public Model Load(string layerFile)
        {
            if (!File.Exists(layerFile))
                throw new FileNotFoundException();

            // Descriptions are found only as direct children of a root rdf:RDF element.
            XDocument doc = XDocument.Load(layerFile);
            IEnumerable<XElement> descriptions= 
                doc.Elements(Namespaces.RdfNS + "RDF") // Limit it to only the RDF Elements
                   .Elements(Namespaces.RdfNS + Constants.Description); // All the rdf:Description nodes
            Model m = new Model();
            // Normally we only have one description and we only care for values other
            // than the rdf:about value. Just the elements.
            foreach (XElement description in descriptions)
            {
                // Null when rdf:about is absent; it is stored as such.
                string rdfSubject =
                    (string)description.Attribute(Namespaces.RdfNS + Constants.About);

                // Only the first child becomes a statement; First throws on an empty description.
                XElement e = description.Elements().First();
                // The predicate is namespace plus local name joined with no separator, e.g.
                // ".../definitions/" + "name".
                string rdfPredicateNS = e.Name.NamespaceName;
                string rdfPredicate = e.Name.LocalName;
                string rdfObject = string.Empty;

                // Should we treat it as a literal or a resource
                XAttribute parseType =
                    e.Attribute(Namespaces.RdfNS + Constants.ParseType);

                // Literal text is taken first; the checks below may replace it.
                if ((parseType != null) && (parseType.Value == Constants.Literal))
                {
                    rdfObject = e.Value;
                }

                string rdfType = e.Name.LocalName;
                if (rdfType == Constants.Type)
                {
                    // rdf:type must carry rdf:resource, or this throws.
                    rdfObject = e.Attribute(Namespaces.RdfNS + Constants.Resource).Value;
                }
                else if (e.HasElements) // If it contains an INNERXML use it to create a literal
                {
                    // Nested markup is kept as XML text; the serializer parses text starting with
                    // "<" back into an element.
                    rdfObject = e.Elements().First().ToString();
                }
                // If the Object is still empty its very likely we need an RDF resource
                if (string.IsNullOrEmpty(rdfObject))
                {
                    XAttribute resource =
                        e.Attribute(Namespaces.RdfNS + Constants.Resource);
                    if (resource != null)
                        rdfObject = resource.Value;
                }
                // Any parseType attribute marks a literal, whatever its value.
                m.AddStatement(rdfSubject, rdfPredicateNS + rdfPredicate, rdfObject, parseType != null);
            }
            return m;
        }
    }
}
