/*
 * Reads legacy ribbon elements from CUI XML into ribbon item objects, as part of an
 * XmlSerializationReader-based reader. Each Read_Legacy method follows the same sequence: optional
 * null and xsi:type checks, then a loop over attributes that fills locals or the new item, then
 * derivation of ids and styles from the gathered values, then a loop over child elements for
 * Revision, ModifiedRev and nested content. A bool array in each method records which attributes
 * have been consumed, with slot 0 kept for the Revision child. The methods share the Reader
 * position, compare CUIParser.currentFileVersion with PostRioFileVer, and the control reader
 * appends to mRibbonControlItems; nested rows go through Read_LegacyRibbonRow, and only compatible
 * results are kept.
 */
using System;
using System.Collections.ObjectModel;
using System.Windows.Controls;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;
namespace Autodesk.AutoCAD.Customization
{
	internal partial class CuiSerializationReader : XmlSerializationReader
	{
		/// <summary>
		/// Returns a RibbonToggleButton when SourceItemName names a command toggle button,
		/// otherwise a RibbonControl whose Id comes from the id attribute, the element name or
		/// SourceItemName. Attributes are first collected into locals because the concrete type is
		/// not known until SourceItemName has been read, and it may appear in any attribute
		/// position.
		/// </summary>
		private RibbonItem Read_LegacyRibbonControl(string name, bool isNullable, bool checkType, MenuGroup menugroup)
		{
			// With isNullable set, an xsi:nil element ends the read at once and returns null
			// without touching attributes or children.
			if (isNullable && ReadNull())
			{
				return null;
			}
			if (checkType)
			{
				XmlQualifiedName xsiType = GetXsiType();
				// The cast to object makes this a reference comparison, not a text comparison, so
				// it matches only when both strings are the same instance; a missing xsi:type is
				// accepted as well.
				if (xsiType == null || (object)xsiType.Name == (object)name)
				{
					NullStatement();
				}
				else
				{
					// Any xsi:type naming a different type aborts the whole read with an
					// exception.
					throw CreateUnknownTypeException(xsiType);
				}
			}
			// These defaults stand for absent attributes: empty strings, Standard size, Horizontal
			// orientation and no shown text.
			string text = "";
			bool showText = false;
			RibbonItemSize size = RibbonItemSize.Standard;
			string sourceItemName = "";
			Orientation orientation = Orientation.Horizontal;
			// NaN marks a width that was not supplied, so the later IsNaN checks leave MinWidth
			// and MaxWidth at the control's own defaults.
			double minWidth = double.NaN;
			double maxWidth = double.NaN;
			string id = "";
			string uid = "";
			// Slots 1 to 18 flag attributes already consumed and slot 0 flags the Revision child;
			// each slot is checked before its name, so a repeated attribute skips its branch and
			// reaches the final else.
			bool[] array = new bool[19];
			Revision revision = null;
			// Every attribute must match both a local name and the id54_Item namespace; a name in
			// a different namespace does not match any branch.
			while (Reader.MoveToNextAttribute())
			{
				if (!array[1] && (object)Reader.LocalName == id123_Alias && (object)Reader.NamespaceURI == id54_Item)
				{
					string value = Reader.Value;
					array[1] = true;
				}
				else if (!array[2] && (object)Reader.LocalName == id_ShowText && (object)Reader.NamespaceURI == id54_Item)
				{
					// Lower-casing lets values such as "True" or "FALSE" pass
					// XmlConvert.ToBoolean, which accepts only lower-case "true"/"false" or
					// "1"/"0" and throws a FormatException on anything else.
					showText = XmlConvert.ToBoolean(Reader.Value.ToLower());
					array[2] = true;
				}
				else if (!array[3] && (object)Reader.LocalName == id_Size && (object)Reader.NamespaceURI == id54_Item)
				{
					size = Read_RibbonItemSize(Reader.Value);
					array[3] = true;
				}
				else if (!array[4] && (object)Reader.LocalName == id_SourceItemName && (object)Reader.NamespaceURI == id54_Item)
				{
					sourceItemName = Reader.Value;
					array[4] = true;
				}
				else if (!array[5] && (object)Reader.LocalName == id89_Orientation && (object)Reader.NamespaceURI == id54_Item)
				{
					orientation = Read_ControlOrientation(Reader.Value);
					array[5] = true;
				}
				else if (!array[6] && (object)Reader.LocalName == id_Text && (object)Reader.NamespaceURI == id54_Item)
				{
					text = Reader.Value;
					array[6] = true;
				}
				else if (!array[7] && (object)Reader.LocalName == id_MinWidth && (object)Reader.NamespaceURI == id54_Item)
				{
					minWidth = XmlConvert.ToDouble(Reader.Value);
					array[7] = true;
				}
				else if (!array[8] && (object)Reader.LocalName == id_MaxWidth && (object)Reader.NamespaceURI == id54_Item)
				{
					maxWidth = XmlConvert.ToDouble(Reader.Value);
					array[8] = true;
				}
				else if (!array[9] && (object)Reader.LocalName == id95_Width && (object)Reader.NamespaceURI == id54_Item)
				{
					XmlConvert.ToDouble(Reader.Value);
					array[9] = true;
				}
				else if (!array[10] && (object)Reader.LocalName == id_MinHeight && (object)Reader.NamespaceURI == id54_Item)
				{
					XmlConvert.ToDouble(Reader.Value);
					array[10] = true;
				}
				else if (!array[11] && (object)Reader.LocalName == id_MaxHeight && (object)Reader.NamespaceURI == id54_Item)
				{
					XmlConvert.ToDouble(Reader.Value);
					array[11] = true;
				}
				else if (!array[12] && (object)Reader.LocalName == id94_Height && (object)Reader.NamespaceURI == id54_Item)
				{
					XmlConvert.ToDouble(Reader.Value);
					array[12] = true;
				}
				else if (!array[13] && (object)Reader.LocalName == id_ExtendedMinWidth && (object)Reader.NamespaceURI == id54_Item)
				{
					XmlConvert.ToDouble(Reader.Value);
					array[13] = true;
				}
				else if (!array[14] && (object)Reader.LocalName == id_Id && (object)Reader.NamespaceURI == id54_Item)
				{
					// This id is used only when the element name is "IPEToggleButton"; for every
					// other control the Id is taken from SourceItemName.
					id = Reader.Value;
					array[14] = true;
				}
				else if (!array[15] && (object)Reader.LocalName == id56_MajorVersion && (object)Reader.NamespaceURI == id54_Item)
				{
					// The Revision is created on the first of MajorVersion, MinorVersion or
					// UserVersion, so it exists only when at least one of the three is present,
					// and any part not given keeps the Revision default.
					if (revision == null)
					{
						revision = new Revision();
					}
					// XmlConvert.ToInt32 throws on non-numeric text or a value outside the Int32
					// range, which ends the read of this element.
					revision.SerializedMajorVersion = XmlConvert.ToInt32(Reader.Value);
					array[15] = true;
				}
				else if (!array[16] && (object)Reader.LocalName == id57_MinorVersion && (object)Reader.NamespaceURI == id54_Item)
				{
					if (revision == null)
					{
						revision = new Revision();
					}
					revision.SerializedMinorVersion = XmlConvert.ToInt32(Reader.Value);
					array[16] = true;
				}
				else if (!array[17] && (object)Reader.LocalName == id58_UserVersion && (object)Reader.NamespaceURI == id54_Item)
				{
					if (revision == null)
					{
						revision = new Revision();
					}
					revision.SerializedUserVersion = XmlConvert.ToInt32(Reader.Value);
					array[17] = true;
				}
				else if (!array[18] && (object)Reader.LocalName == id71_UID && (object)Reader.NamespaceURI == id54_Item)
				{
					uid = Reader.Value;
					array[18] = true;
				}
				else if (!IsXmlnsAttribute(Reader.Name))
				{
					UnknownNode(null);
				}
			}
			RibbonItem ribbonItem = null;
			// This is a substring test, so a SourceItemName such as "MyRibbonCommandToggleButton2"
			// also yields a toggle button; that button takes its Id straight from SourceItemName
			// and ignores the id attribute and both widths.
			if (sourceItemName.Contains("RibbonCommandToggleButton"))
			{
				ribbonItem = new RibbonToggleButton
				{
					Id = sourceItemName,
					ButtonStyle = RibbonUtil.GetButtonStyle(showText, size, orientation)
				};
			}
			else
			{
				RibbonControl ribbonControl = new RibbonControl();
				// Unlike the xsi:type check, this == on strings compares text, so it matches any
				// element name equal to "IPEToggleButton".
				if (name == "IPEToggleButton")
				{
					ribbonControl.Id = id;
				}
				else if (sourceItemName == "StrokeButtonRibbonItem")
				{
					// The listed source names gain an "Ac" prefix, so
					// SourceItemName="StrokeButtonRibbonItem" gives the Id
					// "AcStrokeButtonRibbonItem".
					ribbonControl.Id = "Ac" + sourceItemName;
				}
				else if (sourceItemName == "WhatToOpenComboRibbonItem")
				{
					ribbonControl.Id = "Ac" + sourceItemName;
				}
				else if (sourceItemName == "WindowButtonRibbonItem")
				{
					ribbonControl.Id = "Ac" + sourceItemName;
				}
				else if (sourceItemName == "PlotStyleTableComboRibbonItem")
				{
					ribbonControl.Id = "Ac" + sourceItemName;
				}
				else if (sourceItemName == "RibbonContentSearchControl")
				{
					ribbonControl.Id = "Ac" + sourceItemName;
				}
				else
				{
					// Any other source name is used unchanged; with no SourceItemName attribute
					// the Id becomes the empty string.
					ribbonControl.Id = sourceItemName;
				}
				// Only widths that were actually given are copied, so MinWidth="40" with no
				// MaxWidth sets MinWidth to 40 and leaves MaxWidth untouched.
				if (!double.IsNaN(minWidth))
				{
					ribbonControl.MinWidth = minWidth;
				}
				if (!double.IsNaN(maxWidth))
				{
					ribbonControl.MaxWidth = maxWidth;
				}
				ribbonItem = ribbonControl;
			}
			// A revision built from attributes is set first and may be replaced by a Revision or
			// ModifiedRev child read further down.
			if (revision != null)
			{
				ribbonItem.SerializedRevision = revision;
			}
			// An empty or missing Text attribute leaves the item's existing Text in place instead
			// of overwriting it with "".
			if (ribbonItem != null && !string.IsNullOrEmpty(text))
			{
				ribbonItem.Text = text;
			}
			// ElementID is always written, and is the empty string when no UID attribute was
			// present.
			ribbonItem.ElementID = uid;
			// The item is registered here, before its child elements are read, so it is also
			// registered when the element is empty and returns early.
			mRibbonControlItems.Add(ribbonItem);
			// MoveToElement returns the reader from the last attribute to the element node;
			// IsEmptyElement and ReadStartElement both need the reader positioned there.
			Reader.MoveToElement();
			if (Reader.IsEmptyElement)
			{
				// A self-closing element has no children, and Skip moves past it so the caller
				// continues at the next sibling.
				Reader.Skip();
				return ribbonItem;
			}
			// MoveToContent skips whitespace and comments, so the loop sees only elements, text
			// and the closing tag.
			Reader.ReadStartElement();
			Reader.MoveToContent();
			while (Reader.NodeType != XmlNodeType.EndElement)
			{
				if (Reader.NodeType == XmlNodeType.Element)
				{
					// Only the first Revision child is taken; slot 0 sends a second one to
					// UnknownNode.
					if (!array[0] && (object)Reader.LocalName == id3_Revision)
					{
						// Files older than PostRioFileVer store the item's own revision in
						// Revision, while newer files use it for CompatibilityRevision and leave
						// SerializedRevision to the attributes or ModifiedRev.
						if (CUIParser.currentFileVersion < PostRioFileVer)
						{
							ribbonItem.SerializedRevision = Read3_Revision(isNullable: false, checkType: true);
							array[0] = true;
						}
						else
						{
							ribbonItem.CompatibilityRevision = Read3_Revision(isNullable: false, checkType: true);
							array[0] = true;
						}
					}
					else if ((object)Reader.LocalName == id3_ModifiedRev)
					{
						// ModifiedRev has no flag, so it may repeat, and each occurrence replaces
						// SerializedRevision, leaving the last one in place.
						ribbonItem.SerializedRevision = Read3_Revision(isNullable: false, checkType: true);
					}
					else
					{
						UnknownNode(ribbonItem);
					}
				}
				else
				{
					UnknownNode(ribbonItem);
				}
				// After each child is consumed, this step skips any whitespace before the loop
				// tests for the closing tag again.
				Reader.MoveToContent();
			}
			ReadEndElement();
			return ribbonItem;
		}

