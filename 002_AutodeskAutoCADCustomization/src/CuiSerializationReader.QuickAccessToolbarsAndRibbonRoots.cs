/*
 * Reads the quick access toolbar and ribbon parts of a customization XML document into the object
 * model, as one part of an XmlSerializationReader subclass. Each element reader has the same
 * shape: an optional xsi:nil check, an optional xsi:type check, an attribute pass guarded by
 * paramsRead flags, a shortcut for self-closing elements, a loop over child nodes up to the
 * EndElement, and ReadEndElement. Root readers fill collections on objects the caller passes in (a
 * MenuGroup, a Workspace or a RibbonRoot), and each child object is kept only if its IsCompatible
 * is true. How a Revision element is stored depends on the shared CUIParser.currentFileVersion. Of
 * the string-to-enum converters, some fall back to a default value and the rest throw.
 */
using System;
using System.Xml;
using System.Xml.Serialization;
using System.Security;
namespace Autodesk.AutoCAD.Customization {
    internal partial class CuiSerializationReader : System.Xml.Serialization.XmlSerializationReader {

        /// <summary>
        /// Reads one QuickAccessToolbar element: the UID attribute, then the revision, aliases,
        /// name, description and the ribbon items it holds. Returns null only when isNullable is
        /// set and the element is marked xsi:nil. A mismatched xsi:type throws.
        /// </summary>
        private QuickAccessToolbar Read_QATToolbar(bool isNullable, bool checkType, MenuGroup menugroup) {
            // Read_QuickAccessToolbarRoot calls this with isNullable false, so an xsi:nil toolbar
            // inside the root is not treated as null and is read as an ordinary element. When
            // ReadNull does succeed, it consumes the nil element before the method returns.
            if (isNullable && ReadNull()) return null;
            if (checkType) {
                // GetXsiType returns null when there is no xsi:type attribute, so an untyped
                // element passes. The name is compared by reference, through the object casts,
                // against the atomized id_QuickAccessToolbar string.
                System.Xml.XmlQualifiedName xsiType = GetXsiType();
                if (((xsiType != null) 
                            && ((object)xsiType.Name != (object)(id_QuickAccessToolbar)))) {
                    throw CreateUnknownTypeException(xsiType);
                }
            }
            QuickAccessToolbar qatToolbar;
            // The toolbar is created before the attributes are read so that UnknownNode has an
            // object to report unexpected attributes against.
            qatToolbar = new QuickAccessToolbar();
            // The collection is fetched once and items are added to it directly, so the toolbar's
            // own RibbonItems is filled in place.
            RibbonItemCollection ribbonItemCollection = qatToolbar.RibbonItems;
            // Slots are 0 for UID, 1 for ModifiedRev, 2 for Name and 3 for Description; each flag
            // is set the first time its item is read.
            Boolean[] paramsRead = new Boolean[4];
            while (Reader.MoveToNextAttribute()) {
                // The UID attribute is matched only in the id54_Item namespace, so a UID attribute
                // carrying another namespace falls through to UnknownNode. The paramsRead flags
                // keep the first occurrence of each attribute; a repeated one is reported as
                // unknown rather than overwriting the value.
                if (!paramsRead[0] && ((object)Reader.LocalName == (object)(id71_UID)) && ((object)Reader.NamespaceURI == (object)(id54_Item))) {
                    // The attribute text is stored as ElementID unchanged, with no trimming or
                    // validation.
                    qatToolbar.ElementID = Reader.Value;
                    paramsRead[0] = true;
                }
                else if (!IsXmlnsAttribute(Reader.Name)) {
                    // Namespace declarations are skipped silently. Any other attribute, including
                    // a second UID or a UID in another namespace, goes to UnknownNode with the
                    // toolbar as context.
                    UnknownNode(qatToolbar);
                }
            }
            // Attribute iteration leaves the reader on the last attribute, so it must return to
            // the element before IsEmptyElement or ReadStartElement can be used.
            Reader.MoveToElement();
            // A self-closing element has no children and no end tag; Skip consumes it, and calling
            // ReadStartElement followed by ReadEndElement here would fail.
            if (Reader.IsEmptyElement) {
                // The toolbar returned here carries at most its ElementID; it has no name,
                // revision, aliases or items.
                Reader.Skip();
                return qatToolbar;
            }
            // ReadStartElement moves past the start tag, and MoveToContent skips whitespace,
            // comments and processing instructions, so the loop test first sees either a child
            // Element or the EndElement.
            Reader.ReadStartElement();
            Reader.MoveToContent();
            // Each branch must consume its element, either through a Read call or through
            // UnknownNode, and MoveToContent at the bottom skips whitespace and comments. Without
            // that, this loop would never reach the EndElement.
            while ((Reader.NodeType != System.Xml.XmlNodeType.EndElement)) {
                if ((Reader.NodeType == System.Xml.XmlNodeType.Element)) {
                    if (!paramsRead[1] && ((object)Reader.LocalName == (object)(id3_ModifiedRev))) {
                        // Only the first ModifiedRev is read as a revision; a repeated one fails
                        // the flag test and ends up in UnknownNode.
                        qatToolbar.SerializedRevision = Read3_Revision(false, true);
                        paramsRead[1] = true;
                    }
                    else if (((object)Reader.LocalName == (object)(id123_Alias))) {
                        // Aliases are not flagged in paramsRead because a toolbar may carry any
                        // number of them; each Alias element adds one entry in document order.
                        qatToolbar.Aliases.Add(Reader.ReadElementString());
                    }
                    else if (!paramsRead[2] && ((object)Reader.LocalName == (object)(id75_Name))) {
                        // The name goes through Read11_XlateString; a second Name element is
                        // reported as unknown instead of replacing this one.
                        qatToolbar.SerializedName = Read11_XlateString(false, true);
                        paramsRead[2] = true;
                    }
                    else if (!paramsRead[3] && ((object)Reader.LocalName == (object)(id80_Description))) {
                        // Same single-read rule as Name: the first Description wins, and later
                        // ones go to UnknownNode.
                        qatToolbar.SerializedDescription = Read11_XlateString(false, true);
                        paramsRead[3] = true;
                    }
                    else if (((object)Reader.LocalName == (object)(id_QuickAccessToolbarStandardItem)) 
                                || ((object)Reader.LocalName == (object)(id_RibbonToggleButton)) 
                                || ((object)Reader.LocalName == (object)(id_RibbonCommandButton)) 
                                || ((object)Reader.LocalName == (object)(id_RibbonButton)) 
                                || ((object)Reader.LocalName == (object)(id_RibbonSplitButton)) 
                                || ((object)Reader.LocalName == (object)(id_RibbonSeparator)) 
                                || ((object)Reader.LocalName == (object)(id_RibbonControl)) 
                                || ((object)Reader.LocalName == (object)(id_RibbonDataBoundDropDown))) {

                        // Skip advances past the current element, but the read below still runs on
                        // whatever node follows; this relies on RibbonItems never being null for a
                        // new QuickAccessToolbar.
                        if ((ribbonItemCollection == null)) Reader.Skip();
                        // Each of the eight names accepted above has a branch in Read_RibbonItem.
                        // Names that Read_RibbonItem also knows, such as RibbonRow or
                        // RibbonGalleryControl, are not in this list, so inside a toolbar they go
                        // to UnknownNode. The toolbar's menugroup is passed down so the item is
                        // read against the same group.
                        RibbonItem item = Read_RibbonItem(Reader.LocalName, false, true, menugroup);
                        // Items the running version cannot handle are read in full, so the reader
                        // stays positioned correctly, and then dropped rather than added.
                        if (item.IsCompatible)
                        ribbonItemCollection.Add(item);
                    }
                    else {
                        // Elements not listed, and repeats of ModifiedRev, Name or Description,
                        // are reported and consumed here.
                        UnknownNode(qatToolbar);
                    }
                }
                else {
                    // Text, CDATA and other non-element content inside the toolbar is reported and
                    // consumed the same way.
                    UnknownNode(qatToolbar);
                }
                Reader.MoveToContent();
            }
            // This is the inherited helper, not Reader.ReadEndElement. It consumes the closing tag
            // and leaves the reader on the next node for the caller's MoveToContent.
            ReadEndElement();
            // The toolbar is returned whether or not it is compatible; the caller decides through
            // IsCompatible whether to keep it.
            return qatToolbar;
        }

