/*
 * Reads older-format ribbon customization XML into the ribbon object model. It does so through
 * hand-written methods on a partial XmlSerializationReader, each of which reads one element and
 * its subtree. Collection readers loop over child elements and hand each one to a per-element
 * reader. Rows pass every child through Read_LegacyRibbonItem, which picks a reader by element
 * name, and panel sources can nest inside rows again. Panel sources get new element ids. The
 * old-to-new mapping is kept in mRenamedPanelIds, and panel source references look it up, so panel
 * sources must be read before the tab sources that refer to them. Items whose IsCompatible is
 * false are read fully but not added to their parent.
 */
namespace Autodesk.AutoCAD.Customization
{
    using System.Xml.Serialization;
    using System;
    using System.Xml;
    using System.Xml.Schema;
    using System.Collections.Generic;
    using Autodesk.AutoCAD.Windows;

    internal partial class CuiSerializationReader : System.Xml.Serialization.XmlSerializationReader
    {


        /// <summary>
        /// Fills ribbonRoot.RibbonTabSources from a collection element by reading each
        /// RibbonTabSource child with ribbonRoot.MenuGroup as context; the method adds to the
        /// existing collection and never clears it.
        /// </summary>
        private void Read_LegacyRibbonTabSourceCollection(string name, bool isNullable, bool checkType, RibbonRoot ribbonRoot)
        {
			// When nullable and the element carries xsi:nil, ReadNull consumes it and nothing is
			// added.
			if (isNullable && this.ReadNull())
            {
                return;
            }
            if (checkType)
            {
                // The xsi:type name is compared by reference, as the reader's names are treated as
                // atomized strings, so an explicit type that is not this element's name aborts the
                // whole read with an exception.
                System.Xml.XmlQualifiedName xsiType = this.GetXsiType();
                if (xsiType != null && (object)xsiType.Name != (object)name)
                {
                    throw this.CreateUnknownTypeException(xsiType);
                }
                else
                    this.NullStatement();
            }
            // A collection element has no known attributes, so any attribute other than a
            // namespace declaration is reported as unknown against the target collection.
            while (this.Reader.MoveToNextAttribute())
            {
                if (!this.IsXmlnsAttribute(this.Reader.Name))
                {
                    this.UnknownNode(ribbonRoot.RibbonTabSources);
                }
            }
            this.Reader.MoveToElement();
            // A self-closing element has no children and no end tag, so it is skipped whole and
            // the method returns before ReadStartElement.
            if (this.Reader.IsEmptyElement)
            {
                this.Reader.Skip();
                return;
            }
            // After the start tag, MoveToContent skips whitespace, comments and processing
            // instructions so the loop sees only elements, text or the closing tag.
            this.Reader.ReadStartElement();
            this.Reader.MoveToContent();
            while (this.Reader.NodeType != System.Xml.XmlNodeType.EndElement)
            {
                if (this.Reader.NodeType == System.Xml.XmlNodeType.Element)
                {
					// This is also a reference comparison, so it matches only when the reader
					// hands back the same string instance as the literal; any other child goes to
					// UnknownNode.
					if ((object)this.Reader.LocalName == (object)"RibbonTabSource")
					{
						RibbonTabSource v = this.Read_LegacyRibbonTabSource("RibbonTabSource", false, true, ribbonRoot.MenuGroup);
                        // The tab source is always read, so the reader moves past its subtree, but
                        // it is kept only when marked compatible.
                        if (v.IsCompatible)
                            ribbonRoot.RibbonTabSources.Add(v);
					}
					else
					{
						this.UnknownNode(ribbonRoot.RibbonTabSources);
					}
                }
                else
                {
                    this.UnknownNode(ribbonRoot.RibbonTabSources);
                }
                // Each pass must leave the reader on the next content node; otherwise the
                // EndElement test would see whitespace and the loop would not end.
                this.Reader.MoveToContent();
            }
            // Consumes the collection's closing tag, so the caller resumes on the following
            // sibling.
            this.ReadEndElement();
        }

