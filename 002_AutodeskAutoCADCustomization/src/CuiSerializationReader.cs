/*
 * Reads a customization document from XML into an existing CustomizationSection object graph,
 * building on the framework's XmlSerializationReader. Read_GenericRootElementHandler looks at the
 * root element and passes it to a reader for the whole section, the workspace list only, or the
 * menu group. The section reader then works down through the file version, header, common
 * configuration and workspace elements; each method consumes its own element from start tag to end
 * tag and leaves the reader on the next node. Some readers fill objects passed in by the caller,
 * others create and return new ones, and element names are matched by reference against the string
 * fields at the end of the class. The file version is stored in the static
 * CUIParser.currentFileVersion while reading, so it has to be read before the common items, whose
 * revision handling depends on it.
 */
namespace Autodesk.AutoCAD.Customization 
{
    using System.Xml;
    using System;
    using System.Xml.Serialization;
    
    internal partial class CuiSerializationReader : System.Xml.Serialization.XmlSerializationReader 
    {

        /// <summary>
        /// Entry point that decides from the root element's local name how much of the target
        /// section to fill. Only the branch taken is read; the rest of o stays as the caller left
        /// it.
        /// </summary>
        public void Read_GenericRootElementHandler(CustomizationSection o) 
        {
            // MoveToContent skips the XML declaration, whitespace, comments and processing
            // instructions, so the check below sees the root element itself.
            this.Reader.MoveToContent();
            if ((Reader.NodeType == System.Xml.XmlNodeType.Element)) 
            {
                // A fresh array of 20 flags, all false, created on each call so no state carries
                // over between documents; it is handed by reference only in the fallback branch
                // below.
                bool[] read21_MenuRoot_RootElements = new bool[20];
                // The (object) casts make this a reference comparison, so it matches only when the
                // id field holds the very same string instance as Reader.LocalName; an equal
                // string held in a different instance does not match.
                if ((object)Reader.LocalName == (object)id1_CustSection) 
                {
                    // A full section: Read1_CustSection consumes the whole root element, so
                    // returning straight away leaves the reader after it.
                    Read1_CustSection(o, false, true);
                    return;
                }
                else
                {
                    if ((object)Reader.LocalName == (object)id50_WorkspaceRoot) 
                    {
                        // A document whose root is only the workspace list fills o.Workspaces and
                        // leaves every other part of the section untouched.
                        Read8_WorkspaceRoot(o.Workspaces, false, true);
                        return;
                    }

                    else
                    {
                        if ((object)Reader.LocalName == (object)id5_MenuGroup) 
                        {
                            // A MenuGroup root fills o.MenuGroup directly, through the same reader
                            // Read1_CustSection uses for a MenuGroup nested in a full section.
                            Read23_MenuGroup(o.MenuGroup, false, true);
                            return;
                        }
                        else
                        {
                            // Any other root name is treated as one of the menu group's root
                            // elements and read into o.MenuGroup; this branch has no return, but
                            // nothing follows the if chain, so control ends here either way.
                            Read_MenuRoot_RootElements(o.MenuGroup, false, true, ref read21_MenuRoot_RootElements);
                        }
                    }
                }
            }
            else
            {
                // Reached when there is no element after MoveToContent, for example at end of
                // input; the node is reported through the serializer's unknown-node handling with
                // no target object.
                base.UnknownNode(null);
            }
        }

        /// <summary>
        /// Fills the given section in place instead of returning a new one. isNullable lets a
        /// caller accept xsi:nil, and checkType rejects an element whose xsi:type names anything
        /// but the section type. Every caller shown passes false and true.
        /// </summary>
        private void Read1_CustSection(CustomizationSection o, bool isNullable, bool checkType) 
        {

            if ((isNullable && base.ReadNull()))
            {
                return;
            }
            System.Xml.XmlQualifiedName xsiType;
            if ((checkType == true))
            {
                // GetXsiType returns null when the element has no xsi:type attribute, so untyped
                // elements pass the check; a mismatching type throws the serializer's unknown-type
                // exception.
                xsiType = base.GetXsiType();
                if (((xsiType != null) 
                            && ((object)xsiType.Name != (object)id1_CustSection)))
                {
                    throw base.CreateUnknownTypeException(xsiType);
                }
            }
            // One flag per child kind: [0] FileVersion, [1] Header, [2] MenuGroup. Once a flag is
            // set, a repeat of that child falls through to UnknownNode, so only the first
            // occurrence is read; children may appear in any order.
            bool[] read2_CustSection = new bool[3];
            // The section element has no attributes of its own: namespace declarations are
            // allowed, and anything else is reported through UnknownNode.
            while (Reader.MoveToNextAttribute())
            {
                if ((!base.IsXmlnsAttribute(Reader.Name)))
                {
                    base.UnknownNode(o);
                }
            }
            // Moves the reader back from the last attribute to the element, which IsEmptyElement
            // and ReadStartElement need.
            Reader.MoveToElement();
            
            // A self-closing section element leaves the passed object untouched; Skip moves past
            // it to the next node.
            if (Reader.IsEmptyElement)
            {
                Reader.Skip();
                return;
            }
            // Consumes the start tag so the loop begins at the first child; MoveToContent then
            // skips whitespace and comments before it.
            Reader.ReadStartElement();
            Reader.MoveToContent();
            // Runs until the section's own end tag. Each branch has to consume its whole child,
            // otherwise the loop would stop inside it; the MoveToContent at the bottom skips
            // whitespace and comments between children.
            while ((Reader.NodeType != System.Xml.XmlNodeType.EndElement))
            {
                if ((Reader.NodeType == System.Xml.XmlNodeType.Element))
                {
                    if ((!(read2_CustSection[0])
                                && ((object)Reader.LocalName == (object)id3_FileVersion)))
                    {
                        // Reading the version also stores it in CUIParser.currentFileVersion,
                        // which Read7_CommonItems later uses. A FileVersion placed after the
                        // Header would leave the common items compared against whatever version
                        // was stored before.
                        o.FileVersionInternal = Read3_FileVersion(false, true);
                        read2_CustSection[0] = true;
                        // Checked only after FileVersionInternal has been assigned, and only the
                        // major part is compared. Example: if CUIFileMajorVersion were 20, a
                        // MajorVersion of 21 throws FileIncompatibleException, while 20 or 19
                        // continue reading.
                        if (o.FileVersionInternal.MajorVersion > CustomizationSection.CUIFileMajorVersion)
                        {
                            throw new FileIncompatibleException();
                        }
                    }
                    else
                    {
                        if ((!(read2_CustSection[1])
                                    && ((object)Reader.LocalName == (object)id4_Header)))
                        {
                            // Header content goes into the section's existing HeaderSection
                            // object, which is never replaced here.
                            Read5_Header(o.HeaderSection, false, true);
                            read2_CustSection[1] = true;
                        }
                        else
                        {
                            if ((!(read2_CustSection[2])
                                        && ((object)Reader.LocalName == (object)id5_MenuGroup)))
                            {
                                Read23_MenuGroup(o.MenuGroup, false, true);
                                read2_CustSection[2] = true;
                            }
                            else
                            {
                                // A repeated FileVersion, Header or MenuGroup, or an unrecognised
                                // element, is reported; UnknownNode also moves the reader past it
                                // so the loop keeps progressing.
                                base.UnknownNode(o);
                            }
                        }
                    }
                }
                else
                {
                    // Text or other non-element content directly inside the section is reported
                    // and skipped in the same way.
                    base.UnknownNode(o);
                }
                Reader.MoveToContent();
            }
            // Consumes the section's end tag, leaving the reader on whatever follows the section.
            ReadEndElement();
        }