        /// <summary>
        /// Fills menuGroup.QuickAccessToolbars from the root element and keeps only the compatible
        /// toolbars. The element defines no attributes of its own, so every attribute other than
        /// xmlns is reported as unknown.
        /// </summary>
        private void Read_QuickAccessToolbarRoot(bool isNullable, bool checkType, MenuGroup menuGroup) {
            // A nil root leaves menuGroup.QuickAccessToolbars exactly as it was.
            if (isNullable && ReadNull()) return;
            if (checkType) {
                // The root accepts no xsi:type or only its own type name; any other type aborts
                // the read with an exception.
                System.Xml.XmlQualifiedName xsiType = GetXsiType();
                if (((xsiType != null) 
                            && ((object)xsiType.Name != (object)(id_QuickAccessToolbarRoot)))) {
                    throw CreateUnknownTypeException(xsiType);
                }
            }
            // The collection, not menuGroup, is the context object for unknown attributes.
            while (Reader.MoveToNextAttribute())
                if (!IsXmlnsAttribute(Reader.Name)) UnknownNode(menuGroup.QuickAccessToolbars);
            Reader.MoveToElement();
            // The collection is never cleared here, so an empty root adds nothing and toolbars
            // already present stay.
            if (Reader.IsEmptyElement) {
                Reader.Skip();
                return;
            }
            Reader.ReadStartElement();
            Reader.MoveToContent();
            while ((Reader.NodeType != System.Xml.XmlNodeType.EndElement)) {
                if ((Reader.NodeType == System.Xml.XmlNodeType.Element)) {
                    if (((object)Reader.LocalName == (object)(id_QuickAccessToolbar))) {
                        // menuGroup is passed through so each toolbar's items are read against it.
                        // With isNullable false, a nil toolbar is still read as an element.
                        QuickAccessToolbar qatToolbar = Read_QATToolbar(false, true, menuGroup);
                        // For example, a root holding three toolbars where the second is
                        // incompatible adds two entries, the first and the third, in that order.
                        // The incompatible one has already been consumed, so the reader stays
                        // aligned.
                        if (qatToolbar.IsCompatible)
                            menuGroup.QuickAccessToolbars.Add(qatToolbar);
                    }
                    else {
                        // Any child element other than QuickAccessToolbar is reported against the
                        // collection and skipped.
                        UnknownNode(menuGroup.QuickAccessToolbars);
                    }
                }
                else {
                    // Non-element content between toolbars is consumed through UnknownNode as
                    // well.
                    UnknownNode(menuGroup.QuickAccessToolbars);
                }
                Reader.MoveToContent();
            }
            // The closing tag of the root is consumed, and the reader ends on whatever follows it.
            ReadEndElement();
        }

        /// <summary>
        /// Fills an existing QuickAccessToolbarData from the ToolbarId and Orientation attributes.
        /// The element has no known children, so every child element is passed to UnknownNode.
        /// </summary>
        internal void Read_QuickAccessToolbarData(Autodesk.AutoCAD.Customization.QuickAccessToolbarData data, bool isNullable, bool checkType) {
            // A nil element returns at once and leaves data unchanged, since the object belongs to
            // the caller.
            if (isNullable && ReadNull()) return;
            if (checkType) {
                // The type name compared here is id_QuickAccessToolbarItems, so that is the only
                // xsi:type value that passes.
                System.Xml.XmlQualifiedName xsiType = GetXsiType();
                if (((xsiType != null) 
                            && ((object)xsiType.Name != (object)(id_QuickAccessToolbarItems)))) {
                    throw CreateUnknownTypeException(xsiType);
                }
            }
            // Slot 0 is ToolbarId and slot 1 is Orientation.
            Boolean[] paramsRead = new Boolean[2];
            while (Reader.MoveToNextAttribute()) {
                // Unlike the UID attribute of a toolbar, ToolbarId is matched by local name only,
                // so a prefixed ToolbarId in any namespace is accepted too.
                if (!paramsRead[0] && ((object)Reader.LocalName == (object)(id_ToolbarId))) {
                    // The id is stored as a plain string; nothing here checks that a toolbar with
                    // that id exists.
                    data.Id = Reader.Value;
                    paramsRead[0] = true;
                }
                else if (!paramsRead[1] && ((object)Reader.LocalName == (object)(id89_Orientation))) {
                    // The tolerant converter is used, so "Below" gives Below while "below" or an
                    // empty value gives Above, and a bad value never stops the read.
                    data.Orientation = Read_QuickAccessToolbarOrientation(Reader.Value);
                    paramsRead[1] = true;
                }
                else if (!IsXmlnsAttribute(Reader.Name)) {
                    // A repeated ToolbarId or Orientation fails its flag test and lands here, so
                    // the first value stays.
                    UnknownNode(data);
                }
            }
            Reader.MoveToElement();
            // In the usual self-closing form the attributes applied above are all the data there
            // is, and the method returns with data filled.
            if (Reader.IsEmptyElement) {
                Reader.Skip();
                return;
            }
            Reader.ReadStartElement();
            Reader.MoveToContent();
            // Every node between the tags, element or not, is passed to UnknownNode, which consumes
            // it before MoveToContent runs.
            while ((Reader.NodeType != System.Xml.XmlNodeType.EndElement)) {
                if ((Reader.NodeType == System.Xml.XmlNodeType.Element)) {
                        // Any child element is reported and consumed, whatever its name.
                        UnknownNode(data);
                }
                else {
                    UnknownNode(data);
                }
                Reader.MoveToContent();
            }
            // The closing tag is consumed, and data keeps the attribute values set above.
            ReadEndElement();
        }

