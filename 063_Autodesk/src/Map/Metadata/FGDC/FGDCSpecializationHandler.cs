/*
 * Implements FGDC-specific handling for a metadata editor: it checks and creates FGDC metadata
 * documents, writes automatically gathered variables into their XML, and shapes the property tree
 * and text summaries the editor shows. ApplyMetadataVariables sends each variable through
 * FillElementWithVariable, which creates, overwrites or deletes the element at a fixed path, so a
 * variable that is not supplied removes its element. FillMetadataTabNodes sorts the root's
 * children onto seven tabs and builds on an ElementPath chain that SetVariables sets up once,
 * until ResetInitialized clears the shared _isInitialized flag. GetMetadataOverviewContent and
 * GetDisplayValue read a node's EditElement: the first builds a long multi-line summary and the
 * second a short one-line label, while the tree-view members pick an editing control for
 * customized nodes and convert pubdate values through FGDCUtility.
 */
using System;
using System.IO;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using System.Globalization;
using System.Threading;
using System.Windows.Forms;
using System.Collections.Generic;
using Autodesk.Map.Metadata.Common;
using Autodesk.Map.Metadata.Common.UI;
using Autodesk.Map.Metadata;
using Autodesk.Map.Metadata.Common.Xml;

namespace Autodesk.Map.Metadata.FGDC
{
	/// <summary>
	/// Handler for metadata whose Standard is "FGDC" and whose root element is named metadata.
	/// Apart from the profile it holds one piece of mutable state, the _isInitialized flag. A
	/// single instance therefore serves one property tree at a time unless ResetInitialized is
	/// called before it is used for another tree.
	/// </summary>
	public class FGDCSpecializationHandler : IMetadataSpecializationHandler, IPropertyTreeViewHandler
	{
		private MetadataProfile _profile;
		/// <summary>
		/// Becomes true once SetVariables has set ElementPath on the root's direct children. It
		/// stays true across calls until ResetInitialized clears it, so the children of a later
		/// tree keep whatever ElementPath they already had.
		/// </summary>
		private bool _isInitialized;
		/// <summary>
		/// The seven element names that ValidateMetadata allows directly under the metadata root.
		/// GetMetadtaTabs returns the same names in the same order from its own separate array, so
		/// adding or renaming a section means changing both lists.
		/// </summary>
		private List<String> secondLevelElements;

		/// <summary>
		/// Only fills secondLevelElements, so _profile stays null and _isInitialized stays false
		/// until they are assigned or set elsewhere in this class.
		/// </summary>
		public FGDCSpecializationHandler()
		{
			secondLevelElements = new List<String>();
			secondLevelElements.AddRange(new String[] { "idinfo", "dataqual", "spdoinfo", "spref", "eainfo", "distinfo", "metainfo" });
		}

		#region IMetadataSpecializationHandler Members

		public MetadataProfile Profile
		{
			get
			{
				return _profile;
			}
			set
			{
				_profile = value;
			}
		}

		/// <summary>
		/// Accepts metadata only when it and its Content are non-null, Standard equals "FGDC"
		/// exactly, the root element is named metadata, and every child element is one of
		/// secondLevelElements. Missing sections and repeated sections both pass, so this checks
		/// names only, not structure or counts; an unknown element name is the only child-level
		/// reason for rejection.
		/// </summary>
		public bool ValidateMetadata(Metadata metadata)
		{
			if (metadata == null || metadata.Content == null)
			{
				return false;
			}

			// With ignoreCase false the comparison is case-sensitive, so "fgdc" or "Fgdc" is
			// rejected. A null Standard compares as less than any string and so also returns false
			// here.
			if (String.Compare(metadata.Standard, "FGDC", false) != 0)
			{
				return false;
			}

			// XmlElement.Name is the qualified name including any prefix, so a root written with a
			// namespace prefix in front of metadata does not match and the document is rejected.
			if (!metadata.Content.Name.Equals("metadata"))
			{
				return false;
			}

			// The is XmlElement test skips comments, whitespace and text nodes under the root. A
			// root with no element children passes, which is the shape CreateEmptyMetadata
			// produces.
			foreach (XmlNode node in metadata.Content.ChildNodes)
			{
				if (node is XmlElement && !secondLevelElements.Contains(node.Name))
				{
					return false;
				}
			}

			return true;
		}

		/// <summary>
		/// Builds a fresh XmlDocument holding only an empty metadata root and wraps its
		/// DocumentElement under the "FGDC" standard name. The root has no sections yet; they
		/// appear later, for example when ApplyMetadataVariables creates missing paths on demand.
		/// </summary>
		public Metadata CreateEmptyMetadata()
		{
			XmlDocument xmlDoc = new XmlDocument();
			xmlDoc.LoadXml("<metadata></metadata>");

			Metadata metadata = new Metadata("FGDC", xmlDoc.DocumentElement);

			return metadata;
		}

		/// <summary>
		/// Writes automatically gathered values into the metadata XML by fixed element paths. The
		/// dictionary is modified in place: the two standard entries are replaced, a date entry is
		/// set in forced mode, and the bounding coordinates are rewritten as formatted strings.
		/// Each FillElementWithVariable call also deletes its target element when the key is
		/// missing or its value is null, so any path whose variable is not supplied is removed
		/// rather than left as it was.
		/// </summary>
		public void ApplyMetadataVariables(Metadata metadata, IDictionary<String,Object> variables, bool isForced)
		{
			// Returns before touching the dictionary, so the caller's variables are left unchanged
			// when there is no content to write into.
			if (metadata == null || metadata.Content == null)
			{
				return;
			}

			// A null dictionary becomes an empty local one, so the two standard entries added
			// below are its only keys and every other FillElementWithVariable call then finds its
			// key missing and removes that element.
			if (variables == null)
			{
				variables = new Dictionary<String,Object>();
			}

			// Metadata meta info
			if (variables.ContainsKey("AUTOSYNC_METADATA_STANDARD_NAME"))
			{
				variables.Remove("AUTOSYNC_METADATA_STANDARD_NAME");
			}
			// Remove followed by Add replaces any caller-supplied value, so the standard name
			// later written to metstdn is always this fixed text; Add on its own would throw
			// ArgumentException on an existing key.
			variables.Add("AUTOSYNC_METADATA_STANDARD_NAME", "FGDC Content Standards for Digital Geospatial Metadata");

			if (variables.ContainsKey("AUTOSYNC_METADATA_STANDARD_VERSION"))
			{
				variables.Remove("AUTOSYNC_METADATA_STANDARD_VERSION");
			}
			// Same replace pattern for the standard version string that forced mode writes to
			// metstdv.
			variables.Add("AUTOSYNC_METADATA_STANDARD_VERSION", "FGDC-STD-001-1998");

			XmlElement rootElement = metadata.Content;

			// Used only for the LongitudePrecision and LatitudePrecision settings read from
			// MetadataConfiguration when the bounding coordinates are normalised.
			MetadataService m = MetadataService.Instance;

			//Fill element with matched variables
			if (isForced)
			{
				// These identification, distribution and metadata-reference fields are written
				// only when isForced is true. When it is false they are neither filled nor
				// removed, so any values already in the XML survive a non-forced call untouched.
				FillElementWithVariable("metadata/idinfo/citation/citeinfo/geoform", "AUTOSYNC_GEOSPATIAL_DATA_PRESENTATION_FORM", rootElement, variables, true);
				FillElementWithVariable("metadata/idinfo/citation/citeinfo/onlink", "AUTOSYNC_ONLINE_LINKAGE", rootElement, variables, true);
				FillElementWithVariable("metadata/idinfo/descript/abstract", "AUTOSYNC_ABSTRACT", rootElement, variables, true);
				FillElementWithVariable("metadata/idinfo/native", "AUTOSYNC_NATIVE_DATASET_ENVIRONMENT", rootElement, variables, true);

				// The network resource path is the deepest one written here;
				// FillElementWithVariable creates every missing ancestor through
				// CreateMissingXmlElement before setting the text.
				FillElementWithVariable("metadata/distinfo/stdorder/digform/digtinfo/formname", "AUTOSYNC_FORMAT_NAME", rootElement, variables, true);
				FillElementWithVariable("metadata/distinfo/stdorder/digform/digtinfo/transize", "AUTOSYNC_TRANSFER_SIZE", rootElement, variables, true);
				FillElementWithVariable("metadata/distinfo/stdorder/digform/digtopt/onlinopt/computer/networka/networkr", "AUTOSYNC_NETWORK_RESOURCE_NAME", rootElement, variables, true);

				// Always overwrites any caller-supplied date with the current local date as year,
				// month and day run together. The d2 format pads month 3 and day 5 to "03" and
				// "05", so a four-digit year gives an eight-digit value.
				DateTime datetime = DateTime.Now;
				variables["AUTOSYNC_METADATA_DATE"] = datetime.Year.ToString() + datetime.Month.ToString("d2") + datetime.Day.ToString("d2");
				FillElementWithVariable("metadata/metainfo/metd", "AUTOSYNC_METADATA_DATE", rootElement, variables, true);
				// Both values come from the fixed entries added at the top of the method, so in
				// forced mode metstdn and metstdv are always present and never removed.
				FillElementWithVariable("metadata/metainfo/metstdn", "AUTOSYNC_METADATA_STANDARD_NAME", rootElement, variables, true);
				FillElementWithVariable("metadata/metainfo/metstdv", "AUTOSYNC_METADATA_STANDARD_VERSION", rootElement, variables, true);
				// The time convention is the only metainfo value taken purely from the caller; if
				// the key is absent, forced mode removes the mettc element.
				FillElementWithVariable("metadata/metainfo/mettc", "AUTOSYNC_METADATA_TIME_CONVENTION", rootElement, variables, true);
			}

			// Runs in both modes, so the title follows AUTOSYNC_TITLE on every call and the title
			// element is deleted whenever that key is absent.
			FillElementWithVariable("metadata/idinfo/citation/citeinfo/title", "AUTOSYNC_TITLE", rootElement, variables, true);

			// Number formatting uses the invariant culture, so the decimal separator
			// written into the bounding elements is always a period.
			CultureInfo currentCulture = CultureInfo.InvariantCulture;

			// Each bounding value is parsed as a decimal, rounded to the configured precision and
			// written back into the dictionary as a string with exactly that many decimals. With
			// LongitudePrecision 3, "12.34567" becomes 12.346 and then "12.346". Math.Round on a
			// decimal rounds midpoints to even, so 2.0005 becomes 2.000. Text that fails to parse
			// leaves the value at its initial 0 and is written as "0.000".
			if (variables.ContainsKey("AUTOSYNC_WEST_BOUNDING_COORDINATE"))
			{
				decimal westbc = 0;
				// The value's ToString() is what gets parsed, so both numeric objects and strings
				// are accepted as input.
				bool success = decimal.TryParse(variables["AUTOSYNC_WEST_BOUNDING_COORDINATE"].ToString(), out westbc);
				if (success)
				{
					westbc = Math.Round(westbc, m.MetadataConfiguration.LongitudePrecision);
				}
				// The format string is built at run time, for example "{0:F3}" for precision 3;
				// the F format pads with zeros, so a parsed 5 is written as "5.000".
				variables["AUTOSYNC_WEST_BOUNDING_COORDINATE"] = String.Format(currentCulture.NumberFormat, "{0:F" + m.MetadataConfiguration.LongitudePrecision + "}", westbc);
			}

			// East uses the longitude precision as west does; north and south below use
			// LatitudePrecision instead.
			if (variables.ContainsKey("AUTOSYNC_EAST_BOUNDING_COORDINATE"))
			{
				decimal eastbc = 0;
				bool success = decimal.TryParse(variables["AUTOSYNC_EAST_BOUNDING_COORDINATE"].ToString(), out eastbc);
				if (success)
				{
					eastbc = Math.Round(eastbc, m.MetadataConfiguration.LongitudePrecision);
				}
				variables["AUTOSYNC_EAST_BOUNDING_COORDINATE"] = String.Format(currentCulture.NumberFormat, "{0:F" + m.MetadataConfiguration.LongitudePrecision + "}", eastbc);
			}

			// Latitudes follow the same parse, round and format steps with LatitudePrecision; with
			// precision 2, "45.678" becomes "45.68".
			if (variables.ContainsKey("AUTOSYNC_NORTH_BOUNDING_COORDINATE"))
			{
				decimal northbc = 0;
				bool success = decimal.TryParse(variables["AUTOSYNC_NORTH_BOUNDING_COORDINATE"].ToString(), out northbc);
				if (success)
				{
					northbc = Math.Round(northbc, m.MetadataConfiguration.LatitudePrecision);
				}
				variables["AUTOSYNC_NORTH_BOUNDING_COORDINATE"] = String.Format(currentCulture.NumberFormat, "{0:F" + m.MetadataConfiguration.LatitudePrecision + "}", northbc);
			}

			if (variables.ContainsKey("AUTOSYNC_SOUTH_BOUNDING_COORDINATE"))
			{
				decimal southbc = 0;
				bool success = decimal.TryParse(variables["AUTOSYNC_SOUTH_BOUNDING_COORDINATE"].ToString(), out southbc);
				if (success)
				{
					southbc = Math.Round(southbc, m.MetadataConfiguration.LatitudePrecision);
				}
				variables["AUTOSYNC_SOUTH_BOUNDING_COORDINATE"] = String.Format(currentCulture.NumberFormat, "{0:F" + m.MetadataConfiguration.LatitudePrecision + "}", southbc);
			}

			// The elements are written only after all four values have been normalised, so each
			// receives the formatted string. A missing coordinate key deletes just that one
			// bounding element and leaves the other three alone.
			FillElementWithVariable("metadata/idinfo/spdom/bounding/westbc", "AUTOSYNC_WEST_BOUNDING_COORDINATE", rootElement, variables, true);
			FillElementWithVariable("metadata/idinfo/spdom/bounding/eastbc", "AUTOSYNC_EAST_BOUNDING_COORDINATE", rootElement, variables, true);
			FillElementWithVariable("metadata/idinfo/spdom/bounding/northbc", "AUTOSYNC_NORTH_BOUNDING_COORDINATE", rootElement, variables, true);
			FillElementWithVariable("metadata/idinfo/spdom/bounding/southbc", "AUTOSYNC_SOUTH_BOUNDING_COORDINATE", rootElement, variables, true);

			// isSimple false means the variable holds an object that is XML-serialized and
			// replaces the whole horizsys element, instead of being set as its text.
			FillElementWithVariable("metadata/spref/horizsys", "AUTOSYNC_HORIZONTAL_COORDINATE_SYSTEM", rootElement, variables, false);

			// spdoinfo and eainfo are whole top-level sections replaced by serialized objects.
			// These two paths, together with horizsys and the four bounding coordinates, are the
			// prefixes that IsAutoGeneratedField reports.
			FillElementWithVariable("metadata/spdoinfo", "AUTOSYNC_SPATIAL_DATA_ORGANIZATION", rootElement, variables, false);

			FillElementWithVariable("metadata/eainfo", "AUTOSYNC_ENTITY_AND_ATTRIBUTE", rootElement, variables, false);
		}

		/// <summary>
		/// Reports whether a tree node sits at or under one of the bounding, horizsys, spdoinfo or
		/// eainfo paths that ApplyMetadataVariables rewrites on every call. The path is built from
		/// ElementPath plus "/" plus Name. A null node or an empty ElementPath returns false, so
		/// children that have not been given a path yet are never flagged.
		/// </summary>
		public bool IsAutoGeneratedField(MetadataPropertyTreeNode node)
		{
			if (node == null || String.IsNullOrEmpty(node.ElementPath))
			{
				return false;
			}

			// Example: ElementPath "metadata/idinfo/spdom/bounding" and Name "westbc" give
			// "metadata/idinfo/spdom/bounding/westbc", which matches. Because each test is a
			// prefix match, any deeper descendant, such as a node below metadata/eainfo, also
			// returns true.
			string path = node.ElementPath + "/" + node.Name;
			if (path.StartsWith("metadata/idinfo/spdom/bounding/westbc"))
			{
				return true;
			}

			if (path.StartsWith("metadata/idinfo/spdom/bounding/eastbc"))
			{
				return true;
			}

			if (path.StartsWith("metadata/idinfo/spdom/bounding/northbc"))
			{
				return true;
			}

			if (path.StartsWith("metadata/idinfo/spdom/bounding/southbc"))
			{
				return true;
			}

			if (path.StartsWith("metadata/spref/horizsys"))
			{
				return true;
			}

			if (path.StartsWith("metadata/spdoinfo"))
			{
				return true;
			}

			if (path.StartsWith("metadata/eainfo"))
			{
				return true;
			}

			return false;
		}

