/*
 * Reads legacy ribbon XML into the current ribbon model, using the XmlSerializationReader pattern.
 * Read_LegacyRibbon walks the RibbonContent element and hands each wrapper to a collection reader
 * for panel sources, tab sources, workspaces or item metadata. Tab sets become RibbonTabSource
 * objects built from tabs and their panel references. Workspace tabs are attached to matching
 * Workspace objects that already exist. Every element reader follows the same steps: an optional
 * xsi:nil and xsi:type check, an attribute loop guarded by a flag array, and then a content loop
 * that reads known children and passes all others to UnknownNode. Shared fields (mRenamedPanelIds,
 * mLegacyRibbonMetaDataItems and mRibbonControlItems) link the readers, and once the Ribbon
 * element ends, PostProcessLegacyRibbonControls rewrites control IDs from the collected metadata.
 */
namespace Autodesk.AutoCAD.Customization
{
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.Runtime.CompilerServices;
    using System.Windows.Forms;
    using System.Xml;
    using System.Xml.Serialization;

    internal partial class CuiSerializationReader : XmlSerializationReader
    {

        /// <summary>
        /// Builds a RibbonToggleButton from one element. It reads the UID, Id, Text, ButtonStyle
        /// and KeyTip attributes, then Revision or ModifiedRev children. It returns null only when
        /// isNullable is set and ReadNull finds an xsi:nil element. An xsi:type naming a different
        /// type throws from CreateUnknownTypeException.
        /// </summary>
        private RibbonToggleButton Read_RibbonToggleButton(bool isNullable, bool checkType, MenuGroup menugroup)
        {
            // All the calls these readers make to one another pass false for isNullable, so nested
            // elements are never tested for xsi:nil and are read as ordinary elements.
            if (isNullable && this.ReadNull())
            {
                return null;
            }
            if (checkType)
            {
                XmlQualifiedName xsiType = this.GetXsiType();
                // Only a missing xsi:type, or one whose name equals the expected type name, gets
                // past this check. Any other name throws before any attribute is read.
                if ((xsiType == null) || (xsiType.Name == this.id_RibbonToggleButton))
                {
                    NullStatement();
                }
                else
                {
                    throw this.CreateUnknownTypeException(xsiType);
                }
            }

            RibbonToggleButton item = new RibbonToggleButton();
            // There are six flags. Index 0 guards the Revision child, and indexes 1 to 5 guard
            // UID, Id, Text, ButtonStyle and KeyTip, in the order they are tested below.
            bool[] flagArray = new bool[6];
            while (base.Reader.MoveToNextAttribute())
            {
                // Each flag lets an attribute be taken only the first time; a repeated attribute
                // falls through to UnknownNode. Index 0 is kept for the Revision child element.
                if (!flagArray[1] && ((base.Reader.LocalName == this.id71_UID) && (base.Reader.NamespaceURI == this.id54_Item)))
                {
                    // UID is stored as ElementID, while the separate Id attribute goes to Id. Id
                    // is the value that PostProcessLegacyRibbonControls looks up and rewrites for
                    // items in mRibbonControlItems.
                    item.ElementID = base.Reader.Value;
                    flagArray[1] = true;
                }
                else if (!flagArray[2] && ((base.Reader.LocalName == this.id_Id) && (base.Reader.NamespaceURI == this.id54_Item)))
                {
                    item.Id = base.Reader.Value;
                    flagArray[2] = true;
                }
                else if (!flagArray[3] && ((base.Reader.LocalName == this.id_Text) && (base.Reader.NamespaceURI == this.id54_Item)))
                {
                    // An empty Text attribute leaves the button's default text in place.
                    if (!string.IsNullOrEmpty(base.Reader.Value))
                    {
                        item.Text = base.Reader.Value;
                    }
                    flagArray[3] = true;
                }
                else if (!flagArray[4] && ((base.Reader.LocalName == this.id_ButtonStyle) && (base.Reader.NamespaceURI == this.id54_Item)))
                {
                    // The attribute text is converted by Read_RibbonButtonStyle. How unrecognised
                    // text is handled is up to that method.
                    item.ButtonStyle = Read_RibbonButtonStyle(Reader.Value);
                    flagArray[4] = true;
                }
                else if (!flagArray[5] && ((base.Reader.LocalName == this.id_KeyTip) && (base.Reader.NamespaceURI == this.id54_Item)))
                {
                    item.KeyTip = base.Reader.Value;
                    flagArray[5] = true;
                }
                else if (!this.IsXmlnsAttribute(base.Reader.Name))
                {
                    // Unknown attributes are reported with the button as the target. Namespace
                    // declarations are passed over without a report.
                    base.UnknownNode(item);
                }
            }
            // The reader must be back on the element before IsEmptyElement is checked, because the
            // attribute loop leaves it on an attribute.
            base.Reader.MoveToElement();
            if (base.Reader.IsEmptyElement)
            {
                // Skip consumes a self-closing element such as <RibbonToggleButton Id="x"/> in one
                // step. The reader ends up after it, ready for the caller's next MoveToContent.
                base.Reader.Skip();
                return item;
            }
            base.Reader.ReadStartElement();
            // ReadStartElement steps past the start tag. MoveToContent then passes whitespace and
            // comments, so the loop first tests either a child element or the end tag.
            base.Reader.MoveToContent();
            while (base.Reader.NodeType != XmlNodeType.EndElement)
            {
                if (base.Reader.NodeType == XmlNodeType.Element)
                {
                    if (!flagArray[0] && (base.Reader.LocalName == this.id3_Revision))
                    {
                        // The first Revision child is stored as SerializedRevision for files older
                        // than PostRioFileVer, and as CompatibilityRevision otherwise. A second
                        // Revision child fails the flag test and goes to UnknownNode.
                        if (CUIParser.currentFileVersion < PostRioFileVer)
                        {
                            item.SerializedRevision = this.Read3_Revision(false, true);
                            flagArray[0] = true;
                        }
                        else
                        {
                            item.CompatibilityRevision = this.Read3_Revision(false, true);
                            flagArray[0] = true;
                        }
                    }
                    else if (base.Reader.LocalName == this.id3_ModifiedRev)
                    {
                        item.SerializedRevision = this.Read3_Revision(false, true);
                    }
                    else
                    {
                        base.UnknownNode(item);
                    }
                }
                else
                {
                    base.UnknownNode(item);
                }
                // This moves past whitespace, comments and processing instructions, so the loop
                // condition always tests an element or the closing tag.
                base.Reader.MoveToContent();
            }
            // This consumes the button's end tag and leaves the reader on whatever follows, for
            // the caller's loop.
            base.ReadEndElement();
            return item;
        }

