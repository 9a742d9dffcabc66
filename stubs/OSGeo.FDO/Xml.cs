// Stand-in for the feature data access library's streams and XML support (OSGeo.FDO.Common.Io,
// OSGeo.FDO.Common.Xml, OSGeo.FDO.Xml, OSGeo.FDO.Commands.Schema schema mappings): configuration
// documents with spatial contexts, schemas and provider schema mappings under one fdo:DataStore root.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml.Linq;
using OSGeo.FDO.Common.Xml;
using OSGeo.FDO.Schema;

namespace OSGeo.FDO.Common.Io
{
    public abstract class IoStream : IDisposable
    {
        internal abstract Stream Inner { get; }
        public long Length { get { return Inner.Length; } }
        public long Index { get { return Inner.Position; } }
        public void Reset() { Inner.Position = 0; }
        public uint Read(byte[] buffer, uint count) { return (uint)Inner.Read(buffer, 0, (int)Math.Min(count, (uint)buffer.Length)); }
        public void Write(byte[] buffer, uint count) { Inner.Write(buffer, 0, (int)count); }
        public virtual void Close() { }
        public void Dispose() { Close(); }
    }

    public class IoMemoryStream : IoStream
    {
        private readonly MemoryStream stream = new MemoryStream();
        public IoMemoryStream() { }
        internal override Stream Inner { get { return stream; } }
    }
}

namespace OSGeo.FDO.Common.Xml
{
    /// <summary>
    /// Writes an XML document element by element onto a stream. Elements are named with the
    /// library's prefixes (fdo, gml, xs, xsi, xlink, fds) or with a default namespace set by an
    /// "xmlns" attribute; the document is written to the stream on Close. With a default root the
    /// elements go inside fdo:DataStore.
    /// </summary>
    public partial class XmlWriter : IDisposable
    {
        internal static readonly Dictionary<string, string> Prefixes = new Dictionary<string, string>
        {
            { "fdo", "http://fdo.osgeo.org/schemas" },
            { "gml", "http://www.opengis.net/gml" },
            { "xs", "http://www.w3.org/2001/XMLSchema" },
            { "xsi", "http://www.w3.org/2001/XMLSchema-instance" },
            { "xlink", "http://www.w3.org/1999/xlink" },
            { "fds", "http://fdo.osgeo.org/schemas/fds" },
        };

        class Node
        {
            public string Name;
            public List<KeyValuePair<string, string>> Attributes = new List<KeyValuePair<string, string>>();
            public List<object> Children = new List<object>();
        }

        private readonly Io.IoStream stream;
        private readonly Node root = new Node();
        private readonly Stack<Node> open = new Stack<Node>();
        private bool closed;

        public XmlWriter(Io.IoStream stream) : this(stream, true) { }

        public XmlWriter(Io.IoStream stream, bool defaultRoot)
        {
            this.stream = stream;
            open.Push(root);
            if (defaultRoot) WriteStartElement("fdo:DataStore");
        }

        public void WriteStartElement(string elementName)
        {
            var n = new Node { Name = elementName };
            open.Peek().Children.Add(n);
            open.Push(n);
        }

        public void WriteEndElement() { if (open.Count > 1) open.Pop(); }

        public void WriteAttribute(string attributeName, string attributeValue)
        {
            open.Peek().Attributes.Add(new KeyValuePair<string, string>(attributeName, attributeValue ?? ""));
        }

        public void WriteCharacters(string characters) { open.Peek().Children.Add(characters ?? ""); }

        /// <summary>Writes a whole element with text content.</summary>
        public void WriteElement(string name, string text)
        {
            WriteStartElement(name);
            WriteCharacters(text);
            WriteEndElement();
        }

        public void Close()
        {
            if (closed) return;
            closed = true;
            var top = root.Children.OfType<Node>().FirstOrDefault();
            var doc = new XDocument(new XDeclaration("1.0", "UTF-8", null));
            if (top != null)
            {
                var element = Build(top, "", true);
                doc.Add(element);
            }
            using (var ms = new MemoryStream())
            {
                using (var w = System.Xml.XmlWriter.Create(ms, new System.Xml.XmlWriterSettings { Encoding = new UTF8Encoding(false), Indent = true }))
                    doc.Save(w);
                byte[] bytes = ms.ToArray();
                stream.Write(bytes, (uint)bytes.Length);
            }
            CloseStream();
        }

        partial void CloseStream();

        private XElement Build(Node n, string defaultNs, bool isRoot)
        {
            foreach (var a in n.Attributes) if (a.Key == "xmlns") defaultNs = a.Value;
            var e = new XElement(Resolve(n.Name, defaultNs));
            if (isRoot)
                foreach (var p in Prefixes) e.Add(new XAttribute(XNamespace.Xmlns + p.Key, p.Value));
            foreach (var a in n.Attributes)
            {
                if (a.Key == "xmlns") { e.Add(new XAttribute("xmlns", a.Value)); continue; }
                e.Add(new XAttribute(a.Key.Contains(':') ? Resolve(a.Key, "") : XName.Get(a.Key), a.Value));
            }
            foreach (var c in n.Children)
                e.Add(c is Node child ? Build(child, defaultNs, false) : c);
            return e;
        }

