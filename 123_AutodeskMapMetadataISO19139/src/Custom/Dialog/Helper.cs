/*
 * Static helpers for grid editing values: they move XML-serializable objects in and out of the
 * value's XmlElement, turn empty strings into null and prune elements whose text is blank.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using Autodesk.Map.Metadata.Common.UI;
using System.Xml.Serialization;
using System.IO;

namespace Autodesk.Map.Metadata.ISO19139.Custom.Dialog
{
    class Helper
    {
        /// <summary>
        /// Returns null both for missing input and when the XmlSerializer throws, so a malformed
        /// element and an absent one look the same to callers.
        /// </summary>
        public static object Deserialize(DataGridViewCustomEditingValue editValue, Type type)
        {
            if (editValue == null || editValue.EditValue == null || type == null)
            {
                return null;
            }

            XmlElement rawElement = (XmlElement)editValue.EditValue;
            XmlTextReader reader = new XmlTextReader(new StringReader(rawElement.OuterXml));
            XmlSerializer s = new XmlSerializer(type);
            try
            {
                return s.Deserialize(reader); 
            }
            catch (Exception)
            {
                return null; 
            }
        }

        /// <summary>
        /// Needs an existing EditValue element. Its owner document is reloaded with the serialized
        /// XML, root attributes such as the serializer's namespace declarations are removed, and
        /// EditValue is pointed at the new root.
        /// </summary>
        public static void Serialize(DataGridViewCustomEditingValue editValue, object instance, Type type)
        {
            if (editValue == null || editValue.EditValue == null || instance == null || type == null)
            {
                return;
            }

            StringBuilder xmlString = new StringBuilder();
            XmlTextWriter writer = new XmlTextWriter(new StringWriter(xmlString));
            XmlSerializer s = new XmlSerializer(type);
            s.Serialize(writer, instance);
            writer.Close();
            
            XmlElement xmlElem = (XmlElement)editValue.EditValue;
            xmlElem.OwnerDocument.LoadXml(xmlString.ToString());
            if (xmlElem.OwnerDocument.DocumentElement.HasAttributes)
            {
                xmlElem.OwnerDocument.DocumentElement.RemoveAllAttributes();
            }
            editValue.EditValue = xmlElem.OwnerDocument.DocumentElement;
        }

        /// <summary>
        /// Maps null and empty to null; any other string, including whitespace, comes back
        /// unchanged.
        /// </summary>
        public static string ValidateString(string str)
        {
            if (str == String.Empty || str == null)
            {
                return null;
            }

            return str;
        }

        /// <summary>
        /// remove the empty elements in the xml tree
        /// </summary>
        public static XmlElement RemoveEmptyElement(XmlElement rawElement)
        {
            // An element whose whole text is blank yields null rather than an empty shell.
            if (rawElement == null || rawElement.InnerText.Trim() == string.Empty)
            {
                return null;
            }

            List<XmlNode> nodesToRemove = new List<XmlNode>();
            // Nodes are collected first and removed afterwards, so the tree is not altered while
            // it is being walked.
            AddRemovableNodes(rawElement, nodesToRemove);

            foreach (XmlNode nod in nodesToRemove)
            {
                if (nod != null && nod.ParentNode != null)
                    nod.ParentNode.RemoveChild(nod);
            }

            return rawElement;
        }

        /// <summary>
        /// Marks a blank element and stops descending; otherwise it recurses into child elements
        /// only. Blankness is judged by InnerText, so an element holding only attributes is treated
        /// as empty.
        /// </summary>
        private static void AddRemovableNodes(XmlElement element, List<XmlNode> nodesToRemove)
        {
            if (element == null || element.InnerText.Trim() == string.Empty)
            {
                nodesToRemove.Add(element);
                return;
            }

            for (int i = 0; i < element.ChildNodes.Count; i++)
            {
                if (element.ChildNodes[i] is XmlElement) AddRemovableNodes(element.ChildNodes[i] as XmlElement, nodesToRemove);
            }
        }

    }
}
