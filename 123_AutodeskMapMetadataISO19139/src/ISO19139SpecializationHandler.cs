/*
 * Adapts a generic metadata editor to ISO 19139 documents rooted at MD_Metadata.
 * ApplyMetadataVariables writes values from a variables dictionary into fixed element paths
 * through FillElementWithVariable, which creates missing elements or deletes elements whose
 * variable is absent or null. FillMetadataTabNodes, GetMetadataOverviewContent and GetDisplayValue
 * turn the property tree and its XML into tab groups and text summaries for the editor.
 * DecodeMetadata and EncodeMetadata are inverse passes: decode removes the inner typed wrapper
 * elements listed in _customizedElements, and encode rebuilds them from schema type names. Profile
 * must be set before CreateEmptyMetadata is called.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Linq;
using System.Text;
using System.Xml;
using System.Threading;
using System.Globalization;
using System.Windows.Forms;
using Autodesk.Map.Metadata.Common.UI;
using Autodesk.Map.Metadata.ISO19139.Custom.Dialog;
using System.Xml.Schema;
using Autodesk.Map.Metadata.ISO19139.Custom;

namespace Autodesk.Map.Metadata.ISO19139
{
    /// <summary>
    /// Serves both the metadata-level hooks (variables, validation, empty documents, decode/encode)
    /// and the property-grid hooks (tabs, summaries, editing controls) for one profile instance.
    /// </summary>
    public class ISO19139SpecializationHandler : IMetadataSpecializationHandler, IPropertyTreeViewHandler
    {
        /// <summary>
        /// Tab keys, indexed by the ndx that FillMetadataTabNodes receives. Index 0, "general",
        /// collects every root child that has no tab of its own; indices 1 to 4 must equal the
        /// local names of second-level elements so the matching child node can be found.
        /// _tabTitleList must keep the same order.
        /// </summary>
        private List<string> _tabList;
        /// <summary>
        /// Display titles parallel to _tabList by index. They are read from resources once, in the
        /// constructor, so they stay fixed for the lifetime of this handler.
        /// </summary>
        private List<string> _tabTitleList;
        /// <summary>
        /// The only local names allowed for element children of MD_Metadata; ValidateMetadata
        /// rejects a document as soon as it meets any other element child.
        /// </summary>
        private List<string> _secondLevelElements;
        
        /// <summary>
        /// Schema type names whose elements EncodeMetadataElement wraps in a new child. Each entry
        /// must end in the five characters "_Type", because the wrapper name is made by cutting
        /// them off, e.g. "CI_Date_Type" (12 characters) becomes "CI_Date".
        /// </summary>
        private List<string> _customizedElementTypes;
        /// <summary>
        /// Local names that DecodeMetadataElement unwraps. Each entry is the matching
        /// _customizedElementTypes entry without "_Type", so decode and encode undo each other;
        /// adding a name to one list without the other breaks that round trip.
        /// </summary>
        private List<string> _customizedElements;

        /// <summary>
        /// Supplies the root qualified name and profile name to CreateEmptyMetadata; it stays null
        /// until the Profile setter runs.
        /// </summary>
        private MetadataProfile _profile;

        public ISO19139SpecializationHandler()
        {
            // The order here decides tab order in the editor and must match the order of the
            // titles on the next line.
            _tabList = new List<string> {"general", "identificationInfo", "dataQualityInfo", "referenceSystemInfo", "distributionInfo"};
            _tabTitleList = new List<string> { ResourceMgr.Instance.GetString("Category_General"), ResourceMgr.Instance.GetString("Category_Identification"), ResourceMgr.Instance.GetString("Category_Dataquality"), ResourceMgr.Instance.GetString("Category_Referencesystem"), ResourceMgr.Instance.GetString("Category_Distribution") };
            // Holds all second-level names, including the four that are also tab keys, so the
            // tabbed sections pass validation as well.
            _secondLevelElements = new List<string> { "fileIdentifier", "language", "characterSet", "parentIdentifier", "hierarchyLevel", "hierarchyLevelName", "contact", "dateStamp", "metadataStandardName", "metadataStandardVersion", "dataSetURI", "locale", "identificationInfo", "metadataConstraints", "dataQualityInfo", "metadataMaintenance", "spatialRepresentationInfo", "referenceSystemInfo", "contentInfo", "portrayalCatalogueInfo", "distributionInfo", "metadataExtensionInfo", "applicationSchemaInfo" };
            
            // Scalar types come first, then code-list types, then complex types; the grouping is
            // only visual, as lookups use Contains.
            _customizedElementTypes = new List<string>() {
                "CharacterString_Type",
                "Integer_Type",
                "Boolean_Type",
                "Real_Type",
                "DateTime_Type",
                "Decimal_Type",

                "MD_ObligationCode_Type",
                "MD_PixelOrientationCode_Type",
                "MD_TopicCategoryCode_Type",
                "MD_ScopeCode_Type",
                "MD_MaintenanceFrequencyCode_Type",
                "MD_CharacterSetCode_Type",
                "MD_DatatypeCode_Type",
                "MD_CellGeometryCode_Type",
                "MD_TopologyLevelCode_Type",
                "MD_DimensionNameTypeCode_Type",
                "MD_GeometricObjectTypeCode_Type",
                "CI_RoleCode_Type",
                "CI_PresentationFormCode_Type",
                "CI_OnLineFunctionCode_Type",
                "CI_DateTypeCode_Type",
                "MD_RestrictionCode_Type",
                "MD_ClassificationCode_Type",
                "MD_CoverageContentTypeCode_Type",
                "MD_ImagingConditionCode_Type",
                "DQ_EvaluationMethodTypeCode_Type",
                "MD_DistributionUnits_Type",
                "MD_MediumNameCode_Type",
                "MD_MediumFormatCode_Type",
                "Country_Type",
                "LanguageCode_Type",
                "MD_ProgressCode_Type",
                "MD_SpatialRepresentationTypeCode_Type",
                "MD_KeywordTypeCode_Type",
                "DS_AssociationTypeCode_Type",
                "DS_InitiativeTypeCode_Type",

                "MD_DataIdentification_Type",
                "MD_Resolution_Type",
                "EX_Extent_Type",
                "DQ_DataQuality_Type",
                "LI_Lineage_Type",
                "LI_ProcessStep_Type",
                "LI_Source_Type",
                "MD_RepresentativeFraction_Type",
                "MD_ReferenceSystem_Type",
                "RS_Identifier_Type",
                "MD_Distribution_Type",
                "MD_Format_Type",
                "MD_DigitalTransferOptions_Type",
                "CI_OnlineResource_Type",
                "CI_Contact_Type",
                "CI_Telephone_Type",
                "CI_Address_Type",
                "CI_Date_Type"};
            
            // Same names and order as _customizedElementTypes, without the "_Type" suffix.
            _customizedElements = new List<string>() {
                "CharacterString",
                "Integer",
                "Boolean",
                "Real",
                "DateTime",
                "Decimal",

                "MD_ObligationCode",
                "MD_PixelOrientationCode",
                "MD_TopicCategoryCode",
                "MD_ScopeCode", 
                "MD_MaintenanceFrequencyCode", 
                "MD_CharacterSetCode", 
                "MD_DatatypeCode", 
                "MD_CellGeometryCode", 
                "MD_TopologyLevelCode", 
                "MD_DimensionNameTypeCode", 
                "MD_GeometricObjectTypeCode", 
                "CI_RoleCode", 
                "CI_PresentationFormCode", 
                "CI_OnLineFunctionCode", 
                "CI_DateTypeCode", 
                "MD_RestrictionCode", 
                "MD_ClassificationCode", 
                "MD_CoverageContentTypeCode", 
                "MD_ImagingConditionCode", 
                "DQ_EvaluationMethodTypeCode", 
                "MD_DistributionUnits", 
                "MD_MediumNameCode", 
                "MD_MediumFormatCode", 
                "Country", 
                "LanguageCode", 
                "MD_ProgressCode", 
                "MD_SpatialRepresentationTypeCode", 
                "MD_KeywordTypeCode", 
                "DS_AssociationTypeCode", 
                "DS_InitiativeTypeCode",

                "MD_DataIdentification", 
                "MD_Resolution", 
                "EX_Extent", 
                "DQ_DataQuality", 
                "LI_Lineage", 
                "LI_ProcessStep", 
                "LI_Source", 
                "MD_RepresentativeFraction", 
                "MD_ReferenceSystem", 
                "RS_Identifier", 
                "MD_Distribution", 
                "MD_Format", 
                "MD_DigitalTransferOptions", 
                "CI_OnlineResource", 
                "CI_Contact", 
                "CI_Telephone", 
                "CI_Address", 
                "CI_Date"};
        }

        /// <summary>
        /// Must be assigned before CreateEmptyMetadata, which dereferences it with no null check.
        /// </summary>
        public MetadataProfile Profile
        {
            set
            {
                _profile = value;
            }
            get
            {
                return _profile;
            }
        }

        /// <summary>
        /// Writes auto-sync variables into the document. When isForced is true it also sets
        /// presentation form, online linkage, abstract, format name, network resource name, date
        /// stamp and standard name/version. Title and the four bounding coordinates are written on
        /// every call. The dictionary passed in is modified in place: normalized values are stored
        /// back under the same keys and new keys are added.
        /// </summary>
        public virtual void ApplyMetadataVariables(Metadata metadata, IDictionary<string, object> variables, bool isForced) {
            // A missing document or missing root makes the call a silent no-op.
            if ((metadata == null) || (metadata.Content == null)) return;
            // With an empty dictionary every FillElementWithVariable call below finds no key and
            // deletes its target element, so the title and bounding box are removed, and with
            // isForced the other fields are removed too.
            if (variables == null) variables = new Dictionary<string, object>();

            XmlElement content = metadata.Content;
            MetadataService service = MetadataService.Instance;

            if (isForced) {
                // Maps a free-text data type to a presentation-form code, e.g. "raster digital
                // data" becomes "imageDigital", and both "vector digital data" and "spreadsheet"
                // become "tableDigital". Matching is exact and case-sensitive. Any other text maps
                // to an empty string, which is still non-null, so the element is kept and its text
                // emptied instead of the element being removed.
                if (variables.ContainsKey("AUTOSYNC_GEOSPATIAL_DATA_PRESENTATION_FORM")) {
                    string type = variables["AUTOSYNC_GEOSPATIAL_DATA_PRESENTATION_FORM"].ToString();
                    string graphicType = string.Empty;
                    if (type == "document") {
                        graphicType = "documentDigital";
                    } else if (type == "map") {
                        graphicType = "mapDigital";
                    } else if (type == "raster digital data") {
                        graphicType = "imageDigital";
                    } else if (type == "vector digital data" || type == "spreadsheet") {
                        graphicType = "tableDigital";
                    } else if (type == "video") {
                        graphicType = "videoDigital";
                    }
                    variables["AUTOSYNC_GEOSPATIAL_DATA_PRESENTATION_FORM"] = graphicType;
                }
                // The last argument true makes FillElementWithVariable replace the element's
                // InnerText; for these forced fields a missing key deletes the existing element.
                FillElementWithVariable("MD_Metadata/identificationInfo/citation/CI_Citation/presentationForm", "AUTOSYNC_GEOSPATIAL_DATA_PRESENTATION_FORM", content, variables, true);
                FillElementWithVariable("MD_Metadata/distributionInfo/transferOptions/onLine/linkage/URL", "AUTOSYNC_ONLINE_LINKAGE", content, variables, true);
                FillElementWithVariable("MD_Metadata/identificationInfo/abstract", "AUTOSYNC_ABSTRACT", content, variables, true);
                FillElementWithVariable("MD_Metadata/distributionInfo/distributionFormat/name", "AUTOSYNC_FORMAT_NAME", content, variables, true);
                FillElementWithVariable("MD_Metadata/distributionInfo/transferOptions/onLine/name", "AUTOSYNC_NETWORK_RESOURCE_NAME", content, variables, true);
                // Builds the date stamp from the local clock as year, two-digit month and
                // two-digit day joined by hyphens; month 3 and day 5 give "03" and "05". The year
                // is written without padding.
                DateTime date = DateTime.Now;
                variables["AUTOSYNC_METADATA_DATE"] = date.Year + "-" + date.Month.ToString("d2") + "-" + date.Day.ToString("d2");
                FillElementWithVariable("MD_Metadata/dateStamp/Date", "AUTOSYNC_METADATA_DATE", content, variables, true);
                // These two values always overwrite anything the caller put under the same keys,
                // so the stored standard name and version are fixed whenever isForced is true.
                variables["AUTOSYNC_METADATA_STANDARD_NAME"] = "ISO 19139";
                FillElementWithVariable("MD_Metadata/metadataStandardName", "AUTOSYNC_METADATA_STANDARD_NAME", content, variables, true);
                variables["AUTOSYNC_METADATA_STANDARD_VERSION"] = "2007";
                FillElementWithVariable("MD_Metadata/metadataStandardVersion", "AUTOSYNC_METADATA_STANDARD_VERSION", content, variables, true);
            }
            FillElementWithVariable("MD_Metadata/identificationInfo/citation/CI_Citation/title", "AUTOSYNC_TITLE", content, variables, true);

            // Bounding coordinates are written with the invariant culture's number format, so the
            // decimal separator in the stored text is always a period; decimal.TryParse below
            // uses the current culture.
            CultureInfo defaultCulture = CultureInfo.InvariantCulture;
            // Each coordinate is parsed, rounded to the configured precision and reformatted with
            // that many decimals. With LongitudePrecision 4, "12.345678" rounds to 12.3457 and is
            // stored as "12.3457", and "12.3" is stored as "12.3000". Math.Round on a decimal
            // rounds midpoints to the even digit. If parsing fails the value stays 0, so
            // unparseable text is stored as zero with the configured decimals.
            if (variables.ContainsKey("AUTOSYNC_WEST_BOUNDING_COORDINATE")) {
                decimal wbcvalue = 0;
                bool isDecimal = decimal.TryParse(variables["AUTOSYNC_WEST_BOUNDING_COORDINATE"].ToString(), out wbcvalue);
                if (isDecimal) {
                    wbcvalue = Math.Round(wbcvalue, service.MetadataConfiguration.LongitudePrecision);
                }
                variables["AUTOSYNC_WEST_BOUNDING_COORDINATE"] = string.Format(defaultCulture.NumberFormat, "{0:F" + service.MetadataConfiguration.LongitudePrecision + "}", wbcvalue);
            }
            // East is handled the same way as west and also uses LongitudePrecision.
            if (variables.ContainsKey("AUTOSYNC_EAST_BOUNDING_COORDINATE")) {
                decimal ebcvalue = 0;
                bool isDecimal = decimal.TryParse(variables["AUTOSYNC_EAST_BOUNDING_COORDINATE"].ToString(), out ebcvalue);
                if (isDecimal) {
                    ebcvalue = Math.Round(ebcvalue, service.MetadataConfiguration.LongitudePrecision);
                }
                variables["AUTOSYNC_EAST_BOUNDING_COORDINATE"] = string.Format(defaultCulture.NumberFormat, "{0:F" + service.MetadataConfiguration.LongitudePrecision + "}", ebcvalue);
            }
            // North and south use LatitudePrecision instead of LongitudePrecision, so the two axes
            // can keep different numbers of decimals.
            if (variables.ContainsKey("AUTOSYNC_NORTH_BOUNDING_COORDINATE")) {
                decimal nbcvalue = 0;
                bool isDecimal = decimal.TryParse(variables["AUTOSYNC_NORTH_BOUNDING_COORDINATE"].ToString(), out nbcvalue);
                if (isDecimal) {
                    nbcvalue = Math.Round(nbcvalue, service.MetadataConfiguration.LatitudePrecision);
                }
                variables["AUTOSYNC_NORTH_BOUNDING_COORDINATE"] = string.Format(defaultCulture.NumberFormat, "{0:F" + service.MetadataConfiguration.LatitudePrecision + "}", nbcvalue);
            }
            // South is handled the same way as north, with LatitudePrecision.
            if (variables.ContainsKey("AUTOSYNC_SOUTH_BOUNDING_COORDINATE")) {
                decimal sbcvalue = 0;
                bool isDecimal = decimal.TryParse(variables["AUTOSYNC_SOUTH_BOUNDING_COORDINATE"].ToString(), out sbcvalue);
                if (isDecimal) {
                    sbcvalue = Math.Round(sbcvalue,  service.MetadataConfiguration.LatitudePrecision);
                }
                variables["AUTOSYNC_SOUTH_BOUNDING_COORDINATE"] = string.Format(defaultCulture.NumberFormat, "{0:F" + service.MetadataConfiguration.LatitudePrecision + "}", sbcvalue);
            }

            // Runs whatever isForced is; a coordinate key that is missing removes that bound
            // element from the bounding box.
            FillElementWithVariable("MD_Metadata/identificationInfo/extent/geographicElement/EX_GeographicBoundingBox/westBoundLongitude", "AUTOSYNC_WEST_BOUNDING_COORDINATE", content, variables, true);
            FillElementWithVariable("MD_Metadata/identificationInfo/extent/geographicElement/EX_GeographicBoundingBox/eastBoundLongitude", "AUTOSYNC_EAST_BOUNDING_COORDINATE", content, variables, true);
            FillElementWithVariable("MD_Metadata/identificationInfo/extent/geographicElement/EX_GeographicBoundingBox/northBoundLatitude", "AUTOSYNC_NORTH_BOUNDING_COORDINATE", content, variables, true);
            FillElementWithVariable("MD_Metadata/identificationInfo/extent/geographicElement/EX_GeographicBoundingBox/southBoundLatitude", "AUTOSYNC_SOUTH_BOUNDING_COORDINATE", content, variables, true);
        }

        /// <summary>
        /// Synchronizes one element path with one variable. If the key holds a non-null value, the
        /// element is found, or created and found again, and when isSimple is true its InnerText is
        /// replaced by the value's string form. If the key is missing or its value is null, the
        /// element found at the path is removed. Only the leaf element is removed; parents created
        /// earlier are left in place.
        /// </summary>
        private void FillElementWithVariable(string elementUniquePath, string variable, XmlElement rootElement, IDictionary<string, object> variables, bool isSimple) {
            if (variables.ContainsKey(variable)) {
                object value = variables[variable];
                if (value != null) {
                    // Searches under rootElement using the slash path; the first step is the
                    // root's own name, as in "MD_Metadata/dateStamp/Date".
                    XmlElement element = Autodesk.Map.Metadata.Common.Xml.XmlService.FindXmlElement(elementUniquePath, rootElement);
                    if (element == null) {
                        // Creates whatever ancestors are missing; the lookup is repeated because
                        // this call's result is not used to get the element.
                        MetadataService.Instance.XmlService.CreateMissingXmlElement(elementUniquePath, rootElement);
                        element = Autodesk.Map.Metadata.Common.Xml.XmlService.FindXmlElement(elementUniquePath, rootElement);
                    }
                    // If creation still produced no element at the path, the value is quietly
                    // dropped.
                    if (element != null) {
                        if (isSimple) {
                            // Assigning InnerText replaces every child node of the element with a
                            // single text node.
                            element.InnerText = value.ToString();
                        }
                    }
                } else {
                    XmlElement element = Autodesk.Map.Metadata.Common.Xml.XmlService.FindXmlElement(elementUniquePath, rootElement);
                    if (element != null) {
                        // Removal goes through the parent node, so the element and all its
                        // descendants leave the document.
                        element.ParentNode.RemoveChild(element);
                    }
                }
            } else {
                XmlElement element = Autodesk.Map.Metadata.Common.Xml.XmlService.FindXmlElement(elementUniquePath, rootElement);
                if (element != null) {
                    element.ParentNode.RemoveChild(element);
                }
            }
        }

        /// <summary>
        /// Returns a new array on each call, so callers cannot change _tabList; rootNode is not
        /// consulted.
        /// </summary>
        public virtual string[] GetMetadtaTabs(MetadataPropertyTreeNode rootNode)
        {
            return _tabList.ToArray();
        }

        /// <summary>
        /// Like GetMetadtaTabs, returns a fresh copy, here of the localized titles, in the same
        /// index order as the tab keys.
        /// </summary>
        public virtual string[] GetMetadtaTabTitles(MetadataPropertyTreeNode rootNode)
        {
            return _tabTitleList.ToArray();
        }

        /// <summary>
        /// Intentionally empty: the handler builds no lazy state that would need resetting.
        /// </summary>
        public void ResetInitialized() {
        }

        /// <summary>
        /// Fills nodeCol with the tree for tab ndx. Tab 0 gets one read-only "General" category
        /// holding every root child that is not a tab key. Any other tab finds the root child named
        /// _tabList[ndx]. A collection node is shown alone under a General category; otherwise its
        /// simple, collection and other non-MetadataPropertyTreeNode children go into a General
        /// category, and complex MetadataPropertyTreeNode children follow it as top-level nodes.
        /// Each moved node gets an ElementPath, which IsAutoGeneratedField later reads.
        /// </summary>
        public virtual void FillMetadataTabNodes(MetadataPropertyTreeNode rootNode, int ndx, PropertyTreeNodeCollection nodeCol)
        {
            if (ndx == 0)
            {
                PropertyTreeNode tabNode = new PropertyTreeNode();
                tabNode.DisplayName = ResourceMgr.Instance.GetString("MetadataEditor_TitleGeneral");
                tabNode.NodeType = PropertyTreeNodeType.Category;
                tabNode.ReadOnly = true;

                // The category is added to nodeCol before it has children, and is added even if no
                // root child ends up in it.
                nodeCol.Add(tabNode);
                foreach (PropertyTreeNode node in rootNode.Nodes)
                {
                    // Root children named after a tab, e.g. identificationInfo, are left for their
                    // own tab; all other children, e.g. fileIdentifier or dateStamp, land here.
                    if (!_tabList.Contains(node.Name))
                    {
                        // The cast requires every root child to be a MetadataBasePropertyTreeNode;
                        // any other node type throws InvalidCastException.
                        MetadataBasePropertyTreeNode basenode = (MetadataBasePropertyTreeNode)((object)node);
                        // Root children get the root's name as their path, e.g. "MD_Metadata", so
                        // their full name becomes "MD_Metadata/dateStamp".
                        basenode.ElementPath = rootNode.Name;
                        tabNode.Nodes.Add(basenode);
                    }
                }
            }
            else
            {
                MetadataBasePropertyTreeNode tabNode = null;
                foreach (PropertyTreeNode node in rootNode.Nodes)
                {
                    // ndx must be below the _tabList count; a larger value throws from the list
                    // indexer before any node is examined.
                    if (_tabList[ndx].Equals(node.Name))
                    {
                        // Only the first child with the tab's name is used; further children with
                        // the same name are not shown on this tab.
                        tabNode = node as MetadataBasePropertyTreeNode;
                        tabNode.ElementPath = rootNode.Name;
                        break;
                    }
                }
                if (tabNode != null)
                {
                    // A repeatable section is shown as one collection node inside a General
                    // category, and its children are not split further.
                    if (tabNode is MetadataCollectionPropertyTreeNode)
                    {
                        PropertyTreeNode groupNode = new PropertyTreeNode();
                        groupNode.DisplayName = ResourceMgr.Instance.GetString("MetadataEditor_TitleGeneral");
                        groupNode.ReadOnly = true;
                        groupNode.NodeType = PropertyTreeNodeType.Category;

                        nodeCol.Add(groupNode);

                        groupNode.Nodes.Add(tabNode);
                        return;
                    }
                    else {
                        List<MetadataBasePropertyTreeNode> groupNodeList = new List<MetadataBasePropertyTreeNode>();
                        List<MetadataPropertyTreeNode> simpleNodeList = new List<MetadataPropertyTreeNode>();
                        // Children of the tab element get a path one level deeper, e.g.
                        // "MD_Metadata/identificationInfo".
                        foreach (PropertyTreeNode childNode in ((MetadataBasePropertyTreeNode)tabNode).Nodes) {
                            MetadataBasePropertyTreeNode node = (MetadataBasePropertyTreeNode)((object)childNode);
                            node.ElementPath = tabNode.ElementPath + "/" + tabNode.Name;

                            // The order of checks matters: a simple or collection node goes into
                            // the group first, even if it is also a MetadataPropertyTreeNode; only
                            // the remaining MetadataPropertyTreeNode instances become top-level
                            // rows, and anything else also goes into the group.
                            if (node.NodeType == PropertyTreeNodeType.Simple || (node is MetadataCollectionPropertyTreeNode)) {
                                groupNodeList.Add(node);
                            } else if (node is MetadataPropertyTreeNode) {
                                simpleNodeList.Add((MetadataPropertyTreeNode)node);
                            } else {
                                groupNodeList.Add(node);
                            }
                        }
                        // The General category is created only when at least one child was
                        // grouped, so a tab made only of complex children shows no empty category.
                        if (groupNodeList.Count > 0) {
                            PropertyTreeNode groupNode = new PropertyTreeNode();
                            groupNode.DisplayName = ResourceMgr.Instance.GetString("MetadataEditor_TitleGeneral");
                            groupNode.ReadOnly = true;
                            groupNode.NodeType = PropertyTreeNodeType.Category;
                            foreach (MetadataBasePropertyTreeNode node in groupNodeList) {
                                groupNode.Nodes.Add(node);
                            }
                            nodeCol.Add(groupNode);
                        }
                        // Complex children follow the General category in the order they appeared
                        // under the tab element.
                        foreach (MetadataPropertyTreeNode node in simpleNodeList) {
                            nodeCol.Add(node);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Builds a multi-line text summary for CI_Citation and CI_ResponsibleParty nodes from
        /// their edit element; any other node, or a node without an edit element, gives an empty
        /// string. Sections are separated with "\r\n", sub-sections are indented with tabs, and
        /// repeated values are joined with "; ". The isSet flag records that content was just
        /// appended, so a line break is added before the next section only when needed and no blank
        /// lines appear.
        /// </summary>
        public virtual string GetMetadataOverviewContent(Metadata metadata, PropertyTreeNode node)
        {
            MetadataPropertyTreeNode etNode = node as MetadataPropertyTreeNode;
            
            if (etNode != null)
            {
                XmlElement element = null;
                string tagName = etNode.Name;
                if (tagName == "CI_Citation")
                {
                    element = (XmlElement)etNode.EditElement;
                    if (element != null)
                    {
                        string citation = string.Empty;
                        bool isSet = false;
                        // GetElementsByTagName searches all descendants, not only direct children,
                        // and compares the given string with each element's qualified Name.
                        XmlNodeList items = element.GetElementsByTagName("title");
                        if (items != null && items.Count != 0)
                        {
                            // The label is added only when at least one title exists, so a
                            // citation with no title starts directly with its dates.
                            citation += ResourceMgr.Instance.GetString("Title");
                        }
                        for (int k = 0; k < items.Count; k++)
                        {
                            if (k != 0)
                            {
                                citation += "; ";
                            }
                            citation += items[k].InnerText;
                            isSet = true;
                        }

                        // Because the search is recursive, each citation date usually contributes
                        // two "date" elements in document order: the outer date that holds
                        // CI_Date, then the inner date under CI_Date. The even/odd test relies on
                        // that pairing, so only even positions, the outer ones, get a "Date"
                        // label.
                        XmlNodeList subelements = element.GetElementsByTagName("date");
                        for (int j = 0; subelements != null && j < subelements.Count; j++)
                        {
                            if (isSet) { citation += "\r\n"; isSet = false; }
                            if (j % 2 == 0)
                            {
                                citation += ResourceMgr.Instance.GetString("Date");
                                isSet = true;
                            }
                            XmlElement child = subelements[j] as XmlElement;
                            // For an outer date this finds the inner date holding the Date or
                            // DateTime value; for an inner date it finds nothing, so odd positions
                            // add no value text.
                            XmlNodeList dates = child.GetElementsByTagName("date");
                            if (isSet) { citation += "\r\n"; isSet = false; }
                            foreach (XmlNode d in dates)
                            {
                                XmlElement date = d as XmlElement;

                                XmlNodeList subDates = date.GetElementsByTagName("Date");
                                if (subDates != null && subDates.Count != 0)
                                {
                                    citation += "\t" + ResourceMgr.Instance.GetString("Date");
                                }
                                for (int m = 0; m < subDates.Count; m++)
                                {
                                    if (m != 0)
                                    {
                                        citation += "; ";
                                    }
                                    citation += subDates[m].InnerText;
                                    isSet = true;
                                }

                                XmlNodeList subDateTimes = date.GetElementsByTagName("DateTime");
                                if (subDateTimes != null && subDateTimes.Count != 0)
                                {
                                    citation += "\t" + ResourceMgr.Instance.GetString("DateTime");
                                }
                                for (int m = 0; m < subDateTimes.Count; m++)
                                {
                                    if (m != 0)
                                    {
                                        citation += "; ";
                                    }
                                    citation += subDateTimes[m].InnerText;
                                    isSet = true;
                                }
                            }
                            if (isSet) { citation += "\r\n"; isSet = false; }
                            // The dateType of a CI_Date sits beside the inner date, so it is found
                            // only from the outer element; odd positions find none and add
                            // nothing.
                            XmlNodeList dateTypes = child.GetElementsByTagName("dateType");
                            if (dateTypes.Count != 0)
                            {
                                citation += "\t" + ResourceMgr.Instance.GetString("DateType");
                            }
                            for (int k = 0; k < dateTypes.Count; k++)
                            {
                                // Listing stops at the first empty dateType, so later types after
                                // an empty one are not shown.
                                if (dateTypes[k].InnerText == string.Empty)
                                {
                                    break;
                                }
                                if (k != 0)
                                {
                                    citation += "; ";
                                }
                                citation += dateTypes[k].InnerText;
                                isSet = true;
                            }
                        }
                        // Returned even if it is empty, e.g. for a citation with no title and no
                        // dates.
                        return citation;
                    }
                }
                else if (tagName == "CI_ResponsibleParty")
                {
                    // The summary lists names, position, contact details from the first
                    // contactInfo only, and role, each on its own line.
                    element = (XmlElement)etNode.EditElement;
                    if (element != null)
                    {
                        string party = string.Empty;
                        bool isSet = false;

                        // All matching descendants are listed and joined with "; ", so two
                        // individualName elements give "name1; name2" after the label.
                        XmlNodeList details = element.GetElementsByTagName("individualName");
                        if (details.Count != 0)
                        {
                            party += ResourceMgr.Instance.GetString("IndividualName");
                        }
                        for (int i = 0; i < details.Count; i++)
                        {
                            if (i != 0)
                            {
                                party += "; ";
                            }
                            party += details[i].InnerText;
                            isSet = true;
                        }

                        if (isSet) { party += "\r\n"; isSet = false; }
                        details = element.GetElementsByTagName("organisationName");
                        if (details.Count != 0)
                        {
                            party += ResourceMgr.Instance.GetString("OrganisationName");
                        }
                        for (int i = 0; i < details.Count; i++)
                        {
                            if (i != 0)
                            {
                                party += "; ";
                            }
                            party += details[i].InnerText;
                            isSet = true;
                        }

                        if (isSet) { party += "\r\n"; isSet = false; }
                        details = element.GetElementsByTagName("positionName");
                        if (details.Count != 0)
                        {
                            party += ResourceMgr.Instance.GetString("PositionName");
                        }
                        for (int i = 0; i < details.Count; i++)
                        {
                            if (i != 0)
                            {
                                party += "; ";
                            }
                            party += details[i].InnerText;
                            isSet = true;
                        }
                        if (isSet) { party += "\r\n"; isSet = false; }
                        // Only the first contactInfo is summarized; any further contactInfo
                        // elements are left out of the text.
                        XmlNodeList subelements = element.GetElementsByTagName("contactInfo");
                        if (subelements.Count > 0)
                        {
                            XmlElement contactInfo = subelements[0] as XmlElement;
                            XmlNodeList phoneSections = contactInfo.GetElementsByTagName("phone");
                            // The phone heading appears only when the first phone element has some
                            // text, so an empty phone block adds no heading.
                            if (phoneSections.Count > 0 && phoneSections[0].InnerText != string.Empty)
                            {
                                if (isSet) { party += "\r\n"; isSet = false; }
                                party += "\t" + ResourceMgr.Instance.GetString("Phone");
                                // isSet is set and cleared straight away, so the heading always
                                // ends with a line break before the voice line.
                                isSet = true;
                                XmlElement phone = phoneSections[0] as XmlElement;
                                if (isSet) { party += "\r\n"; isSet = false; }
                                // Voice and facsimile lines use two tabs, which places them under
                                // the one-tab "Phone" heading.
                                details = phone.GetElementsByTagName("voice");
                                if (details.Count != 0)
                                {
                                    party += "\t\t" + ResourceMgr.Instance.GetString("Voice");
                                }
                                for (int i = 0; i < details.Count; i++)
                                {
                                    if (i != 0)
                                    {
                                        party += "; ";
                                    }
                                    party += details[i].InnerText;
                                    isSet = true;
                                }
                                if (isSet) { party += "\r\n"; isSet = false; }
                                details = phone.GetElementsByTagName("facsimile");
                                if (details.Count != 0)
                                {
                                    party += "\t\t" + ResourceMgr.Instance.GetString("Facsimile");
                                }
                                for (int i = 0; i < details.Count; i++)
                                {
                                    if (i != 0)
                                    {
                                        party += "; ";
                                    }
                                    party += details[i].InnerText;
                                    isSet = true;
                                }
                            }
                            XmlNodeList addressSections = contactInfo.GetElementsByTagName("address");
                            // As with phone, only the first address is used, and only when it has
                            // text; each address part below lists all its matches.
                            if (addressSections.Count != 0 && addressSections[0].InnerText != string.Empty)
                            {
                                if (isSet) { party += "\r\n"; isSet = false; }
                                party += "\t" + ResourceMgr.Instance.GetString("Address");
                                isSet = true;
                                XmlElement address = addressSections[0] as XmlElement;
                                if (isSet) { party += "\r\n"; isSet = false; }
                                details = address.GetElementsByTagName("deliveryPoint");
                                if (details.Count != 0)
                                {
                                    party += "\t\t" + ResourceMgr.Instance.GetString("DeliveryPoint");
                                }
                                for (int i = 0; i < details.Count; i++)
                                {
                                    if (i != 0)
                                    {
                                        party += "; ";
                                    }
                                    party += details[i].InnerText;
                                    isSet = true;
                                }
                                if (isSet) { party += "\r\n"; isSet = false; }
                                details = address.GetElementsByTagName("city");
                                if (details.Count != 0)
                                {
                                    party += "\t\t" + ResourceMgr.Instance.GetString("City");
                                }
                                for (int i = 0; i < details.Count; i++)
                                {
                                    if (i != 0)
                                    {
                                        party += "; ";
                                    }
                                    party += details[i].InnerText;
                                    isSet = true;
                                }
                                if (isSet) { party += "\r\n"; isSet = false; }
                                details = address.GetElementsByTagName("administrativeArea");
                                if (details.Count != 0)
                                {
                                    party += "\t\t" + ResourceMgr.Instance.GetString("AdministrativeArea");
                                }
                                for (int i = 0; i < details.Count; i++)
                                {
                                    if (i != 0)
                                    {
                                        party += "; ";
                                    }
                                    party += details[i].InnerText;
                                    isSet = true;
                                }
                                if (isSet) { party += "\r\n"; isSet = false; }
                                details = address.GetElementsByTagName("postalCode");
                                if (details.Count != 0)
                                {
                                    party += "\t\t" + ResourceMgr.Instance.GetString("PostalCode");
                                }
                                for (int i = 0; i < details.Count; i++)
                                {
                                    if (i != 0)
                                    {
                                        party += "; ";
                                    }
                                    party += details[i].InnerText;
                                    isSet = true;
                                }
                                if (isSet) { party += "\r\n"; isSet = false; }
                                details = address.GetElementsByTagName("country");
                                if (details.Count != 0)
                                {
                                    party += "\t\t" + ResourceMgr.Instance.GetString("Country");
                                }
                                for (int i = 0; i < details.Count; i++)
                                {
                                    if (i != 0)
                                    {
                                        party += "; ";
                                    }
                                    party += details[i].InnerText;
                                    isSet = true;
                                }
                                if (isSet) { party += "\r\n"; isSet = false; }
                                // The e-mail address is taken from inside the address block, so it
                                // is shown only when an address section is shown.
                                details = address.GetElementsByTagName("electronicMailAddress");
                                if (details.Count != 0)
                                {
                                    party += "\t\t" + ResourceMgr.Instance.GetString("ElectronicMailAddress");
                                }
                                for (int i = 0; i < details.Count; i++)
                                {
                                    if (i != 0)
                                    {
                                        party += "; ";
                                    }
                                    party += details[i].InnerText;
                                    isSet = true;
                                }
                            }
                            XmlNodeList onlineResSections = contactInfo.GetElementsByTagName("onlineResource");
                            // Unlike the address fields, each online-resource field shows only the
                            // first match, and only when its text is not empty; later values are
                            // ignored.
                            if (onlineResSections.Count != 0 && onlineResSections[0].InnerText != string.Empty)
                            {
                                if (isSet) { party += "\r\n"; isSet = false; }
                                party += "\t" + ResourceMgr.Instance.GetString("OnlineResource");
                                isSet = true;
                                XmlElement onlineResource = onlineResSections[0] as XmlElement;
                                if (isSet) { party += "\r\n"; isSet = false; }
                                XmlNodeList linkageSections = onlineResource.GetElementsByTagName("linkage");
                                if (linkageSections.Count != 0 && linkageSections[0].InnerText != string.Empty)
                                {
                                    party += "\t\t" + ResourceMgr.Instance.GetString("Linkage") + linkageSections[0].InnerText;
                                    isSet = true;
                                }
                                if (isSet) { party += "\r\n"; isSet = false; }
                                XmlNodeList protocolSections = onlineResource.GetElementsByTagName("protocol");
                                if (protocolSections.Count != 0 && protocolSections[0].InnerText != string.Empty)
                                {
                                    party += "\t\t" + ResourceMgr.Instance.GetString("Protocol") + protocolSections[0].InnerText;
                                    isSet = true;
                                }
                                if (isSet) { party += "\r\n"; isSet = false; }
                                XmlNodeList appProSections = onlineResource.GetElementsByTagName("applicationProfile");
                                if (appProSections.Count != 0 && appProSections[0].InnerText != string.Empty)
                                {
                                    party += "\t\t" + ResourceMgr.Instance.GetString("ApplicationProfile") + appProSections[0].InnerText;
                                    isSet = true;
                                }
                                if (isSet) { party += "\r\n"; isSet = false; }
                                // "name" is searched only inside the online resource element, so
                                // it does not pick up other name elements of the party.
                                XmlNodeList nameSections = onlineResource.GetElementsByTagName("name");
                                if (nameSections.Count != 0 && nameSections[0].InnerText != string.Empty)
                                {
                                    party += "\t\t" + ResourceMgr.Instance.GetString("Name") + nameSections[0].InnerText;
                                    isSet = true;
                                }
                                if (isSet) { party += "\r\n"; isSet = false; }
                                XmlNodeList descSections = onlineResource.GetElementsByTagName("description");
                                if (descSections.Count != 0 && descSections[0].InnerText != string.Empty)
                                {
                                    party += "\t\t" + ResourceMgr.Instance.GetString("Description") + descSections[0].InnerText;
                                    isSet = true;
                                }
                                if (isSet) { party += "\r\n"; isSet = false; }
                                XmlNodeList functionSections = onlineResource.GetElementsByTagName("function");
                                if (functionSections.Count != 0 && functionSections[0].InnerText != string.Empty)
                                {
                                    party += "\t\t" + ResourceMgr.Instance.GetString("Function") + functionSections[0].InnerText;
                                    isSet = true;
                                }
                            }
                            // Hours of service and contact instructions are written with no
                            // indent, at the same level as the Phone and Address headings' parent,
                            // and only their first non-empty value is used.
                            XmlNodeList serviceSections = contactInfo.GetElementsByTagName("hoursOfService");
                            if (isSet) { party += "\r\n"; isSet = false; }
                            if (serviceSections.Count != 0 && serviceSections[0].InnerText != string.Empty)
                            {
                                party += ResourceMgr.Instance.GetString("HoursOfService") + serviceSections[0].InnerText;
                                isSet = true;
                            }

                            XmlNodeList instructionsSections = contactInfo.GetElementsByTagName("contactInstructions");
                            if (isSet) { party += "\r\n"; isSet = false; }
                            if (instructionsSections.Count != 0 && instructionsSections[0].InnerText != string.Empty)
                            {
                                party += ResourceMgr.Instance.GetString("ContactInstructions") + instructionsSections[0].InnerText;
                                isSet = true;
                            }
                        }
                        if (isSet) { party += "\r\n"; isSet = false; }
                        // Role is the last line and has no trailing line break; only the first
                        // non-empty role is shown.
                        XmlNodeList roleSections = element.GetElementsByTagName("role");
                        if (roleSections.Count != 0 && roleSections[0].InnerText != string.Empty)
                        {
                            party += ResourceMgr.Instance.GetString("Role") + roleSections[0].InnerText;
                        }
                        return party;
                        
                    }
                    
                }      
            }
            // Reached for unsupported node names and for a supported name whose edit element is
            // null.
            return string.Empty;
        }

        /// <summary>
        /// Gives a short one-line label for a node's grid cell. A citation shows its title; a
        /// responsible party shows its individual name, or its organisation name when there is no
        /// individual name. Other nodes, missing elements and nodes without an edit element give an
        /// empty string.
        /// </summary>
        public virtual string GetDisplayValue(MetadataPropertyTreeNode node)
        {
            MetadataPropertyTreeNode etNode = node as MetadataPropertyTreeNode;
            if (etNode != null)
            {
                if (etNode.EditElement != null)
                {
                    XmlElement element = null;
                    string tagName = etNode.Name;
                    if (tagName == "CI_Citation")
                    {
                        // The XmlElement string indexer returns the first direct child element
                        // with that Name, unlike the descendant search used in
                        // GetMetadataOverviewContent, so a title nested deeper is not found here.
                        element = etNode.EditElement["title"];
                        if (element != null)
                        {
                            return element.InnerText;
                        }
                    }
                    else if (tagName == "CI_ResponsibleParty")
                    {
                        element = etNode.EditElement["individualName"];
                        if (element != null)
                        {
                            return element.InnerText;
                        }
                        // Reached only when no direct individualName child exists; an
                        // individualName with empty text is still returned, and organisationName
                        // is then not consulted.
                        element = etNode.EditElement["organisationName"];
                        if (element != null)
                        {
                            return element.InnerText;
                        }
                    }
                }
            }
            return string.Empty;
        }

        public virtual bool IsAutoGeneratedField(MetadataPropertyTreeNode node)
        {
            if (node == null ||  string.IsNullOrEmpty(node.ElementPath))
            {
                return false;
            }
            // Full name is the parent path plus the node's own name, e.g.
            // "MD_Metadata/identificationInfo/citation/CI_Citation" plus "/title".
            string fullname = node.ElementPath + "/" + node.Name;
            if (fullname.StartsWith("MD_Metadata/identificationInfo/citation/CI_Citation/title"))
            {
                return true;
            }
            if (fullname.StartsWith("MD_Metadata/identificationInfo/extent/geographicElement/EX_GeographicBoundingBox/eastBoundLongitude"))
            {
                return true;
            }
            if (fullname.StartsWith("MD_Metadata/identificationInfo/extent/geographicElement/EX_GeographicBoundingBox/westBoundLongitude"))
            {
                return true;
            }
            if (fullname.StartsWith("MD_Metadata/identificationInfo/extent/geographicElement/EX_GeographicBoundingBox/northBoundLatitude"))
            {
                return true;
            }
            if (fullname.StartsWith("MD_Metadata/identificationInfo/extent/geographicElement/EX_GeographicBoundingBox/southBoundLatitude"))
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Accepts only a root named exactly "MD_Metadata" whose element children all have names in
        /// _secondLevelElements. The root check uses Name, which includes any prefix, while
        /// children are checked by LocalName. Comments, whitespace and text nodes under the root
        /// are skipped, and a root with no children passes.
        /// </summary>
        public virtual bool ValidateMetadata(Metadata metadata) {
            if ((metadata == null) || (metadata.Content == null)) {
                return false;
            }

            if (!metadata.Content.Name.Equals("MD_Metadata")) {
                return false;
            }

            // The loop returns false at the first unknown element, so later children are not
            // examined.
            XmlNodeList elements = metadata.Content.ChildNodes;
            foreach (XmlNode node in elements) {
                if ((node is XmlElement) && !_secondLevelElements.Contains(node.LocalName)) {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Builds a new XmlDocument and a root element named after Profile.RootQualifiedName, then
        /// wraps it in a Metadata labelled with Profile.Name; a null Profile throws here.
        /// </summary>
        public virtual Metadata CreateEmptyMetadata() {
            XmlDocument doc = new XmlDocument();
            XmlElement content = Autodesk.Map.Metadata.Common.Xml.XmlService.CreateElement(doc, new XmlQualifiedName(Profile.RootQualifiedName.Name, Profile.RootQualifiedName.Namespace));
            Metadata metadata = new Metadata(Profile.Name, content);
            return metadata;
        }

        /// <summary>
        /// Flattens the whole tree under metadata.Content in place; metadata must not be null.
        /// </summary>
        public void DecodeMetadata(Metadata metadata, string standard) {
            DecodeMetadataElement(metadata.Content, standard);
        }

        /// <summary>
        /// Rebuilds the typed wrapper elements across the whole content tree in place, reversing
        /// DecodeMetadata.
        /// </summary>
        public void EncodeMetadata(Metadata metadata, string standard) {
            EncodeMetadataElement(metadata.Content, standard);
        }

        /// <summary>
        /// Works bottom-up: children are processed before their parent is checked, so nested
        /// wrappers are flattened before an outer one. A matching element is removed, its child
        /// nodes move to its parent, and its codeList, codeListValue and codeSpace attributes are
        /// copied onto the parent. Matching is by local name only, whatever the namespace.
        /// </summary>
        private void DecodeMetadataElement(XmlElement element, string standard) {
            foreach (XmlNode node in element.ChildNodes) {
                if (node is XmlElement) {
                    DecodeMetadataElement((XmlElement)node, standard);
                }
            }
            if (_customizedElements.Contains(element.LocalName)) {
                XmlNode parent = element.ParentNode;
                // The child count is captured first because each AppendChild takes the node out of
                // this element, so index 0 is always the next child; three children mean three
                // moves. Moved nodes are appended at the end of the parent, after any later
                // siblings.
                for (int i = element.ChildNodes.Count, j = 0; j < i; j++) {
                    parent.AppendChild(element.ChildNodes[0]);
                }
                // The element is removed before its attributes are read; this is fine because the
                // detached element still keeps its attributes.
                parent.RemoveChild(element);

                // Only attributes with no namespace are copied, and they are created on the parent
                // without a namespace. For example, an MD_ScopeCode child with
                // codeListValue="dataset" and text "dataset" leaves its parent with that attribute
                // and that text.
                XmlAttribute codeList = element.GetAttributeNode("codeList", "");
                if (codeList != null) {
                    XmlAttribute newAttribute = parent.OwnerDocument.CreateAttribute("codeList");
                    parent.Attributes.Append(newAttribute);
                    newAttribute.InnerText = codeList.InnerText;
                }
                XmlAttribute codeListValue = element.GetAttributeNode("codeListValue", "");
                if (codeListValue != null) {
                    XmlAttribute newAttribute = parent.OwnerDocument.CreateAttribute("codeListValue");
                    parent.Attributes.Append(newAttribute);
                    newAttribute.InnerText = codeListValue.InnerText;
                }
                XmlAttribute codeSpace = element.GetAttributeNode("codeSpace", "");
                if (codeSpace != null) {
                    XmlAttribute newAttribute = parent.OwnerDocument.CreateAttribute("codeSpace");
                    parent.Attributes.Append(newAttribute);
                    newAttribute.InnerText = codeSpace.InnerText;
                }
            }
        }

        /// <summary>
        /// Works bottom-up like the decode pass. For each element whose schema type appears in
        /// _customizedElementTypes, it creates a child named after the type without "_Type", in the
        /// type's namespace, moves all current children into it, appends it, and moves the three
        /// code-list attributes from the element to the new child. Because children are processed
        /// before the wrapper is added, the new child is not visited again in this pass.
        /// </summary>
        private void EncodeMetadataElement(XmlElement element, string standard) {
            foreach (XmlNode node in element.ChildNodes) {
                if (node is XmlElement) {
                    EncodeMetadataElement((XmlElement)node, standard);
                }
            }
            // Elements the schema service cannot resolve are left unchanged.
            XmlSchemaElement schemaElement = MetadataService.Instance.XmlService.FindSchemaElement(element); 
            if (schemaElement != null) {
                XmlQualifiedName type = schemaElement.SchemaTypeName;
                if (_customizedElementTypes.Contains(type.Name)) {
                    // Removes the last five characters, the "_Type" suffix, e.g.
                    // "CharacterString_Type" (20 characters) becomes "CharacterString".
                    string originalName = type.Name.Substring(0, type.Name.Length - 5);
                    XmlElement newElement = element.OwnerDocument.CreateElement(originalName, type.Namespace);
                    // As in decode, the count is captured first and index 0 is always moved,
                    // because AppendChild takes each node out of this element.
                    for (int i = element.ChildNodes.Count, j = 0; j < i; j++) {
                        newElement.AppendChild(element.ChildNodes[0]);
                    }
                    // After this the element's only child is the new wrapper, which holds all of
                    // its former content.
                    element.AppendChild(newElement);

                    // Each attribute is copied to the wrapper and then removed from the element,
                    // so it ends up only on the wrapper; this reverses the copy made in
                    // DecodeMetadataElement.
                    XmlAttribute codeList = element.GetAttributeNode("codeList", "");
                    if (codeList != null) {
                        XmlAttribute newAttribute = newElement.OwnerDocument.CreateAttribute("codeList");
                        newElement.Attributes.Append(newAttribute);
                        newAttribute.InnerText = codeList.InnerText;
                        element.RemoveAttribute("codeList", "");
                    }
                    XmlAttribute codeListValue = element.GetAttributeNode("codeListValue", "");
                    if (codeListValue != null) {
                        XmlAttribute newAttribute = newElement.OwnerDocument.CreateAttribute("codeListValue");
                        newElement.Attributes.Append(newAttribute);
                        newAttribute.InnerText = codeListValue.InnerText;
                        element.RemoveAttribute("codeListValue", "");
                    }
                    XmlAttribute codeSpace = element.GetAttributeNode("codeSpace", "");
                    if (codeSpace != null) {
                        XmlAttribute newAttribute = newElement.OwnerDocument.CreateAttribute("codeSpace");
                        newElement.Attributes.Append(newAttribute);
                        newAttribute.InnerText = codeSpace.InnerText;
                        element.RemoveAttribute("codeSpace", "");
                    }
                }
            }
        }

        /// <summary>
        /// Turns code-list and enumeration nodes into simple select nodes, so the grid edits them
        /// with a drop-down; the type name is compared with the enum names case-insensitively.
        /// Other nodes are left unchanged.
        /// </summary>
        public virtual void Intialize(PropertyTreeNode node) {
            MetadataPropertyTreeNode mNode = node as MetadataPropertyTreeNode;
            if (mNode != null) {
                string elementType = mNode.Descriptor.Type;
                if (string.Compare(elementType, ISO19139ElementType.ISO19139_CodeList.ToString(), true) == 0
                    || string.Compare(elementType, ISO19139ElementType.ISO19139_Enumeration.ToString(), true) == 0) 
                {
                    mNode.NodeType = PropertyTreeNodeType.Simple;
                    mNode.DataType = PropertyTreeNodeDataType.Select;
                }
            }

        }

        /// <summary>
        /// Returns null, so this handler never supplies its own editing type for any node.
        /// </summary>
        public virtual Type ConstructEditingType(PropertyTreeNode node) {
            MetadataPropertyTreeNode edtNode = node as MetadataPropertyTreeNode;
            return null;
        }

        /// <summary>
        /// Configures the grid's editing control for a node. Text and combo controls are linked to
        /// the node; combo items come from the descriptor's comma-separated default value; custom
        /// controls get their buttons and a list-label handler. Bounding-coordinate fields then get
        /// range and precision limits, whichever branch ran before.
        /// </summary>
        public virtual void InitializeEditingControl(Control ctrl, PropertyTreeNode node, object initialFormattedValue, DataGridViewCellStyle cellStyle) {
            MetadataPropertyTreeNode edtNode = node as MetadataPropertyTreeNode;
            if (edtNode != null) {
                if (ctrl is ISO19139TextBoxEditingControl) {
                    ISO19139TextBoxEditingControl edtCtrl = ctrl as ISO19139TextBoxEditingControl;
                    edtCtrl.EditingNode = edtNode;
                    edtCtrl.Invalidate();
                } else if (ctrl is ISO19139ComboBoxEditingControl) {
                    ISO19139ComboBoxEditingControl edtCtrl = ctrl as ISO19139ComboBoxEditingControl;
                    edtCtrl.EditingNode = edtNode;
                    // Empty entries are dropped but items are not trimmed, so "a,,b" gives "a" and
                    // "b", while "a, b" keeps the leading space in " b".
                    string[] items = ((MetadataBasePropertyTreeNode)edtNode).Descriptor.DefaultValue.Split(new string[] { "," }, StringSplitOptions.RemoveEmptyEntries);
                    edtCtrl.EditingComboBox.Items.AddRange(items);
                    // Index -1 starts the drop-down with no item selected, whatever the node's
                    // current value.
                    edtCtrl.EditingComboBox.SelectedIndex = -1;
                    edtCtrl.Invalidate();
                } else if (ctrl is DataGridViewCustomEditingControl) {
                    DataGridViewCustomEditingControl edtCtrl = ctrl as DataGridViewCustomEditingControl;
                    // The buttons are cleared first so that reinitializing the same control does
                    // not add the two buttons again.
                    edtCtrl.CustomButtons.Clear();
                    edtCtrl.CustomButtons.Add(new DownArrowMenuStripItem(edtCtrl));
                    edtCtrl.CustomButtons.Add(new OmitMenuStripItem(edtCtrl));
                    edtCtrl.DefaultButton = 1;
                    edtCtrl.Handler = new ComplexListLabelEditor(edtNode.NodeSchemaElement);
                    edtCtrl.Invalidate();
                }
                // Longitude is limited to -180 through 180 with the same precision setting that
                // ApplyMetadataVariables uses for rounding, so edited and auto-synced values keep
                // the same number of decimals.
                if (((PropertyTreeNode)edtNode).Name == "westBoundLongitude" || ((PropertyTreeNode)edtNode).Name == "eastBoundLongitude") {   
                    DataGridViewDoubleEditingControl bcEdtCtrl = ctrl as DataGridViewDoubleEditingControl;
                    bcEdtCtrl.MinValue = -180;
                    bcEdtCtrl.MaxValue = 180;
                    bcEdtCtrl.Precision = MetadataService.Instance.MetadataConfiguration.LongitudePrecision;
                    bcEdtCtrl.Text = ((PropertyTreeNode)edtNode).Value;
                }
                // Latitude is limited to -90 through 90 and uses LatitudePrecision, matching the
                // rounding of the north and south bounds in ApplyMetadataVariables.
                if (((PropertyTreeNode)edtNode).Name == "southBoundLatitude" || ((PropertyTreeNode)edtNode).Name == "northBoundLatitude") {
                    DataGridViewDoubleEditingControl bcEdtCtrl = ctrl as DataGridViewDoubleEditingControl;
                    bcEdtCtrl.MinValue = -90;
                    bcEdtCtrl.MaxValue = 90;
                    bcEdtCtrl.Precision = MetadataService.Instance.MetadataConfiguration.LatitudePrecision;
                    bcEdtCtrl.Text = ((PropertyTreeNode)edtNode).Value;
                }
            }
        }

        /// <summary>
        /// Every value is accepted; this handler adds no validation of its own.
        /// </summary>
        public virtual bool Validate(PropertyTreeNode node, object value) {
            return true;
        }

        /// <summary>
        /// Returns null for every node, so this handler supplies no parsed value.
        /// </summary>
        public virtual object ParseValue(PropertyTreeNode node, IDataGridViewEditingControl ctrl) {
            return null;
        }

        /// <summary>
        /// Intentionally empty: cell formatting is left unchanged.
        /// </summary>
        public virtual void FormatValue(PropertyTreeNode node, DataGridViewCellFormattingEventArgs e) {
        }
    }
}