		/// <summary>
		/// Builds a RibbonCommandButton and writes UID, Text and MenuMacroId straight onto it,
		/// while ShowText, Size and Orientation are held in locals until the button style can be
		/// derived.
		/// </summary>
		private RibbonCommandButton Read_LegacyRibbonCommandButton(string name, bool isNullable, bool checkType, MenuGroup menugroup)
		{
			if (isNullable && ReadNull())
			{
				return null;
			}
			if (checkType)
			{
				XmlQualifiedName xsiType = GetXsiType();
				if (xsiType == null || (object)xsiType.Name == (object)name)
				{
					NullStatement();
				}
				else
				{
					throw CreateUnknownTypeException(xsiType);
				}
			}
			RibbonCommandButton ribbonCommandButton = new RibbonCommandButton();
			// Slots 1 to 9 flag the attributes handled below, and slot 0 flags the Revision child
			// element.
			bool[] array = new bool[10];
			Revision revision = null;
			bool isShowText = false;
			// Without a Size attribute the button style is computed with the Standard size.
			RibbonItemSize standard = RibbonItemSize.Standard;
			Orientation orientation = Orientation.Horizontal;
			while (Reader.MoveToNextAttribute())
			{
				if (!array[1] && (object)Reader.LocalName == id71_UID && (object)Reader.NamespaceURI == id54_Item)
				{
					ribbonCommandButton.ElementID = Reader.Value;
					array[1] = true;
				}
				else if (!array[2] && (object)Reader.LocalName == id_Text && (object)Reader.NamespaceURI == id54_Item)
				{
					ribbonCommandButton.Text = Reader.Value;
					array[2] = true;
				}
				else if (!array[3] && (object)Reader.LocalName == id_Size && (object)Reader.NamespaceURI == id54_Item)
				{
					standard = Read_RibbonItemSize(Reader.Value);
					array[3] = true;
				}
				else if (!array[4] && (object)Reader.LocalName == id_ShowText && (object)Reader.NamespaceURI == id54_Item)
				{
					isShowText = XmlConvert.ToBoolean(Reader.Value.ToLower());
					array[4] = true;
				}
				else if (!array[5] && (object)Reader.LocalName == id_RibbonContent_MenuMacroId && (object)Reader.NamespaceURI == id54_Item)
				{
					// MacroID takes the raw attribute text with no lookup or check against
					// menugroup.
					ribbonCommandButton.MacroID = Reader.Value;
					array[5] = true;
				}
				else if (!array[6] && (object)Reader.LocalName == id56_MajorVersion && (object)Reader.NamespaceURI == id54_Item)
				{
					if (revision == null)
					{
						revision = new Revision();
					}
					revision.SerializedMajorVersion = XmlConvert.ToInt32(Reader.Value);
					array[6] = true;
				}
				else if (!array[7] && (object)Reader.LocalName == id57_MinorVersion && (object)Reader.NamespaceURI == id54_Item)
				{
					if (revision == null)
					{
						revision = new Revision();
					}
					revision.SerializedMinorVersion = XmlConvert.ToInt32(Reader.Value);
					array[7] = true;
				}
				else if (!array[8] && (object)Reader.LocalName == id58_UserVersion && (object)Reader.NamespaceURI == id54_Item)
				{
					if (revision == null)
					{
						revision = new Revision();
					}
					revision.SerializedUserVersion = XmlConvert.ToInt32(Reader.Value);
					array[8] = true;
				}
				else if (!array[9] && (object)Reader.LocalName == id89_Orientation && (object)Reader.NamespaceURI == id54_Item)
				{
					orientation = Read_ControlOrientation(Reader.Value);
					array[9] = true;
				}
				else if (!IsXmlnsAttribute(Reader.Name))
				{
					UnknownNode(ribbonCommandButton);
				}
			}
			// The style is computed only after the loop, when all three inputs are known, so their
			// order among the attributes does not matter.
			ribbonCommandButton.ButtonStyle = RibbonUtil.GetButtonStyle(isShowText, standard, orientation);
			if (revision != null)
			{
				ribbonCommandButton.SerializedRevision = revision;
			}
			Reader.MoveToElement();
			// The empty-element early return happens after the style and revision have been set,
			// so a self-closing button still carries both.
			if (Reader.IsEmptyElement)
			{
				Reader.Skip();
				return ribbonCommandButton;
			}
			Reader.ReadStartElement();
			Reader.MoveToContent();
			while (Reader.NodeType != XmlNodeType.EndElement)
			{
				if (Reader.NodeType == XmlNodeType.Element)
				{
					// The same version rule as for controls applies: only files before
					// PostRioFileVer store this Revision as the serialized revision.
					if (!array[0] && (object)Reader.LocalName == id3_Revision)
					{
						if (CUIParser.currentFileVersion < PostRioFileVer)
						{
							ribbonCommandButton.SerializedRevision = Read3_Revision(isNullable: false, checkType: true);
							array[0] = true;
						}
						else
						{
							ribbonCommandButton.CompatibilityRevision = Read3_Revision(isNullable: false, checkType: true);
							array[0] = true;
						}
					}
					else if ((object)Reader.LocalName == id3_ModifiedRev)
					{
						ribbonCommandButton.SerializedRevision = Read3_Revision(isNullable: false, checkType: true);
					}
					else
					{
						UnknownNode(ribbonCommandButton);
					}
				}
				else
				{
					UnknownNode(ribbonCommandButton);
				}
				Reader.MoveToContent();
			}
			ReadEndElement();
			return ribbonCommandButton;
		}