        /// <summary>
        /// If several compatible references appear, each assignment replaces the previous one, so
        /// the workspace ends up with the last of them.
        /// </summary>
        internal void Read_WSQuickAccessToolbarRoot(Workspace ws, bool isNullable, bool checkType) {
            // A nil element leaves ws.WorkspaceQuickAccessToolbar as it was.
            if (isNullable && ReadNull()) return;
            if (checkType) {
                System.Xml.XmlQualifiedName xsiType = GetXsiType();
                if (((xsiType != null) 
                            && ((object)xsiType.Name != (object)(id_WSQuickAccessToolbarRoot)))) {
                    throw CreateUnknownTypeException(xsiType);
                }
            }
            // This element defines no attributes, so only namespace declarations pass silently.
            while (Reader.MoveToNextAttribute())
                if (!IsXmlnsAttribute(Reader.Name)) UnknownNode(ws);
            Reader.MoveToElement();
            // An empty element also leaves the workspace's existing toolbar reference untouched.
            if (Reader.IsEmptyElement) {
                Reader.Skip();
                return;
            }
            Reader.ReadStartElement();
            Reader.MoveToContent();
            while ((Reader.NodeType != System.Xml.XmlNodeType.EndElement)) {
                if ((Reader.NodeType == System.Xml.XmlNodeType.Element)) {
                    if (((object)Reader.LocalName == (object)(id_WSQuickAccessToolbarReference))) {
                        // With isNullable false, the returned reference is always an object read
                        // from the element's attributes and ModifiedRev child.
                        WorkspaceQuickAccessToolbar wsQATToolbar = Read_WSQuickAccessToolbarReference(false, true);
                        // An incompatible reference does not clear an earlier one. For example, a
                        // compatible reference A followed by an incompatible B leaves A in place.
                        if(wsQATToolbar.IsCompatible)
                        ws.WorkspaceQuickAccessToolbar = wsQATToolbar;
                    }
                    else {
                        // Child elements other than the reference element are reported against the
                        // workspace.
                        UnknownNode(ws);
                    }
                }
                else {
                    // Non-element content is consumed through UnknownNode, so the loop can
                    // advance.
                    UnknownNode(ws);
                }
                Reader.MoveToContent();
            }
            // The closing tag of the workspace root is consumed here.
            ReadEndElement();
        }

        /// <summary>
        /// Matching is case-sensitive. Any value other than "Above" or "Below", including a
        /// lowercase one, falls back to Above instead of throwing.
        /// </summary>
        private Autodesk.AutoCAD.Customization.QuickAccessToolbarOrientation Read_QuickAccessToolbarOrientation(string s) {
            // For example, "Below" gives Below, while "BELOW", an empty string or null reaches the
            // default branch and gives Above, the same result as an explicit "Above".
            switch (s) {
                case "Above":
                    return Autodesk.AutoCAD.Customization.QuickAccessToolbarOrientation.Above;
                case "Below":
                    return Autodesk.AutoCAD.Customization.QuickAccessToolbarOrientation.Below;
                default:
                    return Autodesk.AutoCAD.Customization.QuickAccessToolbarOrientation.Above;
        }
        }

        /// <summary>
        /// Reads a workspace's pointer to a quick access toolbar: the MenuGroup, ToolbarId,
        /// Orientation and UID attributes, plus an optional ModifiedRev child, into a new
        /// WorkspaceQuickAccessToolbar. All four attributes are matched by local name without a
        /// namespace check. The object is returned whether or not it is compatible, and
        /// Read_WSQuickAccessToolbarRoot applies the IsCompatible test.
        /// </summary>
        private WorkspaceQuickAccessToolbar Read_WSQuickAccessToolbarReference(bool isNullable, bool checkType) {
            // The only caller shown passes isNullable false, so this null return is not reached
            // from Read_WSQuickAccessToolbarRoot.
            if (isNullable && ReadNull()) return null;
            if (checkType) {
                System.Xml.XmlQualifiedName xsiType = GetXsiType();
                if (((xsiType != null) 
                            && ((object)xsiType.Name != (object)(id_WSQuickAccessToolbarReference)))) {
                    throw CreateUnknownTypeException(xsiType);
                }
            }
            Autodesk.AutoCAD.Customization.WorkspaceQuickAccessToolbar wsQATReference = new Autodesk.AutoCAD.Customization.WorkspaceQuickAccessToolbar();
            // Slots are 0 for MenuGroup, 1 for ToolbarId, 2 for Orientation, 3 for UID and 4 for
            // the ModifiedRev child.
            Boolean[] paramsRead = new Boolean[5];
            while (Reader.MoveToNextAttribute()) {
                if (!paramsRead[0] && ((object)Reader.LocalName == (object)(id5_MenuGroup))) {
                    // The menu group is kept as its attribute text; it is not resolved to a
                    // MenuGroup object here.
                    wsQATReference.MenuGroup = Reader.Value;
                    paramsRead[0] = true;
                }
                else if (!paramsRead[1] && ((object)Reader.LocalName == (object)(id_ToolbarId))) {
                    wsQATReference.ToolbarId = Reader.Value;
                    paramsRead[1] = true;
                }
                else if (!paramsRead[2] && ((object)Reader.LocalName == (object)(id89_Orientation))) {
                    // Orientation uses the tolerant converter, so an unrecognised value becomes
                    // Above rather than failing the workspace load.
                    wsQATReference.Orientation = Read_QuickAccessToolbarOrientation(Reader.Value);
                    paramsRead[2] = true;
                }
                else if (!paramsRead[3] && ((object)Reader.LocalName == (object)(id71_UID))) {
                    wsQATReference.ElementID = Reader.Value;
                    paramsRead[3] = true;
                }
                else if (!IsXmlnsAttribute(Reader.Name)) {
                    // Repeated or unexpected attributes are reported, and the values read first
                    // are kept.
                    UnknownNode(wsQATReference);
                }
            }
            Reader.MoveToElement();
            // A self-closing reference returns with only its attribute values set.
            if (Reader.IsEmptyElement) {
                Reader.Skip();
                return wsQATReference;
            }
            Reader.ReadStartElement();
            Reader.MoveToContent();
            while ((Reader.NodeType != System.Xml.XmlNodeType.EndElement)) {
                if ((Reader.NodeType == System.Xml.XmlNodeType.Element)) {
                    if (!paramsRead[4] && ((object)Reader.LocalName == (object)(id3_ModifiedRev))) {
                        // Only ModifiedRev is recognised, and only once. There is no
                        // version-dependent Revision branch here, so a Revision child goes to
                        // UnknownNode.
                        wsQATReference.SerializedRevision = Read3_Revision(false, true);
                        paramsRead[4] = true;
                    }
                    else {
                        // Any other child element, including a second ModifiedRev, is reported and
                        // consumed.
                        UnknownNode(wsQATReference);
                    }
                }
                else {
                    // Non-element content is consumed through UnknownNode, so MoveToContent can
                    // advance.
                    UnknownNode(wsQATReference);
                }
                Reader.MoveToContent();
            }
            ReadEndElement();
            // The caller decides from IsCompatible whether this reference replaces the workspace's
            // current one.
            return wsQATReference;
        }