        /// <summary>
        /// Builds a new Revision from three integer attributes. The xsi:type may name either
        /// Revision or ModifiedRev, because Read7_CommonItems uses this reader for both element
        /// names.
        /// </summary>
        private Revision Read3_Revision(bool isNullable, bool checkType) 
        {
            if ((isNullable && base.ReadNull()))
            {
                return null;
            }
            System.Xml.XmlQualifiedName xsiType;
            if ((checkType == true))
            {
                xsiType = base.GetXsiType();
                if (((xsiType != null) 
                            && (((object)xsiType.Name != (object)id3_Revision) 
                            && ((object)xsiType.Name != (object)id3_ModifiedRev))))
                {
                    throw base.CreateUnknownTypeException(xsiType);
                }
            }
            Revision rtnModel = new Revision();
            // Indices 2 to 4 guard MajorVersion, MinorVersion and UserVersion. XML already forbids
            // a repeated attribute on one element, so each flag only makes sure the first match is
            // used.
            bool[] read6_Revision = new bool[6];
            while (Reader.MoveToNextAttribute())
            {
                // An attribute must be in the namespace held by id54_Item as well as have the
                // right local name; a same-named attribute in another namespace is reported as
                // unknown.
                if ((!read6_Revision[2] 
                            && (((object)Reader.LocalName == (object)id56_MajorVersion) 
                            && ((object)Reader.NamespaceURI == (object)id54_Item))))
                {
                    // XmlConvert.ToInt32 parses with XML rules: "18" gives 18, while "18.0", an
                    // empty value, or a value outside the Int32 range throws FormatException or
                    // OverflowException, which ends the whole read.
                    rtnModel.SerializedMajorVersion = System.Xml.XmlConvert.ToInt32(Reader.Value);
                    read6_Revision[2] = true;
                }
                else
                {
                    if ((!read6_Revision[3] 
                                && (((object)Reader.LocalName == (object)id57_MinorVersion) 
                                && ((object)Reader.NamespaceURI == (object)id54_Item))))
                    {
                        rtnModel.SerializedMinorVersion = System.Xml.XmlConvert.ToInt32(Reader.Value);
                        read6_Revision[3] = true;
                    }
                    else
                    {
                        if ((!read6_Revision[4] 
                                    && (((object)Reader.LocalName == (object)id58_UserVersion) 
                                    && ((object)Reader.NamespaceURI == (object)id54_Item))))
                        {
                            rtnModel.SerializedUserVersion = System.Xml.XmlConvert.ToInt32(Reader.Value);
                            read6_Revision[4] = true;
                        }
                        else
                        {
                            // Any other attribute except a namespace declaration goes to
                            // UnknownNode; the revision object is still returned.
                            if ((!base.IsXmlnsAttribute(Reader.Name)))
                            {
                                base.UnknownNode(rtnModel);
                            }
                        }
                    }
                }
            }
            Reader.MoveToElement();
            
            // The usual form: a self-closing element that carries only attributes, returned as
            // soon as the attributes are parsed.
            if (Reader.IsEmptyElement)
            {
                Reader.Skip();
                return rtnModel;
            }
            Reader.ReadStartElement();
            Reader.MoveToContent();
            // A revision has no child content, so any element or text inside it is reported and
            // skipped until the end tag.
            while ((Reader.NodeType != System.Xml.XmlNodeType.EndElement))
            {
                if ((Reader.NodeType == System.Xml.XmlNodeType.Element))
                {
                    base.UnknownNode(rtnModel);
                }
                else
                {
                    base.UnknownNode(rtnModel);
                }
                Reader.MoveToContent();
            }
            ReadEndElement();
            return rtnModel;
        }