		/// <summary>
		/// Reads a separator from its UID, SeparatorStyle and version attributes, then the common
		/// Revision and ModifiedRev children; this element has no other content.
		/// </summary>
		private RibbonSeparator Read_LegacyRibbonSeparator(string name, bool isNullable, bool checkType, MenuGroup menugroup)
		{
			if (isNullable && ReadNull())
			{
				return null;
			}
			if (checkType)
			{
				XmlQualifiedName xsiType = GetXsiType();
				if (xsiType == null || (object)xsiType.Name == (object)name)
				{
					NullStatement();
				}
				else
				{
					throw CreateUnknownTypeException(xsiType);
				}
			}
			RibbonSeparator ribbonSeparator = new RibbonSeparator();
			bool[] array = new bool[7];
			Revision revision = null;
			while (Reader.MoveToNextAttribute())
			{
				if (!array[1] && (object)Reader.LocalName == id71_UID && (object)Reader.NamespaceURI == id54_Item)
				{
					ribbonSeparator.ElementID = Reader.Value;
					array[1] = true;
				}
				else if (!array[2] && (object)Reader.LocalName == id_SeparatorStyle && (object)Reader.NamespaceURI == id54_Item)
				{
					// Read_RibbonSeparatorStyle turns the raw text into the separator style
					// enumeration.
					ribbonSeparator.SeparatorStyle = Read_RibbonSeparatorStyle(Reader.Value);
					array[2] = true;
				}
				else if (!array[3] && (object)Reader.LocalName == id56_MajorVersion && (object)Reader.NamespaceURI == id54_Item)
				{
					if (revision == null)
					{
						revision = new Revision();
					}
					revision.SerializedMajorVersion = XmlConvert.ToInt32(Reader.Value);
					array[3] = true;
				}
				else if (!array[4] && (object)Reader.LocalName == id57_MinorVersion && (object)Reader.NamespaceURI == id54_Item)
				{
					if (revision == null)
					{
						revision = new Revision();
					}
					revision.SerializedMinorVersion = XmlConvert.ToInt32(Reader.Value);
					array[4] = true;
				}
				else if (!array[5] && (object)Reader.LocalName == id58_UserVersion && (object)Reader.NamespaceURI == id54_Item)
				{
					if (revision == null)
					{
						revision = new Revision();
					}
					revision.SerializedUserVersion = XmlConvert.ToInt32(Reader.Value);
					array[5] = true;
				}
				else if (!IsXmlnsAttribute(Reader.Name))
				{
					UnknownNode(ribbonSeparator);
				}
			}
			// The attribute-built revision is applied only when at least one version attribute was
			// present.
			if (revision != null)
			{
				ribbonSeparator.SerializedRevision = revision;
			}
			Reader.MoveToElement();
			if (Reader.IsEmptyElement)
			{
				Reader.Skip();
				return ribbonSeparator;
			}
			Reader.ReadStartElement();
			Reader.MoveToContent();
			while (Reader.NodeType != XmlNodeType.EndElement)
			{
				if (Reader.NodeType == XmlNodeType.Element)
				{
					if (!array[0] && (object)Reader.LocalName == id3_Revision)
					{
						if (CUIParser.currentFileVersion < PostRioFileVer)
						{
							ribbonSeparator.SerializedRevision = Read3_Revision(isNullable: false, checkType: true);
							array[0] = true;
						}
						else
						{
							ribbonSeparator.CompatibilityRevision = Read3_Revision(isNullable: false, checkType: true);
							array[0] = true;
						}
					}
					else if ((object)Reader.LocalName == id3_ModifiedRev)
					{
						ribbonSeparator.SerializedRevision = Read3_Revision(isNullable: false, checkType: true);
					}
					else
					{
						UnknownNode(ribbonSeparator);
					}
				}
				else
				{
					UnknownNode(ribbonSeparator);
				}
				Reader.MoveToContent();
			}
			ReadEndElement();
			return ribbonSeparator;
		}