        /// <summary>
        /// Unrecognised strings map to None instead of throwing, so a mode unknown to this version
        /// still loads.
        /// </summary>
        private RibbonAutoHideMode Read_RibbonAutoHideMode(string s) {
            // Matching is case-sensitive. For example, "HidePanel" gives HidePanel, while
            // "hidepanel", an empty string or null gives None.
            switch (s) {
                case "None":
                    return RibbonAutoHideMode.None;
                case "HidePanelBar":
                    return RibbonAutoHideMode.HidePanelBar;
                case "HidePanel":
                    return RibbonAutoHideMode.HidePanel;
                case "TruncatePanelBar":
                    return RibbonAutoHideMode.TruncatePanelBar;
                default:
                    return RibbonAutoHideMode.None;
            }
        }

        /// <summary>
        /// Fills an existing WSRibbonRoot. Attributes count only in the id54_Item namespace. The
        /// workspace tabs it keeps are the compatible ones, in document order.
        /// </summary>
        internal void Read_WSRibbonRoot(WSRibbonRoot o, bool isNullable, bool checkType) {
            // A nil element returns at once and leaves o and its WorkspaceTabs unchanged.
            if (isNullable && ReadNull()) return;
            if (checkType) {
                System.Xml.XmlQualifiedName xsiType = GetXsiType();
                // A missing xsi:type or a matching one passes through NullStatement and any other
                // type throws, which is the same outcome as the readers above, written the other
                // way round.
                if (((xsiType == null) 
                            || ((object)xsiType.Name == (object)(id_WSRibbonRoot)))) {
                    NullStatement();
                }
                else {
                    throw CreateUnknownTypeException(xsiType);
                }
            }
            Boolean[] paramsRead = new Boolean[8];
            // Slot 0 is for Revision, and slots 6 and 7 are never used.
            while (Reader.MoveToNextAttribute()) {
                // Here every attribute must be in the id54_Item namespace as well as have the
                // right local name. The auto-hide mode uses the tolerant converter, so a bad value
                // becomes None.
                if (!paramsRead[2] && ((object)Reader.LocalName == (object)(id_AutoHideMode)) && ((object)Reader.NamespaceURI == (object)(id54_Item))) {
                    o.AutoHideMode = Read_RibbonAutoHideMode(Reader.Value);
                    paramsRead[2] = true;
                }
                else if (!paramsRead[3] && ((object)Reader.LocalName == (object)(id_LockMode)) && ((object)Reader.NamespaceURI == (object)(id54_Item))) {
                    // Enum.Parse is case-sensitive here and throws ArgumentException on an unknown
                    // or empty value, unlike the tolerant switch-based readers; comma-separated
                    // flag names are accepted.
                    o.LockMode = ((RibbonLockModes)(Enum.Parse(typeof(RibbonLockModes), Reader.Value)));
                    // The first LockMode is kept; a repeated one goes to UnknownNode.
                    paramsRead[3] = true;
                }
                else if (!paramsRead[4] && ((object)Reader.LocalName == (object)(id_ShowPanelTitleInHorizontalOrientation)) && ((object)Reader.NamespaceURI == (object)(id54_Item))) {
                    // Lowercasing first lets "True" and "TRUE" parse, since XmlConvert.ToBoolean
                    // accepts only "true", "false", "1" and "0" with surrounding whitespace.
                    o.ShowPanelTitleInHorizontalOrientation = System.Xml.XmlConvert.ToBoolean(Reader.Value.ToLower());
                    // For example, "TRUE" becomes "true" and parses as true, and " 1 " parses as
                    // true, but "yes" still throws FormatException.
                    paramsRead[4] = true;
                }
                else if (!paramsRead[5] && ((object)Reader.LocalName == (object)(id_ShowPanelTitleInVerticalOrientation)) && ((object)Reader.NamespaceURI == (object)(id54_Item))) {
                    // The vertical flag follows the same lowercasing rule and single-read flag as
                    // the horizontal one.
                    o.ShowPanelTitleInVerticalOrientation = System.Xml.XmlConvert.ToBoolean(Reader.Value.ToLower());
                    paramsRead[5] = true;
                }
                else if (!IsXmlnsAttribute(Reader.Name)) {
                    // An attribute in another namespace, or a repeat of one already read, is
                    // reported against o.
                    UnknownNode(o);
                }
            }
            Reader.MoveToElement();
            if (Reader.IsEmptyElement) {
                // An empty root leaves o's properties at their existing values and adds no
                // workspace tabs.
                Reader.Skip();
                return;
            }
            Reader.ReadStartElement();
            Reader.MoveToContent();
            while ((Reader.NodeType != System.Xml.XmlNodeType.EndElement)) {
                if ((Reader.NodeType == System.Xml.XmlNodeType.Element)) {
                    // Files older than PostRioFileVer carried the modification revision in the
                    // Revision element, so it goes to SerializedRevision; newer files use Revision
                    // for the compatibility revision and carry the modification revision in a
                    // separate ModifiedRev element.
                    if (!paramsRead[0] && ((object)Reader.LocalName == (object)(id3_Revision))) {
                        // CUIParser.currentFileVersion is shared state that must already hold the
                        // version of the file being read. The test is strict, so a file exactly at
                        // PostRioFileVer takes the else branch and sets CompatibilityRevision.
                        if (CUIParser.currentFileVersion < PostRioFileVer)
                        {
                            o.SerializedRevision = Read3_Revision(false, true);
                            paramsRead[0] = true;
                        }
                        else
                        {
                            o.CompatibilityRevision = Read3_Revision(false, true);
                            paramsRead[0] = true;
                        }
                    }
                    else if (((object)Reader.LocalName == (object)(id_WSRibbonTabSourceReference))) {
                        // Tab references are read in document order, and only compatible ones are
                        // appended, so the order of the kept tabs follows the file.
                        WSRibbonTabSourceReference item = Read_WSRibbonTabSourceReference(false, true);
                        if (item.IsCompatible) 
                            o.WorkspaceTabs.Add(item);
                    }
                    else if (!paramsRead[1] && ((object)Reader.LocalName == (object)(id3_ModifiedRev))) {
                        // paramsRead[1] stays false, so every ModifiedRev element is read and the
                        // last one wins. In an older file that also has a Revision element,
                        // whichever of the two comes later sets SerializedRevision.
                        o.SerializedRevision = Read3_Revision(false, true);
                    }
                    else {
                        // Unknown child elements, and a second Revision, are reported against o
                        // and consumed.
                        UnknownNode(o);
                    }
                }
                else {
                    // Non-element content is consumed through UnknownNode, so the loop keeps
                    // advancing.
                    UnknownNode(o);
                }
                Reader.MoveToContent();
            }
            // The closing tag of the workspace ribbon root is consumed here.
            ReadEndElement();
        }

