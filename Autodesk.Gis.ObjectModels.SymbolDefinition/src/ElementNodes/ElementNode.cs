using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml;

namespace Autodesk.Gis.ObjectModels.SymbolDefinition.ElementNodes
{
    /// <summary>
    /// An element of a symbol definition document. Its child elements are kept in document order:
    /// a simple element as its text, a modelled element as its node, the repeated elements a
    /// container holds (graphics, parameters, simple symbols) as one list at the place of the first,
    /// any other element (and an empty one) as read. Properties read and write the children by element name; a child
    /// set anew goes to its place in the schema's order (ChildOrder), one set to null or "" is
    /// removed, and what is not modelled is written back as read.
    /// </summary>
    public abstract class ElementNode
    {
        private const string ItemsKey = "\0items";
        private readonly List<KeyValuePair<string, object>> _Children = new List<KeyValuePair<string, object>>();

        protected ElementNode()
        {
        }

        protected ElementNode(XmlNode node)
        {
            foreach (XmlNode child in node.ChildNodes)
            {
                XmlElement elem = child as XmlElement;
                if (elem == null)
                    continue;
                ElementNode item = CreateItem(elem);
                if (item != null)
                {
                    if (IndexOf(ItemsKey) < 0)
                        _Children.Add(new KeyValuePair<string, object>(ItemsKey, null));
                    Items.Add(item);
                    Hook(item);
                    continue;
                }
                object value = CreateChild(elem);
                if (value == null)
                    value = HasElements(elem) || elem.InnerText == "" ? (object)elem.CloneNode(true) : elem.InnerText;
                else
                    Hook((ElementNode)value);
                _Children.Add(new KeyValuePair<string, object>(elem.LocalName, value));
            }
        }

        /// <summary>Raised when a value of this node (or of a node set into it) changes.</summary>
        public event EventHandler ModelChanged;

        /// <summary>The child element names in the schema's order; new children are placed by it.</summary>
        protected abstract string[] ChildOrder { get; }

        /// <summary>The list of repeated child nodes of a container, else null.</summary>
        protected virtual IList Items { get { return null; } }

        /// <summary>The name ChildOrder gives the repeated children.</summary>
        protected virtual string ItemsName { get { return null; } }

        /// <summary>The node of a repeated child element, else null.</summary>
        protected virtual ElementNode CreateItem(XmlElement elem)
        {
            return null;
        }

        /// <summary>The node of a modelled child element, else null (kept as text or as read).</summary>
        protected virtual ElementNode CreateChild(XmlElement elem)
        {
            return null;
        }

        protected string GetText(string name)
        {
            int i = IndexOf(name);
            return i < 0 ? string.Empty : _Children[i].Value as string ?? string.Empty;
        }

        protected void SetText(string name, string value)
        {
            SetValue(name, string.IsNullOrEmpty(value) ? null : value);
        }

        protected T GetNode<T>(string name) where T : ElementNode
        {
            int i = IndexOf(name);
            return i < 0 ? null : _Children[i].Value as T;
        }

        protected void SetNode(string name, ElementNode node)
        {
            if (node != null)
                Hook(node);
            SetValue(name, node);
        }

        private void SetValue(string name, object value)
        {
            int i = IndexOf(name);
            if (value == null)
            {
                if (i >= 0)
                    _Children.RemoveAt(i);
            }
            else if (i >= 0)
                _Children[i] = new KeyValuePair<string, object>(name, value);
            else
                _Children.Insert(Place(name), new KeyValuePair<string, object>(name, value));
            OnModelChanged();
        }

        protected void OnModelChanged()
        {
            if (ModelChanged != null)
                ModelChanged(this, EventArgs.Empty);
        }

        /// <summary>Writes the children into the node's element, which the parent made.</summary>
        public virtual void AddToDom(XmlDocument doc, XmlElement node)
        {
            if (Items != null && Items.Count > 0 && IndexOf(ItemsKey) < 0)
                _Children.Insert(Place(ItemsName), new KeyValuePair<string, object>(ItemsKey, null));
            foreach (KeyValuePair<string, object> child in _Children)
            {
                if (child.Key == ItemsKey)
                {
                    foreach (ElementNode item in Items)
                        node.AppendChild(item.ToElement(doc, item.GetType().Name));
                }
                else if (child.Value is ElementNode)
                    node.AppendChild(((ElementNode)child.Value).ToElement(doc, child.Key));
                else if (child.Value is XmlElement)
                {
                    XmlElement elem = (XmlElement)doc.ImportNode((XmlElement)child.Value, true);
                    if (!elem.HasChildNodes)
                        elem.IsEmpty = ((XmlElement)child.Value).IsEmpty;
                    node.AppendChild(elem);
                }
                else
                {
                    XmlElement elem = doc.CreateElement(child.Key, "");
                    elem.InnerText = (string)child.Value;
                    node.AppendChild(elem);
                }
            }
        }

        public XmlElement ToElement(XmlDocument doc, string name)
        {
            XmlElement elem = doc.CreateElement(name, "");
            AddToDom(doc, elem);
            return elem;
        }

        /// <summary>The node as markup, its element named after its class.</summary>
        public string ToXml()
        {
            XmlDocument doc = new XmlDocument();
            doc.AppendChild(ToElement(doc, GetType().Name));
            return doc.OuterXml;
        }

        private void Hook(ElementNode node)
        {
            node.ModelChanged -= OnChildModelChanged;
            node.ModelChanged += OnChildModelChanged;
        }

        private void OnChildModelChanged(object sender, EventArgs e)
        {
            OnModelChanged();
        }

        private int IndexOf(string name)
        {
            return _Children.FindIndex(c => c.Key == name);
        }

        /// <summary>Where a new child goes: before the first child that comes after it in the schema.</summary>
        private int Place(string name)
        {
            int rank = Array.IndexOf(ChildOrder, name);
            for (int i = 0; i < _Children.Count; i++)
            {
                string key = _Children[i].Key == ItemsKey ? ItemsName : _Children[i].Key;
                if (Array.IndexOf(ChildOrder, key) > rank)
                    return i;
            }
            return _Children.Count;
        }

        private static bool HasElements(XmlElement elem)
        {
            foreach (XmlNode n in elem.ChildNodes)
                if (n is XmlElement)
                    return true;
            return false;
        }
    }
}
