/*
 * Turns XML elements that describe ribbon panels, ribbon controls, separators, panel breaks,
 * buttons and quick access toolbar items into their object models, as part of the partial
 * XmlSerializationReader class. Each element reader follows one shape: an optional xsi:nil or
 * xsi:type check, then one pass over the attributes, then a loop over the child elements until the
 * end tag. Container readers hand each child element to a lower-level reader and keep only items
 * whose IsCompatible is true. Revision child elements go to SerializedRevision or
 * CompatibilityRevision depending on the shared CUIParser.currentFileVersion, which must be set
 * before any of these readers runs. Enum text is turned into values by small switch helpers that
 * fall back to a default.
 */
using System;
using System.Xml.Serialization;

namespace Autodesk.AutoCAD.Customization {
  internal partial class CuiSerializationReader : XmlSerializationReader
  {

        /// <summary>
        /// Reads a ribbon row panel element with the reader on its start tag, and returns with the
        /// reader just past its end tag. UID, ResizeStyle, ResizePriority and TopJustify come from
        /// attributes. Revision and ModifiedRev child elements set the revision fields, and each
        /// RibbonRow child is read through Read_RibbonRow with the same menugroup. A row whose
        /// IsCompatible is false is still read in full, so the XML stays in step, but it is not
        /// added to Items. When isNullable is true and the element carries xsi:nil="true", ReadNull
        /// consumes it and the method returns null.
        /// </summary>
        RibbonRowPanel Read_RibbonRowPanel(bool isNullable, bool checkType, MenuGroup menugroup)
        {
            if (isNullable && ReadNull())
            {
                return null;
            }

            if (checkType)
            {
                // Only the local name of xsi:type is compared, not its namespace. A missing
                // xsi:type or a matching name lets reading go on; NullStatement does nothing. Any
                // other name, such as xsi:type="RibbonButton" on this element, throws the
                // exception built by CreateUnknownTypeException.
                System.Xml.XmlQualifiedName xsiType = GetXsiType();
                if (xsiType == null || (object)xsiType.Name == (object)(id_RibbonRowPanel))
                {
                    NullStatement();
                }
                else
                {
                    throw CreateUnknownTypeException(xsiType);
                }
            }
            RibbonRowPanel ribbonRowPanel = new RibbonRowPanel();
            // One flag per field, so each field is taken at most once. Slot 0 is for the Revision
            // child element and slots 1 to 4 are for the four attributes. A second UID attribute
            // finds its flag already set, misses every branch and is reported through UnknownNode.
            bool[] array = new bool[5];
            while (Reader.MoveToNextAttribute())
            {
                // The names are compared by reference, not by string content. A match depends on
                // Reader.LocalName and the id fields being the same string instance, as they are
                // when both come from the reader's name table. A name held as a separate copy
                // would never match and would be treated as unknown.
                if (!array[1] && (object)Reader.LocalName == (object)(id71_UID) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    ribbonRowPanel.ElementID = Reader.Value;
                    array[1] = true;
                }
                else if (!array[2] && (object)Reader.LocalName == (object)(id_ResizeStyle) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    // An empty ResizeStyle attribute leaves whatever value the constructor gave
                    // the property, but its flag is still set, so a later ResizeStyle attribute on
                    // the same element cannot override it.
                    if (!string.IsNullOrEmpty(Reader.Value))
                    {
                        ribbonRowPanel.ResizeStyle = Read_RibbonRowPanelResizeStyle(Reader.Value);
                    }
                    array[2] = true;
                }
                else if (!array[3] && (object)Reader.LocalName == (object)(id_ResizePriority) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    if (!string.IsNullOrEmpty(Reader.Value))
                    {
                        // XmlConvert.ToInt32 parses xsd:int text. Text that is not an integer
                        // throws FormatException, and a value past Int32 range, such as
                        // 3000000000, throws OverflowException. Either exception stops the read of
                        // this panel.
                        ribbonRowPanel.ResizePriority = System.Xml.XmlConvert.ToInt32(Reader.Value);
                    }
                    array[3] = true;
                }
                else if (!array[4] && (object)Reader.LocalName == (object)(id_TopJustify) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    if (!string.IsNullOrEmpty(Reader.Value))
                    {
                        // XmlConvert.ToBoolean accepts only "true", "false", "1" and "0", with
                        // case mattering. Lowering first lets "True" or "TRUE" parse as true. Any
                        // other text, such as "yes", still throws FormatException.
                        ribbonRowPanel.TopJustify = System.Xml.XmlConvert.ToBoolean(Reader.Value.ToLower());
                    }
                    array[4] = true;
                }
                else if (!IsXmlnsAttribute(Reader.Name))
                {
                    UnknownNode(ribbonRowPanel);
                }
            }
            // The attribute loop leaves the reader on the last attribute. It has to be moved back
            // to the element before IsEmptyElement can be asked.
            Reader.MoveToElement();
            // A self-closing element has no content and no end tag. Skip consumes it and the
            // method returns with the attribute values only, since ReadStartElement and
            // ReadEndElement would expect a separate end tag.
            if (Reader.IsEmptyElement)
            {
                Reader.Skip();
                return ribbonRowPanel;
            }
            Reader.ReadStartElement();
            Reader.MoveToContent();
            // Each branch of this loop must consume the node it is on, either through a child
            // reader or through UnknownNode, or the loop would never advance. MoveToContent at the
            // bottom steps over whitespace and comments between children.
            while (Reader.NodeType != System.Xml.XmlNodeType.EndElement)
            {
                if (Reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    if (!array[0] && (object)Reader.LocalName == (object)(id3_Revision))
                    {
                        // For files below PostRioFileVer the Revision element is stored as
                        // SerializedRevision; for later files it is stored as
                        // CompatibilityRevision. Flag 0 is set in both branches, so a second
                        // Revision element misses this branch and matches nothing below it. It
                        // ends up in UnknownNode.
                        if (CUIParser.currentFileVersion < PostRioFileVer)
                        {
                            ribbonRowPanel.SerializedRevision = Read3_Revision(false, true);
                            array[0] = true;
                        }
                        else
                        {
                            ribbonRowPanel.CompatibilityRevision = Read3_Revision(false, true);
                            array[0] = true;
                        }
                    }
                    else if ((object)Reader.LocalName == (object)(id_RibbonRow))
                    {
                        // Read_RibbonRow gets the same menugroup. Rows are added in document
                        // order, so Items keeps the order of the XML, minus any rows that are not
                        // compatible.
                        RibbonRow ribbonRow = Read_RibbonRow(false, true, menugroup);
                        if (ribbonRow.IsCompatible)
                        {
                            ribbonRowPanel.Items.Add(ribbonRow);
                        }
                    }
                    else if ((object)Reader.LocalName == (object)(id3_ModifiedRev))
                    {
                        // ModifiedRev has no flag and always writes SerializedRevision, so the
                        // last one read wins. In a file below PostRioFileVer, the order
                        // <Revision/> then <ModifiedRev/> leaves ModifiedRev's value. The order
                        // <ModifiedRev/> then <Revision/> leaves Revision's value.
                        ribbonRowPanel.SerializedRevision = Read3_Revision(false, true);
                    }
                    else
                    {
                        // UnknownNode reports the element to the serializer's unknown-node events
                        // and consumes it, so parsing goes on with the next sibling.
                        UnknownNode(ribbonRowPanel);
                    }
                }
                else
                {
                    // Text or other non-element content between children is handled here, so a
                    // stray text node does not end the loop.
                    UnknownNode(ribbonRowPanel);
                }
                Reader.MoveToContent();
            }
            // This consumes the panel's end tag, leaving the reader on the node after it for the
            // caller.
            ReadEndElement();
            return ribbonRowPanel;
        }

