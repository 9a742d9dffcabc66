/*
 * Moves values between the metadata editors and their data. XmlSerializer turns the XmlElement
 * held by a grid edit value into a typed object and back. Converters map between string arrays and
 * the FGDCString lists behind popup navigators, and a recursive pass strips blank elements from an
 * XML fragment. The navigator helpers never shrink a list below one entry; instead they blank the
 * last entry. ValidateNavigator and ListToStringCollection then treat that lone blank entry as no
 * value.
 */
using System;
using System.IO;
using System.Text;
using System.Xml;
using System.Collections.Generic;
using System.Xml.Serialization;
using Autodesk.Map.Metadata.Common.UI;

namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
    class Helper
    {
        #region Serialization

        /// <summary>
        /// Deserialize the type
        /// </summary>
        /// <param name="editValue">element value</param>
        /// <param name="type">type definition</param>
        /// <returns>new instance</returns>
        public static object Deserialize(DataGridViewCustomEditingValue editValue, Type type)
        {
            if (editValue == null || editValue.EditValue == null || type == null)
            {
                return null;
            }

            // EditValue must be an XmlElement, or the cast throws. Its OuterXml is re-read so the
            // serializer sees the element as a whole document. The null XmlResolver stops the
            // reader from loading any external DTD or entity.
            XmlElement element = (XmlElement)editValue.EditValue;
            XmlTextReader reader = new XmlTextReader(new StringReader(element.OuterXml));
            reader.XmlResolver = null;
            XmlSerializer serializer = new XmlSerializer(type);

            try
            {
                // Any deserialization failure returns null, the same result as missing input.
                return serializer.Deserialize(reader);
            }
            catch (Exception)
            {
                // this may occur for wrong xml definition
                return null;
            }
        }

        /// <summary>
        /// Serialize the type
        /// </summary>
        /// <param name="editValue">element value</param>
        /// <param name="instance">instance</param>
        /// <param name="type">type definition</param>
        public static void Serialize(DataGridViewCustomEditingValue editValue, object instance, Type type)
        {
            if (editValue == null || editValue.EditValue == null || instance == null || type == null)
            {
                return;
            }

            // serialize
            StringBuilder s = new StringBuilder();
            XmlTextWriter writer = new XmlTextWriter(new StringWriter(s));
            XmlSerializer serializer = new XmlSerializer(type);
            serializer.Serialize(writer, instance);
            writer.Close();

            // update value
            XmlElement element = (XmlElement)editValue.EditValue;
            // LoadXml replaces the whole content of the owner document with the serialized text,
            // which detaches the old element; EditValue is then repointed at the new document
            // element. RemoveAllAttributes drops every attribute on that root, including the
            // namespace declarations the serializer writes.
            element.OwnerDocument.LoadXml(s.ToString());
            element.OwnerDocument.DocumentElement.RemoveAllAttributes();
            editValue.EditValue = element.OwnerDocument.DocumentElement;
        }

        #endregion

        #region Popup Navigator

        /// <summary>
        /// Used for Navigator Deleting Item Handler
        /// </summary>
        /// <param name="nav">navigator</param>
        /// <param name="ctl">control to notify changes</param>
        /// <param name="list">data source</param>
        public static void navigatorDeletingItem(PopupNavigator nav, System.Windows.Forms.Control ctl, List<FGDCString> list)
        {
            // Requires a non-empty list. With two or more entries, the navigator removes the
            // current one. The last entry is kept and blanked instead, so the bound list never
            // becomes empty.
            if (list.Count > 1)
            {
                nav.RemovesCurrent();
            }
            else
            {
                list[0].Content = string.Empty;
                nav.RefreshValue();
            }
        }

        /// <summary>
        /// Clear navigator
        /// </summary>
        /// <param name="list">data source</param>
        public static void ClearNavigator(List<FGDCString> list)
        {
            // Keeps only the first entry and nulls its content; with three entries, RemoveRange(1,
            // 2) leaves one. An empty list makes list[0] throw.
            if (list.Count > 1)
            {
                list.RemoveRange(1, list.Count - 1);
            }
            list[0].Content = null;
        }

        #endregion

        #region Data conversion methods

        /// <summary>
        /// Skips null and empty strings, so {"a", "", "b"} gives two entries. A null or empty array
        /// gives an empty list, not null.
        /// </summary>
        public static List<FGDCString> StringCollectionToList(string[] collectionObj)
        {
            List<FGDCString> list = new List<FGDCString>();
            if (collectionObj != null && collectionObj.Length > 0)
            {
                for (int j = 0; j < collectionObj.Length; j++)
                {
                    if (collectionObj[j] != null && collectionObj[j] != string.Empty)
                    {
                        list.Add(new FGDCString(collectionObj[j]));
                    }
                }
            }
            return list;
        }

        public static string ValidateString(string str)
        {
            if (str == string.Empty || str == null)
            {
                return null;
            }
            else
            {
                return str;
            }
        }

        /// <summary>
        /// The binding source must be a List&lt;FGDCString&gt;. A single entry with null or empty
        /// content (the placeholder left by the navigator helpers) yields null. A list of two or
        /// more entries is returned unchanged.
        /// </summary>
        public static List<FGDCString> ValidateNavigator(object bindingSource)
        {
            List<FGDCString> list = (List<FGDCString>)bindingSource;
            if (list.Count == 1)
            {
                if (list[0].Content == null || list[0].Content == string.Empty)
                {
                    return null;
                }
            }
            return list;
        }

        /// <summary>
        /// Returns null rather than an empty array when nothing non-blank remains. For example,
        /// entries "x", "" and null give {"x"}.
        /// </summary>
        public static string[] ListToStringCollection(List<FGDCString> listObj)
        {
            if (listObj == null || listObj.Count <= 0) { return null; }

            List<FGDCString> resultList = new List<FGDCString>();
            for (int i = 0; i < listObj.Count; i++)
            {
                if (listObj[i] != null && listObj[i].Content != null
                    && listObj[i].Content != string.Empty)
                {
                    resultList.Add(listObj[i]);
                }
            }

            if (resultList.Count <= 0) { return null; }

            string[] resultCollection = new string[resultList.Count];
            for (int i = 0; i < resultList.Count; i++)
            {
                resultCollection[i] = resultList[i].Content;
            }

            return resultCollection;
        }
        #endregion

        #region Element Removal Methods

        /// <summary>
        /// Remove all the empty val elements from the element given.
        /// <param name="rawElement">The XML compound string type structure</param>
        /// </summary>
        public static XmlElement RemoveEmptyElement(XmlElement rawElement)
        {
            //If the text is empty, exit as no change has been made
            if (rawElement.InnerText.Trim() == string.Empty)
            {
                return null;
            }
            //Get rid of any elements completely blank
            List<XmlNode> removableNodes = new List<XmlNode>();
            // Nodes are collected first and removed afterwards, so no ChildNodes collection
            // changes while it is being walked.
            AddRemovableNodes(rawElement, removableNodes);

            foreach (XmlNode removableNode in removableNodes)
            {
                if (removableNode != null && removableNode.ParentNode != null)
                {
                    removableNode.ParentNode.RemoveChild(removableNode);
                }
            }

            return rawElement;
        }

        /// <summary>
        /// A private that is a worker method for RemoveEmptyElement
        /// <param name="element">The element to inspect</param>
        /// <param name="nodesToRemove">A collection to add the empty elements to</param>
        /// </summary>
        private static void AddRemovableNodes(XmlElement element, List<XmlNode> nodesToRemove)
        {
            // A blank element is added without visiting its children, because removing it removes
            // them too. The root passed in is never blank at this point, so only descendants are
            // collected; for <a><b>x</b><c> </c></a>, only c is removed. Text nodes are left
            // alone.
            if (element == null || element.InnerText.Trim() == string.Empty)
            {
                nodesToRemove.Add(element);
            }
            else
            {
                for (int i = 0; i < element.ChildNodes.Count; i++)
                {
                    if (element.ChildNodes[i] as XmlElement != null)
                    {
                        AddRemovableNodes(element.ChildNodes[i] as XmlElement, nodesToRemove);
                    }
                }
            }
        }
        #endregion
    }
}