		/// <summary>
		/// Returns the section element names in tab order. In this order positions 2, 3 and 5 are
		/// spdoinfo, spref and distinfo, the sections that FillMetadataTabNodes lays out with their
		/// own special branches.
		/// </summary>
		public String[] GetMetadtaTabs(MetadataPropertyTreeNode rootNode)
		{
			return new String[] { "idinfo", "dataqual", "spdoinfo", "spref", "eainfo", "distinfo", "metainfo" };
		}

		/// <summary>
		/// Localized titles in the same seven positions as GetMetadtaTabs; reordering one array
		/// without the other gives the tabs the wrong titles.
		/// </summary>
		public String[] GetMetadtaTabTitles(MetadataPropertyTreeNode rootNode)
		{
			return new String[] { FGDCRes.Category_Identification, FGDCRes.Category_Data_Quality, FGDCRes.Category_Data_Organization, FGDCRes.Category_Spatial_Reference, FGDCRes.Category_Entity_Attribute, FGDCRes.Category_Distribution, FGDCRes.Category_Metadata_Reference };
		}

		/// <summary>
		/// Runs its body once per initialization: every direct child of rootNode gets ElementPath
		/// equal to the root's Name, for example "metadata", which FillMetadataTabNodes then
		/// extends to paths such as "metadata/idinfo". Later calls return true at once without
		/// touching rootNode, even when it is a different tree, and the method returns true in
		/// every case.
		/// </summary>
		private bool SetVariables(MetadataPropertyTreeNode rootNode)
		{
			if (_isInitialized)
			{
				return _isInitialized;
			}
			// Each direct child must be a MetadataBasePropertyTreeNode; the foreach cast throws
			// InvalidCastException for any other node type.
			foreach (MetadataBasePropertyTreeNode child in rootNode.Nodes)
			{
				child.ElementPath = rootNode.Name;
			}
			_isInitialized = true;

			return _isInitialized;
		}

		/// <summary>
		/// Clears the flag so that the next FillMetadataTabNodes call sets ElementPath on the
		/// root's children again; this is needed before the handler is reused for a new tree.
		/// </summary>
		public void ResetInitialized()
		{
			_isInitialized = false;
		}

		/// <summary>
		/// Adds the nodes shown on one tab to nodeCol. ndx indexes rootNode.Nodes directly, so the
		/// root's children are expected in the GetMetadtaTabs order. Tabs 0, 1, 4 and 6 split a
		/// section's children into a General category and top-level composite nodes, tabs 2 and 5
		/// wrap the section node itself in a General category, and tab 3 separates the first spref
		/// child from the second. Any other ndx adds nothing.
		/// </summary>
		public void FillMetadataTabNodes(MetadataPropertyTreeNode rootNode, int ndx, PropertyTreeNodeCollection nodeCol)
		{
			// Ensures the root's direct children have their ElementPath set before the branches
			// below read it and extend it.
			if (!SetVariables(rootNode))
			{
				return;
			}
			// Generic sections: each child of the section node gets the section's ElementPath plus
			// "/" plus the section's Name, for example "metadata" + "/" + "idinfo" =
			// "metadata/idinfo", so deeper lookups and IsAutoGeneratedField see full paths.
			if (ndx == 0 || ndx == 1 || ndx == 4 || ndx == 6)
			{
				List<MetadataBasePropertyTreeNode> list = new List<MetadataBasePropertyTreeNode>();
				List<MetadataPropertyTreeNode> lists = new List<MetadataPropertyTreeNode>();
				foreach (MetadataBasePropertyTreeNode node in ((MetadataBasePropertyTreeNode)((PropertyTreeNode)rootNode).Nodes[ndx]).Nodes)
				{
					node.ElementPath = ((MetadataBasePropertyTreeNode)rootNode.Nodes[ndx]).ElementPath + "/" + ((PropertyTreeNode)rootNode.Nodes[ndx]).Name;
					// Leaf properties, and any nodes that are not MetadataPropertyTreeNode, go
					// into the General group; MetadataPropertyTreeNode composites are held apart
					// so they become their own top-level entries.
					if (node.NodeType == PropertyTreeNodeType.Property)
					{
						list.Add(node);
					}
					else if (node is MetadataPropertyTreeNode)
					{
						lists.Add((MetadataPropertyTreeNode)node);
					}
					else
					{
						list.Add(node);
					}
				}
				// The General category is created only when at least one node went into list, and
				// it is added before the composites, so whenever it exists it comes first on the
				// tab.
				if (list.Count > 0)
				{
					PropertyTreeNode gnode = new PropertyTreeNode();
					// A read-only category header with the localized TitleGeneral caption; the
					// grouped nodes are attached beneath it rather than to nodeCol directly.
					gnode.NodeType = PropertyTreeNodeType.Category;
					gnode.ReadOnly = true;
					gnode.DisplayName = ResourceMgr.Instance.GetString("TitleGeneral");
					foreach (MetadataBasePropertyTreeNode node in list)
					{
						gnode.Nodes.Add(node);
					}
					nodeCol.Add(gnode);
				}

				// Composite nodes follow the General category in their original child order, each
				// at the tab's top level.
				foreach (MetadataPropertyTreeNode node in lists)
				{
					nodeCol.Add(node);
				}
			}

			// Tab 2: the section node at index 2 itself, not its children, goes under a General
			// category and is marked Customized, which makes ConstructEditingType return the
			// custom editing control for it. Its ElementPath is the root's Name alone, so with
			// root "metadata" and node "spdoinfo" IsAutoGeneratedField sees "metadata/spdoinfo".
			if (ndx == 2)
			{
				PropertyTreeNode cnode = new PropertyTreeNode();
				cnode.NodeType = PropertyTreeNodeType.Category;
				cnode.ReadOnly = true;
				cnode.DisplayName = ResourceMgr.Instance.GetString("TitleGeneral");
				nodeCol.Add(cnode);

				MetadataBasePropertyTreeNode child = (MetadataBasePropertyTreeNode)((PropertyTreeNode)rootNode).Nodes[ndx];
				child.ElementPath = ((PropertyTreeNode)rootNode).Name;
				child.DataType = PropertyTreeNodeDataType.Customized;
				cnode.Nodes.Add(child);
			}

			// Tab 3 needs at least two children under the section node, or Nodes[1] is out of
			// range. The first child goes under a category captioned from
			// Horizontal_Coordinate_DisplayName and is marked Customized; the second is turned
			// into a Category itself and added at the top level.
			if (ndx == 3)
			{
				PropertyTreeNode bnode = new PropertyTreeNode();
				bnode.NodeType = PropertyTreeNodeType.Category;
				bnode.ReadOnly = true;
				bnode.DisplayName = ResourceMgr.Instance.GetString("Horizontal_Coordinate_DisplayName");
				nodeCol.Add(bnode);

				// Both picked children must be MetadataPropertyTreeNode, since they are cast
				// directly and the cast throws for any other type.
				MetadataPropertyTreeNode child = (MetadataPropertyTreeNode)((PropertyTreeNode)rootNode).Nodes[ndx].Nodes[0];
				MetadataBasePropertyTreeNode child1 = (MetadataBasePropertyTreeNode)((PropertyTreeNode)rootNode).Nodes[ndx];
				// Both children get the section path, for example "metadata/spref"; a first child
				// named horizsys then combines to "metadata/spref/horizsys", one of the prefixes
				// IsAutoGeneratedField flags.
				child.ElementPath = child1.ElementPath + "/" + ((PropertyTreeNode)child1).Name;
				child.DataType = PropertyTreeNodeDataType.Customized;
				bnode.Nodes.Add((PropertyTreeNode)child);

				MetadataPropertyTreeNode child2 = (MetadataPropertyTreeNode)((PropertyTreeNode)rootNode).Nodes[ndx].Nodes[1];
				// The NodeType change is made on the tree node itself, so the second child stays a
				// Category in the tree after this call.
				child2.NodeType = PropertyTreeNodeType.Category;
				child2.ElementPath = child1.ElementPath + "/" + ((PropertyTreeNode)child1).Name;
				nodeCol.Add(child2);
			}

			// Tab 5: the section node at index 5 goes under a General category as it is; unlike
			// tab 2, its DataType is left unchanged, so ConstructEditingType does not give it the
			// custom control through this path.
			if (ndx == 5)
			{
				PropertyTreeNode dnode = new PropertyTreeNode();
				dnode.NodeType = PropertyTreeNodeType.Category;
				dnode.ReadOnly = true;
				dnode.DisplayName = ResourceMgr.Instance.GetString("TitleGeneral");
				nodeCol.Add(dnode);

				MetadataBasePropertyTreeNode child = (MetadataBasePropertyTreeNode)((PropertyTreeNode)rootNode).Nodes[5];
				child.ElementPath = ((PropertyTreeNode)rootNode).Name;
				dnode.Nodes.Add(child);
			}
		}