        /// <summary>
        /// Same scheme as Read3_Revision, with an IncrementalVersion attribute added. Only
        /// FileVersion is accepted as an explicit xsi:type.
        /// </summary>
        private FileVersion Read3_FileVersion(bool isNullable, bool checkType) 
        {
            if ((isNullable && base.ReadNull()))
            {
                return null;
            }
            System.Xml.XmlQualifiedName xsiType;
            if ((checkType == true))
            {
                xsiType = base.GetXsiType();
                if (((xsiType != null) 
                            && ((object)xsiType.Name != (object)id3_FileVersion)))
                {
                    throw base.CreateUnknownTypeException(xsiType);
                }
            }

            FileVersion rtnModel = new FileVersion();
            // Stored in the static CUIParser.currentFileVersion before any attribute is parsed, so
            // the shared field already points at this object even if a later attribute fails to
            // parse. Read7_CommonItems reads it to decide where a revision goes.
            CUIParser.currentFileVersion = rtnModel;
            // Flags [2] to [5] guard MajorVersion, MinorVersion, IncrementalVersion and
            // UserVersion, in that order.
            bool[] read7_FileVersion = new bool[6];
            while (Reader.MoveToNextAttribute())
            {
                if ((!read7_FileVersion[2] 
                            && (((object)Reader.LocalName == (object)id56_MajorVersion) 
                            && ((object)Reader.NamespaceURI == (object)id54_Item))))
                {
                    rtnModel.SerializedMajorVersion = System.Xml.XmlConvert.ToInt32(Reader.Value);
                    read7_FileVersion[2] = true;
                }
                else
                {
                    if ((!read7_FileVersion[3] 
                                && (((object)Reader.LocalName == (object)id57_MinorVersion) 
                                && ((object)Reader.NamespaceURI == (object)id54_Item))))
                    {
                        rtnModel.SerializedMinorVersion = System.Xml.XmlConvert.ToInt32(Reader.Value);
                        read7_FileVersion[3] = true;
                    }
                    else
                    {
                        // Matched against id57_IncrementalVersion, a different field from
                        // id57_MinorVersion despite the shared number; each is compared by
                        // reference.
                        if ((!read7_FileVersion[4] 
                                    && (((object)Reader.LocalName == (object)id57_IncrementalVersion) 
                                    && ((object)Reader.NamespaceURI == (object)id54_Item))))
                        {
                            rtnModel.SerializedIncrementalVersion = System.Xml.XmlConvert.ToInt32(Reader.Value);
                            read7_FileVersion[4] = true;
                        }
                        else
                        {
                            if ((!read7_FileVersion[5] 
                                        && (((object)Reader.LocalName == (object)id58_UserVersion) 
                                        && ((object)Reader.NamespaceURI == (object)id54_Item))))
                            {
                                rtnModel.SerializedUserVersion = System.Xml.XmlConvert.ToInt32(Reader.Value);
                                read7_FileVersion[5] = true;
                            }
                            else
                            {
                                if ((!base.IsXmlnsAttribute(Reader.Name)))
                                {
                                    base.UnknownNode(rtnModel);
                                }
                            }
                        }
                    }
                }
            }
            Reader.MoveToElement();
            // A self-closing version element is the usual case; all values have already been taken
            // from the attributes.
            if (Reader.IsEmptyElement)
            {
                Reader.Skip();
                return rtnModel;
            }
            Reader.ReadStartElement();
            Reader.MoveToContent();
            // Any child element or text inside the version element is reported and skipped.
            while ((Reader.NodeType != System.Xml.XmlNodeType.EndElement))
            {
                if ((Reader.NodeType == System.Xml.XmlNodeType.Element))
                {
                    base.UnknownNode(rtnModel);
                }
                else
                {
                    base.UnknownNode(rtnModel);
                }
                Reader.MoveToContent();
            }
            ReadEndElement();
            return rtnModel;
        }


        /// <summary>
        /// Fills an existing HeaderSection in place. CommonConfiguration, WorkspaceRoot and
        /// FileReferences are each read at most once, in any order; repeats and unknown children
        /// are reported.
        /// </summary>
        private void Read5_Header(HeaderSection o, bool isNullable, bool checkType) 
        {
            if ((isNullable && base.ReadNull()))
            {
                return;
            }
            System.Xml.XmlQualifiedName xsiType;
            if ((checkType == true))
            {
                xsiType = base.GetXsiType();
                if (((xsiType != null) 
                            && ((object)xsiType.Name != (object)id4_Header)))
                {
                    throw base.CreateUnknownTypeException(xsiType);
                }
            }
            bool[] read7_Header = new bool[4];
            while (Reader.MoveToNextAttribute())
            {
                if ((!base.IsXmlnsAttribute(Reader.Name)))
                {
                    base.UnknownNode(o);
                }
            }
            Reader.MoveToElement();
            if (Reader.IsEmptyElement)
            {
                Reader.Skip();
                return;
            }
            Reader.ReadStartElement();
            Reader.MoveToContent();
            while ((Reader.NodeType != System.Xml.XmlNodeType.EndElement))
            {
                if ((Reader.NodeType == System.Xml.XmlNodeType.Element))
                {
                    if ((!read7_Header[1] 
                                && ((object)Reader.LocalName == (object)id52_CommonConfiguration)))
                    {
                        // Fills the header's existing CommonConfiguration object rather than
                        // assigning a new one.
                        Read6_CommonConfiguration(o.CommonConfiguration, false, true);
                        read7_Header[1] = true;
                    }
                    else
                    {
                        if ((!read7_Header[2] 
                                    && ((object)Reader.LocalName == (object)id50_WorkspaceRoot)))
                        {
                            // Header workspaces go into HeaderSection.Workspaces; the same reader
                            // fills CustomizationSection.Workspaces when the workspace list is the
                            // document root.
                            Read8_WorkspaceRoot(o.Workspaces, false, true);
                            read7_Header[2] = true;
                        }
                        else
                        {
                            if ((!read7_Header[3] 
                                        && ((object)Reader.LocalName == (object)id_FileReferences)))
                            {
                                // A new FileReferences is created before reading, so the header's
                                // previous object is replaced when this element is present and
                                // left alone when it is absent.
                                o.FileReferences = new FileReferences();
                                Read_FileReferences(o.FileReferences, false, true);
                                read7_Header[3] = true;
                            }
                            else
                            {
                                base.UnknownNode(o);
                            }
                        }
                    }
                }
                else
                {
                    base.UnknownNode(o);
                }
                Reader.MoveToContent();
            }
            ReadEndElement();
        }