        /// <summary>
        /// Builds one RibbonTabSource from its attributes and then from its child Revision,
        /// ModifiedRev and RibbonPanelSourceReference elements; menugroup is only passed on to the
        /// reference reader.
        /// </summary>
        private RibbonTabSource Read_LegacyRibbonTabSource(string name, bool isNullable, bool checkType, MenuGroup menugroup)
        {
			if (isNullable && this.ReadNull())
            {
                return null;
            }
            if (checkType)
            {
                System.Xml.XmlQualifiedName xsiType = this.GetXsiType();
                if (xsiType != null && (object)xsiType.Name != (object)name)
                {
                    throw this.CreateUnknownTypeException(xsiType);
                }
                else
                    this.NullStatement();
            }
			RibbonTabSource tbSource = new RibbonTabSource();
		    // Each slot marks one attribute already taken, so a second copy of the same attribute
		    // falls through to UnknownNode; slot 0 belongs to the Revision child element, not to
		    // an attribute.
		    bool[] readFlag = new bool[9];
			// Created only when a MajorVersion, MinorVersion or UserVersion attribute is present;
			// with none of them SerializedRevision stays unset.
			Revision lv_Revision = null;
            while (this.Reader.MoveToNextAttribute())
            {
                // Only the first Alias attribute is added to Aliases; a repeat is treated as
                // unknown.
                if (!readFlag[1] && (object)this.Reader.LocalName == (object)id123_Alias && (object)this.Reader.NamespaceURI == (object)id54_Item)
                {
					tbSource.Aliases.Add(this.Reader.Value);
					readFlag[1] = true;
                }
                else if (!readFlag[2] && (object)this.Reader.LocalName == (object)id_Title && (object)this.Reader.NamespaceURI == (object)id54_Item)
                {
					tbSource.Text = this.Reader.Value;
					readFlag[2] = true;
                }
                else if (!readFlag[3] && (object)this.Reader.LocalName == (object)id75_Name && (object)this.Reader.NamespaceURI == (object)id54_Item)
				{
                    // The literal {x:Null} marks an absent name, so SerializedName is left unset
                    // rather than given that text; an empty value still creates an XlateString
                    // with empty text.
                    if (string.CompareOrdinal("{x:Null}", this.Reader.Value) != 0)
                    {
                        XlateString oName = new XlateString();
                        oName.Text = this.Reader.Value;
                        tbSource.SerializedName = oName;
                    }
				    readFlag[3] = true;
				}
                else if (!readFlag[4] && (object)this.Reader.LocalName == (object)id_Id && (object)this.Reader.NamespaceURI == (object)id54_Item)
                {
					tbSource.ElementID = this.Reader.Value;
					readFlag[4] = true;
                }
				else if (!readFlag[5] && (object)this.Reader.LocalName == (object)id56_MajorVersion && (object)this.Reader.NamespaceURI == (object)id54_Item) {
					// The three version attributes share one Revision, built on whichever of them
					// appears first, so their order in the element does not matter.
					if (lv_Revision == null) lv_Revision = new Revision();
					// XmlConvert.ToInt32 throws on non-numeric text or a value outside the Int32
					// range, which ends the read.
					lv_Revision.SerializedMajorVersion = System.Xml.XmlConvert.ToInt32(this.Reader.Value);
					readFlag[5] = true;
				}
				else if (!readFlag[6] && (object)this.Reader.LocalName == (object)id57_MinorVersion && (object)this.Reader.NamespaceURI == (object)id54_Item) {
					if (lv_Revision == null) lv_Revision = new Revision();
					lv_Revision.SerializedMinorVersion = System.Xml.XmlConvert.ToInt32(this.Reader.Value);
					readFlag[6] = true;
				}
				else if (!readFlag[7] && (object)this.Reader.LocalName == (object)id58_UserVersion && (object)this.Reader.NamespaceURI == (object)id54_Item) {
					if (lv_Revision == null) lv_Revision = new Revision();
					lv_Revision.SerializedUserVersion = System.Xml.XmlConvert.ToInt32(this.Reader.Value);
					readFlag[7] = true;
				}
                else if (!this.IsXmlnsAttribute(this.Reader.Name))
                {
                    this.UnknownNode(tbSource);
                }
            }
            // Assigned before the children are read, so a Revision or ModifiedRev child element
            // can still replace the value built from attributes.
            if (lv_Revision != null)
                tbSource.SerializedRevision = lv_Revision;
            this.Reader.MoveToElement();
            if (this.Reader.IsEmptyElement)
            {
                this.Reader.Skip();
                return tbSource;
            }
            this.Reader.ReadStartElement();
            this.Reader.MoveToContent();
            while (this.Reader.NodeType != System.Xml.XmlNodeType.EndElement)
            {
                if (this.Reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    // The first Revision child goes to SerializedRevision for files older than
                    // PostRioFileVer and to CompatibilityRevision otherwise; a second Revision
                    // child is not matched here and ends up at UnknownNode.
                    if (!readFlag[0] && (object)this.Reader.LocalName == (object)id3_Revision)
                    {
                        if (CUIParser.currentFileVersion < PostRioFileVer)
                        {
                            tbSource.SerializedRevision = this.Read3_Revision(false, true);
                            readFlag[0] = true;
                        }
                        else
                        {
                            tbSource.CompatibilityRevision = this.Read3_Revision(false, true);
                            readFlag[0] = true;
                        }
                    }
                    else if ((object)this.Reader.LocalName == (object)id3_ModifiedRev)
                    {
                        tbSource.SerializedRevision = this.Read3_Revision(false, true);
                    }
                    else if ((object)this.Reader.LocalName == (object)"RibbonPanelSourceReference")
                    {
                        // Panel references are filtered by IsCompatible like tab sources; their
                        // PanelId is already remapped by the time they are added.
                        RibbonPanelSourceReference v = this.Read_LegacyRibbonPanelSourceReference("RibbonPanelSourceReference", false, true, menugroup);
                        if (v.IsCompatible)
                            tbSource.Items.Add(v);
                    }
                    else
                    {
                        this.UnknownNode(tbSource);
                    }
                }
                else
                {
                    this.UnknownNode(tbSource);
                }
                this.Reader.MoveToContent();
            }
            this.ReadEndElement();
			return tbSource;
		}