        /// <summary>
        /// Reads a fold panel element in the same way as the row panel reader, but with three more
        /// size attributes. Child elements are not limited to a fixed set of names. Every child
        /// except ModifiedRev is offered to Read_RibbonItem by its local name, so the panel can
        /// hold any item type that reader knows. Incompatible items are read and then dropped, and
        /// the remaining items keep document order.
        /// </summary>
        RibbonFoldPanel Read_RibbonFoldPanel(bool isNullable, bool checkType, MenuGroup menugroup)
        {
            if (isNullable && ReadNull())
            {
                return null;
            }

            if (checkType)
            {
                System.Xml.XmlQualifiedName xsiType = GetXsiType();
                if (xsiType == null || (object)xsiType.Name == (object)(id_RibbonFoldPanel))
                {
                    NullStatement();
                }
                else
                {
                    throw CreateUnknownTypeException(xsiType);
                }
            }

            RibbonFoldPanel ribbonFoldPanel = new RibbonFoldPanel();
            // Slots 1 to 7 guard UID, ResizeStyle, ResizePriority, TopJustify, DefaultSize,
            // MaximumSize and MinimumSize. A repeat of any of them goes to UnknownNode.
            bool[] array = new bool[8];
            while (Reader.MoveToNextAttribute())
            {
                if (!array[1] && (object)Reader.LocalName == (object)(id71_UID) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    ribbonFoldPanel.ElementID = Reader.Value;
                    array[1] = true;
                }
                else if (!array[2] && (object)Reader.LocalName == (object)(id_ResizeStyle) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    if (!string.IsNullOrEmpty(Reader.Value))
                    {
                        ribbonFoldPanel.ResizeStyle = Read_RibbonFoldPanelResizeStyle(Reader.Value);
                    }
                    array[2] = true;
                }
                else if (!array[3] && (object)Reader.LocalName == (object)(id_ResizePriority) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    if (!string.IsNullOrEmpty(Reader.Value))
                    {
                        ribbonFoldPanel.ResizePriority = System.Xml.XmlConvert.ToInt32(Reader.Value);
                    }
                    array[3] = true;
                }
                else if (!array[4] && (object)Reader.LocalName == (object)(id_TopJustify) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    if (!string.IsNullOrEmpty(Reader.Value))
                    {
                        ribbonFoldPanel.TopJustify = System.Xml.XmlConvert.ToBoolean(Reader.Value.ToLower());
                    }
                    array[4] = true;
                }
                else if (!array[5] && (object)Reader.LocalName == (object)(id_DefaultSize) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    if (!string.IsNullOrEmpty(Reader.Value))
                    {
                        // DefaultSize, MaximumSize and MinimumSize all go through the same
                        // Read_RibbonFoldPanelItemSize parser. An empty value leaves the
                        // constructor's size in place, and an empty value still blocks a later
                        // attribute with the same name.
                        ribbonFoldPanel.DefaultSize = Read_RibbonFoldPanelItemSize(Reader.Value);
                    }
                    array[5] = true;
                }
                else if (!array[6] && (object)Reader.LocalName == (object)(id_MaximumSize) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    if (!string.IsNullOrEmpty(Reader.Value))
                    {
                        ribbonFoldPanel.MaximumSize = Read_RibbonFoldPanelItemSize(Reader.Value);
                    }
                    array[6] = true;
                }
                else if (!array[7] && (object)Reader.LocalName == (object)(id_MinimumSize) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    if (!string.IsNullOrEmpty(Reader.Value))
                    {
                        ribbonFoldPanel.MinimumSize = Read_RibbonFoldPanelItemSize(Reader.Value);
                    }
                    array[7] = true;
                }
                else if (!IsXmlnsAttribute(Reader.Name))
                {
                    UnknownNode(ribbonFoldPanel);
                }
            }
            Reader.MoveToElement();
            if (Reader.IsEmptyElement)
            {
                Reader.Skip();
                return ribbonFoldPanel;
            }
            Reader.ReadStartElement();
            Reader.MoveToContent();
            while (Reader.NodeType != System.Xml.XmlNodeType.EndElement)
            {
                if (Reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    // ModifiedRev is the only child name checked before dispatch. Without this
                    // check it would be passed to Read_RibbonItem. Repeats overwrite
                    // SerializedRevision, so the last one wins.
                    if ((object)Reader.LocalName == (object)(id3_ModifiedRev))
                    {
                        ribbonFoldPanel.SerializedRevision = Read3_Revision(false, true);
                    }
                    else
                    {
                        // Read_RibbonItem picks a reader from the element name and reads the
                        // element. A null result means the name was not recognised, and that
                        // element has to be consumed by UnknownNode below.
                        RibbonItem ribbonItem = Read_RibbonItem(Reader.LocalName, false, true, menugroup);
                        if (ribbonItem != null)
                        {
                            // An item that was read but is not compatible is dropped here. Its XML
                            // has already been consumed, so the loop stays aligned.
                            if (ribbonItem.IsCompatible)
                            {
                                ribbonFoldPanel.Items.Add(ribbonItem);
                            }
                        }
                        else
                        {
                            // Without this call an unrecognised child would stay under the reader
                            // and the loop would spin on it.
                            UnknownNode(ribbonFoldPanel);
                        }

                    }
                }
                else
                {
                    UnknownNode(ribbonFoldPanel);
                }
                Reader.MoveToContent();
            }
            ReadEndElement();
            return ribbonFoldPanel;
        }