		/// <summary>
		/// Reads a row panel's Text, UID and version attributes, then adds each compatible nested
		/// RibbonRow to its Items in document order. Slot 1 of the flag array is not used here.
		/// </summary>
		private RibbonRowPanel Read_LegacyRibbonRowPanel(string name, bool isNullable, bool checkType, MenuGroup menugroup)
		{
			if (isNullable && ReadNull())
			{
				return null;
			}
			if (checkType)
			{
				XmlQualifiedName xsiType = GetXsiType();
				if (xsiType == null || (object)xsiType.Name == (object)name)
				{
					NullStatement();
				}
				else
				{
					throw CreateUnknownTypeException(xsiType);
				}
			}
			RibbonRowPanel ribbonRowPanel = new RibbonRowPanel();
			bool[] array = new bool[7];
			Revision revision = null;
			while (Reader.MoveToNextAttribute())
			{
				if (!array[2] && (object)Reader.LocalName == id_Text && (object)Reader.NamespaceURI == id54_Item)
				{
					ribbonRowPanel.Text = Reader.Value;
					array[2] = true;
				}
				else if (!array[3] && (object)Reader.LocalName == id56_MajorVersion && (object)Reader.NamespaceURI == id54_Item)
				{
					if (revision == null)
					{
						revision = new Revision();
					}
					revision.SerializedMajorVersion = XmlConvert.ToInt32(Reader.Value);
					array[3] = true;
				}
				else if (!array[4] && (object)Reader.LocalName == id57_MinorVersion && (object)Reader.NamespaceURI == id54_Item)
				{
					if (revision == null)
					{
						revision = new Revision();
					}
					revision.SerializedMinorVersion = XmlConvert.ToInt32(Reader.Value);
					array[4] = true;
				}
				else if (!array[5] && (object)Reader.LocalName == id58_UserVersion && (object)Reader.NamespaceURI == id54_Item)
				{
					if (revision == null)
					{
						revision = new Revision();
					}
					revision.SerializedUserVersion = XmlConvert.ToInt32(Reader.Value);
					array[5] = true;
				}
				else if (!array[6] && (object)Reader.LocalName == id71_UID && (object)Reader.NamespaceURI == id54_Item)
				{
					ribbonRowPanel.ElementID = Reader.Value;
					array[6] = true;
				}
				else if (!IsXmlnsAttribute(Reader.Name))
				{
					UnknownNode(ribbonRowPanel);
				}
			}
			if (revision != null)
			{
				ribbonRowPanel.SerializedRevision = revision;
			}
			Reader.MoveToElement();
			if (Reader.IsEmptyElement)
			{
				Reader.Skip();
				return ribbonRowPanel;
			}
			Reader.ReadStartElement();
			Reader.MoveToContent();
			while (Reader.NodeType != XmlNodeType.EndElement)
			{
				if (Reader.NodeType == XmlNodeType.Element)
				{
					if (!array[0] && (object)Reader.LocalName == id3_Revision)
					{
						if (CUIParser.currentFileVersion < PostRioFileVer)
						{
							ribbonRowPanel.SerializedRevision = Read3_Revision(isNullable: false, checkType: true);
							array[0] = true;
						}
						else
						{
							ribbonRowPanel.CompatibilityRevision = Read3_Revision(isNullable: false, checkType: true);
							array[0] = true;
						}
					}
					else if ((object)Reader.LocalName == "RibbonRow")
					{
						RibbonRow ribbonRow = Read_LegacyRibbonRow("RibbonRow", isNullable: false, checkType: true, menugroup);
						// A row that is not compatible is still read in full, which moves the
						// reader past it, but is left out of the panel.
						if (ribbonRow.IsCompatible)
						{
							ribbonRowPanel.Items.Add(ribbonRow);
						}
					}
					else if ((object)Reader.LocalName == id3_ModifiedRev)
					{
						ribbonRowPanel.SerializedRevision = Read3_Revision(isNullable: false, checkType: true);
					}
					else
					{
						UnknownNode(ribbonRowPanel);
					}
				}
				else
				{
					UnknownNode(ribbonRowPanel);
				}
				Reader.MoveToContent();
			}
			ReadEndElement();
			return ribbonRowPanel;
		}