        /// <summary>
        /// Reads a reference from a tab to a panel source: the PanelSourceId attribute, the version
        /// attributes and Revision or ModifiedRev children.
        /// </summary>
        private RibbonPanelSourceReference Read_LegacyRibbonPanelSourceReference(string name, bool isNullable, bool checkType, MenuGroup menugroup)
        {
			if (isNullable && this.ReadNull())
            {
                return null;
            }
            if (checkType)
            {
                System.Xml.XmlQualifiedName xsiType = this.GetXsiType();
                if (xsiType != null && (object)xsiType.Name != (object)name)
                {
                    throw this.CreateUnknownTypeException(xsiType);
                }
                else
                    this.NullStatement();
            }
			RibbonPanelSourceReference panelSourceRef = new RibbonPanelSourceReference();
		    bool[] readFlag = new bool[6];
			Revision lv_Revision = null;
            while (this.Reader.MoveToNextAttribute())
            {
                if (!readFlag[1] && (object)this.Reader.LocalName == (object)id_PanelSourceId && (object)this.Reader.NamespaceURI == (object)id54_Item)
                {
                    // does Id need to mapped to another id
                    string renamedId;
                    // Panel sources read earlier in this reader got new ids, so the old id is
                    // translated through mRenamedPanelIds; an id with no entry is kept as written,
                    // which is also the result when the panel source has not been read yet.
                    if (mRenamedPanelIds.TryGetValue(this.Reader.Value, out renamedId))
                        panelSourceRef.PanelId = renamedId;
                    else
                        panelSourceRef.PanelId = this.Reader.Value;
                    readFlag[1] = true;
                }
				else if (!readFlag[2] && (object)this.Reader.LocalName == (object)id56_MajorVersion && (object)this.Reader.NamespaceURI == (object)id54_Item) {
					if (lv_Revision == null) lv_Revision = new Revision();
					lv_Revision.SerializedMajorVersion = System.Xml.XmlConvert.ToInt32(this.Reader.Value);
					readFlag[2] = true;
				}
				else if (!readFlag[3] && (object)this.Reader.LocalName == (object)id57_MinorVersion && (object)this.Reader.NamespaceURI == (object)id54_Item) {
					if (lv_Revision == null) lv_Revision = new Revision();
					lv_Revision.SerializedMinorVersion = System.Xml.XmlConvert.ToInt32(this.Reader.Value);
					readFlag[3] = true;
				}
				else if (!readFlag[4] && (object)this.Reader.LocalName == (object)id58_UserVersion && (object)this.Reader.NamespaceURI == (object)id54_Item) {
					if (lv_Revision == null) lv_Revision = new Revision();
					lv_Revision.SerializedUserVersion = System.Xml.XmlConvert.ToInt32(this.Reader.Value);
					readFlag[4] = true;
				}
                else if (!this.IsXmlnsAttribute(this.Reader.Name)) {
                    this.UnknownNode(panelSourceRef);
                }
            }
            if (lv_Revision != null)
                panelSourceRef.SerializedRevision = lv_Revision;
            this.Reader.MoveToElement();
            if (this.Reader.IsEmptyElement)
            {
                this.Reader.Skip();
                return panelSourceRef;
            }
            this.Reader.ReadStartElement();
            this.Reader.MoveToContent();
            while (this.Reader.NodeType != System.Xml.XmlNodeType.EndElement)
            {
                if (this.Reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    if (!readFlag[0] && (object)this.Reader.LocalName == (object)id3_Revision)
                    {
                        if (CUIParser.currentFileVersion < PostRioFileVer)
                        {
                            panelSourceRef.SerializedRevision = this.Read3_Revision(false, true);
                            readFlag[0] = true;
                        }
                        else
                        {
                            panelSourceRef.CompatibilityRevision = this.Read3_Revision(false, true);
                            readFlag[0] = true;
                        }
                    }
                    else if ((object)this.Reader.LocalName == (object)id3_ModifiedRev)
                    {
                        panelSourceRef.SerializedRevision = this.Read3_Revision(false, true);
                    }
                    else
                    {
                        this.UnknownNode(panelSourceRef);
                    }
                }
                else
                {
                    this.UnknownNode(panelSourceRef);
                }
                this.Reader.MoveToContent();
            }
            this.ReadEndElement();
			return panelSourceRef;
		}

        /// <summary>
        /// Collects RibbonItemMetaData children into the caller's dictionary keyed by item Id;
        /// unlike the other collection readers it reports unknown nodes with a null target.
        /// </summary>
        private void Read_LegacyRibbonItemMetaDataCollection(string name, bool isNullable, bool checkType, Dictionary<string, RibbonItem> items)
        {
			if (isNullable && this.ReadNull())
            {
                return;
            }
            if (checkType)
            {
                System.Xml.XmlQualifiedName xsiType = this.GetXsiType();
                if (xsiType != null && (object)xsiType.Name != (object)name)
                {
                    throw this.CreateUnknownTypeException(xsiType);
                }
                else
                    this.NullStatement();
            }
            while (this.Reader.MoveToNextAttribute())
            {
                if (!this.IsXmlnsAttribute(this.Reader.Name))
                {
                    this.UnknownNode(null);
                }
            }
            this.Reader.MoveToElement();
            if (this.Reader.IsEmptyElement)
            {
                this.Reader.Skip();
                return;
            }
            this.Reader.ReadStartElement();
            this.Reader.MoveToContent();
            while (this.Reader.NodeType != System.Xml.XmlNodeType.EndElement)
            {
                if (this.Reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    if (this.Reader.LocalName == "RibbonItemMetaData")
                    {
                        RibbonItem v = this.Read_LegacyRibbonItemMetaData("RibbonItemMetaData", false, true);
                        // Items with a null or empty Id cannot be keyed and are dropped; for
                        // duplicate Ids the first item read wins and later ones are discarded
                        // without notice.
                        if (v != null && !string.IsNullOrEmpty(v.Id) && !items.ContainsKey(v.Id))
                            items.Add(v.Id, v);
                    }
                    else
                    {
                        this.UnknownNode(null);
                    }
                }
                else
                {
                    this.UnknownNode(null);
                }
                this.Reader.MoveToContent();
            }
            this.ReadEndElement();
        }