        /// <summary>
        /// Reads a workspace reference to a ribbon tab, with its panel references and tool palette
        /// group. Incompatible panel references are dropped.
        /// </summary>
        private WSRibbonTabSourceReference Read_WSRibbonTabSourceReference(bool isNullable, bool checkType) {
            // The only caller shown passes isNullable false, so a nil reference is still read as
            // an element.
            if (isNullable && ReadNull()) return null;
            if (checkType) {
                System.Xml.XmlQualifiedName xsiType = GetXsiType();
                // A missing xsi:type or a matching one passes; any other type throws and aborts
                // the enclosing workspace ribbon read.
                if (((xsiType == null) 
                            || ((object)xsiType.Name == (object)(id_WSRibbonTabSourceReference)))) {
                    NullStatement();
                }
                else {
                    throw CreateUnknownTypeException(xsiType);
                }
            }
            Autodesk.AutoCAD.Customization.WSRibbonTabSourceReference wSRibbonTabSourceReference;
            wSRibbonTabSourceReference = new Autodesk.AutoCAD.Customization.WSRibbonTabSourceReference();
            // Slots are 0 for Revision, 1 for MenuGroup, 2 for TabId, 3 for Show, 4 for IsActive
            // and 5 for UID; slot 6 is never tested.
            Boolean[] paramsRead = new Boolean[7];
            while (Reader.MoveToNextAttribute()) { 
                // As on the ribbon root, each attribute counts only in the id54_Item namespace.
                if (!paramsRead[1] && ((object)Reader.LocalName == (object)(id5_MenuGroup)) && ((object)Reader.NamespaceURI == (object)(id54_Item))) {
                    wSRibbonTabSourceReference.MenuGroup = Reader.Value;
                    paramsRead[1] = true;
                }
                else if (!paramsRead[2] && ((object)Reader.LocalName == (object)(id_TabId)) && ((object)Reader.NamespaceURI == (object)(id54_Item))) {
                    // TabId is stored as text; nothing here checks that a matching tab exists.
                    wSRibbonTabSourceReference.TabId = Reader.Value;
                    paramsRead[2] = true;
                }
                else if (!paramsRead[3] && ((object)Reader.LocalName == (object)(id_Show)) && ((object)Reader.NamespaceURI == (object)(id54_Item))) {
                    // No lowercasing is done here, so "True" throws FormatException, in contrast
                    // to the panel-title flags on the ribbon root.
                    wSRibbonTabSourceReference.Show = System.Xml.XmlConvert.ToBoolean(Reader.Value);
                    paramsRead[3] = true;
                }
                else if (!paramsRead[4] && ((object)Reader.LocalName == (object)(id_IsActive)) && ((object)Reader.NamespaceURI == (object)(id54_Item))) {
                    // IsActive has the same strict parsing as Show: "true", "false", "1" or "0"
                    // are accepted, and anything else throws FormatException.
                    wSRibbonTabSourceReference.IsActive = System.Xml.XmlConvert.ToBoolean(Reader.Value);
                    paramsRead[4] = true;
                }
                else if (!paramsRead[5] && ((object)Reader.LocalName == (object)(id71_UID)) && ((object)Reader.NamespaceURI == (object)(id54_Item))) {
                    // The first UID becomes ElementID; later ones are reported as unknown.
                    wSRibbonTabSourceReference.ElementID = Reader.Value;
                    paramsRead[5] = true;
                }
                else if (!IsXmlnsAttribute(Reader.Name)) {
                    // Unknown or repeated attributes are reported against the tab reference
                    // itself.
                    UnknownNode(wSRibbonTabSourceReference);
                }
            }
            Reader.MoveToElement();
            // A self-closing tab reference is returned with attribute values only and no panels.
            if (Reader.IsEmptyElement) {
                Reader.Skip();
                return wSRibbonTabSourceReference;
            }
            Reader.ReadStartElement();
            Reader.MoveToContent();
            while ((Reader.NodeType != System.Xml.XmlNodeType.EndElement)) {
                if ((Reader.NodeType == System.Xml.XmlNodeType.Element)) {
                    if (!paramsRead[0] && ((object)Reader.LocalName == (object)(id3_Revision))) {
                        // The same strict version split as on the ribbon root: only files below
                        // PostRioFileVer route Revision to SerializedRevision.
                        if (CUIParser.currentFileVersion < PostRioFileVer)
                        {
                            wSRibbonTabSourceReference.SerializedRevision = Read3_Revision(false, true);
                            paramsRead[0] = true;
                        }
                        else
                        {
                            wSRibbonTabSourceReference.CompatibilityRevision = Read3_Revision(false, true);
                            paramsRead[0] = true;
                        }
                    }
                    else if (((object)Reader.LocalName == (object)(id3_ModifiedRev))) {
                        // ModifiedRev has no flag, so repeated elements overwrite each other and
                        // the last wins; in older files it also competes with Revision for
                        // SerializedRevision.
                        wSRibbonTabSourceReference.SerializedRevision = Read3_Revision(false, true);
                    }
                    else if (((object)Reader.LocalName == (object)(id_WSRibbonPanelSourceReference))) {
                        // Panel references are appended in document order, and incompatible ones
                        // are read in full and then discarded.
                        WSRibbonPanelSourceReference item = Read_WSRibbonPanelSourceReference(false, true);
                        if (item.IsCompatible)
                            wSRibbonTabSourceReference.Panels.Add(item);
                    }
                    else if (((object)Reader.LocalName == (object)(id_ToolPaletteGroup))) {
                        // Repeated ToolPaletteGroup elements each overwrite the name, so the last
                        // one wins.
                        wSRibbonTabSourceReference.SerializedToolPaletteGroupName = Read11_XlateString(false, false);
                    }
                    else {
                        // Unknown child elements, and a second Revision, are reported and
                        // consumed.
                        UnknownNode(wSRibbonTabSourceReference);
                    }
                }
                else {
                    // Non-element content inside the tab reference is reported and consumed as
                    // well.
                    UnknownNode(wSRibbonTabSourceReference);
                }
                Reader.MoveToContent();
            }
            // The closing tag is consumed before the tab reference is returned to
            // Read_WSRibbonRoot.
            ReadEndElement();
            // The caller applies the IsCompatible filter, so an incompatible reference is returned
            // fully read.
            return wSRibbonTabSourceReference;
        }

        /// <summary>
        /// Both capitalised and lowercase spellings are accepted. Any other casing or value throws,
        /// which aborts reading the whole enclosing element.
        /// </summary>
        private RibbonPanelOrient Read_RibbonPanelOrient(string s) {
            // For example, "Floating" and "floating" both give Floating, while "FLOATING", an
            // empty string or null reaches the default branch. The exception comes from the
            // inherited helper and names the bad value and the enum type.
            switch (s) {
                case "Docked":
                    return RibbonPanelOrient.Docked;
                case "Floating":
                    return RibbonPanelOrient.Floating;
                case "docked":
                    return RibbonPanelOrient.Docked;
                case "floating":
                    return RibbonPanelOrient.Floating;
                default:
                    throw CreateUnknownConstantException(s, typeof(RibbonPanelOrient));
        }
        }

        /// <summary>
        /// Any value other than the exact "Horizontal" or "Vertical" throws.
        /// </summary>
        private Orientation Read_RibbonPanelFloatingOrientation(string s) {
            // Unlike Read_RibbonPanelOrient, lowercase spellings are not accepted, so "horizontal"
            // throws as well.
            switch (s) {
                case "Horizontal":
                    return Orientation.Horizontal;
                case "Vertical":
                    return Orientation.Vertical;
                default:
                    throw CreateUnknownConstantException(s, typeof(Orientation));
        }
        }