		/// <summary>
		/// Maps list image size text to RibbonImageSize; the match is case-sensitive, so an unknown
		/// or differently cased value such as "large" falls back to Standard.
		/// </summary>
		private RibbonImageSize Read_RibbonImageSize(string s)
		{
			switch (s)
			{
			case "None":
				return RibbonImageSize.None;
			case "Standard":
				return RibbonImageSize.Standard;
			case "Large":
				return RibbonImageSize.Large;
			default:
				return RibbonImageSize.Standard;
			}
		}

		/// <summary>
		/// Reads a legacy drop-down button into a RibbonSplitButton, working out its list style,
		/// split behaviour and button style from several attributes, and flattens the items of a
		/// nested panel source row into the button's Items.
		/// </summary>
		private RibbonItem Read_LegacyRibbonDropDownButton(string name, bool isNullable, bool checkType, MenuGroup menugroup)
		{
			if (isNullable && ReadNull())
			{
				return null;
			}
			if (checkType)
			{
				XmlQualifiedName xsiType = GetXsiType();
				if (xsiType == null || (object)xsiType.Name == (object)name)
				{
					NullStatement();
				}
				else
				{
					throw CreateUnknownTypeException(xsiType);
				}
			}
			// isSplit stays true unless a ButtonStyle attribute is present, because only that
			// attribute changes it.
			bool isSplit = true;
			bool isSynchronizedWithCurrentItem = false;
			RibbonItemSize standard = RibbonItemSize.Standard;
			string listStyle = "";
			string buttonStyle = "";
			bool isShowText = false;
			Orientation orientation = Orientation.Horizontal;
			RibbonSplitButton ribbonSplitButton = new RibbonSplitButton();
			bool[] array = new bool[17];
			Revision revision = null;
			while (Reader.MoveToNextAttribute())
			{
				if (!array[1] && (object)Reader.LocalName == id71_UID && (object)Reader.NamespaceURI == id54_Item)
				{
					ribbonSplitButton.ElementID = Reader.Value;
					array[1] = true;
				}
				else if (!array[2] && (object)Reader.LocalName == id_Text && (object)Reader.NamespaceURI == id54_Item)
				{
					// An empty Text attribute is ignored, so the split button keeps its default
					// text.
					if (!string.IsNullOrEmpty(Reader.Value))
					{
						ribbonSplitButton.Text = Reader.Value;
					}
					array[2] = true;
				}
				else if (!array[3] && (object)Reader.LocalName == id_ResourceImage_ImageResourceId && (object)Reader.NamespaceURI == id54_Item)
				{
					ribbonSplitButton.SmallImage = Reader.Value;
					array[3] = true;
				}
				else if (!array[4] && (object)Reader.LocalName == id_ResourceImage_LargeImageResourceId && (object)Reader.NamespaceURI == id54_Item)
				{
					ribbonSplitButton.LargeImage = Reader.Value;
					array[4] = true;
				}
				else if (!array[5] && (object)Reader.LocalName == id_ButtonStyle && (object)Reader.NamespaceURI == id54_Item)
				{
					buttonStyle = Reader.Value;
					// This equality is case-sensitive: ButtonStyle="Flyout" keeps isSplit true,
					// while every other value, including "flyout", makes it false.
					isSplit = Reader.Value == "Flyout";
					array[5] = true;
				}
				else if (!array[6] && (object)Reader.LocalName == id_IsSynchronizedWithCurrentItem && (object)Reader.NamespaceURI == id54_Item)
				{
					isSynchronizedWithCurrentItem = XmlConvert.ToBoolean(Reader.Value.ToLower());
					array[6] = true;
				}
				else if (!array[7] && (object)Reader.LocalName == id_ListStyle && (object)Reader.NamespaceURI == id54_Item)
				{
					// The raw ListStyle is kept so that "Gallery" can be handled apart from the
					// usual conversion after the loop.
					listStyle = Reader.Value;
					array[7] = true;
				}
				else if (!array[8] && (object)Reader.LocalName == id_Size && (object)Reader.NamespaceURI == id54_Item)
				{
					// The parsed size is used only in the button style computed after the loop.
					standard = Read_RibbonItemSize(Reader.Value);
					array[8] = true;
				}
				else if (!array[9] && (object)Reader.LocalName == id56_MajorVersion && (object)Reader.NamespaceURI == id54_Item)
				{
					if (revision == null)
					{
						revision = new Revision();
					}
					revision.SerializedMajorVersion = XmlConvert.ToInt32(Reader.Value);
					array[9] = true;
				}
				else if (!array[10] && (object)Reader.LocalName == id57_MinorVersion && (object)Reader.NamespaceURI == id54_Item)
				{
					if (revision == null)
					{
						revision = new Revision();
					}
					revision.SerializedMinorVersion = XmlConvert.ToInt32(Reader.Value);
					array[10] = true;
				}
				else if (!array[11] && (object)Reader.LocalName == id58_UserVersion && (object)Reader.NamespaceURI == id54_Item)
				{
					if (revision == null)
					{
						revision = new Revision();
					}
					revision.SerializedUserVersion = XmlConvert.ToInt32(Reader.Value);
					array[11] = true;
				}
				else if (!array[12] && (object)Reader.LocalName == id_ShowText && (object)Reader.NamespaceURI == id54_Item)
				{
					isShowText = XmlConvert.ToBoolean(Reader.Value.ToLower());
					array[12] = true;
				}
				else if (!array[13] && (object)Reader.LocalName == id89_Orientation && (object)Reader.NamespaceURI == id54_Item)
				{
					orientation = Read_ControlOrientation(Reader.Value);
					array[13] = true;
				}
				else if (!IsXmlnsAttribute(Reader.Name))
				{
					UnknownNode(null);
				}
			}
			// A "Gallery" list style maps to Descriptive and skips the synchronisation default.
			// For any other style, a ButtonStyle of "Flyout" in any case with no
			// IsSynchronizedWithCurrentItem attribute turns synchronisation on. For example,
			// ButtonStyle="flyout" alone yields isSplit false but isSynchronizedWithCurrentItem true.
			if (!string.IsNullOrEmpty(listStyle) && listStyle == "Gallery")
			{
				ribbonSplitButton.ListStyle = RibbonSplitButtonListStyle.Descriptive;
			}
			else
			{
				if (!string.IsNullOrEmpty(listStyle))
				{
					ribbonSplitButton.ListStyle = Read_RibbonSplitButtonListStyle(listStyle);
				}
				// Slot 6 is set only when IsSynchronizedWithCurrentItem was given, so an explicit
				// value in the file always wins over this default.
				if (!array[6] && string.Compare(buttonStyle, "Flyout", ignoreCase: true) == 0)
				{
					isSynchronizedWithCurrentItem = true;
				}
			}
			if (revision != null)
			{
				ribbonSplitButton.SerializedRevision = revision;
			}
			// Behaviour is derived from both flags together; for example, ButtonStyle="Flyout"
			// with no sync attribute passes isSplit true and synchronisation true.
			ribbonSplitButton.Behavior = RibbonUtil.GetSplitButtonBehavior(isSplit, isSynchronizedWithCurrentItem);
			// The button style is derived the same way as for command buttons, from ShowText, Size
			// and Orientation.
			ribbonSplitButton.ButtonStyle = RibbonUtil.GetButtonStyle(isShowText, standard, orientation);
			Reader.MoveToElement();
			if (Reader.IsEmptyElement)
			{
				Reader.Skip();
				return ribbonSplitButton;
			}
			Reader.ReadStartElement();
			Reader.MoveToContent();
			while (Reader.NodeType != XmlNodeType.EndElement)
			{
				if (Reader.NodeType == XmlNodeType.Element)
				{
					if (!array[0] && (object)Reader.LocalName == id3_Revision)
					{
						if (CUIParser.currentFileVersion < PostRioFileVer)
						{
							ribbonSplitButton.SerializedRevision = Read3_Revision(isNullable: false, checkType: true);
							array[0] = true;
						}
						else
						{
							ribbonSplitButton.CompatibilityRevision = Read3_Revision(isNullable: false, checkType: true);
							array[0] = true;
						}
					}
					else if ((object)Reader.LocalName == id3_ModifiedRev)
					{
						ribbonSplitButton.SerializedRevision = Read3_Revision(isNullable: false, checkType: true);
					}
					else if (Reader.LocalName == "RibbonDropDownButton.PanelSource")
					{
						Reader.ReadStartElement();
						if (Reader.LocalName == "RibbonPanelSource")
						{
							Reader.ReadStartElement();
							// Only one RibbonRow is read from the panel source, and its items are
							// moved onto the split button instead of the row itself.
							RibbonRow ribbonRow = Read_LegacyRibbonRow("RibbonRow", isNullable: false, checkType: true, menugroup);
							if (ribbonRow != null)
							{
								foreach (RibbonItem item in ribbonRow.Items)
								{
									// Incompatible items from the row are dropped, and the ones
									// kept stay in their original order.
									if (item.IsCompatible)
									{
										ribbonSplitButton.Items.Add(item);
									}
								}
							}
							// This closes RibbonPanelSource; the next ReadEndElement closes the
							// PanelSource wrapper.
							Reader.ReadEndElement();
						}
						Reader.ReadEndElement();
					}
					else
					{
						UnknownNode(ribbonSplitButton);
					}
				}
				else
				{
					UnknownNode(ribbonSplitButton);
				}
				Reader.MoveToContent();
			}
			ReadEndElement();
			return ribbonSplitButton;
		}