        /// <summary>
        /// Fills a FileReferences whose only recognised child is ToolTipFileReferences, read once
        /// and assigned; other children and attributes are reported.
        /// </summary>
        private void Read_FileReferences(
                FileReferences o, bool isNullable, bool checkType)
        {
            if (isNullable && base.ReadNull())
            {
                return;
            }
            if (checkType == true)
            {
                var xsiType = base.GetXsiType();
                if (xsiType != null &&
                        (object)xsiType.Name != (object)id_FileReferences)
                {
                    throw base.CreateUnknownTypeException(xsiType);
                }
            }

            bool[] read1 = new bool[3];
            // Namespace declarations are skipped with continue, and every other attribute is
            // reported against o.
            while (Reader.MoveToNextAttribute())
            {
                if (base.IsXmlnsAttribute(Reader.Name))
                {
                    continue;
                }
                base.UnknownNode(o);
            }

            Reader.MoveToElement();
            if (Reader.IsEmptyElement)
            {
                Reader.Skip();
                return;
            }


            Reader.ReadStartElement();
            Reader.MoveToContent();
            while (Reader.NodeType != System.Xml.XmlNodeType.EndElement)
            {
                if (Reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    // The first ToolTipFileReferences child replaces the property's value; a
                    // second one falls through to UnknownNode.
                    if (!read1[1] &&
                            (object)Reader.LocalName == (object)id_ToolTipFileReferences)
                    {
                        o.ToolTipFileReferences = 
                            Read_ToolTipFileReferences(false, true);
                        read1[1] = true;
                    }
                    else
                    {
                        base.UnknownNode(o);
                    }
                }
                else
                {
                    base.UnknownNode(o);
                }
                Reader.MoveToContent();
            }
            ReadEndElement();
        }

        /// <summary>
        /// Creates a ToolTipFileReferences whose only recognised child is the content-sources list,
        /// read once. A self-closing element returns an empty object; null comes back only for
        /// xsi:nil when isNullable is true, and every caller shown passes false.
        /// </summary>
        private ToolTipFileReferences Read_ToolTipFileReferences(
                bool isNullable, bool checkType)
        {
            if (isNullable && base.ReadNull())
            {
                return null;
            }
            System.Xml.XmlQualifiedName xsiType;
            if (checkType == true)
            {
                xsiType = base.GetXsiType();
                if (xsiType != null && 
                        (object)xsiType.Name != (object)id_ToolTipFileReferences)
                {
                    throw base.CreateUnknownTypeException(xsiType);
                }
            }

            var rtnModel = new ToolTipFileReferences();
            bool[] read2 = new bool[2];
            while (Reader.MoveToNextAttribute())
            {
                if (base.IsXmlnsAttribute(Reader.Name))
                {
                    continue;
                }
                base.UnknownNode(rtnModel);
            }
            Reader.MoveToElement();
            if (Reader.IsEmptyElement)
            {
                Reader.Skip();
                return rtnModel;
            }


            Reader.ReadStartElement();
            Reader.MoveToContent();
            while (Reader.NodeType != System.Xml.XmlNodeType.EndElement)
            {
                if (Reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    if (!read2[0] &&
                            (object)Reader.LocalName ==
                            (object)id_FileRefContentSources)
                    {
                        // The returned list object replaces ContentSources; a repeated
                        // content-sources child is reported instead.
                        rtnModel.ContentSources =
                            Read_ToolTipDefaultContentSources(false, true);
                        read2[0] = true;
                    }
                    else
                    {
                        base.UnknownNode(rtnModel);
                    }
                }
                else
                {
                    base.UnknownNode(rtnModel);
                }
                Reader.MoveToContent();
            }
            ReadEndElement();
            return rtnModel;
        }

        /// <summary>
        /// Collects the text of each content-source child into rtnModel.ContentSources in document
        /// order. There are no once-only flags, so every matching child is added, duplicates
        /// included.
        /// </summary>
        private ToolTipDefaultContentSources Read_ToolTipDefaultContentSources(
                bool isNullable, bool checkType)
        {
            if (isNullable && base.ReadNull())
            {
                return null;
            }

            System.Xml.XmlQualifiedName xsiType;
            if (checkType == true)
            {
                xsiType = base.GetXsiType();
                if (xsiType != null &&
                        (object)xsiType.Name != (object)id_ToolTipFileReferences)
                {
                    throw base.CreateUnknownTypeException(xsiType);
                }
            }

            // ContentSources has to exist already on a new ToolTipDefaultContentSources, because
            // the loop below adds to it without creating it.
            ToolTipDefaultContentSources rtnModel =
                new ToolTipDefaultContentSources();
            while (Reader.MoveToNextAttribute())
            {
                if (base.IsXmlnsAttribute(Reader.Name))
                {
                    continue;
                }
                base.UnknownNode(rtnModel);
            }
            Reader.MoveToElement();
            if (Reader.IsEmptyElement)
            {
                Reader.Skip();
                return rtnModel;
            }

            Reader.ReadStartElement();
            Reader.MoveToContent();
            while (Reader.NodeType != System.Xml.XmlNodeType.EndElement)
            {

                if (Reader.NodeType == System.Xml.XmlNodeType.Element)
                {
                    if ((object)Reader.LocalName ==
                            (object)id_FileRefContentSource)
                    {
                        // ReadElementString returns the element's text and moves past its end tag,
                        // so the reader needs no extra advance. For example, an element with the
                        // text a.xml adds "a.xml", an empty element adds "", and an element with
                        // child elements throws XmlException.
                        rtnModel.ContentSources.Add(
                            Reader.ReadElementString());
                    }
                    else
                    {
                        base.UnknownNode(rtnModel);
                    }
                }
                else 
                {
                    base.UnknownNode(rtnModel);
                }
                Reader.MoveToContent();
            }
            ReadEndElement();
            return rtnModel;
        }