        /// <summary>
        /// Reads a workspace tab reference. The Id attribute is stored as TabId, followed by an
        /// optional Revision or ModifiedRev child and any number of RibbonPanel children. Each
        /// panel is read by Read_LegacyWSRibbonPanel and appended to Panels. The caller supplies
        /// the expected element name, which is also the only xsi:type name accepted.
        /// </summary>
        private WSRibbonTabSourceReference Read_RibbonWSRibbonTab(string name, bool isNullable, bool checkType)
        {
            if (isNullable && this.ReadNull())
            {
                return null;
            }
            if (checkType)
            {
                XmlQualifiedName xsiType = this.GetXsiType();
                if ((xsiType == null) || (xsiType.Name == name))
                {
                    NullStatement();
                }
                else
                {
                    throw this.CreateUnknownTypeException(xsiType);
                }
            }
            WSRibbonTabSourceReference item = new WSRibbonTabSourceReference();
            // Index 0 guards the Revision child and index 1 guards the Id attribute.
            bool[] flagArray = new bool[3];
            while (base.Reader.MoveToNextAttribute())
            {
                if (!flagArray[1] && ((base.Reader.LocalName == this.id_Id) && (base.Reader.NamespaceURI == this.id54_Item)))
                {
                    // TabId may still carry a menu group prefix at this point.
                    // Read_LegacyRibbonWorkspace splits it off later, when the tab is attached to
                    // a workspace.
                    item.TabId = base.Reader.Value;
                    flagArray[1] = true;
                }
                else if (!this.IsXmlnsAttribute(base.Reader.Name))
                {
                    base.UnknownNode(item);
                }
            }
            base.Reader.MoveToElement();
            if (base.Reader.IsEmptyElement)
            {
                base.Reader.Skip();
                return item;
            }
            base.Reader.ReadStartElement();
            base.Reader.MoveToContent();
            while (base.Reader.NodeType != XmlNodeType.EndElement)
            {
                if (base.Reader.NodeType == XmlNodeType.Element)
                {
                    if (!flagArray[0] && (base.Reader.LocalName == this.id3_Revision))
                    {
                        if (CUIParser.currentFileVersion < PostRioFileVer)
                        {
                            item.SerializedRevision = this.Read3_Revision(false, true);
                            flagArray[0] = true;
                        }
                        else
                        {
                            item.CompatibilityRevision = this.Read3_Revision(false, true);
                            flagArray[0] = true;
                        }
                    }
                    else if (base.Reader.LocalName == this.id3_ModifiedRev)
                    {
                        item.SerializedRevision = this.Read3_Revision(false, true);
                    }
                    else if (base.Reader.LocalName == "RibbonPanel")
                    {
                        // With isNullable false, Read_LegacyWSRibbonPanel returns a new object or
                        // throws. Each RibbonPanel child therefore adds exactly one entry.
                        WSRibbonPanelSourceReference panel = this.Read_LegacyWSRibbonPanel("RibbonPanel", false, true);
                        if (panel != null)
                        {
                            // Panels keeps document order, one entry per RibbonPanel child.
                            item.Panels.Add(panel);
                        }
                    }
                    else
                    {
                        base.UnknownNode(item);
                    }
                }
                else
                {
                    base.UnknownNode(item);
                }
                base.Reader.MoveToContent();
            }
            base.ReadEndElement();
            return item;
        }