        /// <summary>
        /// Maps DisplayMode attribute text to GalleryDisplayMode by exact, case-sensitive match.
        /// Null, empty or any other text, for example "combobox" in lower case, yields Window, the
        /// same as an explicit "Window".
        /// </summary>
        GalleryDisplayMode Read_RibbonGalleryDisplayMode(string s)
        {
            string text = s;
            if (text != null)
            {
                switch (text)
                {
                    case "Window":
                        return GalleryDisplayMode.Window;
                    case "ComboBox":
                        return GalleryDisplayMode.ComboBox;
                    case "LargeButton":
                        return GalleryDisplayMode.LargeButton;
                    case "StandardButton":
                        return GalleryDisplayMode.StandardButton;
                }
            }
            return GalleryDisplayMode.Window;
        }

        /// <summary>
        /// Reads a ribbon gallery control element and returns it as a RibbonControl. UID, Id, Text,
        /// SmallImage, LargeImage, KeyTip, DisplayMode, MinWidth and MaxWidth come from attributes.
        /// Revision and ModifiedRev are the only child elements it takes; any other child is
        /// reported and skipped. Slot 0 of the flag array guards the Revision element and slots 1
        /// to 9 guard the attributes in the order they are tested.
        /// </summary>
        RibbonControl Read_RibbonGalleryControl(bool isNullable, bool checkType, MenuGroup menugroup)
        {
            if (isNullable && ReadNull())
            {
                return null;
            }

            if (checkType)
            {
                System.Xml.XmlQualifiedName xsiType = GetXsiType();
                if (xsiType == null || (object)xsiType.Name == (object)(id_RibbonGalleryControl))
                {
                    NullStatement();
                }
                else
                {
                    throw CreateUnknownTypeException(xsiType);
                }
            }
            RibbonGalleryControl ribbonGalleryControl = new RibbonGalleryControl();
            bool[] array = new bool[10];
            while (Reader.MoveToNextAttribute())
            {
                if (!array[1] && (object)Reader.LocalName == (object)(id71_UID) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    ribbonGalleryControl.ElementID = Reader.Value;
                    array[1] = true;
                }
                else if (!array[2] && (object)Reader.LocalName == (object)(id_Id) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    // Id, SmallImage, LargeImage and KeyTip are stored as given, with no parsing,
                    // so an empty attribute sets an empty string. Text is different and skips
                    // empty values.
                    ribbonGalleryControl.Id = Reader.Value;
                    array[2] = true;
                }
                else if (!array[3] && (object)Reader.LocalName == (object)(id_Text) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    if (!string.IsNullOrEmpty(Reader.Value))
                    {
                        // An empty Text attribute keeps the control's default text instead of
                        // replacing it with an empty string.
                        ribbonGalleryControl.Text = Reader.Value;
                    }
                    array[3] = true;
                }
                else if (!array[4] && (object)Reader.LocalName == (object)(id108_SmallImage) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    ribbonGalleryControl.SmallImage = Reader.Value;
                    array[4] = true;
                }
                else if (!array[5] && (object)Reader.LocalName == (object)(id109_LargeImage) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    ribbonGalleryControl.LargeImage = Reader.Value;
                    array[5] = true;
                }
                else if (!array[6] && (object)Reader.LocalName == (object)(id_KeyTip) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    ribbonGalleryControl.KeyTip = Reader.Value;
                    array[6] = true;
                }
                else if (!array[7] && (object)Reader.LocalName == (object)(id_DisplayMode) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    // DisplayMode has no empty check. An empty value goes to the helper, which
                    // maps it to Window.
                    ribbonGalleryControl.DisplayMode = Read_RibbonGalleryDisplayMode(Reader.Value);
                    array[7] = true;
                }
                else if (!array[8] && (object)Reader.LocalName == (object)(id_MinWidth) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    ribbonGalleryControl.MinWidth = System.Xml.XmlConvert.ToDouble(Reader.Value);
                    array[8] = true;
                }
                else if (!array[9] && (object)Reader.LocalName == (object)(id_MaxWidth) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    ribbonGalleryControl.MaxWidth = System.Xml.XmlConvert.ToDouble(Reader.Value);
                    array[9] = true;
                }
                else if (!IsXmlnsAttribute(Reader.Name))
                {
                    UnknownNode(ribbonGalleryControl);
                }
            }
            Reader.MoveToElement();
            if (Reader.IsEmptyElement)
            {
                Reader.Skip();
                return ribbonGalleryControl;
            }
            Reader.ReadStartElement();
            Reader.MoveToContent();
            while (Reader.NodeType != System.Xml.XmlNodeType.EndElement)
            {
                if (Reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    // This follows the same version rule as the row panel. Before PostRioFileVer
                    // the element fills SerializedRevision; otherwise it fills
                    // CompatibilityRevision. A later ModifiedRev child can still replace
                    // SerializedRevision.
                    if (!array[0] && (object)Reader.LocalName == (object)(id3_Revision))
                    {
                        if (CUIParser.currentFileVersion < PostRioFileVer)
                        {
                            ribbonGalleryControl.SerializedRevision = Read3_Revision(false, true);
                            array[0] = true;
                        }
                        else
                        {
                            ribbonGalleryControl.CompatibilityRevision = Read3_Revision(false, true);
                            array[0] = true;
                        }
                    }
                    else if ((object)Reader.LocalName == (object)(id3_ModifiedRev))
                    {
                        ribbonGalleryControl.SerializedRevision = Read3_Revision(false, true);
                    }
                    else
                    {
                        UnknownNode(ribbonGalleryControl);
                    }
                }
                else
                {
                    UnknownNode(ribbonGalleryControl);
                }
                Reader.MoveToContent();
            }
            ReadEndElement();
            return ribbonGalleryControl;
        }