        /// <summary>
        /// Adds each RibbonPanelSource child to ribbonRoot.RibbonPanelSources, so each panel's id
        /// is renamed and recorded before any tab source reference is resolved.
        /// </summary>
        private void Read_LegacyRibbonPanelSourceCollection(string name, bool isNullable, bool checkType, RibbonRoot ribbonRoot)
        {
			if (isNullable && this.ReadNull())
            {
                return;
            }
            if (checkType)
            {
                System.Xml.XmlQualifiedName xsiType = this.GetXsiType();
                if (xsiType != null && (object)xsiType.Name != (object)name)
                {
                    throw this.CreateUnknownTypeException(xsiType);
                }
                else
                    this.NullStatement();
            }
            while (this.Reader.MoveToNextAttribute())
            {
                if (!this.IsXmlnsAttribute(this.Reader.Name))
                {
                    this.UnknownNode(ribbonRoot.RibbonPanelSources);
                }
            }
            this.Reader.MoveToElement();
            if (this.Reader.IsEmptyElement)
            {
                this.Reader.Skip();
                return;
            }
            this.Reader.ReadStartElement();
            this.Reader.MoveToContent();
            while (this.Reader.NodeType != System.Xml.XmlNodeType.EndElement)
            {
                if (this.Reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    if (this.Reader.LocalName == "RibbonPanelSource")
                    {
                        RibbonPanelSource ribbonPanelSource = this.Read_LegacyRibbonPanelSource("RibbonPanelSource", false, true, ribbonRoot.MenuGroup);
                        // Panel sources are not filtered by IsCompatible here, unlike tab sources
                        // and panel references.
                        if (ribbonPanelSource != null)
                            ribbonRoot.RibbonPanelSources.Add(ribbonPanelSource);
                    }
                    else
                    {
                        this.UnknownNode(ribbonRoot.RibbonPanelSources);
                    }
                }
                else
                {
                    this.UnknownNode(ribbonRoot.RibbonPanelSources);
                }
                this.Reader.MoveToContent();
            }
            this.ReadEndElement();
        }

        /// <summary>
        /// Builds a RibbonItem whose concrete type is chosen from the Name attribute value, then
        /// reads Revision and ModifiedRev children into it.
        /// </summary>
        private RibbonItem Read_LegacyRibbonItemMetaData(string name, bool isNullable, bool checkType)
        {
			if (isNullable && this.ReadNull())
            {
				return null;
			}
            if (checkType)
            {
                System.Xml.XmlQualifiedName xsiType = this.GetXsiType();
                if (xsiType != null && (object)xsiType.Name != (object)name)
                {
                    throw this.CreateUnknownTypeException(xsiType);
                }
                else
                    this.NullStatement();
            }
			// The attribute values are gathered first because the object to fill can only be
			// created once the Name value is known.
			string type = "";
			string lv_Title = "";
			string lv_Text = "";
		    bool[] readFlag = new bool[5];
            while (this.Reader.MoveToNextAttribute())
            {
				if (!readFlag[1] && (object)this.Reader.LocalName == (object)id75_Name && (object)this.Reader.NamespaceURI == (object)id54_Item) {
					type = this.Reader.Value;
					readFlag[1] = true;
				}
                // This test is a plain if, so after a Name attribute is taken the same attribute
                // is still checked against the DisplayName and Text branches that follow.
                if (!readFlag[2] && (object)this.Reader.LocalName == (object)id_DisplayName && (object)this.Reader.NamespaceURI == (object)id54_Item) {
					lv_Title = this.Reader.Value;
					readFlag[2] = true;
				}
				else if (!readFlag[3] && (object)this.Reader.LocalName == (object)id_Text && (object)this.Reader.NamespaceURI == (object)id54_Item) {
					lv_Text = this.Reader.Value;
					readFlag[3] = true;
				}
                else if (!this.IsXmlnsAttribute(this.Reader.Name))
				{
                    this.UnknownNode(null);
                }
            }
			// With no Name value a plain RibbonControlBase is used and the title and text values
			// are dropped.
			RibbonItem lv_Item = null;
			if(string.IsNullOrEmpty(type)) {
				lv_Item = new RibbonControlBase();
			}
			else if(type.Contains("RibbonCommandToggleButton")) {
				RibbonToggleButton lv_Ctrl = new RibbonToggleButton();
				lv_Ctrl.Id = type;
				string[] vals = type.Split(new char[] { '!' });
				if (vals != null && vals.Length == 2)
					lv_Ctrl.Id = vals[1];
				lv_Ctrl.Text = lv_Title;
				// The Text (an overload of DisplayName) property gets its value from the 
				// element if it is found, so if both are defined, the Text (DisplayName) 
				// element value always takes precedence.
				if (!string.IsNullOrEmpty(lv_Text))
					lv_Ctrl.Text = lv_Text;
				lv_Item = lv_Ctrl;
			}
			else {
				// Any other Name value becomes the Id of a RibbonControl unchanged, and title and
				// text are not used.
				RibbonControl lv_Ctrl = new RibbonControl();
				lv_Ctrl.Id = type;
				lv_Item = lv_Ctrl;
			}
            this.Reader.MoveToElement();
            if (this.Reader.IsEmptyElement)
            {
                this.Reader.Skip();
				return lv_Item;
            }
            this.Reader.ReadStartElement();
            this.Reader.MoveToContent();
            while (this.Reader.NodeType != System.Xml.XmlNodeType.EndElement)
            {
                if (this.Reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    // lv_Item is always set by the branches above, so the Revision children below
                    // can be stored on it without a null check.
                    if (!readFlag[0] && (object)this.Reader.LocalName == (object)id3_Revision)
                    {
                        if (CUIParser.currentFileVersion < PostRioFileVer)
                        {
                            lv_Item.SerializedRevision = this.Read3_Revision(false, true);
                            readFlag[0] = true;
                        }
                        else
                        {
                            lv_Item.CompatibilityRevision = this.Read3_Revision(false, true);
                            readFlag[0] = true;
                        }
                    }
                    else if ((object)this.Reader.LocalName == (object)id3_ModifiedRev)
                    {
                        lv_Item.SerializedRevision = this.Read3_Revision(false, true);
                    }
                    else
                    {
                        this.UnknownNode(lv_Item);
                    }
                }
                else
                {
                    this.UnknownNode(lv_Item);
                }
                this.Reader.MoveToContent();
            }
            this.ReadEndElement();
			return lv_Item;
        }