        /// <summary>
        /// Fills the existing RibbonRoot o instead of returning a new object. The MajorVersion,
        /// MinorVersion and UserVersion attributes become its SerializedRevision, and the
        /// RibbonContent child is split into its wrapper elements. Results land on o, on the
        /// workspaces reached through o.MenuGroup, and in mLegacyRibbonMetaDataItems, after which
        /// the control IDs are post-processed. An xsi:nil element returns before any of this.
        /// </summary>
        private void Read_LegacyRibbon(bool isNullable, bool checkType, RibbonRoot o)
        {
            if (isNullable && this.ReadNull())
            {
                return;
            }
            if (checkType)
            {
                XmlQualifiedName xsiType = this.GetXsiType();
                if ((xsiType == null) || (xsiType.Name == this.id_Ribbon))
                {
                    NullStatement();
                }
                else
                {
                    throw this.CreateUnknownTypeException(xsiType);
                }
            }
            // Indexes 2, 3 and 4 guard MajorVersion, MinorVersion and UserVersion.
            bool[] flagArray = new bool[5];
            // One Revision object serves all three attribute branches. Whichever version attribute
            // comes first creates it, and the later ones fill their own fields of the same object.
            Revision item = null;
            while (base.Reader.MoveToNextAttribute())
            {
                if (!flagArray[2] && ((base.Reader.LocalName == this.id56_MajorVersion) && (base.Reader.NamespaceURI == this.id54_Item)))
                {
                    if (item == null)
                    {
                        item = new Revision();
                    }
                    // XmlConvert.ToInt32 throws on a value that is not an integer, such as "2.0",
                    // or one outside the Int32 range. The exception propagates out of this reader.
                    item.SerializedMajorVersion = XmlConvert.ToInt32(base.Reader.Value);
                    flagArray[2] = true;
                }
                else if (!flagArray[3] && ((base.Reader.LocalName == this.id57_MinorVersion) && (base.Reader.NamespaceURI == this.id54_Item)))
                {
                    if (item == null)
                    {
                        item = new Revision();
                    }
                    item.SerializedMinorVersion = XmlConvert.ToInt32(base.Reader.Value);
                    flagArray[3] = true;
                }
                else if (!flagArray[4] && ((base.Reader.LocalName == this.id58_UserVersion) && (base.Reader.NamespaceURI == this.id54_Item)))
                {
                    if (item == null)
                    {
                        item = new Revision();
                    }
                    item.SerializedUserVersion = XmlConvert.ToInt32(base.Reader.Value);
                    flagArray[4] = true;
                }
                else if (!this.IsXmlnsAttribute(base.Reader.Name))
                {
                    // Unknown attributes on the Ribbon element are reported against o, the
                    // RibbonRoot being filled.
                    base.UnknownNode(o);
                }
            }
            // Revision attributes on the Ribbon element are assigned only when at least one was
            // present, so an existing SerializedRevision on o is never cleared.
            if (item != null)
            {
                o.SerializedRevision = item;
            }
            base.Reader.MoveToElement();
            // An empty Ribbon element returns here, before PostProcessLegacyRibbonControls, so in
            // that case no control IDs are rewritten.
            if (base.Reader.IsEmptyElement)
            {
                base.Reader.Skip();
                return;
            }
            base.Reader.ReadStartElement();
            base.Reader.MoveToContent();
            while (base.Reader.NodeType != XmlNodeType.EndElement)
            {
                if (base.Reader.NodeType == XmlNodeType.Element)
                {
                    // Only RibbonContent is understood at this level. Each known child wrapper is
                    // opened, its single collection is read, and then the wrapper is closed. This
                    // assumes the collection is the wrapper's first and only child.
                    if (base.Reader.LocalName == "RibbonContent")
                    {
                        // An empty RibbonContent is consumed whole by Skip. Calling
                        // ReadStartElement on it would leave no end tag for the ReadEndElement
                        // below.
                        if (!base.Reader.IsEmptyElement)
                        {
                            base.Reader.ReadStartElement();
                            while (base.Reader.NodeType != XmlNodeType.EndElement)
                            {
                                if (base.Reader.NodeType == XmlNodeType.Element)
                                {
                                    if (base.Reader.LocalName == "RibbonContent.PanelSources")
                                    {
                                        base.Reader.ReadStartElement();
                                        if (base.Reader.LocalName == "RibbonPanelSourceCollection")
                                        {
                                            // Panel sources are read into o, the same RibbonRoot
                                            // that receives the tab sources.
                                            this.Read_LegacyRibbonPanelSourceCollection("RibbonPanelSourceCollection", false, true, o);
                                        }
                                        base.Reader.ReadEndElement();
                                    }
                                    else if (base.Reader.LocalName == "RibbonContent.ContextualTabSets")
                                    {
                                        base.Reader.ReadStartElement();
                                        // Contextual tab sets are skipped without being read.
                                        base.Reader.Skip();
                                        // Skip moves past the one child together with everything
                                        // nested inside it, so ReadEndElement then meets the
                                        // wrapper's end tag.
                                        base.Reader.ReadEndElement();
                                    }
                                    else if (base.Reader.LocalName == "RibbonContent.Workspaces")
                                    {
                                        base.Reader.ReadStartElement();
                                        // Workspace data is read only when the whole owner chain
                                        // down to Workspaces exists. Otherwise ReadEndElement runs
                                        // directly on the collection element, which would fail if
                                        // that element is present.
                                        if ((base.Reader.LocalName == "RibbonWorkspaceCollection")
                                            && (o.MenuGroup != null)
                                            && (o.MenuGroup.CustomizationSection != null)
                                            && (o.MenuGroup.CustomizationSection.Workspaces != null))
                                        {
                                            // Tabs are merged into whatever workspaces the section
                                            // holds at this moment. Workspaces that are not yet
                                            // present cannot be matched.
                                            Read_LegacyRibbonWorkspaceCollection("RibbonWorkspaceCollection", false, true, o.MenuGroup.CustomizationSection.Workspaces);
                                        }
                                        base.Reader.ReadEndElement();
                                    }
                                    else if (base.Reader.LocalName == "RibbonContent.RibbonItemMetaDataCollection")
                                    {
                                        base.Reader.ReadStartElement();
                                        // This fills the dictionary that
                                        // PostProcessLegacyRibbonControls later uses to rewrite
                                        // control IDs.
                                        Read_LegacyRibbonItemMetaDataCollection("RibbonItemMetaDataCollection", false, true, mLegacyRibbonMetaDataItems);
                                        base.Reader.ReadEndElement();
                                    }
                                    else if (base.Reader.LocalName == "RibbonContent.TabSources")
                                    {
                                        base.Reader.ReadStartElement();
                                        if (base.Reader.LocalName == "RibbonTabSourceCollection")
                                        {
                                            this.Read_LegacyRibbonTabSourceCollection("RibbonTabSourceCollection", false, true, o);
                                        }
                                        base.Reader.ReadEndElement();
                                    }
                                    else
                                    {
                                        // Other RibbonContent children are reported against o, and
                                        // UnknownNode consumes the node so the loop moves on.
                                        base.UnknownNode(o);
                                    }
                                }
                                else
                                {
                                    base.UnknownNode(o);
                                }
                                base.Reader.MoveToContent();
                            }
                            // This closes RibbonContent, and the outer loop goes on looking for
                            // further Ribbon children.
                            base.Reader.ReadEndElement();
                        }
                        else
                        {
                            base.Reader.Skip();
                        }
                    }
                    else
                    {
                        // Any Ribbon child other than RibbonContent is reported against o.
                        base.UnknownNode(o);
                    }
                }
                else
                {
                    base.UnknownNode(o);
                }
                base.Reader.MoveToContent();
            }
            // The Ribbon end tag is consumed before post-processing. By then every metadata entry
            // inside this element has been collected.
            base.ReadEndElement();

            // Now deal with legacy support.
            PostProcessLegacyRibbonControls();
        }
      