        /// <summary>
        /// Reads a quick access toolbar standard item, with only UID and Id as attributes and the
        /// Revision and ModifiedRev elements as children. Its attribute loop has no fallback
        /// branch. Any other attribute, or a repeated UID or Id, is passed over without a call to
        /// UnknownNode.
        /// </summary>
        QuickAccessToolbarStandardItem Read_QuickAccessToolbarStandardItem(bool isNullable, bool checkType, MenuGroup menugroup)
        {
            if (isNullable && ReadNull())
            {
                return null;
            }

            if (checkType)
            {
                System.Xml.XmlQualifiedName xsiType = GetXsiType();
                if (xsiType == null || (object)xsiType.Name == (object)(id_QuickAccessToolbarStandardItem))
                {
                    NullStatement();
                }
                else
                {
                    throw CreateUnknownTypeException(xsiType);
                }
            }
            QuickAccessToolbarStandardItem quickAccessToolbarStandardItem = new QuickAccessToolbarStandardItem();
            bool[] array = new bool[3];
            // Because nothing reports attributes outside UID and Id, an extra attribute here
            // raises no unknown-attribute event, unlike the other readers in this class.
            while (Reader.MoveToNextAttribute())
            {
                if (!array[1] && (object)Reader.LocalName == (object)(id71_UID) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    quickAccessToolbarStandardItem.ElementID = Reader.Value;
                    array[1] = true;
                }
                else if (!array[2] && (object)Reader.LocalName == (object)(id_Id) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    quickAccessToolbarStandardItem.Id = Reader.Value;
                    array[2] = true;
                }
            }
            Reader.MoveToElement();
            if (Reader.IsEmptyElement)
            {
                Reader.Skip();
                return quickAccessToolbarStandardItem;
            }
            Reader.ReadStartElement();
            Reader.MoveToContent();
            while (Reader.NodeType != System.Xml.XmlNodeType.EndElement)
            {
                if (Reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    // Flag 0 makes only the first Revision element count. Which revision property
                    // it fills depends on the shared file version.
                    if (!array[0] && (object)Reader.LocalName == (object)(id3_Revision))
                    {
                        if (CUIParser.currentFileVersion < PostRioFileVer)
                        {
                            quickAccessToolbarStandardItem.SerializedRevision = Read3_Revision(false, true);
                            array[0] = true;
                        }
                        else
                        {
                            quickAccessToolbarStandardItem.CompatibilityRevision = Read3_Revision(false, true);
                            array[0] = true;
                        }
                    }
                    else if ((object)Reader.LocalName == (object)(id3_ModifiedRev))
                    {
                        quickAccessToolbarStandardItem.SerializedRevision = Read3_Revision(false, true);
                    }
                    else
                    {
                        UnknownNode(quickAccessToolbarStandardItem);
                    }
                }
                else
                {
                    UnknownNode(quickAccessToolbarStandardItem);
                }
                Reader.MoveToContent();
            }
            ReadEndElement();
            return quickAccessToolbarStandardItem;
        }