		/// <summary>
		/// Reads a drop-down bound to a system variable into a RibbonDataBoundDropDown, and builds
		/// its Id from the variable name when one is given.
		/// </summary>
		private RibbonDataBoundDropDown Read_LegacySystemVariableDropDownButton(string name, bool isNullable, bool checkType, MenuGroup menugroup)
		{
			if (isNullable && ReadNull())
			{
				return null;
			}
			if (checkType)
			{
				XmlQualifiedName xsiType = GetXsiType();
				if (xsiType == null || (object)xsiType.Name == (object)name)
				{
					NullStatement();
				}
				else
				{
					throw CreateUnknownTypeException(xsiType);
				}
			}
			RibbonDataBoundDropDown ribbonDataBoundDropDown = new RibbonDataBoundDropDown();
			// Without a ListImageSize attribute the list image size, and so the input to the
			// button style, defaults to Large.
			RibbonImageSize listImageSize = RibbonImageSize.Large;
			bool isShowText = false;
			bool[] array = new bool[13];
			string text = "";
			Orientation orientation = Orientation.Horizontal;
			Revision revision = null;
			while (Reader.MoveToNextAttribute())
			{
				if (!array[1] && (object)Reader.LocalName == id71_UID && (object)Reader.NamespaceURI == id54_Item)
				{
					ribbonDataBoundDropDown.ElementID = Reader.Value;
					array[1] = true;
				}
				else if (!array[2] && (object)Reader.LocalName == id_Text && (object)Reader.NamespaceURI == id54_Item)
				{
					ribbonDataBoundDropDown.Text = Reader.Value;
					array[2] = true;
				}
				else if (!array[3] && (object)Reader.LocalName == id_ResourceImage_ImageResourceId && (object)Reader.NamespaceURI == id54_Item)
				{
					ribbonDataBoundDropDown.SmallImage = Reader.Value;
					array[3] = true;
				}
				else if (!array[4] && (object)Reader.LocalName == id_ResourceImage_LargeImageResourceId && (object)Reader.NamespaceURI == id54_Item)
				{
					ribbonDataBoundDropDown.LargeImage = Reader.Value;
					array[4] = true;
				}
				else if (!array[5] && (object)Reader.LocalName == id_ListStyle && (object)Reader.NamespaceURI == id54_Item)
				{
					// ListStyle is converted directly here, with no special handling of "Gallery"
					// as in the split button reader.
					ribbonDataBoundDropDown.ListStyle = Read_RibbonSplitButtonListStyle(Reader.Value);
					array[5] = true;
				}
				else if (!array[6] && (object)Reader.LocalName == id_ListImageSize && (object)Reader.NamespaceURI == id54_Item)
				{
					listImageSize = Read_RibbonImageSize(Reader.Value);
					array[6] = true;
				}
				else if (!array[7] && (object)Reader.LocalName == id_SystemVariableName && (object)Reader.NamespaceURI == id54_Item)
				{
					// The XAML null markup "{x:Null}" is treated the same as a missing name,
					// leaving text empty; the comparison is ordinal and exact.
					if (string.CompareOrdinal("{x:Null}", Reader.Value) != 0)
					{
						text = Reader.Value;
					}
					array[7] = true;
				}
				else if (!array[8] && (object)Reader.LocalName == id56_MajorVersion && (object)Reader.NamespaceURI == id54_Item)
				{
					if (revision == null)
					{
						revision = new Revision();
					}
					revision.SerializedMajorVersion = XmlConvert.ToInt32(Reader.Value);
					array[8] = true;
				}
				else if (!array[9] && (object)Reader.LocalName == id57_MinorVersion && (object)Reader.NamespaceURI == id54_Item)
				{
					if (revision == null)
					{
						revision = new Revision();
					}
					revision.SerializedMinorVersion = XmlConvert.ToInt32(Reader.Value);
					array[9] = true;
				}
				else if (!array[10] && (object)Reader.LocalName == id58_UserVersion && (object)Reader.NamespaceURI == id54_Item)
				{
					if (revision == null)
					{
						revision = new Revision();
					}
					revision.SerializedUserVersion = XmlConvert.ToInt32(Reader.Value);
					array[10] = true;
				}
				else if (!array[11] && (object)Reader.LocalName == id_ShowText && (object)Reader.NamespaceURI == id54_Item)
				{
					isShowText = XmlConvert.ToBoolean(Reader.Value.ToLower());
					array[11] = true;
				}
				else if (!array[12] && (object)Reader.LocalName == id89_Orientation && (object)Reader.NamespaceURI == id54_Item)
				{
					orientation = Read_ControlOrientation(Reader.Value);
					array[12] = true;
				}
				else if (!IsXmlnsAttribute(Reader.Name))
				{
					UnknownNode(null);
				}
			}
			// The list image size takes the place of the item size used by the other readers when
			// the button style is derived.
			ribbonDataBoundDropDown.ButtonStyle = RibbonUtil.GetButtonStyle(isShowText, listImageSize, orientation);
			if (!string.IsNullOrEmpty(text))
			{
				// With SystemVariableName="Name" the Id becomes "AcNameDataBoundDropDown"; a
				// missing or null name leaves the Id unset.
				ribbonDataBoundDropDown.Id = "Ac" + text + "DataBoundDropDown";
			}
			if (revision != null)
			{
				ribbonDataBoundDropDown.SerializedRevision = revision;
			}
			Reader.MoveToElement();
			if (Reader.IsEmptyElement)
			{
				Reader.Skip();
				return ribbonDataBoundDropDown;
			}
			Reader.ReadStartElement();
			Reader.MoveToContent();
			while (Reader.NodeType != XmlNodeType.EndElement)
			{
				if (Reader.NodeType == XmlNodeType.Element)
				{
					if (!array[0] && (object)Reader.LocalName == id3_Revision)
					{
						if (CUIParser.currentFileVersion < PostRioFileVer)
						{
							ribbonDataBoundDropDown.SerializedRevision = Read3_Revision(isNullable: false, checkType: true);
							array[0] = true;
						}
						else
						{
							ribbonDataBoundDropDown.CompatibilityRevision = Read3_Revision(isNullable: false, checkType: true);
							array[0] = true;
						}
					}
					else if ((object)Reader.LocalName == id3_ModifiedRev)
					{
						ribbonDataBoundDropDown.SerializedRevision = Read3_Revision(isNullable: false, checkType: true);
					}
					else
					{
						UnknownNode(ribbonDataBoundDropDown);
					}
				}
				else
				{
					UnknownNode(ribbonDataBoundDropDown);
				}
				Reader.MoveToContent();
			}
			ReadEndElement();
			return ribbonDataBoundDropDown;
		}

		/// <summary>
		/// Empty placeholder called when the type check passes; it has no effect on the reader or
		/// the result.
		/// </summary>
		private void NullStatement()
		{
		}
	}
}