        private static XName Resolve(string qname, string defaultNs)
        {
            int colon = qname.IndexOf(':');
            if (colon < 0) return XName.Get(qname, defaultNs);
            string prefix = qname.Substring(0, colon);
            if (!Prefixes.TryGetValue(prefix, out var ns)) throw new Exception("Unknown XML prefix '" + prefix + "'.");
            return XName.Get(qname.Substring(colon + 1), ns);
        }

        public void Dispose() { Close(); }

        internal static string Num(double d) { return Connections.Store.ValueText(d); }
    }

}

namespace OSGeo.FDO.Xml
{
    public interface IXmlSerializable { }
    public interface IXmlDeserializable { }

    /// <summary>Writes one spatial context as a gml:DerivedCRS element.</summary>
    public class XmlSpatialContextWriter : IDisposable
    {
        private readonly XmlWriter writer;
        public XmlSpatialContextWriter(XmlWriter writer) { this.writer = writer; }

        public string Name { get; set; }
        public string Description { get; set; }
        public string CoordinateSystem { get; set; }
        public string CoordinateSystemWkt { get; set; }
        public Commands.SpatialContext.SpatialContextExtentType ExtentType { get; set; }
        public byte[] Extent { get; set; }
        public double XYTolerance { get; set; }
        public double ZTolerance { get; set; }

        public void WriteSpatialContext()
        {
            writer.WriteStartElement("gml:DerivedCRS");
            writer.WriteAttribute("gml:id", Name);
            writer.WriteStartElement("gml:metaDataProperty");
            writer.WriteStartElement("gml:GenericMetaData");
            writer.WriteElement("fdo:SCExtentType", ExtentType == Commands.SpatialContext.SpatialContextExtentType.SpatialContextExtentType_Static ? "static" : "dynamic");
            writer.WriteStartElement("fdo:XYTolerance");
            writer.WriteCharacters(XmlWriter.Num(XYTolerance));
            writer.WriteEndElement();
            writer.WriteElement("fdo:ZTolerance", XmlWriter.Num(ZTolerance));
            writer.WriteEndElement();
            writer.WriteEndElement();
            writer.WriteElement("gml:remarks", Description);
            writer.WriteElement("gml:srsName", Name);
            if (Extent != null)
            {
                var env = new Geometry.FgfGeometryFactory().CreateGeometryFromFgf(Extent).Envelope;
                writer.WriteStartElement("gml:validArea");
                writer.WriteStartElement("gml:boundingBox");
                writer.WriteElement("gml:pos", XmlWriter.Num(env.MinX) + " " + XmlWriter.Num(env.MinY));
                writer.WriteElement("gml:pos", XmlWriter.Num(env.MaxX) + " " + XmlWriter.Num(env.MaxY));
                writer.WriteEndElement();
                writer.WriteEndElement();
            }
            writer.WriteStartElement("gml:baseCRS");
            writer.WriteStartElement("fdo:WKTCRS");
            writer.WriteAttribute("gml:id", CoordinateSystem);
            writer.WriteElement("gml:srsName", CoordinateSystem);
            writer.WriteElement("fdo:WKT", CoordinateSystemWkt);
            writer.WriteEndElement();
            writer.WriteEndElement();
            writer.WriteEndElement();
        }

        public void Dispose() { }
    }
}

namespace OSGeo.FDO.Commands.Schema
{
    /// <summary>
    /// A provider's physical mapping of one feature schema: written as a SchemaMapping element in
    /// the provider's namespace, with the provider's own content.
    /// </summary>
    public abstract class PhysicalSchemaMapping : IDisposable
    {
        public string Name { get; set; }
        public abstract string Provider { get; }
        public abstract string XmlNamespace { get; }

        public virtual void WriteXml(XmlWriter writer)
        {
            writer.WriteStartElement("SchemaMapping");
            writer.WriteAttribute("xmlns", XmlNamespace);
            writer.WriteAttribute("provider", Provider);
            writer.WriteAttribute("name", Name);
            WriteContent(writer);
            writer.WriteEndElement();
        }

        protected abstract void WriteContent(XmlWriter writer);

        public void Dispose() { }
    }

    public partial class PhysicalSchemaMappingCollection : IEnumerable
    {
        private readonly List<PhysicalSchemaMapping> items = new List<PhysicalSchemaMapping>();
        public PhysicalSchemaMappingCollection() { }
        public int Count { get { return items.Count; } }
        public PhysicalSchemaMapping this[int index] { get { return items[index]; } }
        public int Add(PhysicalSchemaMapping value) { items.Add(value); return items.Count - 1; }
        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
        public void WriteXml(XmlWriter writer) { foreach (var m in items) m.WriteXml(writer); }
    }
}