        /// <summary>
        /// Reads a panel source, gives it a new "ID_Panel" id recorded in mRenamedPanelIds, and
        /// fills its Items from RibbonRow children, adding one RibbonPanelBreak.
        /// </summary>
        private RibbonPanelSource Read_LegacyRibbonPanelSource(string name, bool isNullable, bool checkType, MenuGroup menugroup)
        {
			if (isNullable && this.ReadNull())
            {
                return null;
            }
            if (checkType)
            {
                System.Xml.XmlQualifiedName xsiType = this.GetXsiType();
                if (xsiType != null && (object)xsiType.Name != (object)name)
                {
                    throw this.CreateUnknownTypeException(xsiType);
                }
                else
                    this.NullStatement();
            }
			RibbonPanelSource panelSource = new RibbonPanelSource();
		    bool[] readFlag = new bool[10];
			Revision lv_Revision = null;
			// Keeps the id as written, which is the key stored in the rename map alongside the new
			// id.
			string originalId = "";
            while (this.Reader.MoveToNextAttribute())
            {
                if (!readFlag[1] && (object)this.Reader.LocalName == (object)id123_Alias && (object)this.Reader.NamespaceURI == (object)id54_Item)
                {
					panelSource.Aliases.Add(this.Reader.Value);
					readFlag[1] = true;
                }
                else if (!readFlag[2] && (object)this.Reader.LocalName == (object)id_Title && (object)this.Reader.NamespaceURI == (object)id54_Item)
                {
					panelSource.Text = this.Reader.Value;
					readFlag[2] = true;
                }
                else if (!readFlag[3] && (object)this.Reader.LocalName == (object)id_Id && (object)this.Reader.NamespaceURI == (object)id54_Item)
                {
					originalId = this.Reader.Value;
					// Every "ID_" in the old id is removed before the prefix is added, so
					// "ID_Draw" becomes "ID_PanelDraw" and "ID_A_ID_B" becomes "ID_PanelA_B".
					string newId = "ID_Panel" + originalId.Replace("ID_", "");
					// The proposed id, its prefix and the panel go to the section's UID table, and
					// the id it returns is the one used and recorded.
					newId = menugroup.CustomizationSection.UIDTable.IssueUID(newId, "ID_Panel", panelSource);
					// References read later look up this mapping by the old id, so the entry must
					// exist before any tab that refers to the panel is read.
					this.mRenamedPanelIds.Add(this.Reader.Value, newId);
					panelSource.ElementID = newId;
					readFlag[3] = true;
                }
                else if (!readFlag[4] && (object)this.Reader.LocalName == (object)id75_Name && (object)this.Reader.NamespaceURI == (object)id54_Item)
                {
                    if (string.CompareOrdinal("{x:Null}", this.Reader.Value) != 0)
                    {
                        XlateString oName = new XlateString();
                        oName.Text = this.Reader.Value;
                        panelSource.SerializedName = oName;
                    }
                    readFlag[4] = true;
                }
                else if (!readFlag[5] && (object)this.Reader.LocalName == (object)id_RibbonProperty_HiddenInEditor && (object)this.Reader.NamespaceURI == (object)id54_Item)
                {
                    // The value is lower-cased first because XmlConvert.ToBoolean accepts only
                    // "true", "false", "1" and "0", so "True" would otherwise throw.
                    panelSource.IsHiddenInEditor = System.Xml.XmlConvert.ToBoolean(this.Reader.Value.ToLower());
                    readFlag[5] = true;
                }
                else if (!readFlag[6] && (object)this.Reader.LocalName == (object)id56_MajorVersion && (object)this.Reader.NamespaceURI == (object)id54_Item) {
                    if (lv_Revision == null) lv_Revision = new Revision();
                    lv_Revision.SerializedMajorVersion = System.Xml.XmlConvert.ToInt32(this.Reader.Value);
                    readFlag[6] = true;
                }
                else if (!readFlag[7] && (object)this.Reader.LocalName == (object)id57_MinorVersion && (object)this.Reader.NamespaceURI == (object)id54_Item) {
                    if (lv_Revision == null) lv_Revision = new Revision();
                    lv_Revision.SerializedMinorVersion = System.Xml.XmlConvert.ToInt32(this.Reader.Value);
                    readFlag[7] = true;
                }
                else if (!readFlag[8] && (object)this.Reader.LocalName == (object)id58_UserVersion && (object)this.Reader.NamespaceURI == (object)id54_Item) {
                    if (lv_Revision == null) lv_Revision = new Revision();
                    lv_Revision.SerializedUserVersion = System.Xml.XmlConvert.ToInt32(this.Reader.Value);
                    readFlag[8] = true;
                }
                else if (!this.IsXmlnsAttribute(this.Reader.Name))
                {
                    this.UnknownNode(panelSource);
                }
            }
            if (lv_Revision != null)
                panelSource.SerializedRevision = lv_Revision;
            // The parent is set before the children are read and is also set when the element is
            // empty.
            panelSource.Parent = menugroup;
            this.Reader.MoveToElement();
            if (this.Reader.IsEmptyElement)
            {
                this.Reader.Skip();
                return panelSource;
            }
            this.Reader.ReadStartElement();
            this.Reader.MoveToContent();
            // Tracks whether the single RibbonPanelBreak has been placed yet.
            bool addRowBreak = false;
            while (this.Reader.NodeType != System.Xml.XmlNodeType.EndElement)
            {
                if (this.Reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    if (!readFlag[0] && (object)this.Reader.LocalName == (object)id3_Revision)
                    {
                        if (CUIParser.currentFileVersion < PostRioFileVer)
                        {
                            panelSource.SerializedRevision = this.Read3_Revision(false, true);
                            readFlag[0] = true;
                        }
                        else
                        {
                            panelSource.CompatibilityRevision = this.Read3_Revision(false, true);
                            readFlag[0] = true;
                        }
                    }
                    else if ((object)this.Reader.LocalName == (object)"RibbonRow")
                    {
						RibbonRow v = this.Read_LegacyRibbonRow("RibbonRow", false, true, menugroup);
                        if (v.IsCompatible)
                        {
                            // The break goes just before the first compatible row flagged as
                            // slideout, so rows before it stay in the main panel; for example rows
                            // A, B(slideout), C give A, break, B, C.
                            if (!addRowBreak && v.IsInSlideoutPanel)
                            {
                                panelSource.Items.Add(new RibbonPanelBreak());
                                addRowBreak = true;
                            }
                            panelSource.Items.Add(v);
                        }
                        // The flag is cleared on every row read, kept or not, because the added
                        // break now carries the slideout position.
                        v.IsInSlideoutPanel = false;
					}
                    else if ((object)this.Reader.LocalName == (object)id3_ModifiedRev)
                    {
                        panelSource.SerializedRevision = this.Read3_Revision(false, true);
                    }
                    else
                    {
                        this.UnknownNode(panelSource);
                    }
                }
                else
                {
                    this.UnknownNode(panelSource);
                }
                this.Reader.MoveToContent();
            }
            this.ReadEndElement();
            // With no slideout row the break is placed after all rows; an empty panel element
            // returns earlier and gets no break at all.
            if (!addRowBreak)
                panelSource.Items.Add(new RibbonPanelBreak());
            return panelSource;
        }