        /// <summary>
        /// Fills an existing CommonConfiguration. Its only recognised child is CommonItems, read
        /// once; the newly built object is assigned and replaces any earlier value.
        /// </summary>
        private void Read6_CommonConfiguration(CommonConfiguration o, bool isNullable, bool checkType) 
        {
            if ((isNullable && base.ReadNull()))
            {
                return;
            }
            System.Xml.XmlQualifiedName xsiType;
            if ((checkType == true))
            {
                xsiType = base.GetXsiType();
                if (((xsiType != null) 
                            && ((object)xsiType.Name != (object)id52_CommonConfiguration)))
                {
                    throw base.CreateUnknownTypeException(xsiType);
                }
            }
            bool[] read8_CommonConfiguration = new bool[3];
            while (Reader.MoveToNextAttribute())
            {
                if ((!base.IsXmlnsAttribute(Reader.Name)))
                {
                    base.UnknownNode(o);
                }
            }
            Reader.MoveToElement();
            if (Reader.IsEmptyElement)
            {
                Reader.Skip();
                return;
            }
            Reader.ReadStartElement();
            Reader.MoveToContent();
            while ((Reader.NodeType != System.Xml.XmlNodeType.EndElement))
            {
                if ((Reader.NodeType == System.Xml.XmlNodeType.Element))
                {
                    if ((!read8_CommonConfiguration[1] 
                                && ((object)Reader.LocalName == (object)id51_CommonItems)))
                    {
                        o.CommonItems = Read7_CommonItems(false, true);
                        read8_CommonConfiguration[1] = true;
                    }
                    else
                    {
                        base.UnknownNode(o);
                    }
                }
                else
                {
                    base.UnknownNode(o);
                }
                Reader.MoveToContent();
            }
            ReadEndElement();
        }

        /// <summary>
        /// Builds CommonItems from revision elements and partial-menu file paths. Where a revision
        /// goes depends on the file version stored earlier in CUIParser.currentFileVersion by
        /// Read3_FileVersion.
        /// </summary>
        private CommonItems Read7_CommonItems(bool isNullable, bool checkType) 
        {
            if ((isNullable && base.ReadNull()))
            {
                return null;
            }
            System.Xml.XmlQualifiedName xsiType;
            if ((checkType == true))
            {
                xsiType = base.GetXsiType();
                if (((xsiType != null) 
                            && ((object)xsiType.Name != (object)id51_CommonItems)))
                {
                    throw base.CreateUnknownTypeException(xsiType);
                }
            }
            CommonItems rtnModel = new CommonItems();
            bool[] read9_CommonItems = new bool[2];

            while (Reader.MoveToNextAttribute())
            {
                if ((!base.IsXmlnsAttribute(Reader.Name)))
                {
                    base.UnknownNode(rtnModel);
                }
            }
            Reader.MoveToElement();
            if (Reader.IsEmptyElement)
            {
                Reader.Skip();
                return rtnModel;
            }
            Reader.ReadStartElement();
            Reader.MoveToContent();

            while ((Reader.NodeType != System.Xml.XmlNodeType.EndElement))
            {
                if ((Reader.NodeType == System.Xml.XmlNodeType.Element))
                {
                    // The first Revision element is routed by file version: below PostRioFileVer
                    // it becomes SerializedRevision, at or above it becomes CompatibilityRevision.
                    // A second Revision element is reported as unknown.
                    if ((!read9_CommonItems[0] 
                                && ((object)Reader.LocalName == (object)id3_Revision)))
                    {
                        if( CUIParser.currentFileVersion < PostRioFileVer )
                        {
                            rtnModel.SerializedRevision = Read3_Revision( false, true );
                            read9_CommonItems[ 0 ] = true;
                        }
                        else
                        {
                            rtnModel.CompatibilityRevision = Read3_Revision( false, true );
                            read9_CommonItems[ 0 ] = true;
                        }
                    }
                    else
                    {
                        // ModifiedRev has no once-only flag, so every one is read and the last one
                        // wins. It overwrites SerializedRevision, including one set by an
                        // older-version Revision above. Example: in a file at or above
                        // PostRioFileVer with a Revision followed by a ModifiedRev, the first goes
                        // to CompatibilityRevision and the second to SerializedRevision.
                        if ((object)Reader.LocalName == (object)id3_ModifiedRev)
                        {
                            rtnModel.SerializedRevision = Read3_Revision(false, true);
                        }
                        else
                        {

                            if ((object)Reader.LocalName == (object)id72_PartialMenuFile)
                            {
                                // The path is taken exactly as written; File.Exists resolves a
                                // relative path against the process's current directory.
                                String pfFile = Reader.ReadElementString();

                                //try to find the file if we got the wrong path from the cuix
                                if ( !System.IO.File.Exists( pfFile ) )
                                {
                                    string fullPath = null;
                                    // The host lookup runs only when HostServices is set and the
                                    // path does not exist. A null result keeps the original
                                    // string, so a path that still cannot be found is added
                                    // anyway.
                                    if ( CustomizationSection.HostServices != null )
                                        fullPath = CustomizationSection.HostServices.FindFile( pfFile );
                                    
                                    if ( fullPath != null )
                                        pfFile = fullPath;
                                }
                                // The path is kept as written (the collection looks names up
                                // without case). Duplicates are not filtered here.
                                rtnModel.PartialMenuCollection.Add( pfFile );
                            }
                            else
                            {
                                base.UnknownNode(rtnModel);
                            }
                        }
                    }
                }
                else
                {
                    base.UnknownNode(rtnModel);
                }
                Reader.MoveToContent();
            }
            ReadEndElement();
            return rtnModel;
        }

