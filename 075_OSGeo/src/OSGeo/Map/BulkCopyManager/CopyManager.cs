/*
 * Converts between a checkbox tree of source schemas, classes and properties and the mapping
 * schemas of a bulk copy job, in both directions, and builds that tree from an FDO connection or a
 * map layer. Tree building clears and refills the shared ExtraInfoManager, which keys node data by
 * tree path, so a tree must exist before GetBulkCopyFromTree or ApplyBulkCopyToTree reads it. For
 * layer and survey sources, join properties sit one level deeper in the source tree, and a
 * PathMapping built alongside maps each one to a class-level target path. Separate helpers list
 * and activate long transactions.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Commands.SpatialContext;
using OSGeo.FDO.Commands.Schema;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Connections.Capabilities;
using OSGeo.FDO.Expression;
using OSGeo.FDO.Filter;
using OSGeo.FDO.Geometry;
using OSGeo.FDO.Schema;
using OSGeo.FDO.Xml;
using OSGeo.MapGuide;
using Autodesk.Fdo.Fdo.Utilities.BulkCopy;
using OSGeo.FDO.Commands.LongTransaction;
using ExceptionHandler = Autodesk.Gis.Map.Core.ExceptionHandler;

namespace OSGeo.Map.BulkCopyManager
{
    /// <summary>
    /// Holds no state of its own apart from the static gwsIdProperties list; it otherwise works on
    /// the shared ExtraInfoManager and reads the static sourceType and pathMapping of BulkCopyForm.
    /// </summary>
    class CopyManager
    {
        #region Extension Classes
        /// <summary>
        /// One property that a join contributes to a layer class, flagged as geometry so the tree
        /// can give it a geometry node type instead of a plain layer property type.
        /// </summary>
        public class JoinProperty
        {
            private string name;
            private bool isGeometry;

            public JoinProperty(string name, bool isGeometry)
            {
                this.name = name;
                this.isGeometry = isGeometry;
            }
            public string Name
            {
                get { return this.name; }
                set { this.name = value; }
            }

            public bool IsGeometry
            {
                get { return this.isGeometry; }
                set { this.isGeometry = value; }
            }
        }

        /// <summary>
        /// Groups the layer properties whose names start with one join's name plus its delimiters;
        /// built by RetrieveExtension and turned into tree nodes by the join overload of AddNode.
        /// </summary>
        public class Join
        {
            private string name;
            private List<JoinProperty> properties;

            public Join()
            {
                this.properties = new List<JoinProperty>();
            }
            public string Name
            {
                get { return this.name; }
                set { this.name = value; }
            }

            public List<JoinProperty> Properties
            {
                get { return this.properties; }
                set { this.properties = value; }
            }
        }
        /// <summary>
        /// Result of RetrieveExtension for one class: the names of its calculated properties and
        /// the joins found among its properties. The constructor sets both lists to empty lists.
        /// </summary>
        public class Ext
        {

            public Ext()
            {
                this.CalculatedProp = new List<string>();
                this.Joins = new List<Join>();
            }
            public List<string> calculatedProp;

            public List<string> CalculatedProp
            {
                get { return this.calculatedProp; }
                set { this.calculatedProp = value; }
            }

            public List<Join> joins;

            public List<Join> Joins
            {
                get { return this.joins; }
                set { this.joins = value; }
            }
        }
        #endregion

        #region Apply Tree To BulkCopy
        /// <summary>
        /// Builds a mapping schema from the ExtraInfoNode registered at the node's path. The target
        /// name is copied only when non-empty, otherwise TargetSchemaName is left unset. The result
        /// of Find is dereferenced without a check, so the node must have been registered during
        /// tree generation.
        /// </summary>
        private static MappingSchema GetMappingSchema(CheckBoxTreeNode node, CheckBoxTreeView source)
        {
            string strPath = SyncTree.Utility.GetNodePath(source, node);
            ExtraInfoNode extraData = ExtraInfoManager.Manager.Find(strPath);

            MappingSchema extraMappingSchema = new MappingSchema();
            extraMappingSchema.SourceSchemaName = extraData.SourceName;
            if ((extraData.TargetName != null) && (extraData.TargetName != ""))
            {
                extraMappingSchema.TargetSchemaName = extraData.TargetName;
            }
            return extraMappingSchema;
        }

        /// <summary>
        /// Same as GetMappingSchema at class level: the source class name comes from the node data,
        /// and the target class name is set only if a non-empty one was entered.
        /// </summary>
        private static MappingClass GetMappingClass(CheckBoxTreeNode node, CheckBoxTreeView source)
        {
            string strPath = SyncTree.Utility.GetNodePath(source, node);
            ExtraInfoNode extraData = ExtraInfoManager.Manager.Find(strPath);

            MappingClass extraMappingClass = new MappingClass();
            extraMappingClass.SourceClassName = extraData.SourceName;
            if ((extraData.TargetName != null) && (extraData.TargetName != ""))
            {
                extraMappingClass.TargetClassName = extraData.TargetName;
            }
            return extraMappingClass;
        }

        /// <summary>
        /// Returns null for join nodes so the caller descends into the join's own children instead.
        /// Otherwise the target name defaults to the source name and is replaced by a non-empty
        /// TargetName; for example, source Area with an empty TargetName maps Area to Area, while
        /// TargetName Size maps Area to Size.
        /// </summary>
        private static MappingProperty GetMappingProperty(CheckBoxTreeNode node, CheckBoxTreeView source)
        {
            string strPath = SyncTree.Utility.GetNodePath(source, node);
            ExtraInfoNode extraData = ExtraInfoManager.Manager.Find(strPath);

            if (extraData.Type != NodeType.Join)
            {
                MappingProperty extraMappingProperty = new MappingProperty();
                if ((extraData.SourceName != null) && (extraData.SourceName != ""))
                {
                    extraMappingProperty.SourcePropertyName = extraData.SourceName;
                    extraMappingProperty.TargetPropertyName = extraData.SourceName;
                }
                if (!string.IsNullOrEmpty(extraData.TargetName))
                {
                    extraMappingProperty.TargetPropertyName = extraData.TargetName;
                }
                return extraMappingProperty;
            }

            return null;
        }

        // Fills the given BulkCopy instance from the source and target trees.
        public static BulkCopy GetBulkCopyFromTree(BulkCopy bulkCopy, CheckBoxTreeView source, System.Windows.Forms.TreeView target, MgLayerBase layer, bool bIncludeGwsIdProperties)
        {
            // Delegates with avoidDestEqSrc false, so a mapping whose target names equal its
            // source names is accepted.
            return GetBulkCopyFromTree(bulkCopy, source, target, layer, bIncludeGwsIdProperties, false);
        }

        // Fills the given BulkCopy instance from the source and target trees.
        public static BulkCopy GetBulkCopyFromTree(BulkCopy bulkCopy, CheckBoxTreeView source, System.Windows.Forms.TreeView target, MgLayerBase layer, bool bIncludeGwsIdProperties, bool avoidDestEqSrc)
        {
            // Existing mapping schemas are cleared first, so the current tree fully replaces any
            // mapping that bulkCopy held before.
            CopyManager.ResetBulkCopyInfo(bulkCopy);
            MappingSchemaCollection bulkCopyMappingSchemas = bulkCopy.MappingSchemas;

            // Any node whose state is not Unchecked is included, so a partly checked schema or
            // class still contributes its checked children.
            foreach (CheckBoxTreeNode sourceSchemaNode in source.Nodes)
            {
                if (sourceSchemaNode.State == CheckBoxTreeNode.CheckState.Unchecked)
                    continue;

                // Each included schema gets its own new MappingSchema; its class collection is
                // filled below, and it is added to bulkCopy only after all its classes are
                // processed.
                MappingSchema extraMappingSchema = GetMappingSchema(sourceSchemaNode, source);
                MappingClassCollection bulkCopyMappingClasses = extraMappingSchema.MappingClasses;

                foreach (CheckBoxTreeNode sourceClassNode in sourceSchemaNode.Nodes)
                {
                    if (sourceClassNode.State == CheckBoxTreeNode.CheckState.Unchecked)
                        continue;
                    
                    MappingClass extraMappingClass = GetMappingClass(sourceClassNode, source);
                    MappingPropertyCollection bulkCopyMappingProperties = extraMappingClass.MappingProperties;

                    foreach (CheckBoxTreeNode sourcePropertyNode in sourceClassNode.Nodes)
                    {
                        if (sourcePropertyNode.State == CheckBoxTreeNode.CheckState.Unchecked)
                            continue;
                        // A plain property is added directly; a null result means the node is a
                        // join.
                        MappingProperty extraMappingProperty = GetMappingProperty(sourcePropertyNode, source);
                        if (extraMappingProperty != null)
                        {
                            bulkCopyMappingProperties.Add(extraMappingProperty);
                        }
                        else
                        {
                            // For a join node, each checked child becomes its own mapping
                            // property, so the join is flattened into the class. A child that is
                            // itself a join node would also return null and is skipped.
                            foreach (System.Windows.Forms.TreeNode node in sourcePropertyNode.Nodes)
                            {
                                if ((node as CheckBoxTreeNode).State != CheckBoxTreeNode.CheckState.Unchecked)
                                {
                                    MappingProperty extraSubMappingProperty = GetMappingProperty(node as CheckBoxTreeNode, source);
                                    if (extraSubMappingProperty != null)
                                    {
                                        bulkCopyMappingProperties.Add(extraSubMappingProperty);
                                    }
                                }
                            }
                        }
                    }

                    // The GwsId properties collected by the most recent layer tree generation are
                    // appended to every included class. Each is renamed by replacing GwsId with
                    // BulkCopy_id; for example, ParentGwsId becomes ParentBulkCopy_id. Because the
                    // list is static, it reflects whichever tree was generated last.
                    if (bIncludeGwsIdProperties)
                    {
                        foreach (string gwsId in gwsIdProperties)
                        {
                            MappingProperty extraMappingProperty = new MappingProperty();

                            extraMappingProperty.SourcePropertyName = gwsId;
                            extraMappingProperty.TargetPropertyName = gwsId.Replace("GwsId", "BulkCopy_id");
                            bulkCopyMappingProperties.Add(extraMappingProperty);
                        }
                    }

                    // When avoidDestEqSrc is set, a class whose schema and class names both equal
                    // their targets logs a message and ends the whole call with null.
                    // string.Compare treats two nulls as equal but a null against a name as
                    // different, so an unset target never triggers this. Schemas already added
                    // stay in bulkCopy.
                    if (avoidDestEqSrc && string.Compare(extraMappingSchema.SourceSchemaName, extraMappingSchema.TargetSchemaName) == 0
                                       && string.Compare(extraMappingClass.SourceClassName, extraMappingClass.TargetClassName) == 0)
                    {
                        ExceptionHandler.Handler.LogMessage(LocalizedStrings.GetString("BulkCopyForm.TargetAndSourceSame"));
                        return null;
                    }    
                    bulkCopyMappingClasses.Add(extraMappingClass);
                }

                // The schema is added even when none of its classes were included, as long as the
                // schema node itself is not unchecked.
                bulkCopyMappingSchemas.Add(extraMappingSchema);
            }
            return bulkCopy;
        }

        /// <summary>
        /// Combines the four switches into one flag set, starting from no flags. For example, true,
        /// false, true, false gives IgnoreInsertErrors together with IgnoreCoordinateSystem.
        /// </summary>
        public static BulkCopyOptions SetOptions(bool IgnoreInsert, bool IgnoreUnmatch, bool IgnoreCoordinate, bool UseDefaultTessellationTolerance)
        {
            BulkCopyOptions options = 0;
            if (IgnoreInsert)
            {
                options |= BulkCopyOptions.IgnoreInsertErrors;
            }
            if (IgnoreUnmatch)
            {
                options |= BulkCopyOptions.IgnoreUnmatchedData;
            }
            if (IgnoreCoordinate)
            {
                options |= BulkCopyOptions.IgnoreCoordinateSystem;
            }
            if (UseDefaultTessellationTolerance)
            {
                options |= BulkCopyOptions.UseDefaultTessellationTolerance;
            }
            return options;
        }

        /// <summary>
        /// Reports the insert-error, unmatched-data and coordinate-system flags as three keys, each
        /// mapped to whether its flag is set in options.
        /// </summary>
        public static Dictionary<string, bool> GetOptions(BulkCopyOptions options)
        {
            Dictionary<string, bool> optionsIntoDic = new Dictionary<string, bool>();
            if ((options & BulkCopyOptions.IgnoreInsertErrors) != 0)
            {
                optionsIntoDic.Add("ignore_insert_errors", true);
            }
            else
            {
                optionsIntoDic.Add("ignore_insert_errors", false);
            }

            if ((options & BulkCopyOptions.IgnoreUnmatchedData) != 0)
            {
                optionsIntoDic.Add("ignore_unmatched_data", true);
            }
            else
            {
                optionsIntoDic.Add("ignore_unmatched_data", false);
            }

            if ((options & BulkCopyOptions.IgnoreCoordinateSystem) != 0)
            {
                optionsIntoDic.Add("ignore_coordinate_system", true);
            }
            else
            {
                optionsIntoDic.Add("ignore_coordinate_system", false);
            }

            return optionsIntoDic;
        }

        #endregion
        #region Apply Source To Tree
        /// <summary>
        /// Rebuilds the source tree from every schema, class and property the connection describes.
        /// The GwsId list is emptied even when connection is null; in that case the tree and
        /// ExtraInfoManager are left as they were. No properties are hidden on this path, so the
        /// GwsId list stays empty for connection sources.
        /// </summary>
        public static void GenerateSourceTreeView(OSGeo.FDO.Connections.IConnection connection, CheckBoxTreeView source, System.Windows.Forms.TreeView target)
        {
            gwsIdProperties = new List<string>();

            if (connection != null)
            {
                IDescribeSchema describeschemaCmd = (IDescribeSchema)connection.CreateCommand(CommandType.CommandType_DescribeSchema);
                FeatureSchemaCollection featureSchemaCollection = describeschemaCmd.Execute();

                // The tree and ExtraInfoManager are cleared together because node data is keyed by
                // path, and the new nodes reuse the same paths as the old ones.
                source.Nodes.Clear();
                ExtraInfoManager.Manager.Clear();

                foreach (FeatureSchema featureSchema in featureSchemaCollection)
                {
                    CheckBoxTreeNode schemaNode = AddNode(featureSchema, source);

                    foreach (ClassDefinition featureClass in featureSchema.Classes)
                    {
                        CheckBoxTreeNode classNode = AddNode(featureClass, schemaNode, source);

                        foreach (PropertyDefinition property in featureClass.Properties)
                        {
                            CheckBoxTreeNode propertyNode = AddNode(property, classNode, source);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Fills the layer class node with its properties and joins, then records how source paths
        /// map to the flattened target paths. Join members are left out here and appear under their
        /// join node instead. Properties whose names contain GwsId are not shown; their names are
        /// kept in gwsIdProperties.
        /// </summary>
        private static void GenerateSourceTreeView(CheckBoxTreeView source, System.Windows.Forms.TreeView target, Extension extension, PathMapping pathMapping, CheckBoxTreeNode schemaNode, MgClassDefinition classDef, CheckBoxTreeNode classNode)
        {
            MgPropertyDefinitionCollection properties = classDef.GetProperties();
            Ext ext = RetrieveExtension(properties, extension);

            gwsIdProperties = new List<string>();

            for (int i = 0; i < properties.GetCount(); i++)
            {
                MgPropertyDefinition property = properties.GetItem(i);

                // A property counts as a join member if its name matches any property of any join
                // found by RetrieveExtension.
                bool isJoin = false;
                foreach (Join join in ext.Joins)
                {
                    foreach (JoinProperty joinProperty in join.Properties)
                    {
                        if (joinProperty.Name == property.Name)
                        {
                            isJoin = true;
                            break;
                        }
                    }
                }

                if (!isJoin)
                {
                    // This is a substring test, so a property containing GwsId anywhere in its
                    // name is hidden.
                    if (!property.Name.Contains("GwsId"))
                    {
                        CheckBoxTreeNode propertyNode = AddNode(property, classNode, source, extension, ext);
                    }
                    else
                    {
                        gwsIdProperties.Add(property.Name);
                    }

                }
            }
            // Join nodes are appended after all plain property nodes, so their indexes under
            // classNode follow those of the properties.
            CheckBoxTreeNode joinNode = AddNode(ext.Joins, classNode, source, extension, ext);
            /*
             * path 
"0" Root
"0\\0" Schema
"0\\0\\0" Class
"0\\0\\0\\0" Property
"0\\0\\0\\1" Join
"0\\0\\0\\1\\0" Join-Property

target
"0" Root
"0\\0" Schema
"0\\0\\0" Class
"0\\0\\0\\0" Property
"0\\0\\0\\1" Property
"0\\0\\0\\2" Property
             */

            pathMapping.SrcToTargetPathMapping.Add("0", "0");
            // The root path maps to itself in both directions.
            pathMapping.TargetToSrcPathMapping.Add("0", "0");

            // Both callers add exactly one class node to a new schemaNode, so i is only 0 and
            // tSchema is classNode. k gives each class child and then each of its children the
            // next target index, which turns join properties into siblings. For example,
            // properties A and B then join J with J1 and J2 map 0\0\0 to 0\0\0, 0\0\1 to 0\0\1, J
            // at 0\0\2 to 0\0\2, 0\0\2\0 to 0\0\3 and 0\0\2\1 to 0\0\4.
            for (int i = 0; i < schemaNode.Nodes.Count; i++)
            {
                // k restarts for each schema child because target indexes are counted per class.
                int k = 0;
                string p1 = "0\\" + i.ToString();
                pathMapping.SrcToTargetPathMapping.Add(p1, p1);
                pathMapping.TargetToSrcPathMapping.Add(p1, p1);

                TreeNode tSchema = schemaNode.Nodes[i] as TreeNode;
                for (int j = 0; j < classNode.Nodes.Count; j++)
                {
                    string p = "0\\" + i.ToString() + "\\" + j.ToString();
                    string pnew = "0\\" + i.ToString() + "\\" + k.ToString();
                    pathMapping.SrcToTargetPathMapping.Add(p, pnew);
                    pathMapping.TargetToSrcPathMapping.Add(pnew, p);
                    k++;

                    TreeNode tClass = tSchema.Nodes[j] as TreeNode;
                    for (int l = 0; l < tClass.Nodes.Count; l++)
                    {
                        string pool = "0\\" + i.ToString() + "\\" + j.ToString() + "\\" + l.ToString();
                        pnew = "0\\" + i.ToString() + "\\" + k.ToString();
                        pathMapping.SrcToTargetPathMapping.Add(pool, pnew);
                        pathMapping.TargetToSrcPathMapping.Add(pnew, pool);
                        k++;
                        continue;
                    }
                }
            }
        }

        /// <summary>
        /// Builds a one-layer tree: a layer holder node in place of the schema level, one node for
        /// the layer's class, and that class's properties and joins. A null layer leaves the tree,
        /// ExtraInfoManager and pathMapping untouched.
        /// </summary>
        public static void GenerateSourceTreeView(MgLayerBase layer, CheckBoxTreeView source, System.Windows.Forms.TreeView target, Extension extension, PathMapping pathMapping)
        {
            if (layer != null)
            {
                source.Nodes.Clear();
                ExtraInfoManager.Manager.Clear();

                CheckBoxTreeNode schemaNode = AddNode(layer, source);
                MgClassDefinition classDef = layer.GetClassDefinition();
                CheckBoxTreeNode classNode = AddNode(classDef, schemaNode, source);
                GenerateSourceTreeView(source, target, extension, pathMapping, schemaNode, classDef, classNode);
            }
        }

        /// <summary>
        /// Survey variant: the top node is named from the feature source id and the class node gets
        /// the survey point type. The rest is shared with the layer case.
        /// </summary>
        public static void GenerateSurveySourceTreeView(MgLayerBase layer, CheckBoxTreeView source, System.Windows.Forms.TreeView target, Extension extension, PathMapping pathMapping)
        {
            if (layer != null)
            {
                source.Nodes.Clear();
                ExtraInfoManager.Manager.Clear();

                CheckBoxTreeNode schemaNode = AddSurveyNode(layer, source);
                MgClassDefinition classDef = layer.GetClassDefinition();
                CheckBoxTreeNode classNode = AddSurveyPointNode(classDef, schemaNode, source);
                GenerateSourceTreeView(source, target, extension, pathMapping, schemaNode, classDef, classNode);
            }
        }
        #endregion

        #region Sync
        /// <summary>
        /// Called at the start of GetBulkCopyFromTree so that mapping schemas do not accumulate
        /// across calls.
        /// </summary>
        public static void ResetBulkCopyInfo(BulkCopy bulkCopy)
        {
            bulkCopy.MappingSchemas.Clear();
        }

        /// <summary>
        /// Replays a saved bulk copy onto freshly generated trees. Each mapped property's source
        /// node is checked, and each target node's text is set to the mapped name or to the default
        /// text. Returns false if any name in bulkCopy has no matching source node, but still
        /// applies all the rest.
        /// </summary>
        public static bool ApplyBulkCopyToTree(BulkCopy bulkCopy, CheckBoxTreeView source, System.Windows.Forms.TreeView target)
        {
            bool bAllMatched = true;
            string targetName = null;
            foreach (MappingSchema mappingSchema in bulkCopy.MappingSchemas)
            {
                // Schemas are searched with no parent; each lower level is searched within the
                // node found one level up.
                ExtraInfoNode sourceSchemaNode = ExtraInfoManager.Manager.SearchBySourceName(null, mappingSchema.SourceSchemaName);
                if (sourceSchemaNode != null)
                {
                    foreach (MappingClass mappingClass in mappingSchema.MappingClasses)
                    {
                        ExtraInfoNode sourceClassNode = ExtraInfoManager.Manager.SearchBySourceName(sourceSchemaNode, mappingClass.SourceClassName);
                        if (sourceClassNode != null)
                        {
                            foreach (MappingProperty mappingProperty in mappingClass.MappingProperties)
                            {
                                ExtraInfoNode sourcePropertyNode = ExtraInfoManager.Manager.SearchBySourceName(sourceClassNode, mappingProperty.SourcePropertyName);
                                if (sourcePropertyNode != null)
                                {
                                    CheckBoxTreeNode sourcePropertyCheckNode = (CheckBoxTreeNode)SyncTree.Utility.FindNode(source, sourcePropertyNode.Path);
                                    // This method only ever sets nodes to Checked, so nodes
                                    // already checked and not named in bulkCopy keep their state.
                                    source.SetState(sourcePropertyCheckNode, CheckBoxTreeNode.CheckState.Checked);

                                    targetName = mappingProperty.TargetPropertyName;

                                    string strTargetPath;
                                    // Layer and survey trees differ in depth between source and
                                    // target, so the property's source path is translated through
                                    // the path mapping, which tree generation fills for property
                                    // and join-property paths. Other sources use the same path in
                                    // both trees.
                                    if ((BulkCopyForm.sourceType == BulkCopyForm.SelectedSource.Layer) || (BulkCopyForm.sourceType == BulkCopyForm.SelectedSource.Survey))
                                    {
                                        strTargetPath = BulkCopyForm.pathMapping.SrcToTargetPathMapping[sourcePropertyNode.Path];
                                    }
                                    else
                                    {
                                        strTargetPath = sourcePropertyNode.Path;
                                    }

                                    // A null or empty target name resets the target node to the
                                    // default property text and records that text as the node's
                                    // TargetName.
                                    if ((targetName != null) && (!targetName.Equals("")))
                                    {
                                        System.Windows.Forms.TreeNode targetPropertyNode = SyncTree.Utility.FindNode(target, strTargetPath);
                                        targetPropertyNode.Text = targetName;
                                        sourcePropertyNode.TargetName = targetName;
                                    }
                                    else
                                    {
                                        System.Windows.Forms.TreeNode tn = SyncTree.Utility.FindNode(target, strTargetPath);
                                        tn.Text = SyncTree.Utility.DefaultPropertyText;
                                        sourcePropertyNode.TargetName = SyncTree.Utility.DefaultPropertyText;
                                    }
                                }
                                else
                                {
                                    bAllMatched = false;
                                }
                            }
                            // Class and schema target nodes are looked up at the untranslated
                            // source path, because the path mapping leaves those levels unchanged.
                            targetName = mappingClass.TargetClassName;
                            if ((targetName != null) && (!targetName.Equals("")))
                            {
                                System.Windows.Forms.TreeNode targetClassNode = SyncTree.Utility.FindNode(target, sourceClassNode.Path);
                                targetClassNode.Text = targetName;
                                sourceClassNode.TargetName = targetName;
                            }
                            else
                            {
                                System.Windows.Forms.TreeNode tn = SyncTree.Utility.FindNode(target, sourceClassNode.Path);
                                tn.Text = SyncTree.Utility.DefaultClassText;
                                sourceClassNode.TargetName = SyncTree.Utility.DefaultClassText;
                            }
                        }
                        else
                        {
                            bAllMatched = false;
                        }
                    }
                    targetName = mappingSchema.TargetSchemaName;

                    if ((targetName != null) && (!targetName.Equals("")))
                    {
                        System.Windows.Forms.TreeNode targetSchemaNode = SyncTree.Utility.FindNode(target, sourceSchemaNode.Path);
                        targetSchemaNode.Text = targetName;
                        sourceSchemaNode.TargetName = targetName;
                    }
                    else
                    {
                        System.Windows.Forms.TreeNode tn = SyncTree.Utility.FindNode(target, sourceSchemaNode.Path);
                        tn.Text = SyncTree.Utility.DefaultSchemaText;
                        sourceSchemaNode.TargetName = SyncTree.Utility.DefaultSchemaText;
                    }
                }
                else
                {
                    bAllMatched = false;
                }
            }

            return bAllMatched;
        }

        /// <summary>
        /// Adds an empty, checked property under the node at extraNode.Path in both trees and
        /// registers data for it. Its candidate property definitions come from the class named by
        /// extraNode.TargetName within extraNode.Classes, or are null if no class matches. A node
        /// must exist at that same path in both trees.
        /// </summary>
        public static void AddNewProperty(ExtraInfoNode extraNode, CheckBoxTreeView source, System.Windows.Forms.TreeView target)
        {
            System.Windows.Forms.TreeNode sourceNode = SyncTree.Utility.FindNode(source, extraNode.Path);
            System.Windows.Forms.TreeNode targetNode = SyncTree.Utility.FindNode(target, extraNode.Path);

            CheckBoxTreeNode newSourceNode = new CheckBoxTreeNode("", NodeType.Property);
            sourceNode.Nodes.Add(newSourceNode);

            System.Windows.Forms.TreeNode newTargetNode = new System.Windows.Forms.TreeNode();
            targetNode.Nodes.Add(newTargetNode);
            source.SetState(newSourceNode, CheckBoxTreeNode.CheckState.Checked);

            ExtraInfoNode newData = new ExtraInfoNode();
            newData.IsNew = true;
            newData.Type = NodeType.Property;
            ClassDefinition newClass = GetClass(extraNode.Classes, extraNode.TargetName);
            if (newClass != null)
            {
                newData.Properties = newClass.Properties;
            }
            else
            {
                newData.Properties = null;
            }

            // The new data is keyed by the new node's path in the source tree, which is the last
            // child position under its parent.
            string path = SyncTree.Utility.GetNodePath(source, newSourceNode);
            ExtraInfoManager.Manager.Add(path, newData);
        }

        /// <summary>
        /// Runs DescribeSchema on the connection. Unlike GenerateSourceTreeView, it does not check
        /// connection for null before using it.
        /// </summary>
        public static FeatureSchemaCollection GetSchemas(OSGeo.FDO.Connections.IConnection connection)
        {
            IDescribeSchema describeschemaCmd = (IDescribeSchema)connection.CreateCommand(CommandType.CommandType_DescribeSchema);
            FeatureSchemaCollection featureSchemaCollection;

            featureSchemaCollection = describeschemaCmd.Execute();
            return featureSchemaCollection;
        }

        /// <summary>
        /// Stores the schemas on the node data registered at the node's own path in its tree.
        /// Nothing happens when no data is registered there.
        /// </summary>
        public static void ApplySchemaCollection(System.Windows.Forms.TreeNode node, FeatureSchemaCollection featureSchemaCollection)
        {
            string path = SyncTree.Utility.GetNodePath(node.TreeView, node);
            ExtraInfoNode extraNode = ExtraInfoManager.Manager.Find(path);
            if (extraNode != null)
            {
                extraNode.Schemas = featureSchemaCollection;
            }
        }

        public static void ApplyClassCollection(System.Windows.Forms.TreeNode node, ClassCollection featureClassCollection)
        {
            string path = SyncTree.Utility.GetNodePath(node.TreeView, node);
            ExtraInfoNode extraNode = ExtraInfoManager.Manager.Find(path);
            if (extraNode != null)
            {
                extraNode.Classes = featureClassCollection;
            }
        }

        /// <summary>
        /// Linear search by exact, case-sensitive name that returns the first match. It returns
        /// null for a null collection, a null or empty name, or no match.
        /// </summary>
        public static FeatureSchema GetSchema(FeatureSchemaCollection Schemas, string schemaName)
        {
            if ((Schemas == null) || (schemaName == null) || (schemaName == ""))
                return null;

            foreach (FeatureSchema schema in Schemas)
            {
                if (schema.Name == schemaName)
                    return schema;
            }
            return null;
        }

        /// <summary>
        /// Same lookup rules as GetSchema, applied to class names.
        /// </summary>
        public static ClassDefinition GetClass(ClassCollection Classes, string className)
        {
            if ((Classes == null) || (className == null) || (className == ""))
                return null;

            foreach (ClassDefinition classDef in Classes)
            {
                if (classDef.Name == className)
                    return classDef;
            }
            return null;
        }

        /// <summary>
        /// Same lookup rules as GetSchema, applied to property names.
        /// </summary>
        public static PropertyDefinition GetProperty(PropertyDefinitionCollection Properties, string propertyName)
        {
            if ((Properties == null) || (propertyName == null) || (propertyName == ""))
                return null;

            foreach (PropertyDefinition prop in Properties)
            {
                if (prop.Name == propertyName)
                    return prop;
            }
            return null;
        }

        /// <summary>
        /// The path comes from the node's own tree. For layer and survey sources it is translated
        /// back to a source path, because node data is keyed by source paths.
        /// </summary>
        public static void ApplyPropertyCollection(System.Windows.Forms.TreeNode node, PropertyDefinitionCollection propertyCollection)
        {
            string path = SyncTree.Utility.GetNodePath(node.TreeView, node);
            if ((BulkCopyForm.sourceType == BulkCopyForm.SelectedSource.Layer) || (BulkCopyForm.sourceType == BulkCopyForm.SelectedSource.Survey))
            {
                path = BulkCopyForm.pathMapping.TargetToSrcPathMapping[path];
            }           
            ExtraInfoNode extraNode = ExtraInfoManager.Manager.Find(path);
            if (extraNode != null)
            {
                extraNode.Properties = propertyCollection;
            }
        }
        #endregion



        #region Add Node Subs

        /// <summary>
        /// Names of the GwsId properties hidden from the most recent layer or survey tree; empty
        /// after a connection tree. GetBulkCopyFromTree reads it, and because it is static, every
        /// caller shares it.
        /// </summary>
        private static List<string> gwsIdProperties = new List<string>();

        /// <summary>
        /// Each AddNode overload appends a tree node and reuses or creates the ExtraInfoNode at its
        /// path. It then overwrites the type, model object and source name, so any data left at a
        /// reused path is refreshed.
        /// </summary>
        private static CheckBoxTreeNode AddNode(FeatureSchema featureSchema, CheckBoxTreeView source)
        {
            CheckBoxTreeNode schemaNode = new CheckBoxTreeNode(featureSchema.Name, NodeType.Schema);
            source.Nodes.Add(schemaNode);

            string path = SyncTree.Utility.GetNodePath(source, schemaNode);
            ExtraInfoNode schemaData = ExtraInfoManager.Manager.Find(path);
            if (schemaData == null)
            {
                schemaData = new ExtraInfoNode();
                ExtraInfoManager.Manager.Add(path, schemaData);
            }

            schemaData.Type = NodeType.Schema;
            schemaData.Schema = featureSchema;
            schemaData.SourceName = featureSchema.Name;

            return schemaNode;
        }

        /// <summary>
        /// The layer holder node is expanded so that its class is visible at once.
        /// </summary>
        private static CheckBoxTreeNode AddNode(MgLayerBase layer, CheckBoxTreeView source)
        {
            CheckBoxTreeNode layerNode = new CheckBoxTreeNode(layer.Name, NodeType.LayerHolder);
            source.Nodes.Add(layerNode);

            layerNode.Expand();
            string path = SyncTree.Utility.GetNodePath(source, layerNode);
            ExtraInfoNode layerData = ExtraInfoManager.Manager.Find(path);
            if (layerData == null)
            {
                layerData = new ExtraInfoNode();
                ExtraInfoManager.Manager.Add(path, layerData);
            }

            layerData.Type = NodeType.LayerHolder;
            layerData.Layer = layer;
            layerData.SourceName = layer.Name;
            return layerNode;
        }

        private static CheckBoxTreeNode AddSurveyNode(MgLayerBase layer, CheckBoxTreeView source)
        {
            string strSurveyName = layer.FeatureSourceId;
            string[] split = strSurveyName.Split(new string[] { "Library://", ".FeatureSource" }, StringSplitOptions.RemoveEmptyEntries);
            CheckBoxTreeNode surveyNode = new CheckBoxTreeNode(split[0], NodeType.Survey);
            source.Nodes.Add(surveyNode);

            surveyNode.Expand();
            string path = SyncTree.Utility.GetNodePath(source, surveyNode);
            ExtraInfoNode surveyData = ExtraInfoManager.Manager.Find(path);
            if (surveyData == null)
            {
                surveyData = new ExtraInfoNode();
                ExtraInfoManager.Manager.Add(path, surveyData);
            }

            surveyData.Type = NodeType.Survey;
            surveyData.Layer = layer;
            surveyData.SourceName = split[0];
            return surveyNode;
        }

        private static CheckBoxTreeNode AddNode(ClassDefinition featureClass, CheckBoxTreeNode schemaNode, CheckBoxTreeView source)
        {
            // Feature classes get the Class type; any other class type is shown as a Table.
            NodeType type = NodeType.Table;
            switch (featureClass.ClassType)
            {
                case ClassType.ClassType_FeatureClass:
                    {
                        type = NodeType.Class;
                        break;
                    }
            }

            CheckBoxTreeNode classNode = new CheckBoxTreeNode(featureClass.Name, type);
            schemaNode.Nodes.Add(classNode);

            classNode.Expand();
            string path = SyncTree.Utility.GetNodePath(source, classNode);
            ExtraInfoNode classData = ExtraInfoManager.Manager.Find(path);
            if (classData == null)
            {
                classData = new ExtraInfoNode();
                ExtraInfoManager.Manager.Add(path, classData);
            }

            classData.Type = type;
            classData.Class = featureClass;
            classData.SourceName = featureClass.Name;

            return classNode;
        }

        private static CheckBoxTreeNode AddNodeFromClassDefinition(NodeType nodeType, MgClassDefinition classDef, CheckBoxTreeNode schemaNode, CheckBoxTreeView source)
        {
            // Strips everything up to the first colon, so a qualified name such as Roads:Parcels
            // becomes Parcels. A name without a colon is kept as it is.
            string name = classDef.GetName();
            int index = name.IndexOf(':');
            if(index != -1)
            {
                name = name.Substring(index + 1);
            }
            CheckBoxTreeNode surveyClassNode = new CheckBoxTreeNode(name, nodeType);
            schemaNode.Nodes.Add(surveyClassNode);

            surveyClassNode.Expand();
            string path = SyncTree.Utility.GetNodePath(source, surveyClassNode);
            ExtraInfoNode classData = ExtraInfoManager.Manager.Find(path);
            if (classData == null)
            {
                classData = new ExtraInfoNode();
                ExtraInfoManager.Manager.Add(path, classData);
            }

            classData.Type = nodeType;
            classData.LayerClass = classDef;
            classData.SourceName = name;

            return surveyClassNode;
        }

        /// <summary>
        /// Layer and survey class nodes differ only in the node type passed to
        /// AddNodeFromClassDefinition.
        /// </summary>
        private static CheckBoxTreeNode AddNode(MgClassDefinition classDef, CheckBoxTreeNode schemaNode, CheckBoxTreeView source)
        {
            return AddNodeFromClassDefinition(NodeType.Layer, classDef,schemaNode, source);
        }

        private static CheckBoxTreeNode AddSurveyPointNode(MgClassDefinition classDef, CheckBoxTreeNode schemaNode, CheckBoxTreeView source)
        {
            return AddNodeFromClassDefinition(NodeType.SurveyPointClass, classDef, schemaNode, source);
        }

        private static CheckBoxTreeNode AddNode(PropertyDefinition property, CheckBoxTreeNode classNode, CheckBoxTreeView source)
        {
            // Geometric properties get the Geometry type; every other property type is shown as
            // Property.
            NodeType type = NodeType.Property;
            switch (property.PropertyType)
            {
                case PropertyType.PropertyType_GeometricProperty:
                    {
                        type = NodeType.Geometry;
                        break;
                    }
            }

            CheckBoxTreeNode propertyNode = new CheckBoxTreeNode(property.Name, type);
            classNode.Nodes.Add(propertyNode);

            propertyNode.Expand();
            string path = SyncTree.Utility.GetNodePath(source, propertyNode);
            ExtraInfoNode propertyData = ExtraInfoManager.Manager.Find(path);
            if (propertyData == null)
            {
                propertyData = new ExtraInfoNode();
                ExtraInfoManager.Manager.Add(path, propertyData);
            }

            propertyData.Type = type;
            propertyData.Property = property;
            propertyData.SourceName = property.Name;

            return propertyNode;
        }

        /// <summary>
        /// Sorts a class's properties into joins and calculated properties. A property belongs to
        /// the first join whose name plus delimiters is a prefix of the property name; for example,
        /// join Owners with delimiter _ gives key Owners_, which matches Owners_Name but not Owner.
        /// Properties of the same join are gathered into one Join, in property order. Each property
        /// is also checked against the calculated-property names.
        /// </summary>
        private static Ext RetrieveExtension(MgPropertyDefinitionCollection properties, Extension extension)
        {
            Ext ext = new Ext();

            foreach (MgPropertyDefinition property in properties)
            {
                bool bFound = false;

                foreach (JoinData join in extension.Joins)
                {
                    string key = join.Name + join.Delimiters;

                    // Compares at most key.Length characters of each string, so a property name
                    // shorter than the key never matches.
                    if (string.Compare(key, 0, property.Name, 0, key.Length) == 0)
                    {
                        bool bFound2 = false;
                        bool isGeometry = false;
                        MgGeometricPropertyDefinition geoProp = property as MgGeometricPropertyDefinition;
                        if (geoProp != null)
                        {
                            isGeometry = true;
                        }

                        foreach (Join j in ext.Joins)
                        {
                            if (j.Name == join.Name)
                            {
                                j.Properties.Add(new JoinProperty(property.Name, isGeometry));
                                bFound2 = true;
                                break;
                            }
                        }

                        // If the join already exists, the property is added to it and the search
                        // over joins ends; otherwise a new Join is started below.
                        if (bFound2)
                        {
                            break;
                        }

                        Join newJoin = new Join();
                        newJoin.Name = join.Name;
                        newJoin.Properties.Add(new JoinProperty(property.Name, isGeometry));

                        ext.Joins.Add(newJoin);

                        break;
                    }

                }

                if (!bFound)
                {
                    foreach (string calcProp in extension.CalculatedProperties)
                    {
                        if (calcProp == property.Name)
                        {
                            ext.CalculatedProp.Add(calcProp);
                            bFound = true;
                            break;
                        }
                    }
                }
            }

            return ext;
        }

        /// <summary>
        /// Adds one node per join, with a child node for each join property typed as geometry or
        /// plain, and registers data for each. Join property data gets only its name, with no layer
        /// property object. Always returns null.
        /// </summary>
        private static CheckBoxTreeNode AddNode(List<Join> joins, CheckBoxTreeNode classNode, CheckBoxTreeView source, Extension extension, Ext ext)
        {
            NodeType type = NodeType.Join;

            foreach (Join join in joins)
            {
                // type is reset to Join for each join because the property loop below overwrites
                // it.
                type = NodeType.Join;
                CheckBoxTreeNode joinNode = new CheckBoxTreeNode(join.Name, type);
                classNode.Nodes.Add(joinNode);

                string path = SyncTree.Utility.GetNodePath(source, joinNode);
                ExtraInfoNode joinData = ExtraInfoManager.Manager.Find(path);
                if (joinData == null)
                {
                    joinData = new ExtraInfoNode();
                    ExtraInfoManager.Manager.Add(path, joinData);
                }

                joinData.Type = type;
                joinData.join = join;
                joinData.SourceName = join.Name;

                foreach (JoinProperty joinProperty in join.Properties)
                {
                    if (joinProperty.IsGeometry)
                    {
                        type = NodeType.LayerGeometryProperty;
                    }
                    else
                    {
                        type = NodeType.LayerProperty;
                    }


                    CheckBoxTreeNode propertyNode = new CheckBoxTreeNode(joinProperty.Name, type);
                    joinNode.Nodes.Add(propertyNode);

                    path = SyncTree.Utility.GetNodePath(source, propertyNode);
                    ExtraInfoNode propertyData = ExtraInfoManager.Manager.Find(path);
                    if (propertyData == null)
                    {
                        propertyData = new ExtraInfoNode();
                        ExtraInfoManager.Manager.Add(path, propertyData);
                    }

                    propertyData.Type = type;
                    propertyData.LayerProperty = null;
                    propertyData.SourceName = joinProperty.Name;
                }
            }

            return null;
        }

        /// <summary>
        /// Calculated properties get the Calculated type, but geometry takes precedence: a
        /// geometric property is typed LayerGeometryProperty even if it is listed as calculated.
        /// </summary>
        private static CheckBoxTreeNode AddNode(MgPropertyDefinition property, CheckBoxTreeNode classNode, CheckBoxTreeView source, Extension extension, Ext ext)
        {
            NodeType type = NodeType.LayerProperty;
            foreach (string propertyName in ext.CalculatedProp)
            {
                if (propertyName == property.Name)
                {
                    type = NodeType.Calculated;
                    break;
                }
            }
            MgGeometricPropertyDefinition geoProp = property as MgGeometricPropertyDefinition;
            if (geoProp != null)
            {
                type = NodeType.LayerGeometryProperty;
            }

            CheckBoxTreeNode propertyNode = new CheckBoxTreeNode(property.Name, type);
            classNode.Nodes.Add(propertyNode);

            string path = SyncTree.Utility.GetNodePath(source, propertyNode);
            ExtraInfoNode propertyData = ExtraInfoManager.Manager.Find(path);
            if (propertyData == null)
            {
                propertyData = new ExtraInfoNode();
                ExtraInfoManager.Manager.Add(path, propertyData);
            }

            propertyData.Type = type;
            propertyData.LayerProperty = property;
            propertyData.SourceName = property.Name;

            return propertyNode;
        }
        #endregion

        #region Long Transaction
        /// <summary>
        /// Returns a reader over the connection's long transactions, or null when there is no
        /// connection.
        /// </summary>
        public static ILongTransactionReader GetVersions(OSGeo.FDO.Connections.IConnection connection)
        {
            if (connection == null)
            {
                return null;
            }
            IGetLongTransactions cmd = (IGetLongTransactions)connection.CreateCommand(CommandType.CommandType_GetLongTransactions);
            return cmd.Execute();
        }

        /// <summary>
        /// Activates the named long transaction; a null connection or a null or empty name does
        /// nothing. Any exception from creating or running the command is caught and dropped, so
        /// the caller cannot tell whether activation took place.
        /// </summary>
        public static void ActiveVersion(OSGeo.FDO.Connections.IConnection connection, string name)
        {
            if ((connection == null) || (name == null) || (name == ""))
            {
                return;
            }
            try
            {
                IActivateLongTransaction cmd = (IActivateLongTransaction)connection.CreateCommand(OSGeo.FDO.Commands.CommandType.CommandType_ActivateLongTransaction);
                cmd.Name = name;
                cmd.Execute();
            }
            catch (Exception)
            {
            }
        }
        #endregion
    }
}