        /// <summary>
        /// Reads a row with its IsInSlideoutPanel and version attributes, then reads each child
        /// element as a ribbon item chosen by the child's element name.
        /// </summary>
        private RibbonRow Read_LegacyRibbonRow(string name, bool isNullable, bool checkType, MenuGroup menugroup)
        {
			if (isNullable && this.ReadNull())
            {
                return null;
            }
            if (checkType)
            {
                System.Xml.XmlQualifiedName xsiType = this.GetXsiType();
                if (xsiType != null && (object)xsiType.Name != (object)name)
                {
                    throw this.CreateUnknownTypeException(xsiType);
                }
                else
                    this.NullStatement();
            }
			RibbonRow ribbRow = new RibbonRow();
		    bool[] readFlag = new bool[5];
			Revision lv_Revision = null;
            while (this.Reader.MoveToNextAttribute())
            {
                // Lower-cased for the same reason as other boolean attributes, because
                // XmlConvert.ToBoolean rejects "True".
                if (!readFlag[1] && (object)this.Reader.LocalName == (object)id_IsInSlideoutPanel && (object)this.Reader.NamespaceURI == (object)id54_Item)
                {
                    ribbRow.IsInSlideoutPanel = System.Xml.XmlConvert.ToBoolean(this.Reader.Value.ToLower());
                    readFlag[1] = true;
                }
				else if (!readFlag[2] && (object)this.Reader.LocalName == (object)id56_MajorVersion && (object)this.Reader.NamespaceURI == (object)id54_Item) {
					if (lv_Revision == null) lv_Revision = new Revision();
					lv_Revision.SerializedMajorVersion = System.Xml.XmlConvert.ToInt32(this.Reader.Value);
					readFlag[2] = true;
				}
				else if (!readFlag[3] && (object)this.Reader.LocalName == (object)id57_MinorVersion && (object)this.Reader.NamespaceURI == (object)id54_Item) {
					if (lv_Revision == null) lv_Revision = new Revision();
					lv_Revision.SerializedMinorVersion = System.Xml.XmlConvert.ToInt32(this.Reader.Value);
					readFlag[3] = true;
				}
				else if (!readFlag[4] && (object)this.Reader.LocalName == (object)id58_UserVersion && (object)this.Reader.NamespaceURI == (object)id54_Item) {
					if (lv_Revision == null) lv_Revision = new Revision();
					lv_Revision.SerializedUserVersion = System.Xml.XmlConvert.ToInt32(this.Reader.Value);
					readFlag[4] = true;
				}
                else if (!this.IsXmlnsAttribute(this.Reader.Name))
                {
                    this.UnknownNode(ribbRow);
                }
            }
            if (lv_Revision != null)
                ribbRow.SerializedRevision = lv_Revision;
            this.Reader.MoveToElement();
            if (this.Reader.IsEmptyElement)
            {
                this.Reader.Skip();
                return ribbRow;
            }
            this.Reader.ReadStartElement();
            this.Reader.MoveToContent();
            while (this.Reader.NodeType != System.Xml.XmlNodeType.EndElement)
            {
                if (this.Reader.NodeType == System.Xml.XmlNodeType.Element)
				{
					// The child's own local name selects the reader, so any element kind listed in
					// Read_LegacyRibbonItem, including nested rows and panel sources, can appear
					// in a row.
					RibbonItem item = this.Read_LegacyRibbonItem(this.Reader.LocalName, false, true, menugroup);
					// A null result means the name was not recognized and nothing was consumed, so
					// UnknownNode must handle the element for the reader to move past it; a
					// recognized but incompatible item is read and dropped.
					if(item != null) {
						if(item.IsCompatible)
							ribbRow.Items.Add(item);
					}
					else
						this.UnknownNode(ribbRow);
                }
                else
                {
                    this.UnknownNode(ribbRow);
                }
                this.Reader.MoveToContent();
            }
            this.ReadEndElement();
			return ribbRow;
        }

