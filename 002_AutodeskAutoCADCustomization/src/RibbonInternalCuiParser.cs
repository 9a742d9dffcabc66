/*
 * Reads and writes workspace ribbon data as XML text by plugging custom reader and writer objects
 * into XmlSerializer. The base class's public Deserialize and Serialize get a reader or writer
 * from CreateReader or CreateWriter, then call the protected overrides here. Those overrides pass
 * a WSRibbonRoot to CuiSerializationReader or CuiSerializationWriter. Both entry methods set
 * mnSerialize to 0 first, since the overrides act only at 0, and both return null rather than
 * throwing when an exception occurs.
 */
using System;
using System.Xml.Serialization;
using System.IO;

namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// ribbon workspace data reader
	/// </summary>
	internal class RibbonInternalCuiParser : XmlSerializer
	{
		internal RibbonInternalCuiParser()
		{
		}

		/// <summary>
		/// Read ribbon  workspace data
		/// </summary>
		/// <param name="sXml">input string</param>
		/// <returns>a wsribbon rot element. null if some error occurs</returns>
		internal WSRibbonRoot Read_RibbonWorkspaceData(String sXml)
		{
			try
			{
				mnSerialize = 0;
				StringReader sr = new StringReader(sXml);
				System.Xml.XmlReaderSettings settings = new System.Xml.XmlReaderSettings();
				settings.IgnoreWhitespace = true;
				System.Xml.XmlReader xmlReader = System.Xml.XmlReader.Create(sr, settings);
				// Positions the reader on the root element, past any declaration or comments,
				// before deserializing.
				xmlReader.MoveToContent();
				object result = base.Deserialize(xmlReader);
				xmlReader.Close();
				if (result == null)
					return null;
				return (WSRibbonRoot)result;
			}
			catch (System.Exception)
			{
			}
			return null;
		}

		/// <summary>
		/// Serialize a wsribbon root to a string
		/// </summary>
		internal String Write_RibbonWorkspaceData(WSRibbonRoot wsRibbonRoot)
		{
			try
			{
				mnSerialize = 0;
				StringWriter stringWriter = new StringWriter();
				System.Xml.XmlWriterSettings xmlWriterSettings = new System.Xml.XmlWriterSettings();
				xmlWriterSettings.Indent = true;
				// Output is indented with four spaces and omits the XML declaration.
				xmlWriterSettings.IndentChars = "    "; // 4 spaces
				xmlWriterSettings.OmitXmlDeclaration = true;
				System.Xml.XmlWriter xmlWriter = System.Xml.XmlWriter.Create(stringWriter, xmlWriterSettings);
				base.Serialize(xmlWriter, wsRibbonRoot);
				xmlWriter.Close();
				return stringWriter.ToString();
			}
			catch (Exception)
			{
			}
			return null;
		}

		// only valid value for mnSerialize is 0
		private int mnSerialize;

		protected override object Deserialize(System.Xml.Serialization.XmlSerializationReader reader)
		{
			try
			{
				if (mnSerialize == 0)
				{
					WSRibbonRoot root = new WSRibbonRoot();
					(reader as CuiSerializationReader).Read_WSRibbonRoot(root, false, true);
					// Errors while reading are caught below, so a malformed document yields null
					// rather than an exception.
					return root;
				}
				return null;
			}
			catch (Exception)
			{
			}
			return null;
		}

		protected override System.Xml.Serialization.XmlSerializationReader CreateReader()
		{
			return new CuiSerializationReader();
		}

		protected override void Serialize(object value, XmlSerializationWriter writer)
		{
			try
			{
				if (mnSerialize == 0)
				{
					WSRibbonRoot ccwRoot = value as WSRibbonRoot;
					// A null root returns without writing, leaving the writer with no element.
					if (ccwRoot == null)
					{
						return;
					}
					(writer as CuiSerializationWriter).Write_WSRibbonRoot("WSRibbonRoot", null, ccwRoot, false, false);
				}
				return;
			}
			catch (Exception)
			{
			}
		}

		protected override XmlSerializationWriter CreateWriter()
		{
			return new CuiSerializationWriter();
		}
	}
}
