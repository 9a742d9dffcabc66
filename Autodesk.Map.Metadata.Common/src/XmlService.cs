// Autodesk.Map.Metadata.Common: the map add-on's shared metadata library (XML of a metadata standard over its schema),
// for its callers in 058-063 and 123.
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.Xml.Schema;

namespace Autodesk.Map.Metadata.Common.Xml
{
    /// <summary>
    /// Elements of one standard's metadata: creating and finding them by path ("root/a/b", each step a local name),
    /// checking them against the standard's schema, and the schema's declarations.
    /// </summary>
    public class XmlService
    {
        readonly XmlSchemaSet _schemaSet = new XmlSchemaSet();
        readonly XmlQualifiedName _rootQName;

        public XmlService(XmlSchema schema, XmlQualifiedName rootQName)
        {
            _rootQName = rootQName;
            _schemaSet.XmlResolver = null;
            _schemaSet.Add(schema);
            _schemaSet.Compile();
        }

        public XmlSchemaSet SchemaSet { get { return _schemaSet; } }

        public static XmlElement CreateElement(XmlDocument doc, XmlQualifiedName qualifiedName)
        {
            return doc.CreateElement(qualifiedName.Name, qualifiedName.Namespace);
        }

        /// <summary>The element at the path under root (the path may begin with root's own name), or null.</summary>
        public static XmlElement FindXmlElement(string path, XmlElement root)
        {
            if (root == null || path == null) return null;
            XmlElement current = root;
            string[] steps = path.Split(new char[] { '/' }, StringSplitOptions.RemoveEmptyEntries);
            for (int i = 0; i < steps.Length; i++)
            {
                string name = LocalName(steps[i]);
                if (i == 0 && current == root && name == root.LocalName) continue;
                XmlElement next = null;
                foreach (XmlNode child in current.ChildNodes)
                {
                    if (child is XmlElement && child.LocalName == name) { next = (XmlElement)child; break; }
                }
                if (next == null) return null;
                current = next;
            }
            return current;
        }

        /// <summary>Creates the elements of the path under root that are not there yet (in their parent's namespace).</summary>
        public void CreateMissingXmlElement(string path, XmlElement root)
        {
            XmlElement current = root;
            string[] steps = path.Split(new char[] { '/' }, StringSplitOptions.RemoveEmptyEntries);
            for (int i = 0; i < steps.Length; i++)
            {
                string name = LocalName(steps[i]);
                if (i == 0 && name == root.LocalName) continue;
                XmlElement next = FindXmlElement(name, current);
                if (next == null)
                {
                    next = current.OwnerDocument.CreateElement(current.Prefix, name, current.NamespaceURI);
                    InsertXmlElement(next, current);
                }
                current = next;
            }
        }

        /// <summary>
        /// Adds child under parent after the last child of the same name, else before the first child that the
        /// parent's schema declaration orders after it (at the end where the schema does not order it).
        /// </summary>
        public void InsertXmlElement(XmlElement child, XmlElement parent)
        {
            XmlNode after = null;
            foreach (XmlNode n in parent.ChildNodes)
                if (n is XmlElement && n.LocalName == child.LocalName) after = n;
            if (after != null) { parent.InsertAfter(child, after); return; }
            List<string> order = new List<string>();
            XmlSchemaElement declaration = FindSchemaElement(parent);
            XmlSchemaComplexType type = declaration == null ? null : declaration.ElementSchemaType as XmlSchemaComplexType;
            if (type != null) AddElementNames(type.ContentTypeParticle, order);
            int rank = order.IndexOf(child.LocalName);
            foreach (XmlNode n in parent.ChildNodes)
                if (rank >= 0 && n is XmlElement && order.IndexOf(n.LocalName) > rank) { parent.InsertBefore(child, n); return; }
            parent.AppendChild(child);
        }

        /// <summary>The names of the elements a content model declares, in its order.</summary>
        static void AddElementNames(XmlSchemaParticle particle, List<string> names)
        {
            if (particle is XmlSchemaElement) names.Add(((XmlSchemaElement)particle).QualifiedName.Name);
            else if (particle is XmlSchemaGroupBase)
                foreach (XmlSchemaObject item in ((XmlSchemaGroupBase)particle).Items) AddElementNames(item as XmlSchemaParticle, names);
        }

        /// <summary>Removes elements without text, attributes or child elements, deepest first.</summary>
        public static void CleanEmptyXmlElement(XmlElement element)
        {
            if (element == null) return;
            List<XmlElement> children = new List<XmlElement>();
            foreach (XmlNode n in element.ChildNodes)
                if (n is XmlElement) children.Add((XmlElement)n);
            foreach (XmlElement child in children)
            {
                CleanEmptyXmlElement(child);
                if (!child.HasChildNodes && !child.HasAttributes) element.RemoveChild(child);
            }
        }

        /// <summary>Checks the element against the schema; the problems go into errors, one a line.</summary>
        public bool CheckValidity(XmlElement element, StringBuilder errors)
        {
            XmlDocument doc = new XmlDocument();
            doc.AppendChild(doc.ImportNode(element, true));
            doc.Schemas = _schemaSet;
            bool valid = true;
            doc.Validate(delegate (object sender, ValidationEventArgs e)
            {
                valid = false;
                if (errors != null) errors.AppendLine(e.Message);
            });
            return valid;
        }

        public XmlSchemaElement FindSchemaElement(XmlQualifiedName qualifiedName)
        {
            return _schemaSet.GlobalElements[qualifiedName] as XmlSchemaElement;
        }

        public XmlSchemaElement FindSchemaElement(XmlElement element)
        {
            return FindSchemaElement(new XmlQualifiedName(element.LocalName, element.NamespaceURI));
        }

        /// <summary>The attributes the element's complex type declares.</summary>
        public IList<XmlSchemaAttribute> GetSchemaAttributes(XmlSchemaElement element)
        {
            List<XmlSchemaAttribute> list = new List<XmlSchemaAttribute>();
            XmlSchemaComplexType type = element == null ? null : element.ElementSchemaType as XmlSchemaComplexType;
            if (type != null)
                foreach (XmlSchemaObject o in type.AttributeUses.Values)
                    if (o is XmlSchemaAttribute) list.Add((XmlSchemaAttribute)o);
            return list;
        }

        /// <summary>For a reference to the head of a substitution group: a choice of the head and its members, else null.</summary>
        public XmlSchemaChoice GetSubstitutionChoice(XmlSchemaElement element)
        {
            XmlSchemaElement head = FindSchemaElement(element.RefName);
            if (head == null) return null;
            XmlSchemaChoice choice = null;
            foreach (XmlSchemaElement e in _schemaSet.GlobalElements.Values)
            {
                if (e.SubstitutionGroup == head.QualifiedName)
                {
                    if (choice == null)
                    {
                        choice = new XmlSchemaChoice();
                        if (!head.IsAbstract) choice.Items.Add(new XmlSchemaElement { RefName = head.QualifiedName });
                    }
                    choice.Items.Add(new XmlSchemaElement { RefName = e.QualifiedName });
                }
            }
            return choice;
        }

        static string LocalName(string step)
        {
            int colon = step.IndexOf(':');
            return colon < 0 ? step : step.Substring(colon + 1);
        }
    }
}