        /// <summary>
        /// Fills an existing WorkspaceCollection. WorkspaceConfigRoot is read once into
        /// o.WorkspaceConfigurations; Workspace elements may repeat, and each one is read in full.
        /// </summary>
        private void Read8_WorkspaceRoot(WorkspaceCollection o, bool isNullable, bool checkType) 
        {
            if ((isNullable && base.ReadNull()))
            {
                return;
            }
            System.Xml.XmlQualifiedName xsiType;
            if ((checkType == true))
            {
                xsiType = base.GetXsiType();
                if (((xsiType != null) 
                            && ((object)xsiType.Name != (object)id50_WorkspaceRoot)))
                {
                    throw base.CreateUnknownTypeException(xsiType);
                }
            }
            bool[] read10_WorkspaceRoot = new bool[4];

            while (Reader.MoveToNextAttribute())
            {
                if ((!base.IsXmlnsAttribute(Reader.Name)))
                {
                    base.UnknownNode(o);
                }
            }
            Reader.MoveToElement();
            if (Reader.IsEmptyElement)
            {
                Reader.Skip();
                return;
            }
            Reader.ReadStartElement();
            Reader.MoveToContent();
            while ((Reader.NodeType != System.Xml.XmlNodeType.EndElement))
            {
                if ((Reader.NodeType == System.Xml.XmlNodeType.Element))
                {
                    if ((!read10_WorkspaceRoot[1] 
                                && ((object)Reader.LocalName == (object)id49_WorkspaceConfigRoot)))
                    {
                        // Fills the collection's existing configuration container; a second
                        // WorkspaceConfigRoot, or one that comes after the flag is set, is
                        // reported as unknown.
                        Read9_WorkspaceConfigRoot(o.WorkspaceConfigurations, false, true);
                        read10_WorkspaceRoot[1] = true;
                    }
                    else
                    {
                        if (((object)Reader.LocalName == (object)id47_Workspace))
                        {
                            // Each Workspace is parsed completely even if it is then dropped,
                            // which leaves the reader after it. Only workspaces whose IsCompatible
                            // is true are added; the others are left out of the result without any
                            // report.
                            Workspace cui_workspace = Read12_Workspace(false, true);
                            if (cui_workspace.IsCompatible == true)
                            {
                                o.Add(cui_workspace);
                            }
                        }
                        else
                        {
                            base.UnknownNode(o);
                        }
                    }
                }
                else
                {
                    base.UnknownNode(o);
                }
                Reader.MoveToContent();
            }
            ReadEndElement();
        }

        /// <summary>
        /// Adds compatible WorkspaceConfig children to o.WorkspaceConfigs and reports any other
        /// child. There are no once-only flags, so every config element is processed.
        /// </summary>
        private void Read9_WorkspaceConfigRoot(WorkspaceConfigurationCollection o, bool isNullable, bool checkType) 
        {
            if ((isNullable && base.ReadNull()))
            {
                return;
            }
            System.Xml.XmlQualifiedName xsiType;
            if ((checkType == true))
            {
                xsiType = base.GetXsiType();
                if (((xsiType != null) 
                            && ((object)xsiType.Name != (object)id49_WorkspaceConfigRoot)))
                {
                    throw base.CreateUnknownTypeException(xsiType);
                }
            }

            while (Reader.MoveToNextAttribute())
            {
                if ((!base.IsXmlnsAttribute(Reader.Name)))
                {
                    base.UnknownNode(o);
                }
            }
            Reader.MoveToElement();
            if (Reader.IsEmptyElement)
            {
                Reader.Skip();
                return;
            }
            Reader.ReadStartElement();
            Reader.MoveToContent();

            while ((Reader.NodeType != System.Xml.XmlNodeType.EndElement))
            {
                if ((Reader.NodeType == System.Xml.XmlNodeType.Element))
                {
                    if ((object)Reader.LocalName == (object)id48_WorkspaceConfig)
                    {
                        // With no list to add to, Skip consumes the whole element including its
                        // children, so the loop continues without building an object.
                        if( o.WorkspaceConfigs == null )
                            Reader.Skip();
                        else
                        {
                            // Read in full before the compatibility check, as with workspaces;
                            // configs whose IsCompatible is false are discarded after parsing.
                            WorkspaceConfig cui_workspaceconfig = Read10_WorkspaceConfig( false, true );
                            if ( cui_workspaceconfig.IsCompatible == true )
                            {
                                o.WorkspaceConfigs.Add( cui_workspaceconfig );
                            }
                        }
                    }
                    else
                    {
                        base.UnknownNode(o);
                    }
                }
                else
                {
                    base.UnknownNode(o);
                }
                // Skip and the read above both leave the reader after the element, so
                // MoveToContent only has to pass over whitespace and comments.
                Reader.MoveToContent();
            }
            ReadEndElement();
        }