        /// <summary>
        /// Picks the reader for a row child by exact element name and returns null for any other
        /// name without moving the reader; label and IPE toggle elements are read as plain controls
        /// and then have their Id rewritten.
        /// </summary>
        private RibbonItem Read_LegacyRibbonItem(string nodename, bool isNullable, bool checkType, MenuGroup menugroup)
        {
			RibbonItem item = null;
			if(nodename == "RibbonPanelSource")
				item = this.Read_LegacyRibbonPanelSource("RibbonPanelSource",isNullable,checkType,menugroup);
		    else if (nodename == "RibbonCommandButton")
                item = this.Read_LegacyRibbonCommandButton("RibbonCommandButton", isNullable, checkType, menugroup);
            else if (nodename == "RibbonSeparator")
                item = this.Read_LegacyRibbonSeparator("RibbonSeparator", isNullable, checkType, menugroup);
            else if (nodename == "RibbonRow")
                item = this.Read_LegacyRibbonRow("RibbonRow", isNullable, checkType, menugroup);
            else if (nodename == "RibbonRowPanel")
                item = this.Read_LegacyRibbonRowPanel("RibbonRowPanel", isNullable, checkType, menugroup);
            else if (nodename == "RibbonDropDownButton")
                item = this.Read_LegacyRibbonDropDownButton("RibbonDropDownButton", isNullable, checkType, menugroup);
            else if (nodename == "SystemVariableDropDownButton")
                item = this.Read_LegacySystemVariableDropDownButton("SystemVariableDropDownButton", isNullable, checkType, menugroup);
            else if (nodename == "RibbonHwndControl")
                item = this.Read_LegacyRibbonHwndControl("RibbonHwndControl", isNullable, checkType, menugroup);
	        else if (nodename == "RibbonItem")
                item = this.Read_LegacyRibbonControl("RibbonItem", isNullable, checkType, menugroup);
	        else if (nodename == "RibbonLabel")
	        {
	            // Every label gets the same fixed Id, whatever its attributes set.
	            item = this.Read_LegacyRibbonControl("RibbonLabel", isNullable, checkType, menugroup);
	            if (item != null)
	                item.Id = "AcRibbonLabel";
	        }
            else if (nodename == "IPEToggleButton")
            {
                // The Id is rewritten with "ID_" replaced by "Ac" and a suffix added, so "ID_Foo"
                // becomes "AcFooIPEToggleButton".
                item = this.Read_LegacyRibbonControl("IPEToggleButton", isNullable, checkType, menugroup);
                if (item != null)
                    item.Id = item.Id.Replace("ID_", "Ac") + "IPEToggleButton";
            }
            return item;
		}