        /// <summary>
        /// Maps the exact strings "Default", "NoCollapse" and "CollapseLast" to
        /// RibbonPanelResizeStyle. Any other value, including a different casing, an empty string
        /// or null, throws through CreateUnknownConstantException, so unlike the auto-hide and
        /// toolbar orientation readers there is no fallback value.
        /// </summary>
        private RibbonPanelResizeStyle Read_RibbonPanelResizeStyle(string s) {
            switch (s) {
                case "Default":
                    return RibbonPanelResizeStyle.Default;
                case "NoCollapse":
                    return RibbonPanelResizeStyle.NoCollapse;
                case "CollapseLast":
                    return RibbonPanelResizeStyle.CollapseLast;
                default:
                    throw CreateUnknownConstantException(s, typeof(RibbonPanelResizeStyle));
        }
        }

        /// <summary>
        /// Reads one workspace panel reference. The coordinates, floating group, floating order and
        /// resize order must be valid xs:int text, or XmlConvert throws FormatException or
        /// OverflowException.
        /// </summary>
        private WSRibbonPanelSourceReference Read_WSRibbonPanelSourceReference(bool isNullable, bool checkType) {
            // The only caller shown passes isNullable false, so a nil panel reference is still
            // read as an element.
            if (isNullable && ReadNull()) return null;
            if (checkType) {
                System.Xml.XmlQualifiedName xsiType = GetXsiType();
                // A missing xsi:type or a matching one passes; any other type throws out through
                // the tab reference reader.
                if (((xsiType == null) 
                            || ((object)xsiType.Name == (object)(id_WSRibbonPanelSourceReference)))) {
                    NullStatement();
                }
                else {
                    throw CreateUnknownTypeException(xsiType);
                }
            }
            Autodesk.AutoCAD.Customization.WSRibbonPanelSourceReference wSRibbonPanelSourceReference;
            wSRibbonPanelSourceReference = new Autodesk.AutoCAD.Customization.WSRibbonPanelSourceReference();
            // Slots are 0 for Revision, 1 for PanelId, 2 for Orientation, 3 for Show, 4 and 5 for
            // the x and y values, 6 for UID, 7 for FloatingGroup, 8 for FloatingOrder, 9 for
            // FloatingOrientation and 10 for PanelResizeOrder.
            Boolean[] paramsRead = new Boolean[11];
            while (Reader.MoveToNextAttribute()) {
                // Every attribute must be in the id54_Item namespace; the same name in any other
                // namespace goes to UnknownNode.
                if (!paramsRead[1] && ((object)Reader.LocalName == (object)(id_PanelId)) && ((object)Reader.NamespaceURI == (object)(id54_Item))) {
                    wSRibbonPanelSourceReference.PanelId = Reader.Value;
                    paramsRead[1] = true;
                }
                else if (!paramsRead[2] && ((object)Reader.LocalName == (object)(id89_Orientation)) && ((object)Reader.NamespaceURI == (object)(id54_Item))) {
                    // The strict converter is used, so a bad Orientation throws out of this method
                    // and out of the tab reference that contains it, ending the whole read.
                    wSRibbonPanelSourceReference.Orientation = Read_RibbonPanelOrient(Reader.Value);
                    paramsRead[2] = true;
                }
                else if (!paramsRead[3] && ((object)Reader.LocalName == (object)(id_Show)) && ((object)Reader.NamespaceURI == (object)(id54_Item))) {
                    // Show is parsed without lowercasing, so "True" throws FormatException.
                    wSRibbonPanelSourceReference.Show = System.Xml.XmlConvert.ToBoolean(Reader.Value);
                    paramsRead[3] = true;
                }
                else if (!paramsRead[4] && ((object)Reader.LocalName == (object)(id83_xval)) && ((object)Reader.NamespaceURI == (object)(id54_Item))) {
                    // For example, "-120" gives -120, while "12.5" or "3000000000" throws.
                    wSRibbonPanelSourceReference.XCoordinate = System.Xml.XmlConvert.ToInt32(Reader.Value);
                    paramsRead[4] = true;
                }
                else if (!paramsRead[5] && ((object)Reader.LocalName == (object)(id84_yval)) && ((object)Reader.NamespaceURI == (object)(id54_Item))) {
                    // YCoordinate follows the same xs:int rules as XCoordinate; XmlConvert also
                    // accepts surrounding whitespace, so " 40 " gives 40.
                    wSRibbonPanelSourceReference.YCoordinate = System.Xml.XmlConvert.ToInt32(Reader.Value);
                    paramsRead[5] = true;
                }
                else if (!paramsRead[6] && ((object)Reader.LocalName == (object)(id71_UID)) && ((object)Reader.NamespaceURI == (object)(id54_Item))) {
                    wSRibbonPanelSourceReference.ElementID = Reader.Value;
                    paramsRead[6] = true;
                }
                else if (!paramsRead[7] && ((object)Reader.LocalName == (object)(id_FloatingGroup)) && ((object)Reader.NamespaceURI == (object)(id54_Item))) {
                    // For example, "2" gives 2, and "-1" is accepted because only the text format
                    // is checked here, not a range.
                    wSRibbonPanelSourceReference.FloatingGroup = System.Xml.XmlConvert.ToInt32(Reader.Value);
                    paramsRead[7] = true;
                }
                else if (!paramsRead[8] && ((object)Reader.LocalName == (object)(id_FloatingOrder)) && ((object)Reader.NamespaceURI == (object)(id54_Item))) {
                    // FloatingOrder uses the same strict integer parsing, so an empty value throws
                    // FormatException.
                    wSRibbonPanelSourceReference.FloatingOrder = System.Xml.XmlConvert.ToInt32(Reader.Value);
                    paramsRead[8] = true;
                }
                else if (!paramsRead[9] && ((object)Reader.LocalName == (object)(id_FloatingOrientation)) && ((object)Reader.NamespaceURI == (object)(id54_Item))) {
                    // FloatingOrientation accepts only the exact "Horizontal" or "Vertical";
                    // anything else throws.
                    wSRibbonPanelSourceReference.FloatingOrientation = Read_RibbonPanelFloatingOrientation(Reader.Value);
                    paramsRead[9] = true;
                }
                else if (!paramsRead[10] && ((object)Reader.LocalName == (object)(id_PanelResizeOrder)) && ((object)Reader.NamespaceURI == (object)(id54_Item))) {
                    // PanelResizeOrder is read the same way, and values beyond the Int32 range
                    // throw OverflowException.
                    wSRibbonPanelSourceReference.PanelResizeOrder = System.Xml.XmlConvert.ToInt32(Reader.Value);
                    paramsRead[10] = true;
                }
                else if (!IsXmlnsAttribute(Reader.Name)) {
                    // Repeated or unknown attributes are reported, and the first value read for
                    // each stays.
                    UnknownNode(wSRibbonPanelSourceReference);
                }
            }
            Reader.MoveToElement();
            if (Reader.IsEmptyElement) {
                // A self-closing panel reference, the usual form, returns with its attribute
                // values only.
                Reader.Skip();
                return wSRibbonPanelSourceReference;
            }
            Reader.ReadStartElement();
            Reader.MoveToContent();
            while ((Reader.NodeType != System.Xml.XmlNodeType.EndElement)) {
                if ((Reader.NodeType == System.Xml.XmlNodeType.Element)) {
                    if (!paramsRead[0] && ((object)Reader.LocalName == (object)(id3_Revision))) {
                        // The same strict version split as for tabs: at or above PostRioFileVer,
                        // Revision sets CompatibilityRevision.
                        if (CUIParser.currentFileVersion < PostRioFileVer)
                        {
                            wSRibbonPanelSourceReference.SerializedRevision = Read3_Revision(false, true);
                            paramsRead[0] = true;
                        }
                        else
                        {
                            wSRibbonPanelSourceReference.CompatibilityRevision = Read3_Revision(false, true);
                            paramsRead[0] = true;
                        }
                    }
                    else if (((object)Reader.LocalName == (object)(id3_ModifiedRev))) {
                        // ModifiedRev is not flagged, so the last such element sets
                        // SerializedRevision.
                        wSRibbonPanelSourceReference.SerializedRevision = Read3_Revision(false, true);
                    }
                    else {
                        // Unknown child elements, and a repeated Revision, are reported and
                        // consumed.
                        UnknownNode(wSRibbonPanelSourceReference);
                    }
                }
                else {
                    // Non-element content is consumed through UnknownNode, so the loop keeps
                    // advancing.
                    UnknownNode(wSRibbonPanelSourceReference);
                }
                Reader.MoveToContent();
            }
            ReadEndElement();
            // Read_WSRibbonTabSourceReference applies IsCompatible to the returned reference.
            return wSRibbonPanelSourceReference;
        }
      