        /// <summary>
        /// Rewrites legacy control IDs once the whole ribbon has been read. It must run after the
        /// metadata collection is filled, because the IDs are looked up in
        /// mLegacyRibbonMetaDataItems. Items with a null or empty Id are left alone.
        /// </summary>
        private void PostProcessLegacyRibbonControls()
        {
            // If either collection is empty there are not any controls to perform legacy handling for.
            // Do nothing in this case. 
            if (mRibbonControlItems.Count <= 0
                || mLegacyRibbonMetaDataItems.Count <= 0)
            {
                return;
            }

             // Loop through the button controls and corresponding meta data, setting the control ID's to the corrct form.
            foreach (RibbonItem ribbonItem in mRibbonControlItems)
            {
                //  If this ribbon item's ID can  be found in the meta data, legacy support is necessary.
                if (!String.IsNullOrEmpty(ribbonItem.Id))
                {
                    RibbonItem legacyMetaDataItem;
                   
                    // The new ID is built from the stored item's own Id, not from the key. The
                    // result follows legacyItem.Id even if that differs from ribbonItem.Id.
                    if (mLegacyRibbonMetaDataItems.TryGetValue(ribbonItem.Id, out legacyMetaDataItem))
                    {
                        // If they're both toggle buttons or both ribbon controls then fix up the IDs.
                        if (ribbonItem is RibbonToggleButton
                            && legacyMetaDataItem is RibbonToggleButton)
                        {
                            // Only the Id property of items already in mRibbonControlItems
                            // changes. No item is added or removed, so the enumeration carries on.
                            RibbonToggleButton item = ribbonItem as RibbonToggleButton;
                            RibbonToggleButton legacyItem = legacyMetaDataItem as RibbonToggleButton;

                            // The toggle button check comes before the RibbonControl check, so a
                            // toggle button always gets the toggle suffix, whatever else it
                            // derives from. For example, legacy Id "Foo" becomes
                            // "AcFooCommandToggleButton".
                            item.Id = "Ac" + legacyItem.Id + "CommandToggleButton";
                        }
                        else if (ribbonItem is RibbonControl
                            && legacyMetaDataItem is RibbonControl)
                        {
                            RibbonControl item = ribbonItem as RibbonControl;
                            RibbonControl legacyItem = legacyMetaDataItem as RibbonControl;

                            // For example, legacy Id "Foo" becomes "AcFoo". When the two items are
                            // of different kinds, the ID is left unchanged.
                            item.Id = "Ac" + legacyItem.Id;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Reads a RibbonWorkspaceCollection element and passes each RibbonWorkspace child to
        /// Read_LegacyRibbonWorkspace with the same WorkspaceCollection. Nothing new is added to
        /// the collection. Each child only merges tabs into workspaces that are already in it.
        /// </summary>
        private void Read_LegacyRibbonWorkspaceCollection(string name, bool isNullable, bool checkType, WorkspaceCollection workspaces)
        {
            if (isNullable && this.ReadNull())
            {
                return;
            }
            if (checkType)
            {
                XmlQualifiedName xsiType = this.GetXsiType();
                if ((xsiType == null) || (xsiType.Name == name))
                {
                    NullStatement();
                }
                else
                {
                    throw this.CreateUnknownTypeException(xsiType);
                }
            }
            // This collection has no attributes of its own, so every non-xmlns attribute is
            // reported as unknown.
            while (base.Reader.MoveToNextAttribute())
            {
                if (IsXmlnsAttribute(base.Reader.Name))
                {
                    continue;
                }
                base.UnknownNode(workspaces);
            }
            base.Reader.MoveToElement();
            if (base.Reader.IsEmptyElement)
            {
                base.Reader.Skip();
                return;
            }
            base.Reader.ReadStartElement();
            base.Reader.MoveToContent();
            while (base.Reader.NodeType != XmlNodeType.EndElement)
            {
                if (base.Reader.NodeType == XmlNodeType.Element)
                {
                    if (base.Reader.LocalName == "RibbonWorkspace")
                    {
                        // Each RibbonWorkspace child is matched on its own. Two children naming
                        // the same workspace both add their tabs to it.
                        this.Read_LegacyRibbonWorkspace("RibbonWorkspace", false, true, workspaces);
                    }
                    else
                    {
                        // Any other child is reported against the workspace collection.
                        base.UnknownNode(workspaces);
                    }
                }
                else
                {
                    base.UnknownNode(workspaces);
                }
                base.Reader.MoveToContent();
            }
            base.ReadEndElement();
        }

        /// <summary>
        /// Reads one legacy workspace element. Its Id and Title attributes identify the workspace
        /// to update. Its RibbonWorkspace.Tabs child holds RibbonWorkspaceTab wrappers, each
        /// containing one RibbonTab read by Read_RibbonWSRibbonTab. After the element closes, the
        /// collected tabs are added to the WorkspaceTabs of every matching workspace in workspaces.
        /// No Workspace is created, and if none match, the tabs are dropped.
        /// </summary>
        private void Read_LegacyRibbonWorkspace(string name, bool isNullable, bool checkType, WorkspaceCollection workspaces)
        {
            if (isNullable && this.ReadNull())
            {
                return;
            }
            if (checkType)
            {
                XmlQualifiedName xsiType = this.GetXsiType();
                if ((xsiType == null) || ((xsiType.Name == name)))
                {
                    NullStatement();
                }
                else
                {
                    throw this.CreateUnknownTypeException(xsiType);
                }
            }

            // These default to empty strings. An absent Id can then only match workspaces whose
            // ElementID is also empty, and the Name test already refuses empty titles.
            string legacyRibbonTabSetId = "";
            string workspaceTitle = "";

            // Index 1 guards Id and index 2 guards Title.
            bool[] flagArray = new bool[3];
            while (base.Reader.MoveToNextAttribute())
            {
                if (!flagArray[1] && ((base.Reader.LocalName == this.id_Id) && (base.Reader.NamespaceURI == this.id54_Item)))
                {
                    // This is compared with each Workspace.ElementID once the element has been
                    // read.
                    legacyRibbonTabSetId = base.Reader.Value;
                    flagArray[1] = true;
                }
                else if (!flagArray[2] && ((base.Reader.LocalName == this.id_Title) && (base.Reader.NamespaceURI == this.id54_Item)))
                {
                    // This is compared with each Workspace.Name.
                    workspaceTitle = base.Reader.Value;
                    flagArray[2] = true;
                }
                else if (!this.IsXmlnsAttribute(base.Reader.Name))
                {
                    // No object exists yet at this point, so unknown nodes are reported with a
                    // null target.
                    base.UnknownNode(null);
                }
            }
            base.Reader.MoveToElement();
            // An element with attributes but no content returns before matching, so it changes no
            // workspace.
            if (base.Reader.IsEmptyElement)
            {
                base.Reader.Skip();
                return;
            }

            // This stays null until a non-empty RibbonWorkspaceTab is found. An empty or missing
            // Tabs element therefore attaches nothing to any workspace.
            WorkspaceRibbonTabCollection workspaceRibbonTabs = null;

            base.Reader.ReadStartElement();
            base.Reader.MoveToContent();
            while (base.Reader.NodeType != System.Xml.XmlNodeType.EndElement)
            {
                if (base.Reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    // The expected nesting, from outside in, is RibbonWorkspace.Tabs, then
                    // RibbonWorkspaceTabCollection, then RibbonWorkspaceTab, then RibbonTab. Each
                    // level skips an empty element and reports unknown children with a null
                    // target.
                    if (base.Reader.LocalName == "RibbonWorkspace.Tabs")
                    {
                        if (!base.Reader.IsEmptyElement)
                        {
                            base.Reader.ReadStartElement();
                            while (base.Reader.NodeType != System.Xml.XmlNodeType.EndElement)
                            {
                                if (base.Reader.NodeType == System.Xml.XmlNodeType.Element)
                                {
                                    if (base.Reader.LocalName == "RibbonWorkspaceTabCollection")
                                    {
                                        if (!base.Reader.IsEmptyElement)
                                        {
                                            base.Reader.ReadStartElement();
                                            while (base.Reader.NodeType != System.Xml.XmlNodeType.EndElement)
                                            {
                                                if (base.Reader.NodeType == System.Xml.XmlNodeType.Element)
                                                {
                                                    if (base.Reader.LocalName == "RibbonWorkspaceTab")
                                                    {
                                                        if (!base.Reader.IsEmptyElement)
                                                        {
                                                            base.Reader.ReadStartElement();
                                                            // The collection is created on the first non-empty
                                                            // workspace tab and then shared by all later tabs of
                                                            // this workspace element.
                                                            if (workspaceRibbonTabs == null)
                                                            {
                                                                workspaceRibbonTabs = new WorkspaceRibbonTabCollection();
                                                            }

                                                            // The inner element is read as a single RibbonTab.
                                                            // ReadEndElement then expects the closing
                                                            // RibbonWorkspaceTab, so a second child inside one
                                                            // workspace tab would break that call.
                                                            WSRibbonTabSourceReference wsTab = this.Read_RibbonWSRibbonTab("RibbonTab", false, true);
                                                            // With isNullable false, Read_RibbonWSRibbonTab
                                                            // returns an object or throws, so each non-empty
                                                            // RibbonWorkspaceTab adds one tab.
                                                            if (wsTab != null)
                                                            {
                                                                workspaceRibbonTabs.Add(wsTab);
                                                            }

                                                            base.Reader.ReadEndElement();
                                                        }
                                                        else
                                                        {
                                                            // An empty RibbonWorkspaceTab adds no tab and does
                                                            // not create the collection.
                                                            base.Reader.Skip();
                                                        }
                                                    }
                                                    else
                                                    {
                                                        base.UnknownNode(null);
                                                    }
                                                }
                                                else
                                                {
                                                    base.UnknownNode(null);
                                                }
                                                base.Reader.MoveToContent();
                                            }
                                            // This closes RibbonWorkspaceTabCollection.
                                            base.Reader.ReadEndElement();
                                        }
                                        else
                                        {
                                            base.Reader.Skip();
                                        }
                                    }
                                    else
                                    {
                                        base.UnknownNode(null);
                                    }
                                }
                                else
                                {
                                    base.UnknownNode(null);
                                }
                                base.Reader.MoveToContent();
                            }
                            // This closes RibbonWorkspace.Tabs.
                            base.Reader.ReadEndElement();
                        }
                        else
                        {
                            base.Reader.Skip();
                        }
                    }
                    else
                    {
                        base.UnknownNode(null);
                    }
                }
                else
                {
                    base.UnknownNode(null);
                }
                base.Reader.MoveToContent();
            }
            // This closes the RibbonWorkspace element itself. Matching starts only after all of
            // its tabs are collected.
            base.ReadEndElement();


            // Now deal with legacy ribbon content.
            if (workspaceRibbonTabs != null
                && workspaceRibbonTabs.Count > 0)
            {
                // A workspace matches on ElementID equal to the legacy tab set Id, or on an equal
                // non-empty Name. Every matching workspace receives the same tab reference
                // objects; they are not copied per workspace.
                bool tabsResolved = false;
                // For example, Id "WS1" and Title "Drafting" match a workspace whose ElementID is
                // "WS1" whatever its Name, and also one named "Drafting" whatever its ElementID.
                // Both receive the tabs.
                foreach (Workspace ws in workspaces)
                {
                    // If the current workspace has an ID that matches the stored Id or the Title of a current workspace matches the title 
                    // that is being processed as part of this Read function then update the new style ribbon with the legacy
                    // style data.
                    if (ws.ElementID == legacyRibbonTabSetId || 
                        (!String.IsNullOrEmpty(ws.Name) && ws.Name == workspaceTitle))
                    {
                        // Loop through the tabs that were loaded and add them to the
                        // the new style ribbon workspace data.
                        foreach (WSRibbonTabSourceReference tab in workspaceRibbonTabs)
                        {
                            if (!tabsResolved)
                            {
                                // A tab ID without a menu group name falls back to the owning
                                // customization section's menu group, and its TabId stays as read.
                                // When the ID does carry a group, the group is split off and TabId
                                // keeps only the bare ID.
                                string menuGroupName = RibbonUtil.ExtractMenuGroupName(tab.TabId);
                                if (string.IsNullOrEmpty(menuGroupName))
                                {
                                    // This goes through workspaces.Owner.CustomizationSection. For
                                    // a tab ID that carries no group, the collection must
                                    // therefore have an owner that has a section.
                                    tab.MenuGroup = workspaces.Owner.CustomizationSection.MenuGroupName;
                                }
                                else
                                {
                                    tab.MenuGroup = menuGroupName;
                                    tab.TabId = RibbonUtil.ExtractId(tab.TabId);
                                }

                                // This sets MenuGroup to the same value the if/else above already
                                // chose. Only the TabId rewrite in the else branch has an effect
                                // beyond that.
                                tab.MenuGroup = (string.IsNullOrEmpty(menuGroupName) ? workspaces.Owner.CustomizationSection.MenuGroupName : menuGroupName);
                            }
                            // The MenuGroup and TabId values are rewritten only for the first
                            // matching workspace; later ones receive the same rewritten tabs.
                            ws.WorkspaceRibbonRoot.WorkspaceTabs.Add(tab);
                        }
                        // This is set only after the inner loop ends, so every tab is rewritten
                        // while the first matching workspace is being filled.
                        tabsResolved = true;
                    }
                }
            }
        }

        /// <summary>
        /// Reads a panel reference inside a workspace tab. SourceId becomes PanelId after the
        /// rename lookup, IsVisibleInTab sets Show, IsFloating chooses Floating or Docked,
        /// InitialFloatingLocation sets the coordinates, and the three version attributes build a
        /// Revision. Revision and ModifiedRev are the only content children accepted. With
        /// isNullable false, it returns a new object or throws.
        /// </summary>
        private WSRibbonPanelSourceReference Read_LegacyWSRibbonPanel(string name, bool isNullable, bool checkType)
        {
            if (isNullable && this.ReadNull())
            {
                return null;
            }
            if (checkType)
            {
                XmlQualifiedName xsiType = this.GetXsiType();
                if ((xsiType == null) || (xsiType.Name == name))
                {
                    NullStatement();
                }
                else
                {
                    throw this.CreateUnknownTypeException(xsiType);
                }

            }

            WSRibbonPanelSourceReference item = new WSRibbonPanelSourceReference();
            // There are eight flags. Index 0 guards the Revision child. Indexes 1 to 4 guard
            // SourceId, IsVisibleInTab, IsFloating and InitialFloatingLocation. Indexes 5 to 7
            // guard the three version attributes.
            bool[] flagArray = new bool[8];
            // Version attributes on the element build a revision lazily. A Revision child element
            // read afterwards replaces it, because attributes are always processed before content.
            Revision legacyRevision = null;
            while (base.Reader.MoveToNextAttribute())
            {
                if (!flagArray[1] && ((base.Reader.LocalName == this.id_SourceId) && (base.Reader.NamespaceURI == this.id54_Item)))
                {
                    string str;
                    // Old panel source IDs are translated through mRenamedPanelIds, so references
                    // point at the renamed panels. IDs not found in the map are kept as written.
                    if (this.mRenamedPanelIds.TryGetValue(base.Reader.Value, out str))
                    {
                        item.PanelId = str;
                    }
                    else
                    {
                        item.PanelId = base.Reader.Value;
                    }
                    flagArray[1] = true;
                }
                else if (!flagArray[2] && ((base.Reader.LocalName == this.id_IsVisibleInTab) && (base.Reader.NamespaceURI == this.id54_Item)))
                {
                    // Lowercasing first lets values such as "True" pass XmlConvert.ToBoolean,
                    // which accepts only lowercase "true"/"false" or "1"/"0".
                    item.Show = XmlConvert.ToBoolean(base.Reader.Value.ToLower());
                    flagArray[2] = true;
                }
                else if (!flagArray[3] && ((base.Reader.LocalName == this.id_IsFloating) && (base.Reader.NamespaceURI == this.id54_Item)))
                {
                    bool isFloating = XmlConvert.ToBoolean(base.Reader.Value.ToLower());
                    // For example, IsFloating="True" lowercases to "true" and gives Floating,
                    // while "0" gives Docked. If the attribute is absent, Orientation keeps the
                    // value the new object starts with.
                    item.Orientation = isFloating ? RibbonPanelOrient.Floating : RibbonPanelOrient.Docked;
                    flagArray[3] = true;
                }
                else if (!flagArray[4] && ((base.Reader.LocalName == this.id_InitialFloatingLocation) && (base.Reader.NamespaceURI == this.id54_Item)))
                {
                    // This expects "x,y" and truncates toward zero, so "12.7,-3.9" gives X=12 and
                    // Y=-3. Any other number of parts leaves the coordinates unset, while still
                    // marking the attribute as seen. A non-numeric part throws.
                    string[] strArray = base.Reader.Value.Split(new char[] { ',' });
                    if ((strArray != null) && (strArray.Length == 2))
                    {
                        item.XCoordinate = (int)XmlConvert.ToDouble(strArray[0]);
                        item.YCoordinate = (int)XmlConvert.ToDouble(strArray[1]);
                    }
                    flagArray[4] = true;
                }
                else if (!flagArray[5] && ((base.Reader.LocalName == this.id56_MajorVersion) && (base.Reader.NamespaceURI == this.id54_Item)))
                {
                    if (legacyRevision == null)
                    {
                        legacyRevision = new Revision();
                    }
                    legacyRevision.SerializedMajorVersion = XmlConvert.ToInt32(base.Reader.Value);
                    flagArray[5] = true;
                }
                else if (!flagArray[6] && ((base.Reader.LocalName == this.id57_MinorVersion) && (base.Reader.NamespaceURI == this.id54_Item)))
                {
                    if (legacyRevision == null)
                    {
                        legacyRevision = new Revision();
                    }
                    legacyRevision.SerializedMinorVersion = XmlConvert.ToInt32(base.Reader.Value);
                    flagArray[6] = true;
                }
                else if (!flagArray[7] && ((base.Reader.LocalName == this.id58_UserVersion) && (base.Reader.NamespaceURI == this.id54_Item)))
                {
                    if (legacyRevision == null)
                    {
                        legacyRevision = new Revision();
                    }
                    legacyRevision.SerializedUserVersion = XmlConvert.ToInt32(base.Reader.Value);
                    flagArray[7] = true;
                }
                else if (!this.IsXmlnsAttribute(base.Reader.Name))
                {
                    base.UnknownNode(item);
                }
            }
            if (legacyRevision != null)
            {
                item.SerializedRevision = legacyRevision;
            }
            base.Reader.MoveToElement();
            if (base.Reader.IsEmptyElement)
            {
                base.Reader.Skip();
                return item;
            }
            base.Reader.ReadStartElement();
            base.Reader.MoveToContent();
            while (base.Reader.NodeType != XmlNodeType.EndElement)
            {
                if (base.Reader.NodeType == XmlNodeType.Element)
                {
                    if (!flagArray[0] && (base.Reader.LocalName == this.id3_Revision))
                    {
                        // In files at or above PostRioFileVer, the Revision child goes to
                        // CompatibilityRevision. The revision built from attributes then stays in
                        // SerializedRevision unless a ModifiedRev child replaces it.
                        if (CUIParser.currentFileVersion < PostRioFileVer)
                        {
                            item.SerializedRevision = this.Read3_Revision(false, true);
                            flagArray[0] = true;
                        }
                        else
                        {
                            item.CompatibilityRevision = this.Read3_Revision(false, true);
                            flagArray[0] = true;
                        }
                    }
                    else if (base.Reader.LocalName == this.id3_ModifiedRev)
                    {
                        item.SerializedRevision = this.Read3_Revision(false, true);
                    }
                    else
                    {
                        base.UnknownNode(item);
                    }
                }
                else
                {
                    base.UnknownNode(item);
                }
                base.Reader.MoveToContent();
            }
            base.ReadEndElement();
            return item;
        }

        /// <summary>
        /// Reads a collection of RibbonTabSet elements and adds each accepted tab source to
        /// ribbonRoot.RibbonTabSources. ribbonRoot.MenuGroup is passed down to the tab and panel
        /// readers. Nothing is returned.
        /// </summary>
        private void Read_LegacyRibbonTabSetCollection(string name, bool isNullable, bool checkType, RibbonRoot ribbonRoot)
        {
            if (isNullable && this.ReadNull())
            {
                return;
            }
            if (checkType)
            {
                XmlQualifiedName xsiType = this.GetXsiType();
                if ((xsiType == null) || (xsiType.Name == name))
                {
                    NullStatement();
                }
                else
                {
                    throw this.CreateUnknownTypeException(xsiType);
                }
            }

            // Any attribute other than xmlns is reported against RibbonTabSources, which must
            // therefore already exist on ribbonRoot.
            while (base.Reader.MoveToNextAttribute())
            {
                if (IsXmlnsAttribute(base.Reader.Name))
                {
                    continue;
                }
                base.UnknownNode(ribbonRoot.RibbonTabSources);
            }
            base.Reader.MoveToElement();
            if (base.Reader.IsEmptyElement)
            {
                base.Reader.Skip();
                return;
            }
            base.Reader.ReadStartElement();
            base.Reader.MoveToContent();
            while (base.Reader.NodeType != XmlNodeType.EndElement)
            {
                if (base.Reader.NodeType == XmlNodeType.Element)
                {
                    // RibbonTabSet is the only child accepted here. Anything else is reported
                    // against the tab sources collection.
                    if (base.Reader.LocalName == "RibbonTabSet")
                    {
                        // Tab sets that read as null or report that they are not compatible are
                        // discarded rather than added to RibbonTabSources.
                        RibbonTabSource item = this.Read_LegacyRibbonTabSet("RibbonTabSet", false, true, ribbonRoot.MenuGroup);
                        // Ensure this tab has content that is compatible with the 18.1 and higher
                        if (item != null && item.IsCompatible)
                        {
                            // IsCompatible is read on the finished tab, after its panels and
                            // revisions have been filled in.
                            ribbonRoot.RibbonTabSources.Add(item);
                        }
                    }
                    else
                    {
                        base.UnknownNode(ribbonRoot.RibbonTabSources);
                    }
                }
                else
                {
                    base.UnknownNode(ribbonRoot.RibbonTabSources);
                }
                base.Reader.MoveToContent();
            }
            base.ReadEndElement();
            return;
        }

        /// <summary>
        /// Unwraps a RibbonTabSet element. Its Title attribute is held until the RibbonTab child is
        /// read by Read_LegacyRibbonTab. The RibbonTabSource returned is that tab itself, not a
        /// separate set object. It returns null when no RibbonTab child is present.
        /// </summary>
        private RibbonTabSource Read_LegacyRibbonTabSet(string name, bool isNullable, bool checkType, MenuGroup menugroup)
        {
            if (isNullable && this.ReadNull())
            {
                return null;
            }
            if (checkType)
            {
                XmlQualifiedName xsiType = this.GetXsiType();
                if ((xsiType == null) || (xsiType.Name == name))
                {
                    NullStatement();
                }
                else
                {
                    throw this.CreateUnknownTypeException(xsiType);
                }
            }

            // This stays null until a RibbonTab child is read. An empty tab set returns null, and
            // unknown nodes met before the tab are reported with a null target.
            RibbonTabSource legacyRibbonTabSet = null;
            string tabTitle = "";

            bool[] flagArray = new bool[2];
            
            while (base.Reader.MoveToNextAttribute())
            {
                if (!flagArray[1] && ((base.Reader.LocalName == this.id_Title) && (base.Reader.NamespaceURI == this.id54_Item)))
                {
                    tabTitle = base.Reader.Value;
                    flagArray[1] = true;
                }
                else if (!this.IsXmlnsAttribute(base.Reader.Name))
                {
                    base.UnknownNode(legacyRibbonTabSet);
                }
            }
            base.Reader.MoveToElement();
            if (base.Reader.IsEmptyElement)
            {
                base.Reader.Skip();
                // The still-null result goes back to the collection reader, whose null test drops
                // it.
                return legacyRibbonTabSet;
            }
            base.Reader.ReadStartElement();
            base.Reader.MoveToContent();
            while (base.Reader.NodeType != XmlNodeType.EndElement)
            {
                if (base.Reader.NodeType == XmlNodeType.Element)
                {
                    if (base.Reader.LocalName == "RibbonTab")
                    {
                        // When several RibbonTab children are present, each one replaces the
                        // previous, so only the last tab is returned. A non-empty Title attribute
                        // overrides that tab's Text.
                        legacyRibbonTabSet = this.Read_LegacyRibbonTab("RibbonTab", false, true, menugroup);
                        if (legacyRibbonTabSet != null && !String.IsNullOrEmpty(tabTitle))
                        {
                            legacyRibbonTabSet.Text = tabTitle;
                        }
                    }
                    else
                    {
                        base.UnknownNode(legacyRibbonTabSet);
                    }
                }
                else
                {
                    base.UnknownNode(legacyRibbonTabSet);
                }
                base.Reader.MoveToContent();
            }
            base.ReadEndElement();
            return legacyRibbonTabSet;
        }

        /// <summary>
        /// Builds a RibbonTabSource from a legacy RibbonTab. The Id attribute becomes ElementID and
        /// the version attributes build a Revision. Each RibbonPanel child becomes a panel
        /// reference read by Read_LegacyRibbonPanel and appended to Items in document order.
        /// Revision and ModifiedRev children follow the same file version rule as the other readers
        /// here.
        /// </summary>
        private RibbonTabSource Read_LegacyRibbonTab(string name, bool isNullable, bool checkType, MenuGroup menugroup)
        {
            if (isNullable && this.ReadNull())
            {
                return null;
            }
            if (checkType)
            {
                XmlQualifiedName xsiType = this.GetXsiType();
                if ((xsiType == null) || (xsiType.Name == name))
                {
                    NullStatement();
                }
                else
                {
                    throw this.CreateUnknownTypeException(xsiType);
                }
            }
            
            RibbonTabSource item = new RibbonTabSource();
            // Index 0 guards the Revision child, index 1 the Id attribute, and indexes 2 to 4 the
            // three version attributes.
            bool[] flagArray = new bool[6];
            Revision legacyRevision = null;

            while (base.Reader.MoveToNextAttribute())
            {
                if (!flagArray[1] && ((base.Reader.LocalName == this.id_Id) && (base.Reader.NamespaceURI == this.id54_Item)))
                {
                    // The tab's Id attribute goes to ElementID. The toggle button reader, by
                    // contrast, stores its Id attribute in Id and its UID in ElementID.
                    item.ElementID = base.Reader.Value;
                    flagArray[1] = true;
                }
                else if (!flagArray[2] && ((base.Reader.LocalName == this.id56_MajorVersion) && (base.Reader.NamespaceURI == this.id54_Item)))
                {
                    if (legacyRevision == null)
                    {
                        legacyRevision = new Revision();
                    }
                    legacyRevision.SerializedMajorVersion = XmlConvert.ToInt32(base.Reader.Value);
                    flagArray[2] = true;
                }
                else if (!flagArray[3] && ((base.Reader.LocalName == this.id57_MinorVersion) && (base.Reader.NamespaceURI == this.id54_Item)))
                {
                    if (legacyRevision == null)
                    {
                        legacyRevision = new Revision();
                    }
                    legacyRevision.SerializedMinorVersion = XmlConvert.ToInt32(base.Reader.Value);
                    flagArray[3] = true;
                }
                else if (!flagArray[4] && ((base.Reader.LocalName == this.id58_UserVersion) && (base.Reader.NamespaceURI == this.id54_Item)))
                {
                    if (legacyRevision == null)
                    {
                        legacyRevision = new Revision();
                    }
                    legacyRevision.SerializedUserVersion = XmlConvert.ToInt32(base.Reader.Value);
                    flagArray[4] = true;
                }
                else if (!this.IsXmlnsAttribute(base.Reader.Name))
                {
                    base.UnknownNode(item);
                }
            }
            // This is assigned before the content loop. A Revision child in an older file, or any
            // ModifiedRev child, can therefore still replace it.
            if (legacyRevision != null)
            {
                item.SerializedRevision = legacyRevision;
            }
            base.Reader.MoveToElement();
            if (base.Reader.IsEmptyElement)
            {
                base.Reader.Skip();
                return item;
            }
            base.Reader.ReadStartElement();
            base.Reader.MoveToContent();
            while (base.Reader.NodeType != XmlNodeType.EndElement)
            {
                if (base.Reader.NodeType == XmlNodeType.Element)
                {
                    if (!flagArray[0] && (base.Reader.LocalName == this.id3_Revision))
                    {
                        if (CUIParser.currentFileVersion < PostRioFileVer)
                        {
                            item.SerializedRevision = this.Read3_Revision(false, true);
                            flagArray[0] = true;
                        }
                        else
                        {
                            item.CompatibilityRevision = this.Read3_Revision(false, true);
                            flagArray[0] = true;
                        }
                    }
                    else if (base.Reader.LocalName == this.id3_ModifiedRev)
                    {
                        item.SerializedRevision = this.Read3_Revision(false, true);
                    }
                    else if (base.Reader.LocalName == "RibbonPanel")
                    {
                        // Null panels are dropped, so item.Items holds only the panels that were
                        // read.
                        RibbonPanelSourceReference legacyPanelSrc = this.Read_LegacyRibbonPanel("RibbonPanel", false, true, menugroup);
                        // With isNullable false, Read_LegacyRibbonPanel returns an object or
                        // throws, so every RibbonPanel child adds one entry.
                        if (null != legacyPanelSrc)
                        {
                            item.Items.Add(legacyPanelSrc);
                        }
                    }
                    else
                    {
                        base.UnknownNode(item);
                    }
                }
                else
                {
                    base.UnknownNode(item);
                }
                base.Reader.MoveToContent();
            }
            base.ReadEndElement();
            return item;
        }
        
        /// <summary>
        /// Reads a panel reference inside a legacy tab. Only SourceId, mapped through
        /// mRenamedPanelIds, and the three version attributes are read. Unlike
        /// Read_LegacyWSRibbonPanel, it takes no visibility, floating state or location. Revision
        /// and ModifiedRev are the only content children accepted.
        /// </summary>
        private RibbonPanelSourceReference Read_LegacyRibbonPanel(string name, bool isNullable, bool checkType, MenuGroup menugroup)
        {
            if (isNullable && this.ReadNull())
            {
                return null;
            }
            if (checkType)
            {
                XmlQualifiedName xsiType = this.GetXsiType();
                if ((xsiType == null) || (xsiType.Name == name))
                {
                    NullStatement();
                }
                else
                {
                    throw this.CreateUnknownTypeException(xsiType);
                }
            }

            RibbonPanelSourceReference item = new RibbonPanelSourceReference();
            // Index 0 guards the Revision child, index 1 SourceId, and indexes 2 to 4 the three
            // version attributes.
            bool[] flagArray = new bool[6];
            Revision legacyRevision = null;

            while (base.Reader.MoveToNextAttribute())
            {
                if (!flagArray[1] && ((base.Reader.LocalName == this.id_SourceId) && (base.Reader.NamespaceURI == this.id54_Item)))
                {
                    string str;
                    // This uses the same rename mapping as the workspace panel reader, so tab
                    // panels and workspace panels agree on the IDs.
                    if (this.mRenamedPanelIds.TryGetValue(base.Reader.Value, out str))
                    {
                        item.PanelId = str;
                    }
                    else
                    {
                        item.PanelId = base.Reader.Value;
                    }
                    flagArray[1] = true;
                }
                else if (!flagArray[2] && ((base.Reader.LocalName == this.id56_MajorVersion) && (base.Reader.NamespaceURI == this.id54_Item)))
                {
                    if (legacyRevision == null)
                    {
                        legacyRevision = new Revision();
                    }
                    legacyRevision.SerializedMajorVersion = XmlConvert.ToInt32(base.Reader.Value);
                    flagArray[2] = true;
                }
                else if (!flagArray[3] && ((base.Reader.LocalName == this.id57_MinorVersion) && (base.Reader.NamespaceURI == this.id54_Item)))
                {
                    if (legacyRevision == null)
                    {
                        legacyRevision = new Revision();
                    }
                    legacyRevision.SerializedMinorVersion = XmlConvert.ToInt32(base.Reader.Value);
                    flagArray[3] = true;
                }
                else if (!flagArray[4] && ((base.Reader.LocalName == this.id58_UserVersion) && (base.Reader.NamespaceURI == this.id54_Item)))
                {
                    if (legacyRevision == null)
                    {
                        legacyRevision = new Revision();
                    }
                    legacyRevision.SerializedUserVersion = XmlConvert.ToInt32(base.Reader.Value);
                    flagArray[4] = true;
                }
                else if (!this.IsXmlnsAttribute(base.Reader.Name))
                {
                    base.UnknownNode(item);
                }
            }
            if (legacyRevision != null)
            {
                item.SerializedRevision = legacyRevision;
            }
            base.Reader.MoveToElement();
            if (base.Reader.IsEmptyElement)
            {
                base.Reader.Skip();
                return item;
            }
            base.Reader.ReadStartElement();
            base.Reader.MoveToContent();
            while (base.Reader.NodeType != XmlNodeType.EndElement)
            {
                if (base.Reader.NodeType == XmlNodeType.Element)
                {
                    if (!flagArray[0] && (base.Reader.LocalName == this.id3_Revision))
                    {
                        // In a file older than PostRioFileVer, the Revision child replaces any
                        // revision built from the version attributes. In newer files, that
                        // attribute revision stays in SerializedRevision.
                        if (CUIParser.currentFileVersion < PostRioFileVer)
                        {
                            item.SerializedRevision = this.Read3_Revision(false, true);
                            flagArray[0] = true;
                        }
                        else
                        {
                            item.CompatibilityRevision = this.Read3_Revision(false, true);
                            flagArray[0] = true;
                        }
                    }
                    else if (base.Reader.LocalName == this.id3_ModifiedRev)
                    {
                        item.SerializedRevision = this.Read3_Revision(false, true);
                    }
                    else
                    {
                        base.UnknownNode(item);
                    }
                }
                else
                {
                    base.UnknownNode(item);
                }
                base.Reader.MoveToContent();
            }
            // This consumes the panel's end tag and leaves the reader on the next sibling for
            // Read_LegacyRibbonTab's loop.
            base.ReadEndElement();
            return item;
        }
             
    }
}