		/// <summary>
		/// Builds a multi-line text summary of a composite node's EditElement, choosing the layout
		/// by Descriptor.Name: citeinfo, cntinfo, horizsys, spdoinfo, stdorder or attrdomv. Lines
		/// are separated by "\r\n". Any other name, a node that is not a MetadataPropertyTreeNode,
		/// or a null EditElement returns null.
		/// </summary>
		public String GetMetadataOverviewContent(Metadata metadata, PropertyTreeNode node)
		{
			MetadataPropertyTreeNode mnode = node as MetadataPropertyTreeNode;
			if (mnode != null)
			{

				XmlElement element = null;
				String name = mnode.Descriptor.Name;
				if (name == "citeinfo")
				{
					element = mnode.EditElement;
					if (element != null)
					{
						String value = String.Empty;
						// isFound records that something has been written since the last line
						// break. Each group appends "\r\n" only while isFound is true and then
						// clears it, so a group with no filled fields adds no blank line.
						bool isFound = false;

						// GetElementsByTagName searches every descendant in document order, not
						// only direct children, so every origin anywhere under citeinfo is
						// included. Origins are joined with "; ", so "A" and "B" give "A; B" on
						// the first line.
						XmlNodeList originNodes = element.GetElementsByTagName("origin");
						for (int i = 0; i < originNodes.Count; i++)
						{
							if (i != 0)
							{
								value += "; ";
							}
							value += originNodes[i].InnerText;
							isFound = true;
						}

						// A line break follows the origins only if at least one origin element
						// exists, even if its text is empty.
						if (isFound)
						{
							value += "\r\n";
							isFound = false;
						}

						// Single-valued fields take only their first match and are skipped when
						// its text is empty; each one written adds a trailing "; ", so pubdate and
						// pubtime share one line.
						XmlNodeList pubDateNodes = element.GetElementsByTagName("pubdate");
						if (pubDateNodes != null && pubDateNodes.Count > 0 && pubDateNodes[0].InnerText != String.Empty)
						{
							value += pubDateNodes[0].InnerText + "; ";
							isFound = true;
						}

						XmlNodeList pubTimeNodes = element.GetElementsByTagName("pubtime");
						if (pubTimeNodes != null && pubTimeNodes.Count > 0 && pubTimeNodes[0].InnerText != String.Empty)
						{
							value += pubTimeNodes[0].InnerText + "; ";
							isFound = true;
						}

						if (isFound)
						{
							value += "\r\n";
							isFound = false;
						}

						// Title, edition and geoform share one line, for example "T; 2; map; "
						// when all three have text.
						XmlNodeList titleNodes = element.GetElementsByTagName("title");
						if (titleNodes != null && titleNodes.Count > 0 && titleNodes[0].InnerText != String.Empty)
						{
							value += titleNodes[0].InnerText + "; ";
							isFound = true;
						}

						XmlNodeList editionNodes = element.GetElementsByTagName("edition");
						if (editionNodes != null && editionNodes.Count > 0 && editionNodes[0].InnerText != String.Empty)
						{
							value += editionNodes[0].InnerText + "; ";
							isFound = true;
						}

						XmlNodeList geoformNodes = element.GetElementsByTagName("geoform");
						if (geoformNodes != null && geoformNodes.Count > 0 && geoformNodes[0].InnerText != String.Empty)
						{
							value += geoformNodes[0].InnerText + "; ";
							isFound = true;
						}

						if (isFound)
						{
							value += "\r\n";
							isFound = false;
						}

						// The series block and the publication block are read only from their
						// first serinfo and first pubinfo, and their four fields share one line.
						// GetElementsByTagName returns only elements, so these as XmlElement casts
						// do not yield null.
						XmlNodeList seriesNodes = element.GetElementsByTagName("serinfo");
						if (seriesNodes != null && seriesNodes.Count > 0)
						{
							XmlElement seriesElement = seriesNodes[0] as XmlElement;

							XmlNodeList seriesNameNodes = seriesElement.GetElementsByTagName("sername");
							if (seriesNameNodes != null && seriesNameNodes.Count > 0 && seriesNameNodes[0].InnerText != String.Empty)
							{
								value += seriesNameNodes[0].InnerText + "; ";
								isFound = true;
							}

							XmlNodeList issueNameNodes = seriesElement.GetElementsByTagName("issue");
							if (issueNameNodes != null && issueNameNodes.Count > 0 && issueNameNodes[0].InnerText != String.Empty)
							{
								value += issueNameNodes[0].InnerText + "; ";
								isFound = true;
							}
						}

						XmlNodeList pubinfoNodes = element.GetElementsByTagName("pubinfo");
						if (pubinfoNodes != null && pubinfoNodes.Count > 0)
						{
							XmlElement pubinfoElement = pubinfoNodes[0] as XmlElement;

							XmlNodeList pubPlaceNodes = pubinfoElement.GetElementsByTagName("pubplace");
							if (pubPlaceNodes != null && pubPlaceNodes.Count > 0 && pubPlaceNodes[0].InnerText != String.Empty)
							{
								value += pubPlaceNodes[0].InnerText + "; ";
								isFound = true;
							}

							XmlNodeList publishNodes = pubinfoElement.GetElementsByTagName("publish");
							if (publishNodes != null && publishNodes.Count > 0 && publishNodes[0].InnerText != String.Empty)
							{
								value += publishNodes[0].InnerText + "; ";
								isFound = true;
							}
						}

						if (isFound)
						{
							value += "\r\n";
							isFound = false;
						}

						// Other citation details get a line of their own when present.
						XmlNodeList othercitNodes = element.GetElementsByTagName("othercit");
						if (othercitNodes != null && othercitNodes.Count > 0 && othercitNodes[0].InnerText != String.Empty)
						{
							value += othercitNodes[0].InnerText + "; ";
							isFound = true;
						}

						if (isFound)
						{
							value += "\r\n";
							isFound = false;
						}

						// Online links end the summary: every onlink, joined with "; ", with no
						// line break after the last one.
						XmlNodeList onlinkNodes = element.GetElementsByTagName("onlink");
						for (int i = 0; i < onlinkNodes.Count; i++)
						{
							if (i != 0)
							{
								value += "; ";
							}
							value += onlinkNodes[i].InnerText;
						}
						
						return value;
					}
				}
				else if (name == "cntinfo")
				{
					// Contact summary: a first line built from cntper, cntorg and cntpos, then one
					// line each for addresses, voice, TDD/TTY, fax and email. Only the first
					// cntperp and the first cntorgp are read, each contributing its two fields in
					// its own order.
					element = mnode.EditElement;
					if (element != null)
					{
						String value = String.Empty;
						bool isFound = false;

						XmlNodeList cntperpNodes = element.GetElementsByTagName("cntperp");
						if (cntperpNodes != null && cntperpNodes.Count > 0)
						{
							XmlElement cntperpElement = cntperpNodes[0] as XmlElement;

							XmlNodeList cntperNodes = cntperpElement.GetElementsByTagName("cntper");
							if (cntperNodes != null && cntperNodes.Count > 0 && cntperNodes[0].InnerText != String.Empty)
							{
								value += cntperNodes[0].InnerText + "; ";
								isFound = true;
							}

							XmlNodeList cntorgNodes = cntperpElement.GetElementsByTagName("cntorg");
							if (cntorgNodes != null && cntorgNodes.Count > 0 && cntorgNodes[0].InnerText != String.Empty)
							{
								value += cntorgNodes[0].InnerText + "; ";
								isFound = true;
							}
						}

						// Under cntorgp the organization is written before the person, the reverse
						// of the cntperp order above.
						XmlNodeList cntorgpNodes = element.GetElementsByTagName("cntorgp");
						if (cntorgpNodes != null && cntorgpNodes.Count > 0)
						{
							XmlElement cntorgpElement = cntorgpNodes[0] as XmlElement;

							XmlNodeList cntorgNodes = cntorgpElement.GetElementsByTagName("cntorg");
							if (cntorgNodes != null && cntorgNodes.Count > 0 && cntorgNodes[0].InnerText != String.Empty)
							{
								value += cntorgNodes[0].InnerText + "; ";
								isFound = true;
							}

							XmlNodeList cntperNodes = cntorgpElement.GetElementsByTagName("cntper");
							if (cntperNodes != null && cntperNodes.Count > 0 && cntperNodes[0].InnerText != String.Empty)
							{
								value += cntperNodes[0].InnerText + "; ";
								isFound = true;
							}
						}

						XmlNodeList cntposNodes = element.GetElementsByTagName("cntpos");
						if (cntposNodes != null && cntposNodes.Count > 0 && cntposNodes[0].InnerText != String.Empty)
						{
							value += cntposNodes[0].InnerText + "; ";
							isFound = true;
						}

						if (isFound)
						{
							value += "\r\n";
							isFound = false;
						}

						// Every cntaddr goes on one shared line: the first is preceded by the
						// localized Address label and later ones by "; ". Within an address,
						// addrtype is followed by a space, and state, country and postal code are
						// each preceded by ", " once address, city or an earlier field has been
						// written. Example: city "C", state "S" and postal "P" give "C, S, P".
						XmlNodeList cntaddrNodes = element.GetElementsByTagName("cntaddr");
						for (int i = 0; i < cntaddrNodes.Count; i++)
						{
							if (i == 0)
							{
								value += ResourceMgr.Instance.GetString("Address");
							}
							else
							{
								value += "; ";
							}

							bool found = false;
							XmlNodeList addrtypeNodes = (cntaddrNodes[i] as XmlElement).GetElementsByTagName("addrtype");
							if (addrtypeNodes != null && addrtypeNodes.Count > 0 && addrtypeNodes[0].InnerText != String.Empty)
							{
								value += addrtypeNodes[0].InnerText + " ";
							}

							XmlNodeList addressNodes = (cntaddrNodes[i] as XmlElement).GetElementsByTagName("address");
							if (addressNodes != null && addressNodes.Count > 0 && addressNodes[0].InnerText != String.Empty)
							{
								value += addressNodes[0].InnerText;
								found = true;
							}

							XmlNodeList cityNodes = (cntaddrNodes[i] as XmlElement).GetElementsByTagName("city");
							if (cityNodes != null && cityNodes.Count > 0 && cityNodes[0].InnerText != String.Empty)
							{
								value += cityNodes[0].InnerText;
								found = true;
							}

							XmlNodeList stateNodes = (cntaddrNodes[i] as XmlElement).GetElementsByTagName("state");
							if (stateNodes != null && stateNodes.Count > 0 && stateNodes[0].InnerText != String.Empty)
							{
								if (found)
								{
									value += ", ";
								}
								value += stateNodes[0].InnerText;
								found = true;
							}

							XmlNodeList countryNodes = (cntaddrNodes[i] as XmlElement).GetElementsByTagName("country");
							if (countryNodes != null && countryNodes.Count > 0 && countryNodes[0].InnerText != String.Empty)
							{
								if (found)
								{
									value += ", ";
								}
								value += countryNodes[0].InnerText;
								found = true;
							}

							XmlNodeList postalNodes = (cntaddrNodes[i] as XmlElement).GetElementsByTagName("postal");
							if (postalNodes != null && postalNodes.Count > 0 && postalNodes[0].InnerText != String.Empty)
							{
								if (found)
								{
									value += ", ";
								}
								value += postalNodes[0].InnerText;
							}
							// isFound is set for every address element, even one with no filled
							// fields, so the address line always ends with a line break when any
							// cntaddr exists.
							isFound = true;
						}

						if (isFound)
						{
							value += "\r\n";
							isFound = false;
						}

						// Voice, TDD/TTY and fax each form one line: a localized label before the
						// first value and "; " between values, for example label + "1; 2" for two
						// numbers.
						XmlNodeList cntvoiceNodes = element.GetElementsByTagName("cntvoice");
						for (int i = 0; i < cntvoiceNodes.Count; i++)
						{
							if (i == 0)
							{
								value += ResourceMgr.Instance.GetString("Voice");
							}
							else
							{
								value += "; ";
							}

							value += cntvoiceNodes[i].InnerText;
							isFound = true;
						}

						if (isFound)
						{
							value += "\r\n";
							isFound = false;
						}

						XmlNodeList cnttddNodes = element.GetElementsByTagName("cnttdd");
						for (int i = 0; i < cnttddNodes.Count; i++)
						{
							if (i == 0)
							{
								value += ResourceMgr.Instance.GetString("TDDTTY");
							}
							else
							{
								value += "; ";
							}

							value += cnttddNodes[i].InnerText;
							isFound = true;
						}

						if (isFound)
						{
							value += "\r\n";
							isFound = false;
						}

						XmlNodeList cntfaxNodes = element.GetElementsByTagName("cntfax");
						for (int i = 0; i < cntfaxNodes.Count; i++)
						{
							if (i == 0)
							{
								value += ResourceMgr.Instance.GetString("Fax");
							}
							else
							{
								value += "; ";
							}

							value += cntfaxNodes[i].InnerText;
							isFound = true;
						}

						if (isFound)
						{
							value += "\r\n";
							isFound = false;
						}

						// Email is the last group, so nothing flushes isFound after it and the
						// summary ends without a trailing line break.
						XmlNodeList cntemailNodes = element.GetElementsByTagName("cntemail");
						for (int i = 0; i < cntemailNodes.Count; i++)
						{
							if (i == 0)
							{
								value += ResourceMgr.Instance.GetString("Email");
							}
							else
							{
								value += "; ";
							}

							value += cntemailNodes[i].InnerText;
							isFound = true;
						}

						return value;
					}
				}
				else if (name == "horizsys")
				{
					// Summary of the horizontal coordinate system in the order geographic, each
					// planar, local, geodetic. Parameter lines are written as "\t" + label + value
					// + ";", and a pending isFound adds the line break before the next item rather
					// than after the current one, so the text does not end with "\r\n" after a
					// parameter.
					element = mnode.EditElement;
					if (element != null)
					{
						String value = String.Empty;
						bool isFound = false;

						// Only the first geograph is read. Its heading is always followed by a
						// line break, while the resolution and unit lines appear only when their
						// text is non-empty.
						XmlNodeList geographNodes = element.GetElementsByTagName("geograph");
						if (geographNodes != null && geographNodes.Count > 0)
						{
							value += ResourceMgr.Instance.GetString("Geographic");
							XmlElement geographElement = geographNodes[0] as XmlElement;

							value += "\r\n";
							XmlNodeList latresNodes = geographElement.GetElementsByTagName("latres");
							if (latresNodes != null && latresNodes.Count > 0 && latresNodes[0].InnerText != String.Empty)
							{
								value += "\t" + ResourceMgr.Instance.GetString("LatitudeResolution") + latresNodes[0].InnerText + ";";
								isFound = true;
							}

							if (isFound)
							{
								value += "\r\n";
								isFound = false;
							}
							XmlNodeList longresNodes = geographElement.GetElementsByTagName("longres");
							if (longresNodes != null && longresNodes.Count > 0 && longresNodes[0].InnerText != String.Empty)
							{
								value += "\t" + ResourceMgr.Instance.GetString("LongitudeResolution") + longresNodes[0].InnerText + ";";
								isFound = true;
							}

							if (isFound)
							{
								value += "\r\n";
								isFound = false;
							}
							XmlNodeList geogunitNodes = geographElement.GetElementsByTagName("geogunit");
							if (geogunitNodes != null && geogunitNodes.Count > 0 && geogunitNodes[0].InnerText != String.Empty)
							{
								value += "\t" + ResourceMgr.Instance.GetString("GeographicCoordinateUnits") + geogunitNodes[0].InnerText + ";";
								isFound = true;
							}
						}

						// Every planar element is summarized in turn, each covering whichever of
						// mapproj, gridsys, localp and planci it contains.
						XmlNodeList planarNodes = element.GetElementsByTagName("planar");
						for (int i = 0; i < planarNodes.Count; i++)
						{
							XmlElement nodeElement = planarNodes[i] as XmlElement;
							// A projection heading reads mapprojn + ": " + the MapProjection
							// label, or just the label when mapprojn is missing or empty.
							XmlNodeList mapprojNodes = nodeElement.GetElementsByTagName("mapproj");
							if (mapprojNodes != null && mapprojNodes.Count > 0)
							{
								if (isFound)
								{
									value += "\r\n";
									isFound = false;
								}
								XmlElement mapprojElement = mapprojNodes[0] as XmlElement;
								XmlNodeList mapprojnNodes = mapprojElement.GetElementsByTagName("mapprojn");
								if (mapprojnNodes != null && mapprojnNodes.Count > 0 && mapprojnNodes[0].InnerText != String.Empty)
								{
									value += mapprojnNodes[0].InnerText + ": ";
								}
								value += ResourceMgr.Instance.GetString("MapProjection");
								isFound = true;

								// The parameters are read from the last child of mapproj, expected
								// to be the projection-specific element after mapprojn. If that
								// last child is not an element, such as a comment or text node,
								// the cast yields null and no parameters are listed.
								XmlElement projElement = mapprojElement.LastChild as XmlElement;
								if (projElement != null)
								{
									// Every stdparll is listed on its own line, so a projection
									// with two standard parallels produces two lines carrying the
									// same label.
									XmlNodeList stdparllNodes = projElement.GetElementsByTagName("stdparll");
									for (int j = 0; j < stdparllNodes.Count; j++)
									{
										if (stdparllNodes[j] != null && stdparllNodes[j].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("StandardParallel1") + stdparllNodes[j].InnerText + ";";
											isFound = true;
										}
									}

									// The remaining parameters are optional and independent: each
									// one present with non-empty text adds one line, always in
									// this fixed order whatever their order in the XML.
									XmlNodeList longcmNodes = projElement.GetElementsByTagName("longcm");
									if (longcmNodes != null && longcmNodes.Count > 0 && longcmNodes[0].InnerText != String.Empty)
									{
										if (isFound)
										{
											value += "\r\n";
											isFound = false;
										}
										value += "\t" + ResourceMgr.Instance.GetString("LongitudeofCentralMeridian") + longcmNodes[0].InnerText + ";";
										isFound = true;
									}

									// The element read here is latprjo; like every single-valued
									// parameter in this block, only its first match below the
									// projection element is used.
									XmlNodeList latrpjoNodes = projElement.GetElementsByTagName("latprjo");
									if (latrpjoNodes != null && latrpjoNodes.Count > 0 && latrpjoNodes[0].InnerText != String.Empty)
									{
										if (isFound)
										{
											value += "\r\n";
											isFound = false;
										}
										value += "\t" + ResourceMgr.Instance.GetString("LatitudeofProjectionOrigin") + latrpjoNodes[0].InnerText + ";";
										isFound = true;
									}

									XmlNodeList feastNodes = projElement.GetElementsByTagName("feast");
									if (feastNodes != null && feastNodes.Count > 0 && feastNodes[0].InnerText != String.Empty)
									{
										if (isFound)
										{
											value += "\r\n";
											isFound = false;
										}
										value += "\t" + ResourceMgr.Instance.GetString("FalseEasting") + feastNodes[0].InnerText + ";";
										isFound = true;
									}

									XmlNodeList fnorthNodes = projElement.GetElementsByTagName("fnorth");
									if (fnorthNodes != null && fnorthNodes.Count > 0 && fnorthNodes[0].InnerText != String.Empty)
									{
										if (isFound)
										{
											value += "\r\n";
											isFound = false;
										}
										value += "\t" + ResourceMgr.Instance.GetString("FalseNorthing") + fnorthNodes[0].InnerText + ";";
										isFound = true;
									}

									XmlNodeList sfequatNodes = projElement.GetElementsByTagName("sfequat");
									if (sfequatNodes != null && sfequatNodes.Count > 0 && sfequatNodes[0].InnerText != String.Empty)
									{
										if (isFound)
										{
											value += "\r\n";
											isFound = false;
										}
										value += "\t" + ResourceMgr.Instance.GetString("ScaleFactoratEquator") + sfequatNodes[0].InnerText + ";";
										isFound = true;
									}

									XmlNodeList heightptNodes = projElement.GetElementsByTagName("heightpt");
									if (heightptNodes != null && heightptNodes.Count > 0 && heightptNodes[0].InnerText != String.Empty)
									{
										if (isFound)
										{
											value += "\r\n";
											isFound = false;
										}
										value += "\t" + ResourceMgr.Instance.GetString("HeightofPerspectivePointAboveSurface") + heightptNodes[0].InnerText + ";";
										isFound = true;
									}

									XmlNodeList longpcNodes = projElement.GetElementsByTagName("longpc");
									if (longpcNodes != null && longpcNodes.Count > 0 && longpcNodes[0].InnerText != String.Empty)
									{
										if (isFound)
										{
											value += "\r\n";
											isFound = false;
										}
										value += "\t" + ResourceMgr.Instance.GetString("LongitudeofProjectionCenter") + longpcNodes[0].InnerText + ";";
										isFound = true;
									}

									XmlNodeList latprjcNodes = projElement.GetElementsByTagName("latprjc");
									if (latprjcNodes != null && latprjcNodes.Count > 0 && latprjcNodes[0].InnerText != String.Empty)
									{
										if (isFound)
										{
											value += "\r\n";
											isFound = false;
										}
										value += "\t" + ResourceMgr.Instance.GetString("LatitudeofProjectionCenter") + latprjcNodes[0].InnerText + ";";
										isFound = true;
									}

									XmlNodeList sfctrlinNodes = projElement.GetElementsByTagName("sfctrlin");
									if (sfctrlinNodes != null && sfctrlinNodes.Count > 0 && sfctrlinNodes[0].InnerText != String.Empty)
									{
										if (isFound)
										{
											value += "\r\n";
											isFound = false;
										}
										value += "\t" + ResourceMgr.Instance.GetString("ScaleFactoratCenterLine") + sfctrlinNodes[0].InnerText + ";";
										isFound = true;
									}

									// obqlazim and obqlpt are nested blocks; only the first of
									// each is read, and within obqlpt every obqllat and then every
									// obqllong is listed, one per line.
									XmlNodeList obqlazimNodes = projElement.GetElementsByTagName("obqlazim");
									if (obqlazimNodes != null && obqlazimNodes.Count > 0)
									{
										XmlElement obqlazimElement = obqlazimNodes[0] as XmlElement;
										if (obqlazimElement != null)
										{
											XmlNodeList azimanglNodes = obqlazimElement.GetElementsByTagName("azimangl");
											if (azimanglNodes != null && azimanglNodes.Count > 0 && azimanglNodes[0].InnerText != String.Empty)
											{
												if (isFound)
												{
													value += "\r\n";
													isFound = false;
												}
												value += "\t" + ResourceMgr.Instance.GetString("AzimuthalAngle1") + azimanglNodes[0].InnerText + ";";
												isFound = true;
											}

											XmlNodeList azimptlNodes = obqlazimElement.GetElementsByTagName("azimptl");
											if (azimptlNodes != null && azimptlNodes.Count > 0 && azimptlNodes[0].InnerText != String.Empty)
											{
												if (isFound)
												{
													value += "\r\n";
													isFound = false;
												}
												value += "\t" + ResourceMgr.Instance.GetString("AzimuthMeasurePointLongitude1") + azimptlNodes[0].InnerText + ";";
												isFound = true;
											}
										}
									}

									XmlNodeList obqlptNodes = projElement.GetElementsByTagName("obqlpt");
									if (obqlptNodes != null && obqlptNodes.Count > 0)
									{
										XmlElement obqlptElement = obqlptNodes[0] as XmlElement;
										if (obqlptElement != null)
										{
											XmlNodeList obqllatNodes = obqlptElement.GetElementsByTagName("obqllat");
											for (int j = 0; j < obqllatNodes.Count; j++)
											{
												if (obqllatNodes[j] != null && obqllatNodes[j].InnerText != String.Empty)
												{
													if (isFound)
													{
														value += "\r\n";
														isFound = false;
													}
													value += "\t" + ResourceMgr.Instance.GetString("ObliqueLineLatitude1") + obqllatNodes[j].InnerText + ";";
													isFound = true;
												}
											}

											XmlNodeList obqllongNodes = obqlptElement.GetElementsByTagName("obqllong");
											for (int j = 0; j < obqllongNodes.Count; j++)
											{
												if (obqllongNodes[j] != null && obqllongNodes[j].InnerText != String.Empty)
												{
													if (isFound)
													{
														value += "\r\n";
														isFound = false;
													}
													value += "\t" + ResourceMgr.Instance.GetString("ObliqueLineLongitude1") + obqllongNodes[j].InnerText + ";";
													isFound = true;
												}
											}
										}
									}

									XmlNodeList svlongNodes = projElement.GetElementsByTagName("svlong");
									if (svlongNodes != null && svlongNodes.Count > 0 && svlongNodes[0].InnerText != String.Empty)
									{
										if (isFound)
										{
											value += "\r\n";
											isFound = false;
										}
										value += "\t" + ResourceMgr.Instance.GetString("StraightVerticalLongitudefromPole1") + svlongNodes[0].InnerText + ";";
										isFound = true;
									}

									XmlNodeList sfprjorgNodes = projElement.GetElementsByTagName("sfprjorg");
									if (sfprjorgNodes != null && sfprjorgNodes.Count > 0 && sfprjorgNodes[0].InnerText != String.Empty)
									{
										if (isFound)
										{
											value += "\r\n";
											isFound = false;
										}
										value += "\t" + ResourceMgr.Instance.GetString("ScaleFactoratProjectionOrigin") + sfprjorgNodes[0].InnerText + ";";
										isFound = true;
									}

									// landsat and pathnum are listed as two separate lines when
									// both are present.
									XmlNodeList landsatNodes = projElement.GetElementsByTagName("landsat");
									if (landsatNodes != null && landsatNodes.Count > 0 && landsatNodes[0].InnerText != String.Empty)
									{
										if (isFound)
										{
											value += "\r\n";
											isFound = false;
										}
										value += "\t" + ResourceMgr.Instance.GetString("LandsatNumber") + landsatNodes[0].InnerText + ";";
										isFound = true;
									}

									XmlNodeList pathnumNodes = projElement.GetElementsByTagName("pathnum");
									if (pathnumNodes != null && pathnumNodes.Count > 0 && pathnumNodes[0].InnerText != String.Empty)
									{
										if (isFound)
										{
											value += "\r\n";
											isFound = false;
										}
										value += "\t" + ResourceMgr.Instance.GetString("PathNumber") + pathnumNodes[0].InnerText + ";";
										isFound = true;
									}

									XmlNodeList sfctrmerNodes = projElement.GetElementsByTagName("sfctrmer");
									if (sfctrmerNodes != null && sfctrmerNodes.Count > 0 && sfctrmerNodes[0].InnerText != String.Empty)
									{
										if (isFound)
										{
											value += "\r\n";
											isFound = false;
										}
										value += "\t" + ResourceMgr.Instance.GetString("ScaleFactoratCentralMeridian") + sfctrmerNodes[0].InnerText + ";";
										isFound = true;
									}

									XmlNodeList otherprjNodes = projElement.GetElementsByTagName("otherprj");
									if (otherprjNodes != null && otherprjNodes.Count > 0 && otherprjNodes[0].InnerText != String.Empty)
									{
										if (isFound)
										{
											value += "\r\n";
											isFound = false;
										}
										value += "\tContent: " + otherprjNodes[0].InnerText + ";";
										isFound = true;
									}
								}
							}

							// Grid system heading: gridsysn + ": " + the GridCoordinateSystem
							// label, followed by the parameters of whichever of utm, ups, spcs and
							// arcsys exist under the first gridsys. Each block is checked
							// independently, so more than one can be listed.
							XmlNodeList gridsysNodes = nodeElement.GetElementsByTagName("gridsys");
							if (gridsysNodes != null && gridsysNodes.Count > 0)
							{
								if (isFound)
								{
									value += "\r\n";
									isFound = false;
								}
								XmlElement gridsysElement = gridsysNodes[0] as XmlElement;
								XmlNodeList gridsysnNodes = gridsysElement.GetElementsByTagName("gridsysn");
								if (gridsysnNodes != null && gridsysnNodes.Count > 0 && gridsysnNodes[0].InnerText != String.Empty)
								{
									value += gridsysnNodes[0].InnerText + ": ";
								}
								value += ResourceMgr.Instance.GetString("GridCoordinateSystem");
								isFound = true;

								// For utm: the zone line, then the parameters read from the first
								// transmer under the first utm.
								XmlNodeList utmNodes = gridsysElement.GetElementsByTagName("utm");
								if (utmNodes != null && utmNodes.Count > 0)
								{
									XmlElement utmElement = utmNodes[0] as XmlElement;

									XmlNodeList utmzoneNodes = utmElement.GetElementsByTagName("utmzone");
									if (utmzoneNodes != null && utmzoneNodes.Count > 0 && utmzoneNodes[0].InnerText != String.Empty)
									{
										if (isFound)
										{
											value += "\r\n";
											isFound = false;
										}
										value += "\t" + ResourceMgr.Instance.GetString("UTMZoneNumber") + utmzoneNodes[0].InnerText + ";";
										isFound = true;
									}

									XmlNodeList transmerNodes = utmElement.GetElementsByTagName("transmer");
									if (transmerNodes != null && transmerNodes.Count > 0)
									{
										XmlElement transmerElement = transmerNodes[0] as XmlElement;

										XmlNodeList sfctrmerNodes = transmerElement.GetElementsByTagName("sfctrmer");
										if (sfctrmerNodes != null && sfctrmerNodes.Count > 0 && sfctrmerNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("ScaleFactoratCentralMeridian") + sfctrmerNodes[0].InnerText + ";";
											isFound = true;
										}

										XmlNodeList longcmNodes = transmerElement.GetElementsByTagName("longcm");
										if (longcmNodes != null && longcmNodes.Count > 0 && longcmNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("LongitudeofCentralMeridian") + longcmNodes[0].InnerText + ";";
											isFound = true;
										}

										XmlNodeList latprjoNodes = transmerElement.GetElementsByTagName("latprjo");
										if (latprjoNodes != null && latprjoNodes.Count > 0 && latprjoNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("LatitudeofProjectionOrigin") + latprjoNodes[0].InnerText + ";";
											isFound = true;
										}

										XmlNodeList feastNodes = transmerElement.GetElementsByTagName("feast");
										if (feastNodes != null && feastNodes.Count > 0 && feastNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("FalseEasting") + feastNodes[0].InnerText + ";";
											isFound = true;
										}

										XmlNodeList fnorthNodes = transmerElement.GetElementsByTagName("fnorth");
										if (fnorthNodes != null && fnorthNodes.Count > 0 && fnorthNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("FalseNorthing") + fnorthNodes[0].InnerText + ";";
											isFound = true;
										}
									}
								}

								// For ups: the zone line, then parameters from the first polarst;
								// here only the first stdparll is listed, unlike the projection
								// block above, which lists every one.
								XmlNodeList upsNodes = gridsysElement.GetElementsByTagName("ups");
								if (upsNodes != null && upsNodes.Count > 0)
								{
									XmlElement upsElement = upsNodes[0] as XmlElement;

									XmlNodeList upszoneNodes = upsElement.GetElementsByTagName("upszone");
									if (upszoneNodes != null && upszoneNodes.Count > 0 && upszoneNodes[0].InnerText != String.Empty)
									{
										if (isFound)
										{
											value += "\r\n";
											isFound = false;
										}
										value += "\t" + ResourceMgr.Instance.GetString("UPSZoneIdentifier") + upszoneNodes[0].InnerText + ";";
										isFound = true;
									}

									XmlNodeList polarstNodes = upsElement.GetElementsByTagName("polarst");
									if (polarstNodes != null && polarstNodes.Count > 0)
									{
										XmlElement polarstElement = polarstNodes[0] as XmlElement;

										XmlNodeList svlongNodes = polarstElement.GetElementsByTagName("svlong");
										if (svlongNodes != null && svlongNodes.Count > 0 && svlongNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("StraightVerticalLongitudefromPole1") + svlongNodes[0].InnerText + ";";
											isFound = true;
										}

										XmlNodeList stdparllNodes = polarstElement.GetElementsByTagName("stdparll");
										if (stdparllNodes != null && stdparllNodes.Count > 0 && stdparllNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("StandardParallel1") + stdparllNodes[0].InnerText + ";";
											isFound = true;
										}

										XmlNodeList sfprjorgNodes = polarstElement.GetElementsByTagName("sfprjorg");
										if (sfprjorgNodes != null && sfprjorgNodes.Count > 0 && sfprjorgNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("ScaleFactoratProjectionOrigin1") + sfprjorgNodes[0].InnerText + ";";
											isFound = true;
										}

										XmlNodeList feastNodes = polarstElement.GetElementsByTagName("feast");
										if (feastNodes != null && feastNodes.Count > 0 && feastNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("FalseEasting") + feastNodes[0].InnerText + ";";
											isFound = true;
										}

										XmlNodeList fnorthNodes = polarstElement.GetElementsByTagName("fnorth");
										if (fnorthNodes != null && fnorthNodes.Count > 0 && fnorthNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("FalseNorthing") + fnorthNodes[0].InnerText + ";";
											isFound = true;
										}
									}
								}

								// For spcs: the zone line, then the parameters of any lambertc,
								// transmer, obqmerc and polycon blocks found under the first spcs,
								// in that order.
								XmlNodeList spcsNodes = gridsysElement.GetElementsByTagName("spcs");
								if (spcsNodes != null && spcsNodes.Count > 0)
								{
									XmlElement spcsElement = spcsNodes[0] as XmlElement;

									XmlNodeList spcszoneNodes = spcsElement.GetElementsByTagName("spcszone");
									if (spcszoneNodes != null && spcszoneNodes.Count > 0 && spcszoneNodes[0].InnerText != String.Empty)
									{
										if (isFound)
										{
											value += "\r\n";
											isFound = false;
										}
										value += "\t" + ResourceMgr.Instance.GetString("SPCSZoneIdentifier") + spcszoneNodes[0].InnerText + ";";
										isFound = true;
									}

									// Under lambertc every stdparll is listed, as in the
									// projection block.
									XmlNodeList lambertcNodes = spcsElement.GetElementsByTagName("lambertc");
									if (lambertcNodes != null && lambertcNodes.Count > 0)
									{
										XmlElement lambertcElement = lambertcNodes[0] as XmlElement;

										XmlNodeList stdparllNodes = lambertcElement.GetElementsByTagName("stdparll");
										for (int j = 0; j < stdparllNodes.Count; j++)
										{
											if (stdparllNodes[j] != null && stdparllNodes[j].InnerText != String.Empty)
											{
												if (isFound)
												{
													value += "\r\n";
													isFound = false;
												}
												value += "\t" + ResourceMgr.Instance.GetString("StandardParallel1") + stdparllNodes[j].InnerText + ";";
												isFound = true;
											}
										}

										XmlNodeList longcmNodes = lambertcElement.GetElementsByTagName("longcm");
										if (longcmNodes != null && longcmNodes.Count > 0 && longcmNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("LongitudeofCentralMeridian") + longcmNodes[0].InnerText + ";";
											isFound = true;
										}

										XmlNodeList latprjoNodes = lambertcElement.GetElementsByTagName("latprjo");
										if (latprjoNodes != null && latprjoNodes.Count > 0 && latprjoNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("LatitudeofProjectionOrigin") + latprjoNodes[0].InnerText + ";";
											isFound = true;
										}

										XmlNodeList feastNodes = lambertcElement.GetElementsByTagName("feast");
										if (feastNodes != null && feastNodes.Count > 0 && feastNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("FalseEasting") + feastNodes[0].InnerText + ";";
											isFound = true;
										}

										XmlNodeList fnorthNodes = lambertcElement.GetElementsByTagName("fnorth");
										if (fnorthNodes != null && fnorthNodes.Count > 0 && fnorthNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("FalseNorthing") + fnorthNodes[0].InnerText + ";";
											isFound = true;
										}
									}

									XmlNodeList transmerNodes = spcsElement.GetElementsByTagName("transmer");
									if (transmerNodes != null && transmerNodes.Count > 0)
									{
										XmlElement transmerElement = transmerNodes[0] as XmlElement;

										XmlNodeList sfctrmerNodes = transmerElement.GetElementsByTagName("sfctrmer");
										if (sfctrmerNodes != null && sfctrmerNodes.Count > 0 && sfctrmerNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("ScaleFactoratCentralMeridian") + sfctrmerNodes[0].InnerText + ";";
											isFound = true;
										}

										XmlNodeList longcmNodes = transmerElement.GetElementsByTagName("longcm");
										if (longcmNodes != null && longcmNodes.Count > 0 && longcmNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("LongitudeofCentralMeridian") + longcmNodes[0].InnerText + ";";
											isFound = true;
										}

										XmlNodeList latprjoNodes = transmerElement.GetElementsByTagName("latprjo");
										if (latprjoNodes != null && latprjoNodes.Count > 0 && latprjoNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("LatitudeofProjectionOrigin") + latprjoNodes[0].InnerText + ";";
											isFound = true;
										}

										XmlNodeList feastNodes = transmerElement.GetElementsByTagName("feast");
										if (feastNodes != null && feastNodes.Count > 0 && feastNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("FalseEasting") + feastNodes[0].InnerText + ";";
											isFound = true;
										}

										XmlNodeList fnorthNodes = transmerElement.GetElementsByTagName("fnorth");
										if (fnorthNodes != null && fnorthNodes.Count > 0 && fnorthNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("FalseNorthing") + fnorthNodes[0].InnerText + ";";
											isFound = true;
										}
									}

									// The obqmerc block lists its center-line scale factor, the
									// obqlazim and obqlpt values, then origin latitude and false
									// easting and northing.
									XmlNodeList iobqmercNodes = spcsElement.GetElementsByTagName("obqmerc");
									if (iobqmercNodes != null && iobqmercNodes.Count > 0)
									{
										XmlElement sobqmercElement = iobqmercNodes[0] as XmlElement;

										XmlNodeList sfctrlinNodes = sobqmercElement.GetElementsByTagName("sfctrlin");
										if (sfctrlinNodes != null && sfctrlinNodes.Count > 0 && sfctrlinNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("ScaleFactoratCenterLine") + sfctrlinNodes[0].InnerText + ";";
											isFound = true;
										}

										XmlNodeList obqlazimNodes = sobqmercElement.GetElementsByTagName("obqlazim");
										if (obqlazimNodes != null && obqlazimNodes.Count > 0)
										{
											XmlElement obqlazimElement = obqlazimNodes[0] as XmlElement;
											if (obqlazimElement != null)
											{
												XmlNodeList azimanglNodes = obqlazimElement.GetElementsByTagName("azimangl");
												if (azimanglNodes != null && azimanglNodes.Count > 0 && azimanglNodes[0].InnerText != String.Empty)
												{
													if (isFound)
													{
														value += "\r\n";
														isFound = false;
													}
													value += "\t" + ResourceMgr.Instance.GetString("AzimuthalAngle1") + azimanglNodes[0].InnerText + ";";
													isFound = true;
												}

												XmlNodeList azimptlNodes = obqlazimElement.GetElementsByTagName("azimptl");
												if (azimptlNodes != null && azimptlNodes.Count > 0 && azimptlNodes[0].InnerText != String.Empty)
												{
													if (isFound)
													{
														value += "\r\n";
														isFound = false;
													}
													value += "\t" + ResourceMgr.Instance.GetString("AzimuthMeasurePointLongitude1") + azimptlNodes[0].InnerText + ";";
													isFound = true;
												}
											}
										}

										XmlNodeList obqlptNodes = sobqmercElement.GetElementsByTagName("obqlpt");
										if (obqlptNodes != null && obqlptNodes.Count > 0)
										{
											XmlElement obqlptElement = obqlptNodes[0] as XmlElement;
											if (obqlptElement != null)
											{
												XmlNodeList obqllatNodes = obqlptElement.GetElementsByTagName("obqllat");
												for (int j = 0; j < obqllatNodes.Count; j++)
												{
													if (obqllatNodes[j] != null && obqllatNodes[j].InnerText != String.Empty)
													{
														if (isFound)
														{
															value += "\r\n";
															isFound = false;
														}
														value += "\tOblique Line Latitude: " + obqllatNodes[j].InnerText + ";";
														isFound = true;
													}
												}

												XmlNodeList obqllongNodes = obqlptElement.GetElementsByTagName("obqllong");
												for (int k = 0; k < obqllongNodes.Count; k++)
												{
													if (obqllongNodes[k] != null && obqllongNodes[k].InnerText != String.Empty)
													{
														if (isFound)
														{
															value += "\r\n";
															isFound = false;
														}
														value += "\t" + ResourceMgr.Instance.GetString("ObliqueLineLongitude1") + obqllongNodes[k].InnerText + ";";
														isFound = true;
													}
												}
											}
										}

										XmlNodeList latprjoNodes = sobqmercElement.GetElementsByTagName("latprjo");
										if (latprjoNodes != null && latprjoNodes.Count > 0 && latprjoNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("LatitudeofProjectionOrigin") + latprjoNodes[0].InnerText + ";";
											isFound = true;
										}

										XmlNodeList feastNodes = sobqmercElement.GetElementsByTagName("feast");
										if (feastNodes != null && feastNodes.Count > 0 && feastNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("FalseEasting") + feastNodes[0].InnerText + ";";
											isFound = true;
										}

										XmlNodeList fnorthNodes = sobqmercElement.GetElementsByTagName("fnorth");
										if (fnorthNodes != null && fnorthNodes.Count > 0 && fnorthNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("FalseNorthing") + fnorthNodes[0].InnerText + ";";
											isFound = true;
										}
									}

									XmlNodeList polyconNodes = spcsElement.GetElementsByTagName("polycon");
									if (polyconNodes != null && polyconNodes.Count > 0)
									{
										XmlElement polyconElement = polyconNodes[0] as XmlElement;

										XmlNodeList longcmNodes = polyconElement.GetElementsByTagName("longcm");
										if (longcmNodes != null && longcmNodes.Count > 0 && longcmNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("LongitudeofCentralMeridian") + longcmNodes[0].InnerText + ";";
											isFound = true;
										}

										XmlNodeList latprjoNodes = polyconElement.GetElementsByTagName("latprjo");
										if (latprjoNodes != null && latprjoNodes.Count > 0 && latprjoNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("LatitudeofProjectionOrigin") + latprjoNodes[0].InnerText + ";";
											isFound = true;
										}

										XmlNodeList feastNodes = polyconElement.GetElementsByTagName("feast");
										if (feastNodes != null && feastNodes.Count > 0 && feastNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("FalseEasting") + feastNodes[0].InnerText + ";";
											isFound = true;
										}

										XmlNodeList fnorthNodes = polyconElement.GetElementsByTagName("fnorth");
										if (fnorthNodes != null && fnorthNodes.Count > 0 && fnorthNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("FalseNorthing") + fnorthNodes[0].InnerText + ";";
											isFound = true;
										}
									}
								}

								// For arcsys: the zone line, then the parameters of the first
								// equirect and the first azimequi when those blocks exist.
								XmlNodeList arcsysNodes = gridsysElement.GetElementsByTagName("arcsys");
								if (arcsysNodes != null && arcsysNodes.Count > 0)
								{
									XmlElement arcsysElement = arcsysNodes[0] as XmlElement;

									XmlNodeList arczoneNodes = arcsysElement.GetElementsByTagName("arczone");
									if (arczoneNodes != null && arczoneNodes.Count > 0 && arczoneNodes[0].InnerText != String.Empty)
									{
										if (isFound)
										{
											value += "\r\n";
											isFound = false;
										}
										value += "\t" + ResourceMgr.Instance.GetString("ARCSystemZoneIdentifier1") + arczoneNodes[0].InnerText + ";";
										isFound = true;
									}

									XmlNodeList equirectNodes = arcsysElement.GetElementsByTagName("equirect");
									if (equirectNodes != null && equirectNodes.Count > 0)
									{
										XmlElement equirectElement = equirectNodes[0] as XmlElement;

										XmlNodeList stdparllNodes = equirectElement.GetElementsByTagName("stdparll");
										if (stdparllNodes != null && stdparllNodes.Count > 0 && stdparllNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("StandardParallel1") + stdparllNodes[0].InnerText + ";";
											isFound = true;
										}

										XmlNodeList longcmNodes = equirectElement.GetElementsByTagName("longcm");
										if (longcmNodes != null && longcmNodes.Count > 0 && longcmNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("LongitudeofCentralMeridian") + longcmNodes[0].InnerText + ";";
											isFound = true;
										}

										XmlNodeList feastNodes = equirectElement.GetElementsByTagName("feast");
										if (feastNodes != null && feastNodes.Count > 0 && feastNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("FalseEasting") + feastNodes[0].InnerText + ";";
											isFound = true;
										}

										XmlNodeList fnorthNodes = equirectElement.GetElementsByTagName("fnorth");
										if (fnorthNodes != null && fnorthNodes.Count > 0 && fnorthNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("FalseNorthing") + fnorthNodes[0].InnerText + ";";
											isFound = true;
										}
									}

									XmlNodeList azimequiNodes = arcsysElement.GetElementsByTagName("azimequi");
									if (azimequiNodes != null && azimequiNodes.Count > 0)
									{
										XmlElement azimequiElement = azimequiNodes[0] as XmlElement;

										XmlNodeList longcmNodes = azimequiElement.GetElementsByTagName("longcm");
										if (longcmNodes != null && longcmNodes.Count > 0 && longcmNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("LongitudeofCentralMeridian") + longcmNodes[0].InnerText + ";";
											isFound = true;
										}

										XmlNodeList latprjoNodes = azimequiElement.GetElementsByTagName("latprjo");
										if (latprjoNodes != null && latprjoNodes.Count > 0 && latprjoNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("LatitudeofProjectionOrigin") + latprjoNodes[0].InnerText + ";";
											isFound = true;
										}

										XmlNodeList feastNodes = azimequiElement.GetElementsByTagName("feast");
										if (feastNodes != null && feastNodes.Count > 0 && feastNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("FalseEasting") + feastNodes[0].InnerText + ";";
											isFound = true;
										}

										XmlNodeList fnorthNodes = azimequiElement.GetElementsByTagName("fnorth");
										if (fnorthNodes != null && fnorthNodes.Count > 0 && fnorthNodes[0].InnerText != String.Empty)
										{
											if (isFound)
											{
												value += "\r\n";
												isFound = false;
											}
											value += "\t" + ResourceMgr.Instance.GetString("FalseNorthing") + fnorthNodes[0].InnerText + ";";
											isFound = true;
										}
									}
								}

								// othergrd holds free text and is written after a fixed Content:
								// prefix.
								XmlNodeList othergrdNodes = gridsysElement.GetElementsByTagName("othergrd");
								if (othergrdNodes != null && othergrdNodes.Count > 0 && othergrdNodes[0].InnerText != String.Empty)
								{
									if (isFound)
									{
										value += "\r\n";
										isFound = false;
									}
									value += "\tContent: " + othergrdNodes[0].InnerText + ";";
									isFound = true;
								}
							}

							// localp: a heading line, then description and georeference lines,
							// each only when its text is non-empty.
							XmlNodeList localpNodes = nodeElement.GetElementsByTagName("localp");
							if (localpNodes != null && localpNodes.Count > 0)
							{
								if (isFound)
								{
									value += "\r\n";
									isFound = false;
								}
								value += ResourceMgr.Instance.GetString("LocalPlanar");
								isFound = true;

								// isFound was set by the heading just above, so this always adds
								// the line break that follows it.
								XmlElement localElement = localpNodes[0] as XmlElement;
								if (isFound)
								{
									value += "\r\n";
									isFound = false;
								}
								XmlNodeList localpdNodes = localElement.GetElementsByTagName("localpd");
								if (localpdNodes != null && localpdNodes.Count > 0 && localpdNodes[0].InnerText != String.Empty)
								{
									value += "\t" + ResourceMgr.Instance.GetString("Description") + localpdNodes[0].InnerText + ";";
									isFound = true;
								}
								if (isFound)
								{
									value += "\r\n";
									isFound = false;
								}
								XmlNodeList localpgiNodes = localElement.GetElementsByTagName("localpgi");
								if (localpgiNodes != null && localpgiNodes.Count > 0 && localpgiNodes[0].InnerText != String.Empty)
								{
									value += "\t" + ResourceMgr.Instance.GetString("Georeference") + localpgiNodes[0].InnerText + ";";
									isFound = true;
								}
							}

							// planci: heading, encoding method, abscissa and ordinate resolution
							// from the first coordrep, distance and bearing details from the first
							// distbrep, and finally distance units. These lines end with "; "
							// rather than ";", except the bearing units line.
							XmlNodeList planciNodes = nodeElement.GetElementsByTagName("planci");
							if (planciNodes != null && planciNodes.Count > 0)
							{
								if (isFound)
								{
									value += "\r\n";
									isFound = false;
								}
								value += ResourceMgr.Instance.GetString("PlanarCoordinateInformation");
								isFound = true;

								XmlElement planciElement = planciNodes[0] as XmlElement;
								if (isFound)
								{
									value += "\r\n";
									isFound = false;
								}
								XmlNodeList planceNodes = planciElement.GetElementsByTagName("plance");
								if (planceNodes != null && planceNodes.Count > 0 && planceNodes[0].InnerText != String.Empty)
								{
									value += "\t" + ResourceMgr.Instance.GetString("EncodingMethod") + planceNodes[0].InnerText + "; ";
									isFound = true;
								}
								XmlNodeList coordrepNodes = planciElement.GetElementsByTagName("coordrep");
								if (coordrepNodes != null && coordrepNodes.Count > 0)
								{
									XmlElement coordrepElement = coordrepNodes[0] as XmlElement;
									if (isFound)
									{
										value += "\r\n";
										isFound = false;
									}
									XmlNodeList absresNodes = coordrepElement.GetElementsByTagName("absres");
									if (absresNodes != null && absresNodes.Count > 0 && absresNodes[0].InnerText != String.Empty)
									{
										value += "\t" + ResourceMgr.Instance.GetString("AbscissaResolution") + absresNodes[0].InnerText + "; ";
										isFound = true;
									}
									if (isFound)
									{
										value += "\r\n";
										isFound = false;
									}
									XmlNodeList ordresNodes = coordrepElement.GetElementsByTagName("ordres");
									if (ordresNodes != null && ordresNodes.Count > 0 && ordresNodes[0].InnerText != String.Empty)
									{
										value += "\t" + ResourceMgr.Instance.GetString("OrdinateResolution") + ordresNodes[0].InnerText + "; ";
										isFound = true;
									}
								}
								XmlNodeList distbrepNodes = planciElement.GetElementsByTagName("distbrep");
								if (distbrepNodes != null && distbrepNodes.Count > 0)
								{
									XmlElement distbrepElement = distbrepNodes[0] as XmlElement;
									if (isFound)
									{
										value += "\r\n";
										isFound = false;
									}
									XmlNodeList distresNodes = distbrepElement.GetElementsByTagName("distres");
									if (distresNodes != null && distresNodes.Count > 0 && distresNodes[0].InnerText != String.Empty)
									{
										value += "\t" + ResourceMgr.Instance.GetString("DistanceResolution") + distresNodes[0].InnerText + "; ";
										isFound = true;
									}
									if (isFound)
									{
										value += "\r\n";
										isFound = false;
									}
									XmlNodeList bearresNodes = distbrepElement.GetElementsByTagName("bearres");
									if (bearresNodes != null && bearresNodes.Count > 0 && bearresNodes[0].InnerText != String.Empty)
									{
										value += "\t" + ResourceMgr.Instance.GetString("BearingResolution") + bearresNodes[0].InnerText + "; ";
										isFound = true;
									}
									if (isFound)
									{
										value += "\r\n";
										isFound = false;
									}
									XmlNodeList bearunitNodes = distbrepElement.GetElementsByTagName("bearunit");
									if (bearunitNodes != null && bearunitNodes.Count > 0 && bearunitNodes[0].InnerText != String.Empty)
									{
										value += "\t" + ResourceMgr.Instance.GetString("BearingUnits") + bearunitNodes[0].InnerText + ";";
										isFound = true;
									}
									if (isFound)
									{
										value += "\r\n";
										isFound = false;
									}
									XmlNodeList bearrefdNodes = distbrepElement.GetElementsByTagName("bearrefd");
									if (bearrefdNodes != null && bearrefdNodes.Count > 0 && bearrefdNodes[0].InnerText != String.Empty)
									{
										value += "\t" + ResourceMgr.Instance.GetString("BearingReferenceDirection") + bearrefdNodes[0].InnerText + "; ";
										isFound = true;
									}
									if (isFound)
									{
										value += "\r\n";
										isFound = false;
									}
									XmlNodeList bearrefmNodes = distbrepElement.GetElementsByTagName("bearrefm");
									if (bearrefmNodes != null && bearrefmNodes.Count > 0 && bearrefmNodes[0].InnerText != String.Empty)
									{
										value += "\t" + ResourceMgr.Instance.GetString("BearingReferenceMeridian") + bearrefmNodes[0].InnerText + "; ";
										isFound = true;
									}
								}
								if (isFound)
								{
									value += "\r\n";
									isFound = false;
								}
								XmlNodeList planduNodes = planciElement.GetElementsByTagName("plandu");
								if (planduNodes != null && planduNodes.Count > 0 && planduNodes[0].InnerText != String.Empty)
								{
									value += "\t" + ResourceMgr.Instance.GetString("DistanceUnits") + planduNodes[0].InnerText + "; ";
									isFound = true;
								}
							}
						}

						// local is looked up in the whole horizsys element after all planar
						// blocks; its heading is followed by an unconditional line break, then
						// description and georeference lines.
						XmlNodeList localNodes = element.GetElementsByTagName("local");
						if (localNodes != null && localNodes.Count > 0)
						{
							value += ResourceMgr.Instance.GetString("Local");

							XmlElement localElement = localNodes[0] as XmlElement;

							value += "\r\n";
							XmlNodeList localdesNodes = localElement.GetElementsByTagName("localdes");
							if (localdesNodes != null && localdesNodes.Count > 0 && localdesNodes[0].InnerText != String.Empty)
							{
								value += "\t" + ResourceMgr.Instance.GetString("Description") + localdesNodes[0].InnerText + ";";
								isFound = true;
							}

							if (isFound)
							{
								value += "\r\n";
								isFound = false;
							}
							XmlNodeList localgeoNodes = localElement.GetElementsByTagName("localgeo");
							if (localgeoNodes != null && localgeoNodes.Count > 0 && localgeoNodes[0].InnerText != String.Empty)
							{
								value += "\t" + ResourceMgr.Instance.GetString("Georeference") + localgeoNodes[0].InnerText + ";";
								isFound = true;
							}
						}

						// Geodetic model: any pending line break is flushed, then the heading and
						// a line break, then the datum, ellipsoid, semi-major axis and flattening
						// lines from the first geodetic element.
						XmlNodeList geodeticNodes = element.GetElementsByTagName("geodetic");
						if (geodeticNodes != null && geodeticNodes.Count > 0)
						{

							if (isFound)
							{
								value += "\r\n";
								isFound = false;
							}
							value += ResourceMgr.Instance.GetString("GeodeticModel");

							XmlElement geodeticElement = geodeticNodes[0] as XmlElement;

							value += "\r\n";
							XmlNodeList horizdnNodes = geodeticElement.GetElementsByTagName("horizdn");
							if (horizdnNodes != null && horizdnNodes.Count > 0 && horizdnNodes[0].InnerText != String.Empty)
							{
								value += "\t" + ResourceMgr.Instance.GetString("HorizontalDatum") + horizdnNodes[0].InnerText + ";";
								isFound = true;
							}
							if (isFound)
							{
								value += "\r\n";
								isFound = false;
							}
							XmlNodeList ellipsNodes = geodeticElement.GetElementsByTagName("ellips");
							if (ellipsNodes != null && ellipsNodes.Count > 0 && ellipsNodes[0].InnerText != String.Empty)
							{
								value += "\t" + ResourceMgr.Instance.GetString("Ellipsoid") + ellipsNodes[0].InnerText + ";";
								isFound = true;
							}
							if (isFound)
							{
								value += "\r\n";
								isFound = false;
							}
							XmlNodeList semiaxisNodes = geodeticElement.GetElementsByTagName("semiaxis");
							if (semiaxisNodes != null && semiaxisNodes.Count > 0 && semiaxisNodes[0].InnerText != String.Empty)
							{
								value += "\t" + ResourceMgr.Instance.GetString("SemimajorAxis") + semiaxisNodes[0].InnerText + ";";
								isFound = true;
							}
							if (isFound)
							{
								value += "\r\n";
								isFound = false;
							}
							XmlNodeList denflatNodes = geodeticElement.GetElementsByTagName("denflat");
							if (denflatNodes != null && denflatNodes.Count > 0 && denflatNodes[0].InnerText != String.Empty)
							{
								value += "\t" + ResourceMgr.Instance.GetString("DenominatorofFlatteningRatio") + denflatNodes[0].InnerText + ";";
								isFound = true;
							}
						}

						return value;
					}
				}
				else if (name == "spdoinfo")
				{
					// Spatial data organization summary: indspref on its own line, then direct
					// followed by ": " and, on that same line, the PointandVector or Raster
					// heading. Example: direct "Vector" with a ptvctinf gives "Vector: " followed
					// by the PointandVector label.
					element = mnode.EditElement;
					if (element != null)
					{
						String value = String.Empty;
						bool isFound = false;

						XmlNodeList indsprefNodes = element.GetElementsByTagName("indspref");
						if (indsprefNodes != null && indsprefNodes.Count > 0 && indsprefNodes[0].InnerText != String.Empty)
						{
							value += indsprefNodes[0].InnerText + "; ";
							isFound = true;
						}

						if (isFound)
						{
							value += "\r\n";
							isFound = false;
						}
						XmlNodeList directNodes = element.GetElementsByTagName("direct");
						if (directNodes != null && directNodes.Count > 0 && directNodes[0].InnerText != String.Empty)
						{
							value += directNodes[0].InnerText + ": ";
							isFound = true;
						}

						XmlNodeList ptvctinfNodes = element.GetElementsByTagName("ptvctinf");
						if (ptvctinfNodes != null && ptvctinfNodes.Count > 0)
						{
							value += ResourceMgr.Instance.GetString("PointandVector");
							isFound = true;
							XmlElement ptvctinfElement = ptvctinfNodes[0] as XmlElement;
							if (isFound)
							{
								value += "\r\n";
								isFound = false;
							}
							// Each sdtsterm is one tab-indented line, for example "\tPoint, 12;";
							// only the type or only the count is written when the other is empty,
							// and a term with neither adds nothing but still receives a line break
							// before the next term.
							XmlNodeList sdtstermNodes = ptvctinfElement.GetElementsByTagName("sdtsterm");
							for (int i = 0; i < sdtstermNodes.Count; i++)
							{
								if (i != 0)
								{
									value += "\r\n";
								}
								XmlElement sdtstermElement = sdtstermNodes[i] as XmlElement;
								XmlNodeList sdtstypeNodes = sdtstermElement.GetElementsByTagName("sdtstype");
								XmlNodeList ptvctcntNodes = sdtstermElement.GetElementsByTagName("ptvctcnt");
								if (sdtstypeNodes != null && sdtstypeNodes.Count > 0 && sdtstypeNodes[0].InnerText != String.Empty)
								{
									if (ptvctcntNodes != null && ptvctcntNodes.Count > 0 && ptvctcntNodes[0].InnerText != String.Empty)
									{
										value += "\t" + sdtstypeNodes[0].InnerText + ", " + ptvctcntNodes[0].InnerText + ";";
									}
									else
									{
										value += "\t" + sdtstypeNodes[0].InnerText + ";";
									}
								}
								else
								{
									if (ptvctcntNodes != null && ptvctcntNodes.Count > 0 && ptvctcntNodes[0].InnerText != String.Empty)
									{
										value += "\t" + ptvctcntNodes[0].InnerText + ";";
									}
								}

							}

							// VPF terms: the first vpflevel with a literal (Level) suffix, then
							// one line per vpfinfo with vpftype and a count read from its ptvctcnt
							// element.
							XmlNodeList vpftermNodes = ptvctinfElement.GetElementsByTagName("vpfterm");
							if (vpftermNodes != null && vpftermNodes.Count > 0)
							{
								XmlElement vpftermElement = vpftermNodes[0] as XmlElement;
								XmlNodeList vpflevelNodes = vpftermElement.GetElementsByTagName("vpflevel");
								if (vpflevelNodes != null && vpflevelNodes.Count > 0 && vpflevelNodes[0].InnerText != String.Empty)
								{
									value += "\t" + vpflevelNodes[0].InnerText + "(Level)";
									isFound = true;
								}
								if (isFound)
								{
									value += "\r\n";
									isFound = false;
								}
								XmlNodeList vpfinfoNodes = vpftermElement.GetElementsByTagName("vpfinfo");
								for (int i = 0; i < vpfinfoNodes.Count; i++)
								{
									if (i != 0)
									{
										value += "\r\n";
									}
									XmlElement vpfinfoElement = vpfinfoNodes[i] as XmlElement;
									XmlNodeList vpftypeNodes = vpfinfoElement.GetElementsByTagName("vpftype");
									XmlNodeList vpfcntNodes = vpfinfoElement.GetElementsByTagName("ptvctcnt");
									if (vpftypeNodes != null && vpftypeNodes.Count > 0 && vpftypeNodes[0].InnerText != String.Empty)
									{
										if (vpfcntNodes != null && vpfcntNodes.Count > 0 && vpfcntNodes[0].InnerText != String.Empty)
										{
											value += "\t" + vpftypeNodes[0].InnerText + ", " + vpfcntNodes[0].InnerText + ";";
										}
										else
										{
											value += "\t" + vpftypeNodes[0].InnerText + ";";
										}
									}
									else
									{
										// When vpftype is empty, only vpfcnt is written, if present.
										if (vpfcntNodes != null && vpfcntNodes.Count > 0)
										{
											value += "\t" + vpfcntNodes[0].InnerText + ";";
										}
									}
								}
							}
						}

						// Raster: heading, then rasttype, rowcount, colcount and vrtcount lines,
						// each with the value placed before its localized label.
						XmlNodeList rastinfNodes = element.GetElementsByTagName("rastinfo");
						if (rastinfNodes != null && rastinfNodes.Count > 0)
						{
							value += ResourceMgr.Instance.GetString("Raster");
							isFound = true;
							XmlElement rastinfElement = rastinfNodes[0] as XmlElement;
							if (isFound)
							{
								value += "\r\n";
								isFound = false;
							}
							XmlNodeList rasttypeNodes = rastinfElement.GetElementsByTagName("rasttype");
							if (rasttypeNodes != null && rasttypeNodes.Count > 0 && rasttypeNodes[0].InnerText != String.Empty)
							{
								value += "\t" + rasttypeNodes[0].InnerText + ResourceMgr.Instance.GetString("Type");
								isFound = true;
							}
							if (isFound)
							{
								value += "\r\n";
								isFound = false;
							}
							XmlNodeList rowcountNodes = rastinfElement.GetElementsByTagName("rowcount");
							if (rowcountNodes != null && rowcountNodes.Count > 0 && rowcountNodes[0].InnerText != String.Empty)
							{
								value += "\t" + rowcountNodes[0].InnerText + ResourceMgr.Instance.GetString("RowCount");
								isFound = true;
							}
							if (isFound)
							{
								value += "\r\n";
								isFound = false;
							}
							XmlNodeList colcountNodes = rastinfElement.GetElementsByTagName("colcount");
							if (colcountNodes != null && colcountNodes.Count > 0 && colcountNodes[0].InnerText != String.Empty)
							{
								value += "\t" + colcountNodes[0].InnerText + ResourceMgr.Instance.GetString("ColumnCount");
								isFound = true;
							}
							if (isFound)
							{
								value += "\r\n";
								isFound = false;
							}
							XmlNodeList vrtcountNodes = rastinfElement.GetElementsByTagName("vrtcount");
							if (vrtcountNodes != null && vrtcountNodes.Count > 0 && vrtcountNodes[0].InnerText != String.Empty)
							{
								value += "\t" + vrtcountNodes[0].InnerText + ResourceMgr.Instance.GetString("VerticalCount");
								isFound = true;
							}
						}
						return value;
					}
				}
				else if (name == "stdorder")
				{
					// Standard order summary: nondig, then each digital form with its transfer
					// details and every online and offline option, and finally fees, ordering
					// instructions and turnaround, each on its own line.
					element = mnode.EditElement;
					if (element != null)
					{
						String value = String.Empty;
						bool isFound = false;

						XmlNodeList nondigNodes = element.GetElementsByTagName("nondig");
						if (nondigNodes != null && nondigNodes.Count > 0 && nondigNodes[0].InnerText != String.Empty)
						{
							value += ResourceMgr.Instance.GetString("NondigitalForm") + nondigNodes[0].InnerText + "; ";
							isFound = true;
						}

						// Every digform is listed, each opening with the DigitalForm heading;
						// within each, only the first digtinfo and the first digtopt are read.
						XmlNodeList digformNodes = element.GetElementsByTagName("digform");
						for (int i = 0; i < digformNodes.Count; i++)
						{
							XmlElement digformElement = digformNodes[i] as XmlElement;
							if (digformElement != null)
							{
								if (isFound)
								{
									value += "\r\n";
									isFound = false;
								}
								value += ResourceMgr.Instance.GetString("DigitalForm");
								isFound = true;
								XmlNodeList digtinfoNodes = digformElement.GetElementsByTagName("digtinfo");
								if (digtinfoNodes != null && digtinfoNodes.Count > 0)
								{
									XmlElement digtinfoElement = digtinfoNodes[0] as XmlElement;
									if (digtinfoElement != null)
									{
										if (isFound)
										{
											value += "\r\n";
											isFound = false;
										}
										// The digtinfo fields follow as tab-indented lines in
										// fixed order: format name, version number, version date,
										// specification, information content, decompression
										// technique and transfer size.
										XmlNodeList formnameNodes = digtinfoElement.GetElementsByTagName("formname");
										if (formnameNodes != null && formnameNodes.Count > 0 && formnameNodes[0].InnerText != String.Empty)
										{
											value += "\t" + ResourceMgr.Instance.GetString("FormatName") + formnameNodes[0].InnerText + ";";
											isFound = true;
										}
										if (isFound)
										{
											value += "\r\n";
											isFound = false;
										}
										XmlNodeList formvernNodes = digtinfoElement.GetElementsByTagName("formvern");
										if (formvernNodes != null && formvernNodes.Count > 0 && formvernNodes[0].InnerText != String.Empty)
										{
											value += "\t" + ResourceMgr.Instance.GetString("FormatVersionNumber") + formvernNodes[0].InnerText + ";";
											isFound = true;
										}
										if (isFound)
										{
											value += "\r\n";
											isFound = false;
										}
										XmlNodeList formverdNodes = digtinfoElement.GetElementsByTagName("formverd");
										if (formverdNodes != null && formverdNodes.Count > 0 && formverdNodes[0].InnerText != String.Empty)
										{
											value += "\t" + ResourceMgr.Instance.GetString("FormatVersionDate") + formverdNodes[0].InnerText + ";";
											isFound = true;
										}
										if (isFound)
										{
											value += "\r\n";
											isFound = false;
										}
										XmlNodeList formspecNodes = digtinfoElement.GetElementsByTagName("formspec");
										if (formspecNodes != null && formspecNodes.Count > 0 && formspecNodes[0].InnerText != String.Empty)
										{
											value += "\t" + ResourceMgr.Instance.GetString("FormatSpecification") + formspecNodes[0].InnerText + ";";
											isFound = true;
										}
										if (isFound)
										{
											value += "\r\n";
											isFound = false;
										}
										XmlNodeList formcontNodes = digtinfoElement.GetElementsByTagName("formcont");
										if (formcontNodes != null && formcontNodes.Count > 0 && formcontNodes[0].InnerText != String.Empty)
										{
											value += "\t" + ResourceMgr.Instance.GetString("FormatInformationContent") + formcontNodes[0].InnerText + ";";
											isFound = true;
										}
										if (isFound)
										{
											value += "\r\n";
											isFound = false;
										}
										XmlNodeList filedecNodes = digtinfoElement.GetElementsByTagName("filedec");
										if (filedecNodes != null && filedecNodes.Count > 0 && filedecNodes[0].InnerText != String.Empty)
										{
											value += "\t" + ResourceMgr.Instance.GetString("FileDecompressionTechnique") + filedecNodes[0].InnerText + ";";
											isFound = true;
										}
										if (isFound)
										{
											value += "\r\n";
											isFound = false;
										}
										XmlNodeList transizeNodes = digtinfoElement.GetElementsByTagName("transize");
										if (transizeNodes != null && transizeNodes.Count > 0 && transizeNodes[0].InnerText != String.Empty)
										{
											value += "\t" + ResourceMgr.Instance.GetString("TransferSize") + transizeNodes[0].InnerText + ";";
											isFound = true;
										}
									}
								}
								XmlNodeList digtoptNodes = digformElement.GetElementsByTagName("digtopt");
								if (digtoptNodes != null && digtoptNodes.Count > 0)
								{
									XmlElement digtoptElement = digtoptNodes[0] as XmlElement;
									if (digtoptElement != null)
									{
										// Indentation follows nesting: online options at one tab,
										// computer contact at two, network resources and dial-up
										// settings at three, where each value is placed before its
										// label.
										XmlNodeList onlinoptNodes = digtoptElement.GetElementsByTagName("onlinopt");
										for (int j = 0; j < onlinoptNodes.Count; j++)
										{
											XmlElement onlinoptElement = onlinoptNodes[j] as XmlElement;
											if (onlinoptElement != null)
											{
												if (isFound)
												{
													value += "\r\n";
													isFound = false;
												}
												value += "\t" + ResourceMgr.Instance.GetString("OnlineOption");
												isFound = true;
												XmlNodeList computerNodes = onlinoptElement.GetElementsByTagName("computer");
												for (int k = 0; k < computerNodes.Count; k++)
												{
													XmlElement computerElement = computerNodes[k] as XmlElement;
													if (computerElement != null)
													{
														if (isFound)
														{
															value += "\r\n";
															isFound = false;
														}
														value += "\t\t" + ResourceMgr.Instance.GetString("ComputerContactInformation");
														isFound = true;
														XmlNodeList networkaNodes = computerElement.GetElementsByTagName("networka");
														if (networkaNodes != null && networkaNodes.Count > 0)
														{
															XmlElement networkaElement = networkaNodes[0] as XmlElement;
															if (networkaElement != null)
															{
																XmlNodeList networkrNodes = networkaElement.GetElementsByTagName("networkr");
																// Every networkr is listed, one per line, and empty
																// ones are skipped.
																for (int m = 0; m < networkrNodes.Count; m++)
																{
																	if (networkrNodes[m] != null && networkrNodes[m].InnerText != String.Empty)
																	{
																		if (isFound)
																		{
																			value += "\r\n";
																			isFound = false;
																		}
																		value += "\t\t\t" + networkrNodes[m].InnerText + ResourceMgr.Instance.GetString("NetworkResourceName");
																		isFound = true;
																	}
																}
															}
														}
														// Only the first dialinst under each computer is
														// read; its single-valued settings come first, then
														// every dialtel and every dialfile on lines of their
														// own.
														XmlNodeList dialinstNodes = computerElement.GetElementsByTagName("dialinst");
														if (dialinstNodes != null && dialinstNodes.Count > 0)
														{
															XmlElement dialinstElement = dialinstNodes[0] as XmlElement;
															if (dialinstElement != null)
															{
																XmlNodeList lowbpsNodes = dialinstElement.GetElementsByTagName("lowbps");
																if (lowbpsNodes != null && lowbpsNodes.Count > 0 && lowbpsNodes[0].InnerText != String.Empty)
																{
																	if (isFound)
																	{
																		value += "\r\n";
																		isFound = false;
																	}
																	value += "\t\t\t" + lowbpsNodes[0].InnerText + ResourceMgr.Instance.GetString("LowestBPS");
																	isFound = true;
																}
																XmlNodeList highbpsNodes = dialinstElement.GetElementsByTagName("highbps");
																if (highbpsNodes != null && highbpsNodes.Count > 0 && highbpsNodes[0].InnerText != String.Empty)
																{
																	if (isFound)
																	{
																		value += "\r\n";
																		isFound = false;
																	}
																	value += "\t\t\t" + highbpsNodes[0].InnerText + ResourceMgr.Instance.GetString("HighestBPS");
																	isFound = true;
																}
																XmlNodeList numdataNodes = dialinstElement.GetElementsByTagName("numdata");
																if (numdataNodes != null && numdataNodes.Count > 0 && numdataNodes[0].InnerText != String.Empty)
																{
																	if (isFound)
																	{
																		value += "\r\n";
																		isFound = false;
																	}
																	value += "\t\t\t" + numdataNodes[0].InnerText + ResourceMgr.Instance.GetString("NumberDataBits");
																	isFound = true;
																}
																XmlNodeList numstopNodes = dialinstElement.GetElementsByTagName("numstop");
																if (numstopNodes != null && numstopNodes.Count > 0 && numstopNodes[0].InnerText != String.Empty)
																{
																	if (isFound)
																	{
																		value += "\r\n";
																		isFound = false;
																	}
																	value += "\t\t\t" + numstopNodes[0].InnerText + ResourceMgr.Instance.GetString("NumberStopBits");
																	isFound = true;
																}
																XmlNodeList parityNodes = dialinstElement.GetElementsByTagName("parity");
																if (parityNodes != null && parityNodes.Count > 0 && parityNodes[0].InnerText != String.Empty)
																{
																	if (isFound)
																	{
																		value += "\r\n";
																		isFound = false;
																	}
																	value += "\t\t\t" + parityNodes[0].InnerText + ResourceMgr.Instance.GetString("Parity");
																	isFound = true;
																}
																XmlNodeList compressNodes = dialinstElement.GetElementsByTagName("compress");
																if (compressNodes != null && compressNodes.Count > 0 && compressNodes[0].InnerText != String.Empty)
																{
																	if (isFound)
																	{
																		value += "\r\n";
																		isFound = false;
																	}
																	value += "\t\t\t" + compressNodes[0].InnerText + ResourceMgr.Instance.GetString("CompressionSupport");
																	isFound = true;
																}
																XmlNodeList dialtelNodes = dialinstElement.GetElementsByTagName("dialtel");
																for (int m = 0; m < dialtelNodes.Count; m++)
																{
																	if (dialtelNodes[m] != null && dialtelNodes[m].InnerText != String.Empty)
																	{
																		if (isFound)
																		{
																			value += "\r\n";
																			isFound = false;
																		}
																		value += "\t\t\t" + dialtelNodes[m].InnerText + ResourceMgr.Instance.GetString("DialupTelephone");
																		isFound = true;
																	}
																}

																XmlNodeList dialfileNodes = dialinstElement.GetElementsByTagName("dialfile");
																for (int m = 0; m < dialfileNodes.Count; m++)
																{
																	if (dialfileNodes[m] != null && dialfileNodes[m].InnerText != String.Empty)
																	{
																		if (isFound)
																		{
																			value += "\r\n";
																			isFound = false;
																		}
																		value += "\t\t\t" + dialfileNodes[m].InnerText + ResourceMgr.Instance.GetString("DialupFileName");
																		isFound = true;
																	}
																}
															}
														}
													}
												}
												// Access instructions and the online computer line
												// belong to the current onlinopt and come after all
												// of its computer entries.
												if (isFound)
												{
													value += "\r\n";
													isFound = false;
												}
												XmlNodeList accinstrNodes = onlinoptElement.GetElementsByTagName("accinstr");
												if (accinstrNodes != null && accinstrNodes.Count > 0 && accinstrNodes[0].InnerText != String.Empty)
												{
													value += "\t" + ResourceMgr.Instance.GetString("AccessInstructions") + accinstrNodes[0].InnerText + ";";
													isFound = true;
												}
												if (isFound)
												{
													value += "\r\n";
													isFound = false;
												}
												XmlNodeList oncompNodes = onlinoptElement.GetElementsByTagName("oncomp");
												if (oncompNodes != null && oncompNodes.Count > 0 && oncompNodes[0].InnerText != String.Empty)
												{
													value += "\t" + ResourceMgr.Instance.GetString("OnlineComputerandOperatingSystem") + oncompNodes[0].InnerText + ";";
													isFound = true;
												}
											}
										}
										// Each offline option gets a one-tab heading followed
										// straight away by a line break, then two-tab lines for
										// media, recording densities, units, recording formats and
										// compatibility.
										XmlNodeList offoptnNodes = digtoptElement.GetElementsByTagName("offoptn");
										for (int j = 0; j < offoptnNodes.Count; j++)
										{
											XmlElement offoptnElement = offoptnNodes[j] as XmlElement;
											if (offoptnElement != null)
											{
												if (isFound)
												{
													value += "\r\n";
													isFound = false;
												}
												value += "\t" + ResourceMgr.Instance.GetString("OfflineOption");
												isFound = true;
												if (isFound)
												{
													value += "\r\n";
													isFound = false;
												}
												XmlNodeList offmediaNodes = offoptnElement.GetElementsByTagName("offmedia");
												if (offmediaNodes != null && offmediaNodes.Count > 0 && offmediaNodes[0].InnerText != String.Empty)
												{
													value += "\t\t" + ResourceMgr.Instance.GetString("OfflineMedia") + offmediaNodes[0].InnerText + ";";
													isFound = true;
												}
												XmlNodeList reccapNodes = offoptnElement.GetElementsByTagName("reccap");
												if (reccapNodes != null && reccapNodes.Count > 0)
												{
													XmlElement reccapElement = reccapNodes[0] as XmlElement;
													if (reccapElement != null)
													{
														XmlNodeList recdenNodes = reccapElement.GetElementsByTagName("recden");
														// The pending break is flushed before the density
														// text is checked, so an empty recden leaves no
														// blank line; every recden is listed.
														for (int k = 0; k < recdenNodes.Count; k++)
														{
															if (isFound)
															{
																value += "\r\n";
																isFound = false;
															}
															if (recdenNodes[k] != null && recdenNodes[k].InnerText != String.Empty)
															{
																value += "\t\t" + ResourceMgr.Instance.GetString("RecordingDensity") + recdenNodes[k].InnerText + ";";
																isFound = true;
															}
														}
														if (isFound)
														{
															value += "\r\n";
															isFound = false;
														}
														XmlNodeList recdenuNodes = reccapElement.GetElementsByTagName("recdenu");
														if (recdenuNodes != null && recdenuNodes.Count > 0 && recdenuNodes[0].InnerText != String.Empty)
														{
															value += "\t\t" + ResourceMgr.Instance.GetString("RecordingDensityUnits") + recdenuNodes[0].InnerText + ";";
															isFound = true;
														}
													}
												}
												XmlNodeList recfmtNodes = offoptnElement.GetElementsByTagName("recfmt");
												for (int k = 0; k < recfmtNodes.Count; k++)
												{
													if (isFound)
													{
														value += "\r\n";
														isFound = false;
													}
													if (recfmtNodes[k] != null && recfmtNodes[k].InnerText != String.Empty)
													{
														value += "\t\t" + ResourceMgr.Instance.GetString("RecordingFormat") + recfmtNodes[k].InnerText + ";";
														isFound = true;
													}
												}
												if (isFound)
												{
													value += "\r\n";
													isFound = false;
												}
												XmlNodeList compatNodes = offoptnElement.GetElementsByTagName("compat");
												if (compatNodes != null && compatNodes.Count > 0 && compatNodes[0].InnerText != String.Empty)
												{
													value += "\t\t" + ResourceMgr.Instance.GetString("CompatibilityInformation") + compatNodes[0].InnerText + ";";
													isFound = true;
												}
											}
										}
									}
								}
							}
						}
						// After the digital forms a pending break is flushed so that fees start on
						// a new line.
						if (isFound)
						{
							value += "\r\n";
							isFound = false;
						}
						XmlNodeList feesNodes = element.GetElementsByTagName("fees");
						if (feesNodes != null && feesNodes.Count > 0 && feesNodes[0].InnerText != String.Empty)
						{
							value += ResourceMgr.Instance.GetString("Fees") + feesNodes[0].InnerText + ";";
							isFound = true;
						}
						if (isFound)
						{
							value += "\r\n";
							isFound = false;
						}
						XmlNodeList orderingNodes = element.GetElementsByTagName("ordering");
						if (orderingNodes != null && orderingNodes.Count > 0 && orderingNodes[0].InnerText != String.Empty)
						{
							value += ResourceMgr.Instance.GetString("OrderingInstructions") + orderingNodes[0].InnerText + ";";
							isFound = true;
						}
						if (isFound)
						{
							value += "\r\n";
							isFound = false;
						}
						XmlNodeList turnarndNodes = element.GetElementsByTagName("turnarnd");
						if (turnarndNodes != null && turnarndNodes.Count > 0 && turnarndNodes[0].InnerText != String.Empty)
						{
							value += ResourceMgr.Instance.GetString("Turnaround") + turnarndNodes[0].InnerText + ";";
							isFound = true;
						}

						return value;
					}
				}
				else if (name == "attrdomv")
				{
					// Attribute domain summary: one block per edom, then the first rdom and the
					// first codesetd, and finally udom. Each block opens with a localized heading
					// on its own line followed by tab-indented label-and-value lines.
					element = mnode.EditElement;
					if (element != null)
					{
						String value = String.Empty;
						bool isFound = false;

						XmlNodeList edomNodes = element.GetElementsByTagName("edom");
						// Every edom is listed, so an attribute with three enumerated values
						// yields three headed blocks.
						for (int i = 0; i < edomNodes.Count; i++)
						{
							XmlElement edomElement = edomNodes[i] as XmlElement;
							if (edomElement != null)
							{
								if (isFound)
								{
									value += "\r\n";
									isFound = false;
								}
								value += ResourceMgr.Instance.GetString("EnumeratedDomain1");
								isFound = true;
								if (isFound)
								{
									value += "\r\n";
									isFound = false;
								}
								XmlNodeList edomvNodes = edomElement.GetElementsByTagName("edomv");
								if (edomvNodes != null && edomvNodes.Count > 0 && edomvNodes[0].InnerText != String.Empty)
								{
									value += "\t" + ResourceMgr.Instance.GetString("Value") + edomvNodes[0].InnerText + ";";
									isFound = true;
								}
								if (isFound)
								{
									value += "\r\n";
									isFound = false;
								}
								XmlNodeList edomvdNodes = edomElement.GetElementsByTagName("edomvd");
								if (edomvdNodes != null && edomvdNodes.Count > 0 && edomvdNodes[0].InnerText != String.Empty)
								{
									value += "\t" + ResourceMgr.Instance.GetString("Definition") + edomvdNodes[0].InnerText + ";";
									isFound = true;
								}
								if (isFound)
								{
									value += "\r\n";
									isFound = false;
								}
								XmlNodeList edomvdsNodes = edomElement.GetElementsByTagName("edomvds");
								if (edomvdsNodes != null && edomvdsNodes.Count > 0 && edomvdsNodes[0].InnerText != String.Empty)
								{
									value += "\t" + ResourceMgr.Instance.GetString("Source") + edomvdsNodes[0].InnerText + ";";
									isFound = true;
								}
							}
						}

						// The range domain lists minimum, maximum, units and resolution, each only
						// when its text is non-empty.
						XmlNodeList rdomNodes = element.GetElementsByTagName("rdom");
						if (rdomNodes != null && rdomNodes.Count > 0)
						{
							XmlElement rdomElement = rdomNodes[0] as XmlElement;
							if (rdomElement != null)
							{
								if (isFound)
								{
									value += "\r\n";
									isFound = false;
								}
								value += ResourceMgr.Instance.GetString("RangeDomain1");
								isFound = true;
								if (isFound)
								{
									value += "\r\n";
									isFound = false;
								}
								XmlNodeList rdomminNodes = rdomElement.GetElementsByTagName("rdommin");
								if (rdomminNodes != null && rdomminNodes.Count > 0 && rdomminNodes[0].InnerText != String.Empty)
								{
									value += "\t" + ResourceMgr.Instance.GetString("Minimum") + rdomminNodes[0].InnerText + ";";
									isFound = true;
								}
								if (isFound)
								{
									value += "\r\n";
									isFound = false;
								}
								XmlNodeList rdommaxNodes = rdomElement.GetElementsByTagName("rdommax");
								if (rdommaxNodes != null && rdommaxNodes.Count > 0 && rdommaxNodes[0].InnerText != String.Empty)
								{
									value += "\t" + ResourceMgr.Instance.GetString("Maximum") + rdommaxNodes[0].InnerText + ";";
									isFound = true;
								}
								if (isFound)
								{
									value += "\r\n";
									isFound = false;
								}
								XmlNodeList attrunitNodes = rdomElement.GetElementsByTagName("attrunit");
								if (attrunitNodes != null && attrunitNodes.Count > 0 && attrunitNodes[0].InnerText != String.Empty)
								{
									value += "\t" + ResourceMgr.Instance.GetString("Units") + attrunitNodes[0].InnerText + ";";
									isFound = true;
								}
								if (isFound)
								{
									value += "\r\n";
									isFound = false;
								}
								XmlNodeList attrmresNodes = rdomElement.GetElementsByTagName("attrmres");
								if (attrmresNodes != null && attrmresNodes.Count > 0 && attrmresNodes[0].InnerText != String.Empty)
								{
									value += "\t" + ResourceMgr.Instance.GetString("Resolution") + attrmresNodes[0].InnerText + ";";
									isFound = true;
								}
							}
						}

						XmlNodeList codesetdNodes = element.GetElementsByTagName("codesetd");
						if (codesetdNodes != null && codesetdNodes.Count > 0)
						{
							XmlElement codesetdElement = codesetdNodes[0] as XmlElement;
							if (codesetdElement != null)
							{
								if (isFound)
								{
									value += "\r\n";
									isFound = false;
								}
								value += ResourceMgr.Instance.GetString("CodesetDomain1");
								isFound = true;
								if (isFound)
								{
									value += "\r\n";
									isFound = false;
								}
								XmlNodeList codesetnNodes = codesetdElement.GetElementsByTagName("codesetn");
								if (codesetnNodes != null && codesetnNodes.Count > 0 && codesetnNodes[0].InnerText != String.Empty)
								{
									value += "\t" + ResourceMgr.Instance.GetString("Name") + codesetnNodes[0].InnerText + ";";
									isFound = true;
								}
								if (isFound)
								{
									value += "\r\n";
									isFound = false;
								}
								XmlNodeList codesetsNodes = codesetdElement.GetElementsByTagName("codesets");
								if (codesetsNodes != null && codesetsNodes.Count > 0 && codesetsNodes[0].InnerText != String.Empty)
								{
									value += "\t" + ResourceMgr.Instance.GetString("Source") + codesetsNodes[0].InnerText + ";";
									isFound = true;
								}
							}
						}

						if (isFound)
						{
							value += "\r\n";
							isFound = false;
						}
						// The udom heading and its content line are written together and only when
						// udom has non-empty text; nothing follows, so the summary has no trailing
						// line break.
						XmlNodeList udomNodes = element.GetElementsByTagName("udom");
						if (udomNodes != null && udomNodes.Count > 0 && udomNodes[0].InnerText != String.Empty)
						{
							value += ResourceMgr.Instance.GetString("UnrepresentableDomain1") + "\r\n";
							value += "\t" + ResourceMgr.Instance.GetString("Content") + udomNodes[0].InnerText + ";";
							isFound = true;
						}

						return value;
					}
				}
			}

			// Reached for unhandled names, for nodes that are not MetadataPropertyTreeNode, and
			// when EditElement is null.
			return null;
		}