        /// <summary>
        /// Reads the plain ribbon control base element, with only UID and Id as attributes. Like
        /// the toolbar item reader, it has no fallback for other attributes, so they are passed
        /// over without being reported. Its child handling is the same Revision and ModifiedRev
        /// pattern used across this class.
        /// </summary>
        RibbonControlBase Read_RibbonControlBase(bool isNullable, bool checkType, MenuGroup menugroup)
        {
            if (isNullable && ReadNull()) { return null; }

            if (checkType)
            {
                System.Xml.XmlQualifiedName xsiType = GetXsiType();
                if (xsiType == null || (object)xsiType.Name == (object)(id_RibbonControlBase))
                {
                    NullStatement();
                }
                else
                {
                    throw CreateUnknownTypeException(xsiType);
                }
            }
            RibbonControlBase ribbonControlBase = new RibbonControlBase();
            bool[] array = new bool[3];
            while (Reader.MoveToNextAttribute())
            {
                if (!array[1] && (object)Reader.LocalName == (object)(id71_UID) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    ribbonControlBase.ElementID = Reader.Value;
                    array[1] = true;
                }
                else if (!array[2] && (object)Reader.LocalName == (object)(id_Id) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    ribbonControlBase.Id = Reader.Value;
                    array[2] = true;
                }
            }
            Reader.MoveToElement();
            if (Reader.IsEmptyElement)
            {
                Reader.Skip();
                return ribbonControlBase;
            }
            Reader.ReadStartElement();
            Reader.MoveToContent();
            while (Reader.NodeType != System.Xml.XmlNodeType.EndElement)
            {
                if (Reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    if (!array[0] && (object)Reader.LocalName == (object)(id3_Revision))
                    {
                        // The result depends on CUIParser.currentFileVersion at the moment this
                        // element is read. Reading the same XML under a different version puts the
                        // value in the other revision property.
                        if (CUIParser.currentFileVersion < PostRioFileVer)
                        {
                            ribbonControlBase.SerializedRevision = Read3_Revision(false, true);
                            array[0] = true;
                        }
                        else
                        {
                            ribbonControlBase.CompatibilityRevision = Read3_Revision(false, true);
                            array[0] = true;
                        }
                    }
                    else if ((object)Reader.LocalName == (object)(id3_ModifiedRev))
                    {
                        ribbonControlBase.SerializedRevision = Read3_Revision(false, true);
                    }
                    else
                    {
                        UnknownNode(ribbonControlBase);
                    }
                }
                else
                {
                    UnknownNode(ribbonControlBase);
                }
                Reader.MoveToContent();
            }
            ReadEndElement();
            return ribbonControlBase;
        }

        /// <summary>
        /// Reads a general ribbon control element. Its attributes are those of the gallery control
        /// except DisplayMode, which leaves the flag array one slot shorter at nine. Child elements
        /// are limited to Revision and ModifiedRev, and anything else goes to UnknownNode.
        /// </summary>
        RibbonControl Read_RibbonControl(bool isNullable, bool checkType, MenuGroup menugroup)
        {
            if (isNullable && ReadNull()) { return null; }

            if (checkType)
            {
                System.Xml.XmlQualifiedName xsiType = GetXsiType();
                if (xsiType == null || (object)xsiType.Name == (object)(id_RibbonControl))
                {
                    NullStatement();
                }
                else
                {
                    throw CreateUnknownTypeException(xsiType);
                }
            }
            RibbonControl ribbonControl = new RibbonControl();
            bool[] array = new bool[9];
            while (Reader.MoveToNextAttribute())
            {
                if (!array[1] && (object)Reader.LocalName == (object)(id71_UID) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    ribbonControl.ElementID = Reader.Value;
                    array[1] = true;
                }
                else if (!array[2] && (object)Reader.LocalName == (object)(id_Id) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    ribbonControl.Id = Reader.Value;
                    array[2] = true;
                }
                else if (!array[3] && (object)Reader.LocalName == (object)(id_Text) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    // Only a non-empty Text overrides the default, but the flag is set either way,
                    // so an empty Text attribute still blocks a later one.
                    if (!string.IsNullOrEmpty(Reader.Value))
                    {
                        ribbonControl.Text = Reader.Value;
                    }
                    array[3] = true;
                }
                else if (!array[4] && (object)Reader.LocalName == (object)(id108_SmallImage) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    ribbonControl.SmallImage = Reader.Value;
                    array[4] = true;
                }
                else if (!array[5] && (object)Reader.LocalName == (object)(id109_LargeImage) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    ribbonControl.LargeImage = Reader.Value;
                    array[5] = true;
                }
                else if (!array[6] && (object)Reader.LocalName == (object)(id_KeyTip) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    ribbonControl.KeyTip = Reader.Value;
                    array[6] = true;
                }
                else if (!array[7] && (object)Reader.LocalName == (object)(id_MinWidth) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    // MinWidth and MaxWidth each need valid xsd:double text. An empty or malformed
                    // value throws FormatException out of this reader. Nothing here checks that
                    // MinWidth is not larger than MaxWidth.
                    ribbonControl.MinWidth = System.Xml.XmlConvert.ToDouble(Reader.Value);
                    array[7] = true;
                }
                else if (!array[8] && (object)Reader.LocalName == (object)(id_MaxWidth) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    ribbonControl.MaxWidth = System.Xml.XmlConvert.ToDouble(Reader.Value);
                    array[8] = true;
                }
                else if (!IsXmlnsAttribute(Reader.Name))
                {
                    UnknownNode(ribbonControl);
                }
            }
            Reader.MoveToElement();
            if (Reader.IsEmptyElement)
            {
                Reader.Skip();
                return ribbonControl;
            }
            Reader.ReadStartElement();
            Reader.MoveToContent();
            while (Reader.NodeType != System.Xml.XmlNodeType.EndElement)
            {
                if (Reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    if (!array[0] && (object)Reader.LocalName == (object)(id3_Revision))
                    {
                        if (CUIParser.currentFileVersion < PostRioFileVer)
                        {
                            ribbonControl.SerializedRevision = Read3_Revision(false, true);
                            array[0] = true;
                        }
                        else
                        {
                            ribbonControl.CompatibilityRevision = Read3_Revision(false, true);
                            array[0] = true;
                        }
                    }
                    else if ((object)Reader.LocalName == (object)(id3_ModifiedRev))
                    {
                        ribbonControl.SerializedRevision = Read3_Revision(false, true);
                    }
                    else
                    {
                        UnknownNode(ribbonControl);
                    }
                }
                else
                {
                    UnknownNode(ribbonControl);
                }
                Reader.MoveToContent();
            }
            ReadEndElement();
            return ribbonControl;
        }