        /// <summary>
        /// Dispatches the panel, tab and selector collections into the given RibbonRoot. Each
        /// collection may appear more than once, and repeated ones append to the same lists.
        /// </summary>
        private void Read_RibbonRoot(bool isNullable, bool checkType, RibbonRoot o) { 
            // A nil root returns without touching o's collections.
            if (isNullable && ReadNull()) return;
            if (checkType) {
                System.Xml.XmlQualifiedName xsiType = GetXsiType();
                // A missing xsi:type or a matching one passes; any other type throws.
                if (((xsiType == null) 
                            || ((object)xsiType.Name == (object)(id_RibbonRoot)))) {
                    NullStatement();
                }
                else {
                    throw CreateUnknownTypeException(xsiType);
                }
            }
            // RibbonRoot defines no attributes, so only namespace declarations pass without a
            // report.
            while (Reader.MoveToNextAttribute())
                if (!IsXmlnsAttribute(Reader.Name)) UnknownNode(o);
            Reader.MoveToElement();
            // An empty root leaves o's panel, tab and selector lists as they were.
            if (Reader.IsEmptyElement) {
                Reader.Skip();
                return;
            }
            Reader.ReadStartElement();
            Reader.MoveToContent();
            while ((Reader.NodeType != System.Xml.XmlNodeType.EndElement)) {
                if ((Reader.NodeType== System.Xml.XmlNodeType.Element)) {
                    if (((object)Reader.LocalName == (object)(id_RibbonPanelSourceCollection))) {
                        // The collection reader appends to o.RibbonPanelSources. For example, two
                        // RibbonPanelSourceCollection elements holding 2 and 3 compatible panels
                        // leave 5 entries.
                        Read_RibbonPanelSourceCollection(false, true, o);
                    }
                    else if (((object)Reader.LocalName == (object)(id_RibbonTabSourceCollection))) {
                        // Tabs are appended to o.RibbonTabSources in the same way, and repeated
                        // collections add to the same list.
                        Read_RibbonTabSourceCollection(false, true, o);
                    }
                    else if (((object)Reader.LocalName == (object)(id_RibbonTabSelectors))) {
                        // Selectors are appended to o.RibbonTabSelectors, with the same appending
                        // rule.
                        Read_RibbonTabSelectors(false, true, o);
                    }
                    else {
                        // Unknown child elements of the ribbon root are reported against o and
                        // consumed.
                        UnknownNode(o);
                    }
                }
                else {
                    // Non-element content between the collections is consumed through UnknownNode.
                    UnknownNode(o);
                }
                Reader.MoveToContent();
            }
            // The closing tag of the ribbon root is consumed here.
            ReadEndElement();
        }

        /// <summary>
        /// Reads one panel-source collection element and appends its compatible RibbonPanelSource
        /// children to ribbonRoot.RibbonPanelSources, reading each panel against
        /// ribbonRoot.MenuGroup. A nil or empty element adds nothing, and existing entries are
        /// never removed.
        /// </summary>
        private void Read_RibbonPanelSourceCollection(bool isNullable, bool checkType, RibbonRoot ribbonRoot) {
            if (isNullable && ReadNull()) return;
            if (checkType) {
                System.Xml.XmlQualifiedName xsiType = GetXsiType();
                if (((xsiType == null) 
                            || ((object)xsiType.Name == (object)(id_RibbonPanelSourceCollection)))) {
                    NullStatement();
                }
                else {
                    throw CreateUnknownTypeException(xsiType);
                }
            }
            // Unknown attributes are reported with the panel list as context.
            while (Reader.MoveToNextAttribute())
                if (!IsXmlnsAttribute(Reader.Name)) UnknownNode(ribbonRoot.RibbonPanelSources);
            Reader.MoveToElement();
            if (Reader.IsEmptyElement) {
                Reader.Skip();
                return;
            }
            Reader.ReadStartElement();
            Reader.MoveToContent();
            while ((Reader.NodeType != System.Xml.XmlNodeType.EndElement)) {
                if ((Reader.NodeType== System.Xml.XmlNodeType.Element)) {
                    if (((object)Reader.LocalName == (object)(id_RibbonPanelSource))) {
                        // The panel is read using the root's MenuGroup, so RibbonRoot.MenuGroup
                        // must already be set before reading starts.
                        RibbonPanelSource panelSource = Read_RibbonPanelSource(false, true, ribbonRoot.MenuGroup);
                        // An incompatible panel is read in full and then dropped, so later
                        // siblings are still read from the right position.
                        if (panelSource.IsCompatible)
                            ribbonRoot.RibbonPanelSources.Add(panelSource);
                    } else {
                        // Child elements other than RibbonPanelSource are reported against the
                        // panel list.
                        UnknownNode(ribbonRoot.RibbonPanelSources);
                    }
                }
                else {
                  // Non-element content is consumed through UnknownNode, so the loop advances.
                  UnknownNode(ribbonRoot.RibbonPanelSources);
                }
                Reader.MoveToContent();
            }
            // The closing tag of the collection is consumed, and control returns to
            // Read_RibbonRoot.
            ReadEndElement();
        }