		/// <summary>
		/// Produces the short one-line text shown for a composite node, chosen by Descriptor.Name.
		/// Unlike GetMetadataOverviewContent it reads direct children through the element indexer,
		/// which returns the first child element with that name, and it returns String.Empty rather
		/// than null when nothing applies, including when EditElement is null.
		/// </summary>
		public String GetDisplayValue(MetadataPropertyTreeNode node)
		{
			MetadataPropertyTreeNode mnode = node as MetadataPropertyTreeNode;
			if (mnode != null && mnode.EditElement != null)
			{
				XmlElement element = null;
				String name = mnode.Descriptor.Name;
				if (name == "citeinfo")
				{
					// A citation is shown by its title text; with no title child the result falls
					// through to String.Empty.
					element = mnode.EditElement["title"];
					if (element != null)
					{
						return element.InnerText;
					}
				}
				else if (name == "cntinfo")
				{
					// A cntperp contact shows its cntper. If there is no cntperp, or it has no
					// cntper child, the cntorg from cntorgp is tried instead; an existing but
					// empty cntper still returns an empty string.
					element = mnode.EditElement["cntperp"];
					if (element != null)
					{
						element = element["cntper"];
						if (element != null)
						{
							return element.InnerText;
						}
					}
					element = mnode.EditElement["cntorgp"];
					if (element != null)
					{
						element = element["cntorg"];
						if (element != null)
						{
							return element.InnerText;
						}
					}
				}
				else if (name == "timeinfo")
				{

					// Time periods are checked as sngdate, then mdattim, then rngdates; the first
					// that exists decides the result, even when its text is empty.
					element = mnode.EditElement["sngdate"];
					if (element != null)
					{
						string value = string.Empty;
						XmlNodeList caldateNodes = element.GetElementsByTagName("caldate");
						XmlNodeList timeNodes = element.GetElementsByTagName("time");
						// Single date: caldate plus a space and time when both are non-empty, so
						// caldate "D" and time "T" give "D T"; otherwise caldate alone.
						if ((caldateNodes != null) && (caldateNodes.Count > 0)
									 && (caldateNodes[0].InnerText != string.Empty))
						{
							if ((timeNodes != null) && (timeNodes.Count > 0)
									 && (timeNodes[0].InnerText != string.Empty))
							{
								value = caldateNodes[0].InnerText + " " + timeNodes[0].InnerText;
							}
							else
							{
								value = caldateNodes[0].InnerText;
							}
						}
						else
						{
							// When caldate is empty or missing, the value stays empty.
							if (caldateNodes != null && caldateNodes.Count > 0)
							{
								value = caldateNodes[0].InnerText;
							}
						}
						return value;
					}
					element = mnode.EditElement["mdattim"];
					if (element != null)
					{
						string value = string.Empty;
						XmlNodeList sngdateNodes = element.GetElementsByTagName("sngdate");

						// Multiple dates: each sngdate becomes "caldate time" or caldate as above,
						// joined with "; ", so two entries give "D1 T1; D2".
						for (int i = 0; i < sngdateNodes.Count; i++)
						{
							if (i != 0)
							{
								value += "; ";
							}

							XmlElement sngdateElement = sngdateNodes[i] as XmlElement;
							XmlNodeList caldateNodes = sngdateElement.GetElementsByTagName("caldate");
							XmlNodeList timeNodes = sngdateElement.GetElementsByTagName("time");

							if ((caldateNodes != null) && (caldateNodes.Count > 0)
										 && (caldateNodes[0].InnerText != string.Empty))
							{
								if ((timeNodes != null) && (timeNodes.Count > 0)
									 && (timeNodes[0].InnerText != string.Empty))
								{
									value += caldateNodes[0].InnerText + " " + timeNodes[0].InnerText;
								}
								else
								{
									value += caldateNodes[0].InnerText;
								}
							}
							else if (caldateNodes != null && caldateNodes.Count > 0)
							{
								value += caldateNodes[0].InnerText;
							}
						}
						return value;
					}
					// Range: begin and end parts are each built as "date time", date alone or time
					// alone, then joined with " ~ ". With begdate "B", no begtime, enddate "E" and
					// endtime "T" the result is "B ~ E T"; with nothing set it is " ~ ".
					element = mnode.EditElement["rngdates"];
					if (element != null)
					{
						XmlNodeList begdateNodes = element.GetElementsByTagName("begdate");
						XmlNodeList begtimeNodes = element.GetElementsByTagName("begtime");
						XmlNodeList enddateNodes = element.GetElementsByTagName("enddate");
						XmlNodeList endtimeNodes = element.GetElementsByTagName("endtime");

						String value = String.Empty;
						String temp1 = String.Empty;
						String temp2 = String.Empty;
						if ((begdateNodes != null) && (begdateNodes.Count > 0)
									 && (begdateNodes[0].InnerText != string.Empty))
						{
							if ((begtimeNodes != null) && (begtimeNodes.Count > 0)
									 && (begtimeNodes[0].InnerText != string.Empty))
							{
								temp1 = begdateNodes[0].InnerText + " " + begtimeNodes[0].InnerText;
							}
							else
							{
								temp1 = begdateNodes[0].InnerText;
							}
						}
						else
						{
							if ((begtimeNodes != null) && (begtimeNodes.Count > 0)
									 && (begtimeNodes[0].InnerText != string.Empty))
							{
								temp1 = begtimeNodes[0].InnerText;
							}
							else
							{
								temp1 = String.Empty;
							}
						}



						if ((enddateNodes != null) && (enddateNodes.Count > 0)
									 && (enddateNodes[0].InnerText != string.Empty))
						{
							if ((endtimeNodes != null) && (endtimeNodes.Count > 0)
									 && (endtimeNodes[0].InnerText != string.Empty))
							{
								temp2 = enddateNodes[0].InnerText + " " + endtimeNodes[0].InnerText;
							}
							else
							{
								temp2 = enddateNodes[0].InnerText;
							}
						}
						else
						{
							if ((endtimeNodes != null) && (endtimeNodes.Count > 0)
									 && (endtimeNodes[0].InnerText != string.Empty))
							{
								temp2 = endtimeNodes[0].InnerText;
							}
							else
							{
								temp2 = String.Empty;
							}
						}
						value = temp1 + " ~ " + temp2;
						return value;
					}
				}
				else if (name == "horizsys")
				{
					// The first of geograph, planar and local whose text is not whitespace-only
					// decides the label; if none has content the result is String.Empty.
					element = mnode.EditElement["geograph"];
					if (element != null && element.InnerText.Trim() != String.Empty)
					{
						return ResourceMgr.Instance.GetString("Display_Geographic");
					}

					element = mnode.EditElement["planar"];
					if (element != null && element.InnerText.Trim() != String.Empty)
					{
						return ResourceMgr.Instance.GetString("Display_Planar");
					}

					element = mnode.EditElement["local"];
					if (element != null && element.InnerText.Trim() != String.Empty)
					{
						return ResourceMgr.Instance.GetString("Display_Local");
					}
				}
				else if (name == "spdoinfo")
				{
					// Shows the direct text, or String.Empty when there is no direct child.
					element = mnode.EditElement["direct"];
					if (element != null)
					{
						return element.InnerText;
					}
					return String.Empty;
				}
				else if (name == "stdorder")
				{
					// nondig is checked first, so it wins over digform when both have content.
					element = mnode.EditElement["nondig"];
					if (element != null && element.InnerText.Trim() != String.Empty)
					{
						return ResourceMgr.Instance.GetString("Display_Non_digital_Form");
					}

					element = mnode.EditElement["digform"];
					if (element != null && element.InnerText.Trim() != String.Empty)
					{
						return ResourceMgr.Instance.GetString("Display_Digital_Form");
					}
				}
				else if (name == "attrdomv")
				{
					// Domains are checked in the order edom, rdom, codesetd, udom; the first with
					// non-whitespace text decides the label.
					element = mnode.EditElement["edom"];
					if (element != null && element.InnerText.Trim() != String.Empty)
					{
						return ResourceMgr.Instance.GetString("Display_Enumerated_Domain");
					}

					element = mnode.EditElement["rdom"];
					if (element != null && element.InnerText.Trim() != String.Empty)
					{
						return ResourceMgr.Instance.GetString("Display_Range_Domain");
					}

					element = mnode.EditElement["codesetd"];
					if (element != null && element.InnerText.Trim() != String.Empty)
					{
						return ResourceMgr.Instance.GetString("Display_Codeset_Domain");
					}

					element = mnode.EditElement["udom"];
					if (element != null && element.InnerText.Trim() != String.Empty)
					{
						return ResourceMgr.Instance.GetString("Display_Unrepresentable_Domain");
					}
				}
			}

			return String.Empty;
		}

