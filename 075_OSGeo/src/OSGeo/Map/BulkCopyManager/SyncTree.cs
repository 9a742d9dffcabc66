/*
 * Keeps two WinForms trees in step for the bulk copy form: expanding, collapsing or selecting a
 * node in either tree does the same to the matching node in the other. Nodes are matched by index
 * paths such as "0\2\1"; for layer and survey sources the path is translated through the form's
 * path mappings. The processingEvent and ignoreSelectEvent flags stop the mirrored change from
 * re-entering the handlers, and callers can turn off expand and collapse mirroring with
 * DisableEvents. Selecting a source node also fills the form's class or layer label, coordinate
 * system label and filter label. The coordinate system is resolved from the feature source XML
 * overrides and the spatial contexts, with MgCoordinateSystemFactory converting WKT and EPSG
 * values.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.Gis.Map.Platform;
using OSGeo.FDO.Schema;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Commands.SpatialContext;
using OSGeo.FDO.Connections;
using OSGeo.MapGuide;
using System.Xml;

namespace OSGeo.Map.BulkCopyManager
{
    internal class SyncTree
    {
        #region TreeUtility

        /// <summary>
        /// Static helpers that address tree nodes by backslash-separated child indexes, counted
        /// from the root collection downward.
        /// </summary>
        public class Utility
        {
            /// <summary>
            /// These are read once when the class is first used, and CloneStructure labels every
            /// copied node with them.
            /// </summary>
            public static string DefaultSchemaText = LocalizedStrings.GetString("SyncTree.DefaultSchemaText");
            public static string DefaultClassText = LocalizedStrings.GetString("SyncTree.DefaultClassText");
            public static string DefaultPropertyText = LocalizedStrings.GetString("SyncTree.DefaultPropertyText");

            /// <summary>
            /// Returns a path such as "1\0\3", meaning the fourth child of the first child of the
            /// second root node, or an empty string when the node is not in the tree.
            /// </summary>
            public static string GetNodePath(TreeView tree, TreeNode node)
            {
                return _GetPath(tree.Nodes, node);
            }

            /// <summary>
            /// Walks the path one level at a time; "1\0" gives tree.Nodes[1].Nodes[0]. A segment
            /// that is not an integer makes int.Parse throw.
            /// </summary>
            public static TreeNode FindNode(TreeView treeView, string path)
            {
                string[] indexes = path.Split('\\');
                TreeNode curNode = null;

                TreeNodeCollection curNodes = treeView.Nodes;
                // The empty-path guard is needed because "".Split gives one empty segment, which
                // int.Parse would reject.
                if (curNodes == null || curNodes.Count == 0 || path == "")
                    return null;
                foreach (string index in indexes)
                {
                    int cur_index = int.Parse(index);
                    curNode = curNodes[cur_index];
                    if (curNode == null)
                        break;
                    curNodes = curNode.Nodes;
                }
                return curNode;
            }

            /// <summary>
            /// Rebuilds the target as a placeholder-text copy of the source's schema, class and
            /// property levels. A Join node's children become extra siblings under the class node
            /// rather than children of the join copy. Example: a class with property A and a join J
            /// that has two children gets four target nodes: A, J and J's two children.
            /// </summary>
            public static void CloneStructure(TreeView source, TreeView target)
            {
                target.Nodes.Clear();
                // foreach casts each node to CheckBoxTreeNode, so a plain TreeNode in the source
                // tree throws InvalidCastException.
                foreach (CheckBoxTreeNode schemaNode in source.Nodes)
                {
                    // Add SchemaNode
                    TreeNode targetSchemaNode = AddNode(target, null, Utility.DefaultSchemaText);
                    foreach (CheckBoxTreeNode classNode in schemaNode.Nodes)
                    {
                        // Add ClassNode
                        TreeNode targetClassNode = AddNode(target, targetSchemaNode, Utility.DefaultClassText);
                        foreach (CheckBoxTreeNode propNode in classNode.Nodes)
                        {
                            // Add Property Node
                            AddNode(target, targetClassNode, Utility.DefaultPropertyText);
                            // Only Join nodes have their children copied, and those copies are not
                            // nested, so paths below a join differ between the two trees.
                            if (propNode.Type == NodeType.Join)
                            {
                                foreach (CheckBoxTreeNode joinNode in propNode.Nodes)
                                {
                                    AddNode(target, targetClassNode, Utility.DefaultPropertyText);
                                }
                            }
                        }
                    }
                }
            }

            /// <summary>
            /// Depth-first search: at each level it returns "i" on a direct match, or else recurses
            /// into items[i] and prefixes "i\" to any non-empty result; the first match in tree
            /// order wins.
            /// </summary>
            private static string _GetPath(TreeNodeCollection items, TreeNode item)
            {
                for (int i = 0; i < items.Count; i++)
                {
                    if (items[i] == item)
                        return string.Format("{0}", i);
                    else
                    {
                        string next = _GetPath(items[i].Nodes, item);
                        if (next != "")
                        {
                            string path = string.Format("{0}\\{1}", i, next);
                            return path;
                        }
                    }
                }
                return "";
            }

            /// <summary>
            /// A null parent puts the new node at the root of the target tree.
            /// </summary>
            private static TreeNode AddNode(TreeView target, TreeNode TargetNode, string Text)
            {
                TreeNode newNode = new TreeNode(Text);
                if (TargetNode == null)
                {
                    target.Nodes.Add(newNode);
                }
                else
                {
                    TargetNode.Nodes.Add(newNode);
                }
                return newNode;
            }
        }
        #endregion

        /// <summary>
        /// Only selections in this tree refresh the form's labels; selections in the target tree
        /// are only mirrored.
        /// </summary>
        private CheckBoxTreeView source;
        private TreeView target;
        private BulkCopyForm bulkCopyForm;
        /// <summary>
        /// Read only by the expand and collapse handlers, so selection mirroring keeps working
        /// while this is set.
        /// </summary>
        private bool disableEvents;
        /// <summary>
        /// Set while one expand or collapse is being mirrored, so the opponent's own AfterExpand or
        /// AfterCollapse, raised by Expand or Collapse, returns at once instead of bouncing back.
        /// </summary>
        private bool processingEvent;
        /// <summary>
        /// Plays the same role for selection: it blocks the AfterSelect raised when the opponent's
        /// SelectedNode is set.
        /// </summary>
        private bool ignoreSelectEvent;
        /// <summary>
        /// One factory is shared by all instances for the WKT, code and EPSG conversions in
        /// GetCoordinateSystem.
        /// </summary>
        private static MgCoordinateSystemFactory coordinateSystemFactory = new MgCoordinateSystemFactory();

        public SyncTree(CheckBoxTreeView source, TreeView target, BulkCopyForm bulkCopyForm)
        {
            this.source = source;
            this.target = target;
            this.bulkCopyForm = bulkCopyForm;
            InitializeComboBox();
        }

        /// <summary>
        /// Both trees get the same handlers, which tell the trees apart through sender; calling
        /// this a second time would attach every handler again and run it twice per event.
        /// </summary>
        public void InitializeComboBox()
        {
            source.AfterExpand += new TreeViewEventHandler(OnAfterExpand);
            target.AfterExpand += new TreeViewEventHandler(OnAfterExpand);
            source.AfterCollapse += new TreeViewEventHandler(OnAfterCollapse);
            target.AfterCollapse += new TreeViewEventHandler(OnAfterCollapse);
            source.AfterSelect += new TreeViewEventHandler(OnAfterSelect);
            target.AfterSelect += new TreeViewEventHandler(OnAfterSelect);
            source.MouseWheel += new MouseEventHandler(OnMouseWheel);
            target.MouseWheel += new MouseEventHandler(OnMouseWheel);
        }

        private void OnMouseWheel(object sender, MouseEventArgs e)
        {
        }

        public bool DisableEvents
        {
            get
            {
                return disableEvents;
            }
            set
            {
                disableEvents = value;
            }
        }

        /// <summary>
        /// Looks up the node's type through ExtraInfoManager using its source path, builds three
        /// label strings from it and hands them to the form, then selects the matching node in the
        /// other tree.
        /// </summary>
        private void OnAfterSelect(object sender, TreeViewEventArgs e)
        {
            if (ignoreSelectEvent)
            {
                return;
            }
            // The flag is set before the opponent's selection changes, so the AfterSelect that
            // change raises in the other tree returns immediately.
            ignoreSelectEvent = true;
            TreeView opponent = GetOpponent((TreeView)sender);
            TreeNode opponentNode = GetOpponentNode((TreeView)sender, e.Node);

            if (sender == this.source)
            {
                string path = Utility.GetNodePath((TreeView)sender, e.Node);
                ExtraInfoNode node = ExtraInfoManager.Manager.Find(path);
                string classLayerLabel = "";
                string coordSysLabel = "";
                string filterLabel = "";
                // Schema nodes get the bare Class label, no coordinate system name and the
                // no-filter text.
                switch (node.Type)
                {
                    case NodeType.Schema:
                        {
                            classLayerLabel = LocalizedStrings.GetString("BulkCopyForm.Class");
                            coordSysLabel = LocalizedStrings.GetString("BulkCopyForm.SourceCoordinateSystem");
                            filterLabel = LocalizedStrings.GetString("BulkCopyForm.FilterInfo") + " " + LocalizedStrings.GetString("BulkCopyForm.NoFilter");
                        }
                        break;
                    case NodeType.Class:
                    case NodeType.Property:
                    case NodeType.Geometry:
                        {
                            classLayerLabel = LocalizedStrings.GetString("BulkCopyForm.Class");
                            // A class node names itself; property and geometry nodes name their
                            // parent, which is the class they belong to.
                            if (node.Type == NodeType.Class)
                            {
                                classLayerLabel += (" " + e.Node.Text);
                            }
                            else
                            {
                                classLayerLabel += (" " + e.Node.Parent.Text);
                            }
                            coordSysLabel = LocalizedStrings.GetString("BulkCopyForm.SourceCoordinateSystem");
                            CoordinateSystemOverride coordinateSystemOverride = new CoordinateSystemOverride();
                            // A fresh override object on each selection keeps values from an
                            // earlier selection from carrying over; GetCoordinateSystemName fills
                            // it in from the feature source XML.
                            bulkCopyForm.SourceCoordSystemOverride = new CoordinateSystemOverride();
                            // This reads every schema of the source, not just the selected class,
                            // so several spatial contexts across classes give the multiple-systems
                            // text; the null connection means no FDO fallback, so an empty result
                            // is possible.
                            string coordSysName = SyncTree.GetCoordinateSystemName(bulkCopyForm.SourceConnection, bulkCopyForm.SourceSchemas, bulkCopyForm.SourceCoordSystemOverride, null);
                            // An empty name means it could not be resolved, and the label is shown
                            // without one.
                            if (coordSysName != "")
                            {
                                coordSysLabel += (" " + coordSysName);
                            }
                            filterLabel = LocalizedStrings.GetString("BulkCopyForm.FilterInfo") + " " + LocalizedStrings.GetString("BulkCopyForm.NoFilter");
                        }
                        break;
                    case NodeType.LayerHolder:
                    case NodeType.Layer:
                    case NodeType.LayerProperty:
                    case NodeType.Join:
                    case NodeType.Calculated:
                    case NodeType.Survey:
                    case NodeType.SurveyPointClass:
                    case NodeType.LayerGeometryProperty:
                        {
                            classLayerLabel = LocalizedStrings.GetString("BulkCopyForm.Layer");
                            // Picks which node's text names the layer, according to where this
                            // node type sits in the tree.
                            switch (node.Type)
                            {
                                case NodeType.LayerHolder:
                                case NodeType.Survey:
                                    // For these types the name comes from the first child; with no
                                    // children the label stays a bare "Layer".
                                    if (e.Node.FirstNode != null)
                                    {
                                        classLayerLabel += (" " + e.Node.FirstNode.Text);
                                    }
                                    break;
                                case NodeType.Layer:
                                case NodeType.SurveyPointClass:
                                    classLayerLabel += (" " + e.Node.Text);
                                    break;
                                case NodeType.Join:
                                case NodeType.Calculated:
                                    classLayerLabel += (" " + e.Node.Parent.Text);
                                    break;
                                case NodeType.LayerProperty:
                                case NodeType.LayerGeometryProperty:
                                    // A null great-grandparent means the node sits two levels
                                    // below a root, so its parent is the layer; deeper nodes, such
                                    // as root\a\b\node, take their grandparent a instead.
                                    if (e.Node.Parent.Parent.Parent == null)
                                    {
                                        classLayerLabel += (" " + e.Node.Parent.Text);
                                    }
                                    else
                                    {
                                        classLayerLabel += (" " + e.Node.Parent.Parent.Text);
                                    }
                                    break;
                            }
                            coordSysLabel = LocalizedStrings.GetString("BulkCopyForm.SourceCoordinateSystem");
                            bulkCopyForm.SourceCoordSystemOverride = new CoordinateSystemOverride();
                            // The coordinate system and filter come from the form's current layer,
                            // not from the selected node.
                            string coordSysName = GetCoordinateSystemName(bulkCopyForm.CurrentLayer, bulkCopyForm.SourceCoordSystemOverride);
                            if (coordSysName != "")
                            {
                                coordSysLabel += (" " + coordSysName);
                            }
                            filterLabel = LocalizedStrings.GetString("BulkCopyForm.FilterInfo");
                            string filterText = GetFilterText(bulkCopyForm.CurrentLayer);
                            if (filterText != "")
                            {
                                filterLabel += (" " + filterText);
                            }
                        }
                        break;
                }
                this.bulkCopyForm.SetClassLayerLabel(classLayerLabel);
                this.bulkCopyForm.SetSourceCoordSys(coordSysLabel);
                this.bulkCopyForm.SetFilterInfo(filterLabel);
            }

            // If the path has no match in the other tree, that tree's selection is left as it is.
            if (opponent != null && opponentNode != null)
            {
                opponent.SelectedNode = opponentNode;
            }

            ignoreSelectEvent = false;
        }

        #region Tree Synchronize Function
        // Helper function for OnAfterCollapse
        private void CollapseItems(TreeNode node)
        {
            foreach (TreeNode item in node.Nodes)
            {
                item.Collapse();
                CollapseItems(item);
            }
        }

        private void OnAfterCollapse(object sender, TreeViewEventArgs e)
        {
            if (disableEvents || processingEvent)
            {
                return;
            }
            // Guards against the opponent's AfterCollapse, and the collapses raised in
            // CollapseItems, re-entering this handler.
            processingEvent = true;
            TreeNode opponentNode = GetOpponentNode((TreeView)sender, e.Node);
            if (opponentNode != null)
            {
                // Both trees have their descendants collapsed, which keeps the expansion state
                // below the node the same in each tree.
                opponentNode.Collapse();
                CollapseItems(opponentNode);                
                CollapseItems(e.Node);
            }
            processingEvent = false;
        }

        private void OnAfterExpand(object sender, TreeViewEventArgs e)
        {
            if (disableEvents || processingEvent)
            {
                return;
            }
            processingEvent = true;
            TreeNode opponentNode = GetOpponentNode((TreeView)sender, e.Node);
            if (opponentNode != null)
            {
                // Only the matching node is expanded; its descendants keep whatever state they
                // had.
                opponentNode.Expand();
            }
            processingEvent = false;
        }

        /// <summary>
        /// Builds the node's index path in its own tree, then finds the node at the matching path
        /// in the other tree.
        /// </summary>
        private TreeNode GetOpponentNode(TreeView sender, TreeNode node)
        {
            TreeView opponent = GetOpponent(sender);
            string path = Utility.GetNodePath(sender, node);
            // For layer and survey sources the two trees differ in shape, so the path goes through
            // the form's mapping in the right direction; for other sources both trees share one
            // shape and the path is used unchanged.
            if (BulkCopyForm.sourceType == BulkCopyForm.SelectedSource.Layer || BulkCopyForm.sourceType == BulkCopyForm.SelectedSource.Survey)
            {
                if (sender == target)
                {
                    path = BulkCopyForm.pathMapping.TargetToSrcPathMapping[path];
                }
                else
                {
                    path = BulkCopyForm.pathMapping.SrcToTargetPathMapping[path];
                }
            }
            TreeNode opponentNode = Utility.FindNode(opponent, path);
            // As a side effect the node also becomes the selection in its own tree, which can
            // raise that tree's AfterSelect and so mirror the selection too.
            sender.SelectedNode = node;
            return opponentNode;
        }

        private TreeView GetOpponent(TreeView sender)
        {
            TreeView opponent;
            // Any tree other than source is treated as target, so the source tree is its opponent.
            if (sender == source)
            {
                opponent = target;
            }
            else
            {
                opponent = source;
            }
            return opponent;
        }
        #endregion

        #region Coordinate System and Filter Functions

        /// <summary>
        /// Determine whether the input coordinate system name is valid.
        /// </summary>
        /// <param name="coordinateSystemWkt"></param>
        /// <param name="readerCoordinateSystem"></param>
        /// <returns></returns>
        private static string GetCoordinateSystem(string coordinateSystemWkt, string readerCoordinateSystem)
        {
            // With WKT present, it tries the WKT-to-code conversion and then tests whether the
            // string itself is a known code; otherwise it parses the reader value as an EPSG
            // integer and converts that to WKT and then to a code. An empty result means nothing
            // resolved.
            string coordSysName = "";
            try
            {
                if (!String.IsNullOrEmpty(coordinateSystemWkt))
                {
                    coordSysName = coordinateSystemFactory.ConvertWktToCoordinateSystemCode(coordinateSystemWkt);
                    // More likely the coordinate system name is a user-defined string.
                    // ex: NAD83(HARN) / Utah North (ftUS)
                    // Adding a try-catch check because sometimes a incorrect wkt string might cause
                    // an exception while converting to coordinate system name. 
                    if (String.IsNullOrEmpty(coordSysName))
                    {
                        // Check if MapGuide supports the coordinate system wkt.
                        string convertedWKT = coordinateSystemFactory.ConvertCoordinateSystemCodeToWkt(coordinateSystemWkt);
                        // A non-empty WKT back means the factory accepted the input as a
                        // coordinate system code, so that raw string becomes the name.
                        if (!String.IsNullOrEmpty(convertedWKT))
                        {
                            coordSysName = coordinateSystemWkt;
                        }
                        else
                        {
                            coordSysName = "";
                        }
                    }
                }
                else
                {
                    // The coordinate system is just the EPSG code
                    int epsgCode;
                    // Only a purely numeric string is converted; any other text leaves the name
                    // empty.
                    bool canConvert = int.TryParse(readerCoordinateSystem, out epsgCode);
                    if (canConvert)
                    {
                        coordinateSystemWkt = coordinateSystemFactory.ConvertEpsgCodeToWkt(epsgCode);
                        coordSysName = coordinateSystemFactory.ConvertWktToCoordinateSystemCode(coordinateSystemWkt);
                    }
                }
            }
            catch (Exception)
            {
                // Any conversion failure gives an empty name, which the callers treat as
                // unresolved and leave out of the label.
                coordSysName = "";
            }
            return coordSysName;
        }

        /// <summary>
        /// Determine the current layer's coordinate system name.
        /// </summary>
        /// <param name="layer"></param>
        /// <returns></returns>
        private string GetCoordinateSystemName(MgLayerBase layer, CoordinateSystemOverride coordinateSystemOverride)
        {
            string geometryText = layer.GetFeatureGeometryName();
            string scText = "";
            string sourceCS = "";
            MgClassDefinition mgClass = layer.GetClassDefinition();
            MgPropertyDefinitionCollection props = mgClass.GetProperties();
            foreach (MgPropertyDefinition prop in props)
            {
                if (geometryText == prop.Name)
                {
                    MgGeometricPropertyDefinition geomProp = prop as MgGeometricPropertyDefinition;
                    // A property that carries the geometry name but is not geometric leaves scText
                    // empty.
                    if (geomProp == null)
                        break;
                    scText = geomProp.GetSpatialContextAssociation();
                    break;
                }
            }
            MgResourceService mapManager = AcMapServiceFactory.GetService(MgServiceType.ResourceService) as MgResourceService;
            MgResourceIdentifier featureIdentifier = new MgResourceIdentifier(layer.GetFeatureSourceId());
            string featureXml = mapManager.GetResourceContent(featureIdentifier).ToString();
            XmlDocument xDoc = new XmlDocument();
            // With no resolver, external references in the resource XML are not fetched while it
            // is parsed.
            xDoc.XmlResolver = null;
            xDoc.LoadXml(featureXml);
            XmlNodeList nodeList = xDoc.GetElementsByTagName("SupplementalSpatialContextInfo");
            // With several SupplementalSpatialContextInfo elements, later values overwrite earlier
            // ones, so only the last CoordinateSystem and the last Name are kept.
            foreach (XmlNode node in nodeList)
            {
                foreach (XmlNode childNode in node.ChildNodes)
                {
                    if (childNode.Name == "CoordinateSystem")
                    {
                        coordinateSystemOverride.CoordinateSystem = childNode.InnerText;
                    }
                    if (childNode.Name == "Name")
                    {
                        coordinateSystemOverride.Name = childNode.InnerText;
                    }
                }
            }
            MgFeatureService featureManager = AcMapServiceFactory.GetService(MgServiceType.FeatureService) as MgFeatureService;
            // Passing false asks for every spatial context of the feature source, not only the
            // active one.
            MgSpatialContextReader spatialReader = featureManager.GetSpatialContexts(featureIdentifier, false);
            while (spatialReader.ReadNext())
            {
                string name = spatialReader.GetName();
                if (name == scText)
                {
                    // The override applies only when its Name equals the context the geometry
                    // uses; otherwise the reader's own WKT or code is converted.
                    if (name == coordinateSystemOverride.Name)
                    {
                        sourceCS = coordinateSystemOverride.CoordinateSystem;
                        break;
                    }
                    sourceCS = GetCoordinateSystem(spatialReader.CoordinateSystemWkt, spatialReader.CoordinateSystem);
                    break;
                }
            }
            // Closed after the loop whether it ended by break or by running out of contexts.
            spatialReader.Close();
            return sourceCS;
        }

        public static string GetCoordinateSystemName(string featureSource, FeatureSchemaCollection schemas, CoordinateSystemOverride coordinateSystemOverride, IConnection connection)
        {
            string sourceCS = "";
            // A null name returns empty before any service call, leaving the override object
            // untouched.
            if (featureSource == null)
                return sourceCS;
            MgResourceService mapManager = AcMapServiceFactory.GetService(MgServiceType.ResourceService) as MgResourceService;
            MgResourceIdentifier featureIdentifier = new MgResourceIdentifier("Library://" + featureSource + ".FeatureSource");
            string featureXml = mapManager.GetResourceContent(featureIdentifier).ToString();
            XmlDocument xDoc = new XmlDocument();
            xDoc.XmlResolver = null;
            xDoc.LoadXml(featureXml);
            XmlNodeList nodeList = xDoc.GetElementsByTagName("SupplementalSpatialContextInfo");
            foreach (XmlNode node in nodeList)
            {
                foreach (XmlNode childNode in node.ChildNodes)
                {
                    if (childNode.Name == "CoordinateSystem")
                    {
                        coordinateSystemOverride.CoordinateSystem = childNode.InnerText;
                    }
                    if (childNode.Name == "Name")
                    {
                        coordinateSystemOverride.Name = childNode.InnerText;
                    }
                }
            }
            MgFeatureService featureManager = AcMapServiceFactory.GetService(MgServiceType.FeatureService) as MgFeatureService;
            // A set, so classes that share a context count once: three classes all on the same
            // context give a Count of 1.
            HashSet<string> spatialContexts = new HashSet<string>();
            foreach (FeatureSchema schema in schemas)
            {
                ClassCollection classCollection = schema.Classes;
                foreach (ClassDefinition classDef in classCollection)
                {
                    // Only feature classes carry a geometry property; other class types add no
                    // context.
                    if (classDef.ClassType == ClassType.ClassType_FeatureClass)
                    {
                        FeatureClass fClass = classDef as FeatureClass;
                        GeometricPropertyDefinition geometryProperty = fClass.GeometryProperty;
                        if(geometryProperty == null){
                            // A feature class with no geometry adds nothing, and the loop goes
                            // on to the next class.
                            continue;
                        }
                        spatialContexts.Add(geometryProperty.SpatialContextAssociation);
                        continue;
                    }
                }
            }

            if (spatialContexts.Count > 1)
            {
                sourceCS = LocalizedStrings.GetString("BulkCopyForm.MultipleCoordinateSystems");
            }
            else if (spatialContexts.Count == 1)
            {
                MgSpatialContextReader spatialReader = featureManager.GetSpatialContexts(featureIdentifier, false);
                // The set holds exactly one entry here, so a single MoveNext reads it.
                HashSet<string>.Enumerator enumerator = spatialContexts.GetEnumerator();
                if (enumerator.MoveNext())
                {
                    string context = enumerator.Current;
                    while (spatialReader.ReadNext())
                    {
                        string name = spatialReader.GetName();
                        if (name == context)
                        {
                            if (name == coordinateSystemOverride.Name)
                            {
                                sourceCS = coordinateSystemOverride.CoordinateSystem;
                                break;
                            }
                            sourceCS = GetCoordinateSystem(spatialReader.CoordinateSystemWkt, spatialReader.CoordinateSystem);
                            break;
                        }
                    }
                }
                spatialReader.Close();
            }
            else if (connection != null)
            {
                // With no contexts found in the schemas, it asks the FDO connection directly and
                // uses the first spatial context it reports.
                IGetSpatialContexts contextCommand = (IGetSpatialContexts)connection.CreateCommand(CommandType.CommandType_GetSpatialContexts);
                ISpatialContextReader readerContext = contextCommand.Execute();
                if (readerContext.ReadNext())
                {
                    sourceCS = GetCoordinateSystem(readerContext.GetCoordinateSystemWkt(), readerContext.GetCoordinateSystem());
                    // A second context from the provider makes the name ambiguous, so the
                    // multiple-systems text replaces the first result.
                    if (readerContext.ReadNext())
                    {
                        sourceCS = LocalizedStrings.GetString("BulkCopyForm.MultipleCoordinateSystems");
                    }
                }
                readerContext.Dispose();
            }
            return sourceCS;
        }

        /// <summary>
        /// Reads the layer definition XML, takes the Filter text under VectorLayerDefinition and
        /// sorts it into four kinds by keyword. Matching is a plain substring search on the
        /// upper-cased text, so an operator word anywhere, even inside a property name or a quoted
        /// value, counts. For example, "NAME LIKE 'A%'" matches only LIKE and gives the
        /// property-filter text.
        /// </summary>
        private string GetFilterText(MgLayerBase layer)
        {
            // Kept when there is no Filter element or its text is empty.
            string filterInfo = LocalizedStrings.GetString("BulkCopyForm.NoFilter");
            MgResourceService resourceService = AcMapServiceFactory.GetService(MgServiceType.ResourceService) as MgResourceService;
            MgResourceIdentifier featureIdentifier = new MgResourceIdentifier(layer.GetFeatureSourceId());
            string featureXml = resourceService.GetResourceContent(featureIdentifier).ToString();
            MgResourceIdentifier layerIdentifier = layer.GetLayerDefinition();
            string layerXml = resourceService.GetResourceContent(layerIdentifier).ToString();
            XmlDocument xDoc = new XmlDocument();
            xDoc.XmlResolver = null;
            xDoc.LoadXml(layerXml);
            XmlNodeList nodeList = xDoc.GetElementsByTagName("VectorLayerDefinition");
            string filter = "";
            foreach (XmlNode node in nodeList)
            {
                foreach (XmlNode childNode in node.ChildNodes)
                {
                    if (childNode.Name == "Filter")
                    {
                        filter = childNode.InnerText;
                        // This break ends only the inner loop, so a Filter in a later
                        // VectorLayerDefinition element would overwrite this one.
                        break;
                    }
                }
            }
            if (filter != "")
            {
                string[] spatialOperators = new string[] {
                    "CONTAINS",
                    "CROSSES",
                    "DISJOINT",
                    "EQUALS",
                    "INSIDE",
                    "INTERSECTS",
                    "OVERLAPS",
                    "TOUCHES",
                    "WITHIN",
                    "COVEREDBY",
                    "ENVELOPEINTERSECTS" };
                string newText = filter.ToUpper();
                bool spatialTest = false;
                foreach (string item in spatialOperators)
                {
                    bool containsOp = newText.Contains(item);
                    if (containsOp)
                    {
                        spatialTest = true;
                        break;
                    }
                }

                bool propertyTest = false;
                string[] comparisonOperators = new string[]
                {
                    "=", // Equality
                    "<>", // Inequality
                    ">", // Greater than
                    ">=", // Greater than or equal
                    "<", // Less than
                    "<=", // Less than or equal
                    "LIKE" // SQL LIKE operator
                };
                // One hit is enough, so the order of the operators does not change the result; ">"
                // already matches any text that contains ">=".
                foreach (string item in comparisonOperators)
                {
                    bool containsOp = newText.Contains(item);
                    if (containsOp)
                    {
                        propertyTest = true;
                        break;
                    }
                }

                // Spatial and property hits together give the combined text, one alone gives its
                // own text, and neither gives the no-filter text.
                if (spatialTest && propertyTest)
                    filterInfo = LocalizedStrings.GetString("BulkCopyForm.SpatialPropertyFilter");
                else if (spatialTest && !propertyTest)
                    filterInfo = LocalizedStrings.GetString("BulkCopyForm.SpatialFilter");
                else if (!spatialTest && propertyTest)
                    filterInfo = LocalizedStrings.GetString("BulkCopyForm.PropertyFilter");
                else
                    filterInfo = LocalizedStrings.GetString("BulkCopyForm.NoFilter");
            }
            return filterInfo;
        }

        #endregion
    }
}