        /// <summary>
        /// Reads one tab-source collection element and appends its compatible RibbonTabSource
        /// children to ribbonRoot.RibbonTabSources. It has the same structure and empty and nil
        /// rules as the panel collection reader.
        /// </summary>
        private void Read_RibbonTabSourceCollection(bool isNullable, bool checkType, RibbonRoot ribbonRoot) {
            if (isNullable && ReadNull()) return;
            if (checkType) {
                System.Xml.XmlQualifiedName xsiType = GetXsiType();
                if (((xsiType == null) 
                            || ((object)xsiType.Name == (object)(id_RibbonTabSourceCollection)))) {
                    NullStatement();
                }
                else {
                    throw CreateUnknownTypeException(xsiType);
                }
            }
            while (Reader.MoveToNextAttribute())
                if (!IsXmlnsAttribute(Reader.Name)) UnknownNode(ribbonRoot.RibbonTabSources);

            Reader.MoveToElement();
            if (Reader.IsEmptyElement) {
                Reader.Skip();
                return;
            }
            Reader.ReadStartElement();
            Reader.MoveToContent();
            while ((Reader.NodeType != System.Xml.XmlNodeType.EndElement)) {
                if ((Reader.NodeType== System.Xml.XmlNodeType.Element)) {
                    if (((object)Reader.LocalName == (object)(id_RibbonTabSource))) {
                        // Like panels, each tab is read against ribbonRoot.MenuGroup, so that
                        // group must be set on the root before reading starts.
                        RibbonTabSource tabSource = Read_RibbonTabSource(false, true, ribbonRoot.MenuGroup);
                        // Incompatible tabs are consumed and discarded; kept tabs stay in document
                        // order.
                        if (tabSource.IsCompatible)
                            ribbonRoot.RibbonTabSources.Add(tabSource);
                      } else {
                          // Child elements other than RibbonTabSource are reported and consumed.
                          UnknownNode(ribbonRoot.RibbonTabSources);
                      }
                }
                else {
                  UnknownNode(ribbonRoot.RibbonTabSources);
                }
                Reader.MoveToContent();
            }
            ReadEndElement();
        }

        /// <summary>
        /// Reads one tab-selectors element and appends its compatible RibbonTabSelector children to
        /// ribbonRoot.RibbonTabSelectors, following the same pattern as the panel and tab
        /// collection readers.
        /// </summary>
        private void Read_RibbonTabSelectors(bool isNullable, bool checkType, RibbonRoot ribbonRoot) {
            if (isNullable && ReadNull()) return;
            if (checkType) {
                System.Xml.XmlQualifiedName xsiType = GetXsiType();
                if (((xsiType == null) 
                            || ((object)xsiType.Name == (object)(id_RibbonTabSelectors)))) {
                    NullStatement();
                }
                else {
                    throw CreateUnknownTypeException(xsiType);
                }
            }
            while (Reader.MoveToNextAttribute())
                if (!IsXmlnsAttribute(Reader.Name)) UnknownNode(ribbonRoot.RibbonTabSelectors);

            Reader.MoveToElement();
            if (Reader.IsEmptyElement) {
                Reader.Skip();
                return;
            }
            Reader.ReadStartElement();
            Reader.MoveToContent();
            while ((Reader.NodeType != System.Xml.XmlNodeType.EndElement)) {
                if ((Reader.NodeType== System.Xml.XmlNodeType.Element)) {
                    if (((object)Reader.LocalName == (object)(id_RibbonTabSelector))) {
                        // Each selector is read against ribbonRoot.MenuGroup, like panels and
                        // tabs.
                        RibbonTabSelector tabSelector = Read_RibbonTabSelector(false, true, ribbonRoot.MenuGroup);
                        // Only compatible selectors are appended; the rest are consumed and then
                        // dropped.
                        if (tabSelector.IsCompatible)
                            ribbonRoot.RibbonTabSelectors.Add(tabSelector);
                    }
                    else {
                        // Child elements other than RibbonTabSelector are reported against the
                        // selector list.
                        UnknownNode(ribbonRoot.RibbonTabSelectors);
                    }
                }
                else {
                  UnknownNode(ribbonRoot.RibbonTabSelectors);
                }
                Reader.MoveToContent();
            }
            ReadEndElement();
        }

        /// <summary>
        /// Maps an element name to its reader. An unrecognised name returns null without consuming
        /// the element, so callers must pass only names listed here. The comparisons use reference
        /// equality on names taken from the reader, which works only because those names come from
        /// the same name table as the id_ fields.
        /// </summary>
        private RibbonItem Read_RibbonItem(string nodename, bool isNullable, bool checkType, MenuGroup menugroup) {
            // item stays null unless one of the branches below matches nodename.
            RibbonItem item = null;
            // Here both operands are typed as string, so C# == compares string contents; the
            // object casts that force reference comparison elsewhere in this file are not used in
            // this method.
            if ((nodename == id_RibbonPanelSource)) {
                item = Read_RibbonPanelSource(isNullable, checkType, menugroup);
            }
            else if ((nodename == id_RibbonButton)) {
                item = Read_RibbonButton(isNullable, checkType, menugroup);
                }
            else if ((nodename == id_RibbonCommandButton)) {
                item = Read_RibbonCommandButton(isNullable, checkType, menugroup);
                }
            else if ((nodename == id_RibbonToggleButton)) {
                item = Read_RibbonToggleButton(isNullable, checkType, menugroup);
                }
            else if ((nodename == id_RibbonSeparator)) {
                item = Read_RibbonSeparator(isNullable, checkType, menugroup);
                }
            else if ((nodename == id_RibbonGalleryControl)) {
                item = Read_RibbonGalleryControl(isNullable, checkType, menugroup);
                }
            else if ((nodename == id_RibbonControl)) {
                item = Read_RibbonControl(isNullable, checkType, menugroup);
                }
            else if ((nodename == id_RibbonRow)) {
                item = Read_RibbonRow(isNullable, checkType, menugroup);
                }
            else if ((nodename == id_RibbonRowPanel)) {
                item = Read_RibbonRowPanel(isNullable, checkType, menugroup);
                }
            else if ((nodename == id_RibbonFoldPanel)) {
                item = Read_RibbonFoldPanel(isNullable, checkType, menugroup);
                }
            else if ((nodename == id_RibbonSplitButton)) {
                item = Read_RibbonSplitButton(isNullable, checkType, menugroup);
                }
            else if ((nodename == id_RibbonDataBoundDropDown)) {
                item = Read_RibbonDataBoundDropDown(isNullable, checkType, menugroup);
                }
            else if ((nodename == id_RibbonPanelBreak)) {
                item = Read_RibbonPanelBreak(isNullable, checkType, menugroup);
                }
            else if ((nodename == id_QuickAccessToolbarStandardItem)) {
                // The standard quick access toolbar item is dispatched like the ribbon controls
                // and reads against the same menugroup.
                item = Read_QuickAccessToolbarStandardItem(isNullable, checkType, menugroup);
                }
            else if ((nodename == id_RibbonControlBase)) {
                item = Read_RibbonControlBase(isNullable, checkType, menugroup);
                }
            // The result is whatever the chosen reader returned, or null when no branch matched.
            return item;
        }
    }
}