		public void DecodeMetadata(Metadata metadata, String standard)
		{
		}

		public void EncodeMetadata(Metadata metadata, String standard)
		{
		}

		/// <summary>
		/// Synchronizes one element with one dictionary entry. If the key exists with a non-null
		/// value, the element at elementUniquePath is found or created, then either given the
		/// value's ToString() as text (isSimple) or replaced by the value serialized to XML. If the
		/// key exists with a null value, or is missing, the element found at that path is removed
		/// from its parent.
		/// </summary>
		private void FillElementWithVariable(String elementUniquePath, String variable, XmlElement rootElement, IDictionary<String, Object> variables, bool isSimple)
		{
			if (variables.ContainsKey(variable))
			{
				object obj = variables[variable];
				if (obj != null)
				{
					// If the path is missing, CreateMissingXmlElement builds it and the lookup is
					// repeated; if it still cannot be found, the value is dropped without an
					// error.
					XmlElement element = XmlService.FindXmlElement(elementUniquePath, rootElement);
					if (element == null)
					{
						//create
						MetadataService.Instance.XmlService.CreateMissingXmlElement(elementUniquePath, rootElement);
						element = XmlService.FindXmlElement(elementUniquePath, rootElement);
					}
					if (element != null)
					{
						if (isSimple)
						{
							// Setting InnerText replaces all child nodes with a single text node,
							// so writing a simple value to an element that has children flattens
							// it.
							element.InnerText = obj.ToString();
							return;
						}
						// Complex values go through XmlSerializer for the object's runtime type,
						// so that type must be one XmlSerializer can handle; otherwise the
						// exception propagates out of ApplyMetadataVariables.
						StringBuilder stringBuilder = new StringBuilder();
						StringWriter stringWriter = new StringWriter(stringBuilder);
						XmlSerializer xmlSerializer = new XmlSerializer(obj.GetType());
						XmlSerializerNamespaces namespaces = new XmlSerializerNamespaces();
						xmlSerializer.Serialize(stringWriter, obj, namespaces);
						stringWriter.Close();
						XmlDocument xmlDocument = new XmlDocument();
						// Loads the serialized object into a separate document. The element is
						// imported into the metadata's own document before it is inserted.
						xmlDocument.LoadXml(stringBuilder.ToString());
						XmlElement tempElement = xmlDocument.DocumentElement;
						// Any attributes the serializer wrote on the root element are removed
						// before it is inserted.
						tempElement.RemoveAllAttributes();
						// ReplaceChild swaps in the imported element whole, so its name comes from
						// the serialized root rather than from the path; if the two differ, a
						// later lookup by the same path will not find it. ReplaceChild throws for
						// a node owned by another document, which is why the import comes first.
						element.ParentNode.ReplaceChild(rootElement.OwnerDocument.ImportNode(tempElement, true), element);
						return;
					}
				}
				else
				{
					// A null value deletes the element at the path; only the single element the
					// lookup returns is removed.
					XmlElement element = XmlService.FindXmlElement(elementUniquePath, rootElement);
					if (element != null)
					{
						element.ParentNode.RemoveChild(element);
						return;
					}
				}
			}
			else
			{
				// A missing key also deletes the element, which is how ApplyMetadataVariables
				// removes sections whose variables are not supplied.
				XmlElement element = XmlService.FindXmlElement(elementUniquePath, rootElement);
				if (element != null)
				{
					element.ParentNode.RemoveChild(element);
				}
			}
		}