        /// <summary>
        /// Element and attribute names used for matching. Both sides are cast to object, so a match
        /// needs the very same string instance as Reader.LocalName or Reader.NamespaceURI; an equal
        /// string from elsewhere, or a field still null, matches nothing.
        /// </summary>
        private string id24_PopMenuRoot;
        private string id_ContextPopMenuRoot;
        private string id138_SlideLibrary;
        private string id33_MenuItem;
        private string id15_ScreenMenuRoot;
        /// <summary>
        /// Container element read by Read9_WorkspaceConfigRoot when it appears as a child of the
        /// workspace root.
        /// </summary>
        private string id49_WorkspaceConfigRoot;
        private string id5_MenuGroup;
        private string id64_DockedFloatingIgnoreToggle;
        private string id106_Command;
        private string id108_SmallImage;
        private string id119_MenuMacroID;
        private string id132_UseOwnIcon;
        private string id86_dockrow;
        private string id63_ToolbarOrient;
        private string id89_Orientation;
        private string id141_Rows;
        private string id97_dockyval;
        private string id56_MajorVersion;
        private string id92_UseTransparency;
        private string id112_DigitizerButtonRoot;
        private string id13_ScreenMenuItem;
        private string id66_OnOffIgnoreToggle;
        private string id99_dockheight;
        private string id91_AutoHide;
        private string id98_dockwidth;
        private string id16_ToolbarButton;
        private string id100_DefaultGroup;
        private string id38_Macro;
        private string id57_MinorVersion;
        private string id134_pTargetAlias;
        private string id11_ImageMenu;
        private string id133_MenuGrp;
        private string id35_MenuAccelerator;
        private string id58_UserVersion;
        private string id60_AccelKeyCombo;
        private string id62_XlateString;
        private string id6_AcCustElement;
        /// <summary>
        /// Repeated child of the workspace root; each one becomes a candidate that is kept only if
        /// it is compatible.
        /// </summary>
        private string id47_Workspace;
        private string id82_RevisionLabel;
        private string id26_ButtonGroup;
        private string id73_Display;
        private string id32_MacroRef;
        private string id51_CommonItems;
        private string id45_WSPop;
        private string id131_Control;
        private string id107_HelpString;
        /// <summary>
        /// Repeated child of CommonItems whose text is a partial-menu file path.
        /// </summary>
        private string id72_PartialMenuFile;
        private string id55_Date;
        private string id122_KeyState;
        private string id137_DialogTitle;
        private string id71_UID;
        private string id103_CommandPosition;
        private string id1_CustSection;
        private string id29_OverrideKey;
        private string id87_dockcolumn;
        private string id121_Code;
        private string id93_TransparencyAmount;
        private string id19_Toolbar;
        private string id142_Columns;
        private string id118_bUseVirtual;
        private string id117_VirtualChar;
        private string id129_IsSeparator;
        private string id140_TabletArea;
        private string id110_ResourceImage;
        private string id14_ScreenMenu;
        private string id28_OverrideItem;
        private string id34_Accelerator;
        private string id8_TabletMenu;
        private string id81_pUID;
        private string id113_LSPFile;
        private string id61_Image;
        /// <summary>
        /// Repeated child of the workspace configuration container, each read into a
        /// WorkspaceConfig.
        /// </summary>
        private string id48_WorkspaceConfig;
        private string id53_Time;
        private string id74_myWorkspace;
        private string id95_Width;
        private string id124_BlankLine;
        private string id83_xval;
        private string id77_ScrollBars;
        private string id39_MenuMacro;
        private string id31_OverrideRoot;
        private string id85_rows;
        private string id139_SlideName;
        private string id126_mnemonic;
        private string id40_MacroGroup;
        private string id104_Citizen;
        private string id105_type;
        private string id111_MouseButtonRoot;
        private string id21_PopMenuRef;
        private string id36_AcceleratorRoot;
        private string id4_Header;
        private string id130_strDiesel;
        private string id128_diesel;
        private string id46_WSPopRoot;
        private string id84_yval;
        private string id67_MacroType;
        private string id78_ScreenMenus;
        private string id65_YesNoIgnoreToggle;
        /// <summary>
        /// Accepted both as a document root, where only the workspaces are filled, and as a child
        /// of the header.
        /// </summary>
        private string id50_WorkspaceRoot;
        private string id52_CommonConfiguration;
        private string id20_ToolbarRoot;
        private string id37_MenuRoot;
        private string id88_DockFloat;
        private string id10_ImageMenuItem;
        private string id42_WSESWRoot;
        private string id96_dockxval;
        private string id80_Description;
        private string id123_Alias;
        /// <summary>
        /// Namespace URI that version and revision attributes must carry to be recognised, compared
        /// by reference like the names.
        /// </summary>
        private string id54_Item;
        private string id116_AccelChar;
        private string id9_TabletMenuRoot;
        private string id69_ControlType;
        private string id90_AllowDock;
        private string id12_ImageMenuRoot;
        private string id68_AccelKeys;
        private string id41_WSESW;
        private string id125_hasDiesel;
        private string id43_WSToolbar;
        private string id59_Label;
        private string id79_LayoutModelTabs;
        private string id27_ButtonRoot;
        private string id17_ToolbarFlyout;
        private string id136_StartLine;
        private string id30_Override;
        private string id44_WSToolbarRoot;
        private string id75_Name;
        private string id25_ButtonItem;
        private string id114_KeyCombo;
        private string id76_xlate;
        private string id18_ToolbarControl;
        private string id22_PopMenuItem;
        private string id109_LargeImage;
        private string id135_FlyoutName;
        private string id23_PopMenu;
        /// <summary>
        /// Both are accepted as the xsi:type of a revision; as element names, Read7_CommonItems
        /// routes them to different properties.
        /// </summary>
        private string id3_Revision;
        private string id3_ModifiedRev;
        private string id115_accKeys;
        private string id7_TabletMenuItem;
        private string id94_Height;
        private string id120_Key;
        private string id102_CommandName;
        private string id101_ClassName;
        private string id70_ToolbarVisible;
        private string id127_mnemonicIndex;
        private string id177_ModelLayoutIgnoreToggle;
        private string id22_XlateStringRef;
        private string id132_NameRef;
        /// <summary>
        /// Both the element name and the only allowed xsi:type for the section's file version
        /// child.
        /// </summary>
        private string id3_FileVersion;
        private string id57_IncrementalVersion;
        private string id_DoubleClickRoot;
        private string id_DoubleClickAction;
        private string id_DxfName;
        private string id_ToolPanelRoot;
        private string id143_PanelSetRoot;
        private string id_WSPanelRoot;
        private string id_WSRibbonRoot;
        private string id_WSRibbonTabSourceReference;
        private string id_WSRibbonPanelSourceReference;
        private string id_WSPanel;
        private string id144_ToolPanel;
        private string id_WSDefaultWorkspace;
        private string id_Script;
        private string id_DisplayName;
        private string id_IsRowBreak;
        private string id_Loader;
        private string id_PanelSet;
        private string id_Panel;
        private string id_ToolPanelRef;
        private string id_DrawSeparator;
        private string id_StatusBar;
        private string id_NavigationBar;
        private string id_ToolTip;
        private string id_TTCommandName;
        private string id_TTCLICommand;
        private string id_TTEnableHelp;
        private string id_TTHelpSource;
        private string id_TTHelpTopic;
        private string id_TTBasicContent;
        private string id_TTExtendedContent;
        private string id_TTUriSource;
        private string id_TTSourceKey;
        /// <summary>
        /// These four names form the nesting file references, then tooltip file references, then
        /// content sources, then a single content source, read by the chain of readers that starts
        /// in Read5_Header.
        /// </summary>
        private string id_FileReferences;
        private string id_ToolTipFileReferences;
        private string id_FileRefContentSources;
        private string id_FileRefContentSource;
        private string id_RolloverTooltipRoot;
        private string id_QuickPropertiesRoot;
        private string id_QuickObjectType;
        private string id_QuickProperties;
        private string id_QuickObjectPropertyCategory;
        private string id_QuickObjectProperty;
        private string id_QuickClassName;
        private string id_Tags;
        private string id_SubtypeGUID;
        private string id_HasSubtypes;
        private string id_CustomType;
        private string id_Subtypes;
        private string id_Dispid;
        private string id_Guid;
        private string id_CompareByGuid;
        private string id_CategoryId;
        private string id_Ribbon;
        private string id_RibbonContentRoot;
        private string id_MenuBar;
        private string id_TabId;
        private string id_PanelId;
        private string id_ResizeStyle;
        private string id_Show;
        private string id_RibbonRoot;
        private string id_RibbonPanelSourceCollection;
        private string id_RibbonTabSourceCollection;
        private string id_RibbonTabSelectors;
        private string id_RibbonTabSelector;
        private string id_Title;
        private string id_RibbonCommandButton;
        private string id_RibbonControl;
        private string id_Id;
        private string id_RibbonRow;
        private string id_RibbonRowPanel;
        private string id_RibbonFoldPanel;
        private string id_Text;
        private string id_Size;
        private string id_ShowText;
        private string id_RibbonTabSource;
        private string id_RibbonPanelSourceReference;
        private string id_RibbonPanelSource;
        private string id_RibbonSplitButton;
        private string id_IsSplit;
        private string id_IsSynchronizedWithCurrentItem;
        private string id_ListStyle;
        private string id_ListImageSize;
        private string id_RibbonSeparator;
        private string id_RibbonPanelBreak;
        private string id_SeparatorStyle;
        private string id_IsCheckable;
        private string id_RibbonCommandToggleButton;
        private string id_RibbonToggleButton;
        private string id_OnMacro;
        private string id_OffMacro;
        private string id_SystemVariable;
        private string id_OffCondition;
        private string id_PanelSourceId;
        private string id_RibbonContent_MenuMacroId;
        private string id_ResourceImage_ImageResourceId;
        private string id_ResourceImage_LargeImageResourceId;
        private string id_ButtonStyle;
        private string id_IsInSlideoutPanel;
        private string id_SourceItemName;
        private string id_RibbonCommandToggleButton_OffMacro;
        private string id_RibbonCommandToggleButton_OnMacro;
        private string id_RibbonCommandToggleButton_SystemVariable;
        private string id_RibbonCommandToggleButton_OffCondition;
        private string id_ControlName;
        private string id_SystemVariableValue;
        private string id_SystemVariableName;
        private string id_IsEnabledInModelSpace;
        private string id_IsEnabledInPaperSpace;
        private string id_IsEnabledInBlockEditor;
        private string id_RibbonSystemVariableDropDownButton;
        private string id_SystemVariableDropDownButton_SystemVariableValue;
        private string id_SourceId;
        private string id_RibbonTabSet;
        private string id_RibbonTab;
        private string id_RibbonPanel;
        private string id_MinWidth;
        private string id_MaxWidth;
        private string id_MinHeight;
        private string id_MaxHeight;
        private string id_ExtendedMinWidth;
        private string id_Rule;
        private string id_Tabs;
        private string id_RibbonWorkspaceCollection;
        private string id_RibbonWorkspace;
        private string id_RibbonWorkspace_Tabs;
        private string id_RibbonWorkspaceTabCollection;
        private string id_RibbonWorkspaceTab;
        private string id_IsVisibleInTab;
        private string id_IsFloating;
        private string id_RibbonWorkspace_ToolPaletteGroup;
        private string id_InitialFloatingLocation;
        private string id_AutoHideMode;
        private string id_LockMode;
        private string id_ShowPanelTitleInHorizontalOrientation;
        private string id_ShowPanelTitleInVerticalOrientation;
        private string id_IsActive;
        private string id_RibbonProperty_HiddenInEditor;
        private string id_HiddenInEditor;
        private string id_Module;
        private string id_WSQuickAccessToolbarRoot;
        private string id_WSQuickAccessToolbarReference;
        private string id_QuickAccessToolbarRoot;
        private string id_QuickAccessToolbar;
        private string id_ToolbarId;
        private string id_LSPFiles;
        private string id_LSPFile;
        private string id_Behavior;
        private string id_RibbonDataBoundDropDown;
        private string id_KeyTip;
        private string id_DefaultDisplay;
        private string id_RibbonButton;
        private string id_RibbonGalleryControl;
        private string id_DisplayMode;
        private string id_DisplayType;
        private string id_HelpId;
        private string id_QuickAccessToolbarItems;
        private string id_QuickAccessToolbarItem;
        private string id_ToolPaletteGroup;
        private string id_RibbonControlBase;
        private string id_CommandId;
        private string id_CommandType;
        private string id_Grouping;
        private string id_GroupName;
        private string id_DialogBoxLauncher;
        private string id_QuickAccessToolbarStandardItem;
        private string id_TooltipTitle;
        private string id_FloatingGroup;
        private string id_FloatingOrder;
        private string id_FloatingOrientation;
        private string id_WorkspaceBehavior;
        private string id_ResizePriority;
        private string id_TopJustify;
        private string id_DefaultSize;
        private string id_MinimumSize;
        private string id_MaximumSize;
        private string id_PanelResizeOrder;
    }
}