        /// <summary>
        /// Reads a RibbonHwndControl element into a RibbonControl, taking the Id from ControlName,
        /// the width limits, the element id from UID and the version attributes.
        /// </summary>
        private RibbonItem Read_LegacyRibbonHwndControl(string name, bool isNullable, bool checkType, MenuGroup menugroup)
        {
			if (isNullable && this.ReadNull()) {
                return null;
            }
            if (checkType) {
                System.Xml.XmlQualifiedName xsiType = this.GetXsiType();
                if (xsiType != null && (object)xsiType.Name != (object)name) {
                    throw this.CreateUnknownTypeException(xsiType);
                }
                else
                    this.NullStatement();
            }
            RibbonControl lv_Ctrl = new RibbonControl();
		    bool[] readFlag = new bool[10];
			bool isbialong = false;
			Revision lv_Revision = null;
            while (this.Reader.MoveToNextAttribute())
            {
                if (!readFlag[1] && (object)this.Reader.LocalName == (object)this.id_ControlName && (object)this.Reader.NamespaceURI == (object)id54_Item) {
                    lv_Ctrl.Id = this.Reader.Value;
                    readFlag[1] = true;
                }
				else if (!readFlag[2] && (object)this.Reader.LocalName == (object)id_MinWidth && (object)this.Reader.NamespaceURI == (object)id54_Item) {
					lv_Ctrl.MinWidth = System.Xml.XmlConvert.ToDouble(this.Reader.Value);
					readFlag[2] = true;
				}
				else if (!readFlag[3] && (object)this.Reader.LocalName == (object)id_MaxWidth && (object)this.Reader.NamespaceURI == (object)id54_Item) {
					lv_Ctrl.MaxWidth = System.Xml.XmlConvert.ToDouble(this.Reader.Value);
					readFlag[3] = true;
				}
				else if (!readFlag[4] && (object)this.Reader.LocalName == (object)this.id_Module && (object)this.Reader.NamespaceURI == (object)id54_Item) {
					// The module name is matched ignoring case, and only a match sets the flag;
					// the Id is changed after all attributes are read, so attribute order does not
					// matter.
					if(String.Compare(this.Reader.Value,"AcDashboard.arx",true) == 0)
						isbialong = true;
					readFlag[4] = true;
				}
				else if (!readFlag[5] && (object)this.Reader.LocalName == (object)id56_MajorVersion && (object)this.Reader.NamespaceURI == (object)id54_Item) {
					if (lv_Revision == null) lv_Revision = new Revision();
					lv_Revision.SerializedMajorVersion = System.Xml.XmlConvert.ToInt32(this.Reader.Value);
					readFlag[5] = true;
				}
				else if (!readFlag[6] && (object)this.Reader.LocalName == (object)id57_MinorVersion && (object)this.Reader.NamespaceURI == (object)id54_Item) {
					if (lv_Revision == null) lv_Revision = new Revision();
					lv_Revision.SerializedMinorVersion = System.Xml.XmlConvert.ToInt32(this.Reader.Value);
					readFlag[6] = true;
				}
				else if (!readFlag[7] && (object)this.Reader.LocalName == (object)id58_UserVersion && (object)this.Reader.NamespaceURI == (object)id54_Item) {
					if (lv_Revision == null) lv_Revision = new Revision();
					lv_Revision.SerializedUserVersion = System.Xml.XmlConvert.ToInt32(this.Reader.Value);
					readFlag[7] = true;
				}
				else if (!readFlag[8] && (object)this.Reader.LocalName == (object)id71_UID && (object)this.Reader.NamespaceURI == (object)id54_Item) {
					lv_Ctrl.ElementID = this.Reader.Value;
					readFlag[8] = true;
				}
                else if (!this.IsXmlnsAttribute(this.Reader.Name))
                {
                    // Unlike the other readers, this one passes the number 0 as the object for
                    // unknown attributes.
                    this.UnknownNode(0);
                }
            }

			if (lv_Revision != null)
				lv_Ctrl.SerializedRevision = lv_Revision;
							
			// With the module matched, an Id "Foo" becomes "AcFoo"; without a ControlName
			// attribute the prefix is applied to whatever Id the new control starts with.
			if (isbialong)
				lv_Ctrl.Id = "Ac" + lv_Ctrl.Id;

            this.Reader.MoveToElement();

			// The Id adjustment above happens before this early return, so an empty element still
			// gets the prefixed Id.
			if (this.Reader.IsEmptyElement) {
                this.Reader.Skip();
				return lv_Ctrl;
			}

            this.Reader.ReadStartElement();
            this.Reader.MoveToContent();
            while (this.Reader.NodeType != System.Xml.XmlNodeType.EndElement)
            {
                if (this.Reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    if (!readFlag[0] && (object)this.Reader.LocalName == (object)id3_Revision)
                    {
                        if (CUIParser.currentFileVersion < PostRioFileVer)
                        {
                            lv_Ctrl.SerializedRevision = this.Read3_Revision(false, true);
                            readFlag[0] = true;
                        }
                        else
                        {
                            lv_Ctrl.CompatibilityRevision = this.Read3_Revision(false, true);
                            readFlag[0] = true;
                        }
                    }
                    else if ((object)this.Reader.LocalName == (object)id3_ModifiedRev)
                    {
                        lv_Ctrl.SerializedRevision = this.Read3_Revision(false, true);
                    }
                    else
                    {
                        this.UnknownNode(lv_Ctrl);
                    }
                }
                else
                {
                    this.UnknownNode(lv_Ctrl);
                }
                this.Reader.MoveToContent();
            }
            this.ReadEndElement();
            return lv_Ctrl;
        }
    }
}