		#endregion

		#region IPropertyTreeViewHandler Members

		/// <summary>
		/// Property tree setup is handed entirely to FGDCUtility.InitializePropertyTreeNode.
		/// </summary>
		public void Intialize(PropertyTreeNode node)
		{
			FGDCUtility.InitializePropertyTreeNode(node);
		}

		/// <summary>
		/// Returns the custom editing control type for MetadataPropertyTreeNode nodes marked
		/// Customized, as FillMetadataTabNodes does for tabs 2 and 3, and null for all other nodes.
		/// </summary>
		public Type ConstructEditingType(PropertyTreeNode node)
		{
			MetadataPropertyTreeNode mnode = node as MetadataPropertyTreeNode;
			if (mnode != null)
			{
				if (mnode.DataType == PropertyTreeNodeDataType.Customized)
				{
					return typeof(DataGridViewCustomEditingControl);
				}
			}

			return null;
		}

		/// <summary>
		/// Editing control setup is handed to FGDCUtility together with the cell's initial
		/// formatted value and style.
		/// </summary>
		public void InitializeEditingControl(Control ctrl, PropertyTreeNode node, object initialFormattedValue, DataGridViewCellStyle cellStyle)
		{
			FGDCUtility.InitializeEditingControl(ctrl, node, initialFormattedValue, cellStyle);
		}