        /// <summary>
        /// Maps SeparatorStyle text to RibbonSeparatorStyle by exact match. "Line" and "Spacer" map
        /// directly; null or any other text, such as "spacer" in lower case, falls back to Line.
        /// </summary>
        RibbonSeparatorStyle Read_RibbonSeparatorStyle(string s)
        {
            string text = s;
            if (text != null)
            {
                switch (text)
                {
                    case "Line":
                        return RibbonSeparatorStyle.Line;
                    case "Spacer":
                        return RibbonSeparatorStyle.Spacer;
                }
            }
            return RibbonSeparatorStyle.Line;
        }

        /// <summary>
        /// Reads a ribbon separator element with UID, Id and SeparatorStyle attributes and the
        /// usual Revision and ModifiedRev children. Unlike the toolbar item and control base
        /// readers, other attributes are reported through UnknownNode.
        /// </summary>
        RibbonSeparator Read_RibbonSeparator(bool isNullable, bool checkType, MenuGroup menugroup)
        {
            if (isNullable && ReadNull()) { return null; }

            if (checkType)
            {
                System.Xml.XmlQualifiedName xsiType = GetXsiType();
                if (xsiType == null || (object)xsiType.Name == (object)(id_RibbonSeparator))
                {
                    NullStatement();
                }
                else
                {
                    throw CreateUnknownTypeException(xsiType);
                }
            }
            RibbonSeparator ribbonSeparator = new RibbonSeparator();
            bool[] array = new bool[4];
            while (Reader.MoveToNextAttribute())
            {
                if (!array[1] && (object)Reader.LocalName == (object)(id71_UID) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    ribbonSeparator.ElementID = Reader.Value;
                    array[1] = true;
                }
                else if (!array[2] && (object)Reader.LocalName == (object)(id_Id) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    ribbonSeparator.Id = Reader.Value;
                    array[2] = true;
                }
                else if (!array[3] && (object)Reader.LocalName == (object)(id_SeparatorStyle) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    // An empty or unknown SeparatorStyle becomes Line through the helper, so this
                    // attribute never throws.
                    ribbonSeparator.SeparatorStyle = Read_RibbonSeparatorStyle(Reader.Value);
                    array[3] = true;
                }
                else if (!IsXmlnsAttribute(Reader.Name))
                {
                    UnknownNode(ribbonSeparator);
                }
            }
            Reader.MoveToElement();
            if (Reader.IsEmptyElement)
            {
                Reader.Skip();
                return ribbonSeparator;
            }
            Reader.ReadStartElement();
            Reader.MoveToContent();
            while (Reader.NodeType != System.Xml.XmlNodeType.EndElement)
            {
                if (Reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    if (!array[0] && (object)Reader.LocalName == (object)(id3_Revision))
                    {
                        if (CUIParser.currentFileVersion < PostRioFileVer)
                        {
                            ribbonSeparator.SerializedRevision = Read3_Revision(false, true);
                            array[0] = true;
                        }
                        else
                        {
                            ribbonSeparator.CompatibilityRevision = Read3_Revision(false, true);
                            array[0] = true;
                        }
                    }
                    else if ((object)Reader.LocalName == (object)(id3_ModifiedRev))
                    {
                        ribbonSeparator.SerializedRevision = Read3_Revision(false, true);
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
        /// Reads a ribbon panel break element. Its only attributes are UID and Id, and its only
        /// children are the Revision and ModifiedRev elements. The flag array has four slots, but
        /// this method sets only slots 0 to 2.
        /// </summary>
        RibbonPanelBreak Read_RibbonPanelBreak(bool isNullable, bool checkType, MenuGroup menugroup)
        {
            if (isNullable && ReadNull()) { return null; }

            if (checkType)
            {
                System.Xml.XmlQualifiedName xsiType = GetXsiType();
                if (xsiType == null || (object)xsiType.Name == (object)(id_RibbonPanelBreak))
                {
                    NullStatement();
                }
                else
                {
                    throw CreateUnknownTypeException(xsiType);
                }
            }
            RibbonPanelBreak ribbonPanelBreak = new RibbonPanelBreak();
            bool[] array = new bool[4];
            while (Reader.MoveToNextAttribute())
            {
                if (!array[1] && (object)Reader.LocalName == (object)(id71_UID) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    ribbonPanelBreak.ElementID = Reader.Value;
                    array[1] = true;
                }
                else if (!array[2] && (object)Reader.LocalName == (object)(id_Id) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    ribbonPanelBreak.Id = Reader.Value;
                    array[2] = true;
                }
                else if (!IsXmlnsAttribute(Reader.Name))
                {
                    UnknownNode(ribbonPanelBreak);
                }
            }
            Reader.MoveToElement();
            if (Reader.IsEmptyElement)
            {
                Reader.Skip();
                return ribbonPanelBreak;
            }
            Reader.ReadStartElement();
            Reader.MoveToContent();
            while (Reader.NodeType != System.Xml.XmlNodeType.EndElement)
            {
                if (Reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    // The first Revision element goes to SerializedRevision or
                    // CompatibilityRevision according to the file version. A later one is reported
                    // as unknown.
                    if (!array[0] && (object)Reader.LocalName == (object)(id3_Revision))
                    {
                        if (CUIParser.currentFileVersion < PostRioFileVer)
                        {
                            ribbonPanelBreak.SerializedRevision = Read3_Revision(false, true);
                            array[0] = true;
                        }
                        else
                        {
                            ribbonPanelBreak.CompatibilityRevision = Read3_Revision(false, true);
                            array[0] = true;
                        }
                    }
                    else if ((object)Reader.LocalName == (object)(id3_ModifiedRev))
                    {
                        ribbonPanelBreak.SerializedRevision = Read3_Revision(false, true);
                    }
                    else
                    {
                        UnknownNode(ribbonPanelBreak);
                    }
                }
                else
                {
                    UnknownNode(ribbonPanelBreak);
                }
                Reader.MoveToContent();
            }
            ReadEndElement();
            return ribbonPanelBreak;
        }

        /// <summary>
        /// Reads a ribbon command button. Its attributes are UID, Id, Text, MenuMacroID,
        /// ButtonStyle and KeyTip. Its child elements are Revision, ModifiedRev, GroupName and
        /// TooltipTitle. GroupName and TooltipTitle are read as translatable strings through
        /// Read11_XlateString. They have no flags, so each repeat replaces the earlier value.
        /// </summary>
        RibbonCommandButton Read_RibbonCommandButton(bool isNullable, bool checkType, MenuGroup menugroup)
        {
            if (isNullable && ReadNull())
            {
                return null;
            }

            if (checkType)
            {
                System.Xml.XmlQualifiedName xsiType = GetXsiType();
                if (xsiType == null || (object)xsiType.Name == (object)(id_RibbonCommandButton))
                {
                    NullStatement();
                }
                else
                {
                    throw CreateUnknownTypeException(xsiType);
                }
            }
            RibbonCommandButton ribbonCommandButton = new RibbonCommandButton();
            bool[] array = new bool[12];
            while (Reader.MoveToNextAttribute())
            {
                if (!array[1] && (object)Reader.LocalName == (object)(id71_UID) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    ribbonCommandButton.ElementID = Reader.Value;
                    array[1] = true;
                }
                else if (!array[2] && (object)Reader.LocalName == (object)(id_Id) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    ribbonCommandButton.Id = Reader.Value;
                    array[2] = true;
                }
                else if (!array[3] && (object)Reader.LocalName == (object)(id_Text) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    if (!string.IsNullOrEmpty(Reader.Value))
                    {
                        ribbonCommandButton.Text = Reader.Value;
                    }
                    array[3] = true;
                }
                else if (!array[4] && (object)Reader.LocalName == (object)(id119_MenuMacroID) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    // The MenuMacroID attribute fills the MacroID property. It is stored as text,
                    // with no lookup against menugroup in this method.
                    ribbonCommandButton.MacroID = Reader.Value;
                    array[4] = true;
                }
                else if (!array[5] && (object)Reader.LocalName == (object)(id_ButtonStyle) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    // ButtonStyle text goes through Read_RibbonButtonStyle with no empty check, so
                    // an empty value gets whatever that helper returns for empty text.
                    ribbonCommandButton.ButtonStyle = Read_RibbonButtonStyle(Reader.Value);
                    array[5] = true;
                }
                else if (!array[6] && (object)Reader.LocalName == (object)(id_KeyTip) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    ribbonCommandButton.KeyTip = Reader.Value;
                    array[6] = true;
                }
                else if (!IsXmlnsAttribute(Reader.Name))
                {
                    UnknownNode(ribbonCommandButton);
                }
            }
            Reader.MoveToElement();
            if (Reader.IsEmptyElement)
            {
                Reader.Skip();
                return ribbonCommandButton;
            }
            Reader.ReadStartElement();
            Reader.MoveToContent();
            while (Reader.NodeType != System.Xml.XmlNodeType.EndElement)
            {
                if (Reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    if (!array[0] && (object)Reader.LocalName == (object)(id3_Revision))
                    {
                        if (CUIParser.currentFileVersion < PostRioFileVer)
                        {
                            ribbonCommandButton.SerializedRevision = Read3_Revision(false, true);
                            array[0] = true;
                        }
                        else
                        {
                            ribbonCommandButton.CompatibilityRevision = Read3_Revision(false, true);
                            array[0] = true;
                        }
                    }
                    else if ((object)Reader.LocalName == (object)(id3_ModifiedRev))
                    {
                        ribbonCommandButton.SerializedRevision = Read3_Revision(false, true);
                    }
                    else if ((object)Reader.LocalName == (object)(id_GroupName))
                    {
                        // Read11_XlateString is called with both flags false, so this element is
                        // not tested for xsi:nil or xsi:type. Its result goes into
                        // SerializedGroupName.
                        ribbonCommandButton.SerializedGroupName = Read11_XlateString(false, false);
                    }
                    else if ((object)Reader.LocalName == (object)(id_TooltipTitle))
                    {
                        // Same call as GroupName. The tooltip title goes into
                        // SerializedTooltipTitle, and a second TooltipTitle element replaces the
                        // first.
                        ribbonCommandButton.SerializedTooltipTitle = Read11_XlateString(false, false);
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
        /// Reads a ribbon button, a smaller form of the command button reader. Its attributes are
        /// UID, Id, Text, ButtonStyle and KeyTip, with no MenuMacroID. Its child elements are
        /// Revision, ModifiedRev and GroupName, with no TooltipTitle, so a TooltipTitle child here
        /// falls through to UnknownNode.
        /// </summary>
        RibbonButton Read_RibbonButton(bool isNullable, bool checkType, MenuGroup menugroup)
        {
            if (isNullable && ReadNull())
            {
                return null;
            }

            if (checkType)
            {
                System.Xml.XmlQualifiedName xsiType = GetXsiType();
                if (xsiType == null || (object)xsiType.Name == (object)(id_RibbonButton))
                {
                    NullStatement();
                }
                else
                {
                    throw CreateUnknownTypeException(xsiType);
                }
            }
            RibbonButton ribbonButton = new RibbonButton();
            bool[] array = new bool[6];
            while (Reader.MoveToNextAttribute())
            {
                if (!array[1] && (object)Reader.LocalName == (object)(id71_UID) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    ribbonButton.ElementID = Reader.Value;
                    array[1] = true;
                }
                else if (!array[2] && (object)Reader.LocalName == (object)(id_Id) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    ribbonButton.Id = Reader.Value;
                    array[2] = true;
                }
                else if (!array[3] && (object)Reader.LocalName == (object)(id_Text) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    if (!string.IsNullOrEmpty(Reader.Value))
                    {
                        ribbonButton.Text = Reader.Value;
                    }
                    array[3] = true;
                }
                else if (!array[4] && (object)Reader.LocalName == (object)(id_ButtonStyle) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    // This shares Read_RibbonButtonStyle with the command button reader, so both
                    // element types accept the same ButtonStyle text.
                    ribbonButton.ButtonStyle = Read_RibbonButtonStyle(Reader.Value);
                    array[4] = true;
                }
                else if (!array[5] && (object)Reader.LocalName == (object)(id_KeyTip) && (object)Reader.NamespaceURI == (object)(id54_Item))
                {
                    ribbonButton.KeyTip = Reader.Value;
                    array[5] = true;
                }
                else if (!IsXmlnsAttribute(Reader.Name))
                {
                    UnknownNode(ribbonButton);
                }
            }
            Reader.MoveToElement();
            if (Reader.IsEmptyElement)
            {
                Reader.Skip();
                return ribbonButton;
            }
            Reader.ReadStartElement();
            Reader.MoveToContent();
            while (Reader.NodeType != System.Xml.XmlNodeType.EndElement)
            {
                if (Reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    if (!array[0] && (object)Reader.LocalName == (object)(id3_Revision))
                    {
                        if (CUIParser.currentFileVersion < PostRioFileVer)
                        {
                            ribbonButton.SerializedRevision = Read3_Revision(false, true);
                            array[0] = true;
                        }
                        else
                        {
                            ribbonButton.CompatibilityRevision = Read3_Revision(false, true);
                            array[0] = true;
                        }
                    }
                    else if ((object)Reader.LocalName == (object)(id3_ModifiedRev))
                    {
                        ribbonButton.SerializedRevision = Read3_Revision(false, true);
                    }
                    else if ((object)Reader.LocalName == (object)(id_GroupName))
                    {
                        // GroupName is the only translatable child this element takes. With no
                        // flag, the last GroupName element read sets SerializedGroupName.
                        ribbonButton.SerializedGroupName = Read11_XlateString(false, false);
                    }
                    else
                    {
                        UnknownNode(ribbonButton);
                    }
                }
                else
                {
                    UnknownNode(ribbonButton);
                }
                Reader.MoveToContent();
            }
            ReadEndElement();
            return ribbonButton;
        }
  }
}