		public bool Validate(PropertyTreeNode node, object value)
		{
			if (node.DataType == PropertyTreeNodeDataType.Customized)
			{
				DataGridViewCustomEditingValue obj = (DataGridViewCustomEditingValue)value;
				return true;
			}

			return true;
		}

		/// <summary>
		/// Converts the edited value back to stored text only for pubdate nodes, whose editor must
		/// be a DataGirdViewCalendarEditingControl, since the cast throws InvalidCastException for
		/// any other control; every other node returns null.
		/// </summary>
		public object ParseValue(PropertyTreeNode node, IDataGridViewEditingControl ctrl)
		{
			MetadataPropertyTreeNode mnode = node as MetadataPropertyTreeNode;
			if (mnode != null)
			{
				string name = mnode.Descriptor.Name;
				if (name == "pubdate")
				{
					DataGirdViewCalendarEditingControl editingControl = (DataGirdViewCalendarEditingControl)ctrl;
					return FGDCUtility.ConvertDateToString(editingControl.Value);
				}
			}

			return null;
		}

		/// <summary>
		/// For a pubdate cell with a non-empty value, FGDCUtility converts the stored string to a
		/// date, which is shown as a short date in the current culture. FormattingApplied tells the
		/// DataGridView that no further formatting is needed. e.Value must be a string, because it
		/// is cast directly.
		/// </summary>
		public void FormatValue(PropertyTreeNode node, DataGridViewCellFormattingEventArgs e)
		{
			MetadataPropertyTreeNode mnode = node as MetadataPropertyTreeNode;
			if (mnode != null)
			{
				string name = mnode.Descriptor.Name;
				if (name == "pubdate")
				{
					if (e.Value != null && e.Value.ToString() != string.Empty)
					{
						e.Value = FGDCUtility.ConvertStringToDate((string)e.Value).ToShortDateString();
						e.FormattingApplied = true;
					}
				}
			}
		}

		#endregion
	}
}
