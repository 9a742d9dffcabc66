/*
 * Drives an interactive bulk copy of feature data into a chosen target feature source. The source
 * may be a live connection, a map layer or a survey point data store. Picking a source fills a
 * checkbox source tree and a mirrored target tree, and ExtraInfoManager records the target name
 * and candidate schemas, classes and properties for each source path. Editing a target label, or
 * picking from the dropdown popup, writes the new name back and refreshes the candidates beneath
 * that node. The Start button turns both trees into the shared BulkCopy object, validates it and
 * shows a progress dialog, then a one-shot timer tick runs the copy on the UI thread and pumps
 * messages so the dialog can cancel it. The static sourceType and pathMapping fields are shared by
 * every instance; for layer and survey sources, pathMapping translates between source and target
 * tree paths before any ExtraInfoManager lookup.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Threading;
using System.Windows.Forms;
using Autodesk.Fdo.Fdo.Utilities.BulkCopy;
using Autodesk.Gis.Map;
using Autodesk.Gis.Map.GeospatialManager;
using Autodesk.Gis.Map.Platform;
using Autodesk.Gis.Map.Survey;
using Autodesk.Gis.Map.ToolUtils;
using Autodesk.Gis.Map.UI;
using Autodesk.Gis.Utility;
using Autodesk.Gis.Map.Core;
using BulkCopy = Autodesk.Fdo.Fdo.Utilities.BulkCopy.BulkCopy;
using System.Runtime.InteropServices;

using OSGeo.FDO.Connections;
using OSGeo.FDO.Schema;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Commands.Feature;
using OSGeo.FDO.Expression;
using OSGeo.FDO.Commands.LongTransaction;
using OSGeo.FDO.Commands.SpatialContext;

using OSGeo.MapGuide;
using OSGeo.Map.BulkCopyManager.Component;
using OSGeo.Map.BulkCopyManager.Dialog;
using OSGeo.FDO.Filter;
using Autodesk.AutoCAD.ApplicationServices;
using System.IO;

using ExceptionHandler = Autodesk.Gis.Map.Core.ExceptionHandler;
using Application = Autodesk.AutoCAD.ApplicationServices.Application;
using HostApplicationServices = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices;

namespace OSGeo.Map.BulkCopyManager
{
    /// <summary>
    /// The Bulk Copy Dialog interface to manage the Bulk Copy of data from one connection to another.
    /// </summary>
    public partial class BulkCopyForm : Form
    {
        #region Constructors

        /// <summary>
        /// Default constructor.
        /// </summary>
        public BulkCopyForm()
        {
            // Set the culture information as the same as the current AutoCAD Map 3D
            try
            {
                // The product registry key is assumed to end in a colon-separated culture code;
                // any failure in this block is swallowed and the thread keeps its current culture.
                string productKey = HostApplicationServices.Current.RegistryProductRootKey;
                int index = productKey.LastIndexOf(':');
                // The text after the last colon is parsed as hexadecimal, so a suffix of 409
                // becomes "0x409", which is 1033, and that number is passed to CultureInfo as a
                // culture identifier.
                int cultureId = Convert.ToInt32("0x" + productKey.Substring(index + 1), 16);
                Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo(cultureId);
                // The UI culture is copied from the formatting culture, so resource lookups and
                // number parsing (such as the arc chord distance) both follow the host
                // application's language.
                Thread.CurrentThread.CurrentUICulture = Thread.CurrentThread.CurrentCulture;
            }
            catch(Exception)
            {

            }


            // Runs after the culture is set, because ComponentResourceManager.ApplyResources reads
            // the current UI culture when it loads the localized layout and captions.
            InitializeComponent();

            // Set the dialog icon
            Icon = Icons.MapIcon;
            
            // Creates the popup, the BulkCopy object and the initial state before the Load handler
            // and the tree event handlers need them.
            InitializeMemeber();
        }

        /// <summary>
        /// Initializes the member data.
        /// </summary>
        private void InitializeMemeber()
        {
            // The popup offers the target names for the selected target node; its
            // SelectedValueChanged handler writes the chosen value back to that node.
            options = new PopupWindow();
            options.SelectedValueChanged += new EventHandler(options_SelectedValueChanged);

            // This BulkCopy instance is reused across saves, loads and copies;
            // startCopyButton_Click and button2_Click replace it with whatever
            // CopyManager.GetBulkCopyFromTree returns.
            bulkCopy = new BulkCopy();
            bulkCopy.TransactionSize = DEFAULT_TRANSACTION_SIZE;

            EnableDefaultValueSetting = false;
            // sourceType is static, so this resets it for every instance that shares it;
            // startCopyButton_Click refuses to copy while it is still Unselected.
            sourceType = SelectedSource.Unselected;

            worker = new BackgroundWorker();
            worker.DoWork += new DoWorkEventHandler(worker_DoWork);
            worker.RunWorkerCompleted += new RunWorkerCompletedEventHandler(worker_RunWorkerCompleted);
        }

        private void progressDialog_CopyCancelled(object sender, EventArgs e)
        {
            // Only sets a flag; bulkCopy_ObjectAdded reads it during the next progress callback
            // and turns it into a CancelRequested status for the running copy.
            copyCancelled = true;
        }

        private void worker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            HideBulkCopyProgressDialog();
        }

        private void FinishCopy()
        {
            EnableControls(true);

            this.UseWaitCursor = false;

            copying = false;

            if (copySucceed)
            {
                ExceptionHandler.Handler.LogMessage(string.Format(LocalizedStrings.GetString("BulkCopyForm.CopyCompleteMessge"), copiedNum));
            }
            else
            {
                ExceptionHandler.Handler.Push(exceptionCausedByCopy);
            }

            if (!LogFileHelper.Instance.IsEmpty)
            {
                DisplayLogFile();
            }
        }

        private void worker_DoWork(object sender, DoWorkEventArgs e)
        {
            this.BeginInvoke((MethodInvoker)ShowBulkCopyProgressDialog);

            // Reset copy configuration state.
            copiedNum = 0;
            copySucceed = true;
            exceptionCausedByCopy = null;

            // Start Copy.
            copying = true;

            try
            {
                BulkCopy bc = (BulkCopy)e.Argument;
                copiedNum = bc.Execute();

                string providername = bc.TargetConnection.ConnectionInfo.ProviderName;
                string pName = providername.ToUpper();
                if (pName.Contains("SDF") || pName.Contains("SHP") || pName.Contains("SQLITE"))
                {
                    // Close & reopen connecting so it will re-read the schema file list
                    bc.TargetConnection.Close();
                    bc.TargetConnection.Open();
                    MappingSchemaCollection mappingSchemaCollection = bc.MappingSchemas;
                    if (mappingSchemaCollection.Count == 1 && targetTreeView.Nodes.Count != 0)
                    {
                        MappingSchema mappingSchema = mappingSchemaCollection[0];
                        targetTreeView.Nodes[0].Text = mappingSchema.TargetSchemaName;
                    }
                }
            }
            catch (Exception exp)
            {
                exceptionCausedByCopy = exp;
                copySucceed = false;
            }
        }

        private void tester_DoWork()
        {
            this.BeginInvoke((MethodInvoker)ShowBulkCopyProgressDialog);

            // Reset copy configuration state.
            copiedNum = 0;
            copySucceed = true;
            exceptionCausedByCopy = null;

            // Start Copy.
            copying = true;

            try
            {
                copiedNum = bulkCopy.Execute();

                string providername = bulkCopy.TargetConnection.ConnectionInfo.ProviderName;
                string pName = providername.ToUpper();
                if (pName.Contains("SDF") || pName.Contains("SHP") || pName.Contains("SQLITE"))
                {
                    // Close & reopen connecting so it will re-read the schema file list
                    bulkCopy.TargetConnection.Close();
                    bulkCopy.TargetConnection.Open();
                    MappingSchemaCollection mappingSchemaCollection = bulkCopy.MappingSchemas;
                    if (mappingSchemaCollection.Count == 1 && targetTreeView.Nodes.Count != 0)
                    {
                        MappingSchema mappingSchema = mappingSchemaCollection[0];
                        targetTreeView.TopNode.Text = mappingSchema.TargetSchemaName;
                    }
                }
            }
            catch (Exception exp)
            {
                exceptionCausedByCopy = exp;
                copySucceed = false;
            }
        }

        private void StartCopy()
        {
            this.UseWaitCursor = true;

            // Disable all controls except for the Close button and Help button.
            EnableControls(false);

            // Reset copy configuration state.
            copiedNum = 0;
            copySucceed = true;
            exceptionCausedByCopy = null;

            // Start Copy.
            copying = true;

            try
            {
                copiedNum = bulkCopy.Execute();

                string providername = bulkCopy.TargetConnection.ConnectionInfo.ProviderName;
                string pName = providername.ToUpper();
                if (pName.Contains("SDF") || pName.Contains("SHP") || pName.Contains("SQLITE"))
                {
                    // Close & reopen connecting so it will re-read the schema file list
                    bulkCopy.TargetConnection.Close();
                    bulkCopy.TargetConnection.Open();
                    MappingSchemaCollection mappingSchemaCollection = bulkCopy.MappingSchemas;
                    if (mappingSchemaCollection.Count == 1 && targetTreeView.Nodes.Count != 0)
                    {
                        MappingSchema mappingSchema = mappingSchemaCollection[0];
                        targetTreeView.TopNode.Text = mappingSchema.TargetSchemaName;
                    }
                }
            }
            catch (Exception exp)
            {
                exceptionCausedByCopy = exp;
                copySucceed = false;
            }
        }

        /// <summary>
        /// An empty selection, or one that matches the node's current text, changes nothing;
        /// otherwise the node is renamed and the candidate lists below it are recomputed for the
        /// new name. The popup is hidden in every case.
        /// </summary>
        private void options_SelectedValueChanged(object sender, EventArgs e)
        {
            if (!options.SelectedValue.Equals("") && !options.SelectedValue.Equals(targetTreeView.SelectedNode.Text))
            {
                targetTreeView.SelectedNode.Text = options.SelectedValue;
                UpdateExtraInfoNode(targetTreeView.SelectedNode, options.SelectedValue);
            }
            options.Hide();
        }

        /// <summary>
        /// A null Label means the edit ended with no new text, so nothing is changed. A label that
        /// is blank after trimming is rejected with CancelEdit, so the node keeps its old text. Any
        /// other label is recorded as the target name; it is passed explicitly because the node's
        /// Text is not yet updated while this event runs.
        /// </summary>
        private void targetTreeView_AfterLabelEdit(object sender, NodeLabelEditEventArgs e)
        {
            if (e.Label != null)
            {
                if (e.Label.Trim().Length > 0)
                {
                    UpdateExtraInfoNode(e.Node, e.Label);
                }
                else
                {
                    e.CancelEdit = true;
                }
            }
        }

        /// <summary>
        /// Only target nodes tagged Enabled can be renamed. UpdateTargetNode sets that tag when the
        /// matching source node is checked (and not a join), and a null tag means the node has
        /// never been synchronized.
        /// </summary>
        private void targetTreeView_BeforeLabelEdit(object sender, NodeLabelEditEventArgs e)
        {
            if (e.Node.Tag == null || e.Node.Tag.Equals(TREENODE_DISABLED))
            {
                e.CancelEdit = true;
            }
        }

        /// <summary>
        /// Custom drawing for the target tree: enabled nodes that have at least one candidate name
        /// get a small down arrow in a square just right of their label, which
        /// targetTreeView_MouseDown treats as the dropdown hot spot.
        /// </summary>
        private void targetTreeView_DrawNode(object sender, DrawTreeNodeEventArgs e)
        {
            if (e.Node.Tag != null && e.Node.Tag.Equals(TREENODE_ENABLED))
            {
                List<string> nodeValues = GetTargetNodeValues(e.Node);
                if (nodeValues.Count > 0)
                {
                    Rectangle r = DownArrowBounds(e.Node);

                    // Draws the down arrow.
                    Point triUL = new Point(r.X + r.Width / 4, r.Y + r.Height / 3);
                    Point triUR = new Point(triUL.X, triUL.Y);
                    triUR.Offset(r.Width / 2, 0);
                    Point triLR = new Point(triUL.X, triUL.Y);
                    triLR.Offset(r.Width / 4, r.Height / 4);

                    e.Graphics.SmoothingMode = SmoothingMode.AntiAlias;
                    e.Graphics.FillPolygon(Brushes.Black,
                        new Point[] { triUL, triUR, triLR, triUL });
                }
            }

            // Anti-aliasing is turned off again so the label text drawn below, whether by default
            // or by hand, is not smoothed.
            e.Graphics.SmoothingMode = SmoothingMode.None;

            // While a label is being edited, the label and arrow area are painted white and
            // default drawing is suppressed, so neither the old text nor the arrow shows around
            // the edit box.
            if (e.Node.IsEditing)
            {
                e.Graphics.FillRectangle(Brushes.White, NodeBounds(e.Node));
                e.DrawDefault = false;
            }
            else
            {
                // Draw default for selected node.
                if (e.Node.TreeView.ContainsFocus)
                {
                    e.DrawDefault = true;
                }
                else
                {
                    // Without focus, only the text is drawn, in the node's own colour at its
                    // bounds, so no selection background is painted while focus is elsewhere. This
                    // keeps the gray and black enabled and disabled colours visible.
                    e.DrawDefault = false;
                    Color oriforecolor = e.Node.ForeColor;
                    using (SolidBrush itemBrushColor = new SolidBrush(Color.FromArgb(oriforecolor.R, e.Node.ForeColor.G, e.Node.ForeColor.B)))
                    e.Graphics.DrawString(e.Node.Text, e.Node.TreeView.Font, itemBrushColor, new Point(e.Node.Bounds.X, e.Node.Bounds.Y));
                }
            }
        }

        private void targetTreeView_Leave(object sender, EventArgs e)
        {
            // Closes the dropdown when focus leaves the target tree, so it does not stay open over
            // other controls.
            if (options.Visible)
            {
                options.Hide();
            }
        }

        private void targetTreeView_MouseDown(object sender, MouseEventArgs e)
        {
            // Only the left button is handled. The node under the pointer is always selected, and
            // a click outside that node's arrow square closes any open popup.
            if (e.Button != MouseButtons.Left)
                return;

            TreeNode node = targetTreeView.GetNodeAt(e.X, e.Y);
            if (node == null)
                return;

            targetTreeView.SelectedNode = node;

            // Only provides the dropdown list on the down arrow.
            Rectangle downArrowBounds = DownArrowBounds(node);
            if (downArrowBounds.Contains(e.X, e.Y))
            {
                // For layer and survey sources, target and source paths differ, so the target path
                // is translated back to the source path before the source node and the
                // ExtraInfoManager entry are looked up. For connection sources the target tree is
                // a structural clone, so the two paths are the same.
                string targetPath = SyncTree.Utility.GetNodePath(targetTreeView, node);
                if (sourceType == SelectedSource.Layer || sourceType == SelectedSource.Survey)
                {
                    targetPath = pathMapping.TargetToSrcPathMapping[targetPath];
                }
                CheckBoxTreeNode srcNode = SyncTree.Utility.FindNode(sourceTreeView, targetPath) as CheckBoxTreeNode;

                // The dropdown is offered only while the matching source node is checked or
                // partially checked, which is the same condition that makes the target node
                // editable.
                if (srcNode != null && srcNode.State != CheckBoxTreeNode.CheckState.Unchecked)
                {
                    ExtraInfoNode extraNode = ExtraInfoManager.Manager.Find(targetPath);
                    InitDropDown(extraNode);
                    // The popup is shown only when there is at least one candidate, placed
                    // directly below the node's label and converted to screen coordinates.
                    if (options.Values.Length > 0)
                    {
                        Point location = new Point(node.Bounds.X, node.Bounds.Y + node.Bounds.Height);
                        options.Location = targetTreeView.PointToScreen(location);
                        options.Show(false);
                    }
                }
            }
            else
            {
                options.Hide();
            }
        }

        private void targetTreeView_MouseLeave(object sender, EventArgs e)
        {
        }

        private void targetTreeView_AfterSelect(object sender, TreeViewEventArgs e)
        {
        }

        private void targetTreeView_MouseUp(object sender, MouseEventArgs e)
        {
        }

        /// <summary>
        /// Refreshes what the target side offers after a target connection is chosen. It fills the
        /// target version combo only when the provider supports long transactions, then loads all
        /// target schemas and applies them to every root of the target tree. No change is made when
        /// nothing is selected or no connection can be obtained.
        /// </summary>
        private void InitExtraInfoNodes()
        {
            if (targetConnectionName.SelectedIndex != -1)
            {
                IConnection connection = GetTargetConnection();
                if (connection == null)
                {
                    return;
                }

                if (connection.ConnectionCapabilities.SupportsLongTransactions())
                {
                    InitVersion(targetVersion, connection);
                    targetVersion.Enabled = true;
                }
                else
                {
                    targetVersion.Items.Clear();
                    targetVersion.Enabled = false;
                }

                // targetSchemas is kept in a field because
                // TargetConnectionName_SelectedIndexChanged passes it to the coordinate system
                // lookup and the TargetSchemas property returns it.
                targetSchemas = CopyManager.GetSchemas(connection);

                foreach (TreeNode node in targetTreeView.Nodes)
                {
                    CopyManager.ApplySchemaCollection(node, targetSchemas);
                }
            }
        }

        /// <summary>
        /// Walks the source subtree depth-first and gives each matching target node the source
        /// node's text as its target name, so that after a new source is loaded every target name
        /// starts out equal to the source name.
        /// </summary>
        private void ForceUpdateAllExtraInfoNodesBySourceTree(TreeNode node)
        {
            CheckBoxTreeNode sourceNode = node as CheckBoxTreeNode;
            if (sourceNode != null)
            {
                string sourcePath = SyncTree.Utility.GetNodePath(sourceTreeView, sourceNode);
                if (sourceType == SelectedSource.Layer || sourceType == SelectedSource.Survey)
                {
                    // The path is mapped from source to target shape for layer and survey sources
                    // before the node is looked up in the target tree.
                    sourcePath = pathMapping.SrcToTargetPathMapping[sourcePath];
                }
                TreeNode targetNode = SyncTree.Utility.FindNode(targetTreeView, sourcePath);
                if (targetNode != null)
                {
                    UpdateExtraInfoNode(targetNode, sourceNode.Text);
                }
            }

            foreach (TreeNode childNode in sourceNode.Nodes)
            {
                ForceUpdateAllExtraInfoNodesBySourceTree(childNode);
            }
        }

        /// <summary>
        /// Wired to DropDownClosed on the combo tree, so the rebuild happens only when the dropdown
        /// closes. A null selection, empty text or the same text as the last applied selection
        /// (held in selectedText) returns without rebuilding the trees.
        /// </summary>
        private void SourceConnectionName_SelectedIndexChanged(object sender, EventArgs e)
        {
            BulkCopyDataNameComboBoxTree cbTree = (BulkCopyDataNameComboBoxTree)sender;
            if (cbTree.SelectedNode == null)
            {
                return;
            }

            if (cbTree.SelectedNode.Text != "" && selectedText != cbTree.SelectedNode.Text)
            {
                // Is set as a schema or class node
                if ((cbTree.SelectedNode.Parent == null))
                {
                    return;
                }

                // Layout is suspended for both trees while they are rebuilt; every return path
                // after this point has to resume it and re-enable sync events.
                SuspendTreesLayout();
                // The old trees are cleared under the new source type (Mono raises AfterCollapse
                // as it clears), so sync's events stay off until the new trees are expanded.
                sync.DisableEvents = true;
                QualifiedDataName dataName = cbTree.SelectedDataName;

                // For survey points
                if (dataName != null && dataName is SurveyPointsDataName)
                {
                    SurveyPointsDataName surveyPointDataName = dataName as SurveyPointsDataName;

                    sourceType = SelectedSource.Survey;

                    // Populates for all the layers in the current map.

                    MgLayerCollection layers = AcMapMap.GetCurrentMap().GetLayers();
                    foreach (MgLayerBase layer in layers)
                    {
                        string featureSourceId = layer.FeatureSourceId;
                        string selectSurveyPointDataStoreInLayerFeatureSourceId =
                            "Library://" + surveyPointDataName.FeatureSource + ".FeatureSource";
                        if (featureSourceId.Equals(selectSurveyPointDataStoreInLayerFeatureSourceId))
                        {
                            // The layer's joins and calculated properties must be read before the
                            // tree is generated, because the generator receives the extensions and
                            // UpdateTargetNode later reads the join prefixes from them.
                            PopulateExtensions(layer);

                            // A new PathMapping is created for each source, so no stale
                            // source-to-target paths survive from an earlier selection.
                            pathMapping = new PathMapping();
                            CopyManager.GenerateSurveySourceTreeView(layer, sourceTreeView, targetTreeView, extensions, pathMapping);

                            // Not survey data store version support.
                            sourceVersion.Items.Clear();
                            sourceVersion.Enabled = false;

                            // currentLayer is the layer that startCopyButton_Click queries for
                            // features and whose feature source supplies the source spatial
                            // contexts.
                            currentLayer = layer;

                            break;
                        }
                    }

                }  // For map layer
                // Populates for all the layers in the current map.
                else if (cbTree.SelectedNode.Parent.Text == LocalizedStrings.GetString("BulkCopyForm.Layers"))
                {
                    sourceType = SelectedSource.Layer;

                    MgLayerCollection layers = AcMapMap.GetCurrentMap().GetLayers();
                    foreach (MgLayerBase layer in layers)
                    {
                        if (layer.Name == cbTree.SelectedNode.Text)
                        {
                            PopulateExtensions(layer);

                            pathMapping = new PathMapping();
                            CopyManager.GenerateSourceTreeView(layer, sourceTreeView, targetTreeView, extensions, pathMapping);

                            // Not yet supporting version for layer.
                            sourceVersion.Items.Clear();
                            sourceVersion.Enabled = false;

                            currentLayer = layer;
                            break;
                        }
                    }
                }
                // Populates for all the feature sources in the current session.
                else
                {
                    // Any other leaf is treated as a data store name registered in the gws feature
                    // source collection.
                    sourceType = SelectedSource.Connection;

                    sourceConnection = cbTree.SelectedNode.Text;

                    IConnection connection = GetSourceConnection();
                    if (connection == null)
                    {
                        // The normal restore steps at the end are skipped by this early return, so
                        // sync events and layout are restored here.
                        sync.DisableEvents = false;
                        ResumeTreesLayout();
                        return;
                    }

                    if (connection.ConnectionCapabilities.SupportsLongTransactions())
                    {
                        InitVersion(sourceVersion, connection);
                        sourceVersion.Enabled = true;
                    }
                    else
                    {
                        sourceVersion.Items.Clear();
                        sourceVersion.Enabled = false;
                    }

                    CopyManager.GenerateSourceTreeView(connection, sourceTreeView, targetTreeView);
                }

                // Makes the target tree the same shape as the source tree. This is why connection
                // sources can share one path between the two trees.
                SyncTree.Utility.CloneStructure(sourceTreeView, targetTreeView);

                // Expanding while sync events are disabled keeps SyncTree from reacting to every
                // expand; events come back on only once both trees are fully open.
                sourceTreeView.ExpandAll();
                targetTreeView.ExpandAll();
                sync.DisableEvents = false;

                if (sourceTreeView.Nodes.Count > 0)
                {
                    sourceTreeView.SelectedNode = sourceTreeView.Nodes[0];
                }

                // Target schemas are applied only after the new trees exist, and then every target
                // name is reset from its source node, so the candidate lists match the new
                // structure.
                InitExtraInfoNodes();

                foreach (TreeNode node in sourceTreeView.Nodes)
                {
                    ForceUpdateAllExtraInfoNodesBySourceTree(node);
                }

                // Recorded only after a successful rebuild, so choosing the same entry again is
                // ignored but a new one triggers a rebuild.
                selectedText = cbTree.SelectedNode.Text;

                ResumeTreesLayout();
            }
        }

        /// <summary>
        /// Handles a change of target data store: it reloads the target schemas and versions,
        /// refreshes every checked target node, stores the chosen name and updates the target
        /// coordinate system label. A SelectedIndex of -1 is ignored.
        /// </summary>
        private void TargetConnectionName_SelectedIndexChanged(object sender, EventArgs e)
        {
            ComboBox cb = (ComboBox)sender;

            if (cb.SelectedIndex != -1)
            {
                sync.DisableEvents = true;
                SuspendTreesLayout();
                InitExtraInfoNodes();

                foreach (TreeNode node in sourceTreeView.Nodes)
                {
                    // Layout is already suspended above, so the recursive refresh is told not to
                    // suspend it again.
                    UpdateAllExtraInfoNodes(node, false);
                }

                ResumeTreesLayout();

                // The combo is sorted, so the name is always read from Items at the selected index
                // rather than by a stored position.
                targetConnection = targetConnectionName.Items[targetConnectionName.SelectedIndex].ToString();

                targetCoordSystemOverride = new CoordinateSystemOverride();
                string cs = LocalizedStrings.GetString("BulkCopyForm.TargetCoordinateSystem");
                targetCoordSystemOverride = new CoordinateSystemOverride();
                // A new override object is passed to the coordinate system lookup together with
                // the cached target schemas. The label shows the localized prefix, plus a space
                // and the name only when the name is not empty.
                string csName = SyncTree.GetCoordinateSystemName(targetConnection, targetSchemas,
                    targetCoordSystemOverride, GetTargetConnection());
                if (csName != "")
                    cs += " " + csName;
                targetCoordSysLabel.Text = cs;

                sync.DisableEvents = false;
                // The tree is invalidated so DrawNode runs again and the dropdown arrows reflect
                // the new target's candidates.
                targetTreeView.Invalidate();
            }
        }

        /// <summary>
        /// Depth-first refresh of the target nodes for a source subtree: checked and partially
        /// checked nodes are pushed through UpdateTargetNode, and the walk still descends into the
        /// children of unchecked nodes.
        /// </summary>
        private void UpdateAllExtraInfoNodes(TreeNode node, bool suspendLayout)
        {
            if (suspendLayout)
            {
                SuspendTreesLayout();
            }

            CheckBoxTreeNode sourceNode = node as CheckBoxTreeNode;
            if (sourceNode != null && sourceNode.State != CheckBoxTreeNode.CheckState.Unchecked)
            {
                UpdateTargetNode(sourceNode, false);
            }

            foreach (TreeNode childNode in sourceNode.Nodes)
            {
                UpdateAllExtraInfoNodes(childNode, false);
            }

            if (suspendLayout)
            {
                ResumeLayout();
            }
        }

        /// <summary>
        /// Clears both trees and closes the dropdown popup once the form has closed.
        /// </summary>
        private void BulkCopyForm_FormClosed(object sender, FormClosedEventArgs e)
        {
            sourceTreeView.Nodes.Clear();
            targetTreeView.Nodes.Clear();
            options.Close();
            
        }

        /// <summary>
        /// These two helpers always work on both trees together, so source and target stay in step
        /// during bulk changes.
        /// </summary>
        private void SuspendTreesLayout()
        {
            sourceTreeView.SuspendLayout();
            targetTreeView.SuspendLayout();
        }

        private void ResumeTreesLayout()
        {
            sourceTreeView.ResumeLayout();
            targetTreeView.ResumeLayout();
        }

        /// <summary>
        /// Brings one target node in line with its source node's check state. The source path
        /// (nodePath) keys the ExtraInfoManager entry, while the possibly mapped path finds the
        /// node in the target tree. Nothing happens when the target node cannot be found.
        /// </summary>
        private void UpdateTargetNode(CheckBoxTreeNode sourceNode, bool suspendLayout)
        {
            if (suspendLayout)
            {
                SuspendTreesLayout();
            }

            string sourcePath = SyncTree.Utility.GetNodePath(sourceTreeView, sourceNode);
            string nodePath = sourcePath;
            if (sourceType == SelectedSource.Layer || sourceType == SelectedSource.Survey)
            {
                sourcePath = pathMapping.SrcToTargetPathMapping[sourcePath];
            }
            TreeNode targetNode = SyncTree.Utility.FindNode(targetTreeView, sourcePath);
            if (targetNode != null)
            {
                switch (sourceNode.State)
                {
                    case CheckBoxTreeNode.CheckState.Checked:
                        string nothestext = "";
                        ExtraInfoNode checkedNode = ExtraInfoManager.Manager.Find(nodePath);
                        // Join nodes only group the properties that come from a related table, so
                        // even when checked their target node stays gray and tagged Disabled,
                        // which blocks label edits and the dropdown arrow.
                        if (checkedNode.Type != NodeType.Join)
                        {
                            targetNode.ForeColor = TREENODE_ENABLED_COLOR;
                            targetNode.Tag = TREENODE_ENABLED;
                        }
                        else
                        {
                            targetNode.ForeColor = TREENODE_DISABLED_COLOR;
                            targetNode.Tag = TREENODE_DISABLED;
                        }

                        // Layer holder and survey roots take the first target schema's name, or
                        // the localized default schema name when the target has no schemas.
                        if (checkedNode.Type == NodeType.LayerHolder || checkedNode.Type == NodeType.Survey)
                        {
                            if (checkedNode.Schemas != null && checkedNode.Schemas.Count > 0)
                            {
                                targetNode.Text = checkedNode.Schemas[0].Name;
                            }
                            else
                            {
                                targetNode.Text = LocalizedStrings.GetString("BulkCopyForm.DefaultSchemaName");
                            }
                            nothestext = targetNode.Text;
                        }
                        else if (checkedNode.Type == NodeType.LayerProperty || checkedNode.Type == NodeType.LayerGeometryProperty)
                        {
                            // Find the join prefix at the start of the name to determine if it's from a join
                            string joinname = "";
                            bool uniquename = false;

                            foreach (JoinData joindata in extensions.Joins)
                            {
                                string joinindicator = joindata.Name + joindata.Delimiters;
                                // String.Compare with a length compares only the first
                                // joinindicator.Length characters, so this is a prefix test, and
                                // the first join whose prefix matches wins.
                                if (string.Compare(joinindicator, 0, sourceNode.Text, 0, joinindicator.Length) == 0)
                                {
                                    joinname = sourceNode.Text.Substring(joinindicator.Length);
                                    break; 
                                }
                            }

                            if (joinname != "")
                            {
                                //Find if name exists in property list
                                TreeNodeCollection nodes = sourceTreeView.Nodes[0].Nodes[0].Nodes;
                                uniquename = false;
                                foreach (TreeNode nodename in nodes)
                                {
                                    if (nodename.Text == joinname)
                                    {
                                        uniquename = true;
                                        break;
                                    }
                                }

                                if (uniquename)
                                {
                                    targetNode.Text = joinname + "_1";
                                }
                                else
                                {
                                    targetNode.Text = joinname;
                                }

                                nothestext = targetNode.Text;
                            }
                            else
                            {
                                targetNode.Text = sourceNode.Text;
                                nothestext = targetNode.Text;
                            }
                        }
                        else
                        {
                            targetNode.Text = sourceNode.Text;
                            nothestext = targetNode.Text;
                        }

                        // The final target text is also recorded as the ExtraInfo target name,
                        // which refreshes the candidate lists beneath this node.
                        UpdateExtraInfoNode(targetNode, nothestext);
                        break;

                    // A partially checked node takes the same enable rule as a checked one, but
                    // always copies the source text without the schema or join renaming.
                    case CheckBoxTreeNode.CheckState.PatialChecked:
                        ExtraInfoNode partialcheckedNode = ExtraInfoManager.Manager.Find(nodePath);
                        if (partialcheckedNode.Type != NodeType.Join)
                        {
                            targetNode.ForeColor = TREENODE_ENABLED_COLOR;
                            targetNode.Tag = TREENODE_ENABLED;
                        }
                        else
                        {
                            targetNode.ForeColor = TREENODE_DISABLED_COLOR;
                            targetNode.Tag = TREENODE_DISABLED;
                        }

                        targetNode.Text = sourceNode.Text;
                        UpdateExtraInfoNode(targetNode, sourceNode.Text);
                        break;

                    // An unchecked source node turns its target gray, tags it Disabled and
                    // replaces its text with SyncTree's placeholder for its level: schema, class
                    // or property.
                    case CheckBoxTreeNode.CheckState.Unchecked:
                        targetNode.ForeColor = TREENODE_DISABLED_COLOR;
                        targetNode.Tag = TREENODE_DISABLED;

                        switch (sourceNode.Type)
                        {
                            case NodeType.Schema:
                            case NodeType.LayerHolder:
                            case NodeType.Survey:
                                targetNode.Text = SyncTree.Utility.DefaultSchemaText;
                                break;

                            case NodeType.Table:
                            case NodeType.Class:
                            case NodeType.Layer:
                            case NodeType.SurveyPointClass:
                                targetNode.Text = SyncTree.Utility.DefaultClassText;
                                break;

                            case NodeType.Property:
                            case NodeType.Geometry:
                            case NodeType.LayerProperty:
                            case NodeType.Join:
                            case NodeType.Calculated:
                            case NodeType.LayerGeometryProperty:
                                targetNode.Text = SyncTree.Utility.DefaultPropertyText;
                                break;
                        }
                        break;
                }
            }

            if (suspendLayout)
            {
                ResumeTreesLayout();
            }
        }

        private void sourceTreeView_AfterNodeCheckStateChange(object sender, CheckBoxTreeNodeStateChangeEventArgs e)
        {
            CheckBoxTreeNode sourceNode = e.Node;

            // UpdateTargetNode runs only when either the event's State or the node's current State
            // is Unchecked; a change between Checked and PatialChecked leaves the target node as
            // it is.
            if (sourceNode.State != CheckBoxTreeNode.CheckState.Unchecked && e.State != CheckBoxTreeNode.CheckState.Unchecked)
            {
                return;
            }

            UpdateTargetNode(sourceNode, true);
        }

        public bool EnableDefaultValueSetting
        {
            set
            {
            }
        }

        /// <summary>
        /// Shows the destination context menu at the given point relative to the sending control,
        /// which must be a Control.
        /// </summary>
        public void PopupMenu(object sender, int x, int y)
        {
            DestinationContextMenu.Show((Control)sender, x, y);
        }

        public void SetPopupMenu(object sender)
        {
            ((Control)sender).ContextMenuStrip = DestinationContextMenu;
        }

        public CheckBox GetIgnoreInsertErrors()
        {
            return IgnoreInsertErrors;
        }

        public CheckBox GetIgnoreUnmatchedData()
        {
            return IgnoreUnmatchedData;
        }

        public CheckBox GetIgnoreCoordinateSystem()
        {
            return IgnoreCoordinateSystem;
        }

        #endregion

        #region private member functions

        /// <summary>
        /// Fills both pickers. The source combo tree gets the names kept by IntializeConnection,
        /// and the target combo gets every registered data store whose connection passes
        /// ValidateTargetConnection and is not a survey data store. A session is started on each
        /// store to obtain its connection.
        /// </summary>
        private void InitConnection()
        {
            sourceConnectionName.Populate(mConnectionNames);
            
            IGWSFeatureSourceCollection fsCol = gws.FeatureSourceCollection;
            
            targetConnectionName.Items.Clear();

            foreach (string dataStoreName in fsCol.Names)
            {
                IConnection connection = fsCol.Find(dataStoreName).StartSession().Connection;
                // For ArcSDE and ODBC are read-only.
                if (ValidateTargetConnection(connection) && !SurveyEngine.IsValidSurveyDataStore(connection))
                {
                    targetConnectionName.Items.Add(dataStoreName);
                }
            }
        }

        /// <summary>
        /// Must be called before the form is shown, since the Load handler reads mConnectionNames
        /// and gws. connectionNames and connections are parallel lists matched by index. Only
        /// connections that pass ValidateSourceConnection are offered as sources, but every
        /// connection is wrapped, connected and registered in gws under its name. For example,
        /// names [A, B] where only A passes gives sources [A], with both A and B registered.
        /// </summary>
        public IGWS IntializeConnection(List<string> connectionNames, List<IConnection> connections)
        {
            mConnectionNames = new List<string>();
            int index = 0;
            foreach (IConnection conn in connections)
            {
                if (ValidateSourceConnection(conn))
                {
                    mConnectionNames.Add(connectionNames[index]);
                }
                index++;
            }

            gws = new IGWS();
            IGWSFeatureSourceCollection fsCol = gws.FeatureSourceCollection;
            
            // Get all existing data sources.
            for (int i = 0; i < connectionNames.Count; i++)
            {
                IGWSFeatureSource fs = IGWSFeatureSource.Create(connections[i]);
                fs.Connect();
                fsCol.Add(connectionNames[i], fs);
            }

            return gws;
        }

        /// <summary>
        /// Loads the popup's values for one ExtraInfo node: schema-level types list the candidate
        /// schemas, class-level types the candidate classes, and property-level types the candidate
        /// properties. Join nodes, or null lists, produce an empty array, and an empty array keeps
        /// the popup closed.
        /// </summary>
        private void InitDropDown(ExtraInfoNode node)
        {
            List<string> options = new List<string>();

            switch (node.Type)
            {
                case NodeType.Schema:
                case NodeType.LayerHolder:
                case NodeType.Survey:
                    if (node.Schemas != null)
                    {
                        foreach (FeatureSchema schema in node.Schemas)
                        {
                            options.Add(schema.Name);
                        }
                    }
                    break;

                case NodeType.Table:
                case NodeType.Class:
                case NodeType.Layer:
                case NodeType.SurveyPointClass:
                    if (node.Classes != null)
                    {
                        foreach (ClassDefinition cls in node.Classes)
                        {
                            options.Add(cls.Name);
                        }
                    }
                    break;

                case NodeType.Property:
                case NodeType.Geometry:
                case NodeType.LayerProperty:
                case NodeType.Calculated:
                case NodeType.LayerGeometryProperty:
                    if (node.Properties != null)
                    {
                        foreach (PropertyDefinition prop in node.Properties)
                        {
                            options.Add(prop.Name);
                        }
                    }
                    break;
            }

            this.options.Values = options.ToArray();
        }

        /// <summary>
        /// Computes the same candidate names as InitDropDown, but starts from a target node;
        /// DrawNode uses the count to decide whether to draw the arrow. An empty path is not looked
        /// up in the mapping, and a path with no ExtraInfo entry yields an empty list.
        /// </summary>
        private List<string> GetTargetNodeValues(TreeNode targetNode)
        {
            string targetPath = SyncTree.Utility.GetNodePath(targetTreeView, targetNode);
            if (sourceType == SelectedSource.Layer || sourceType == SelectedSource.Survey)
            {
                if (!string.IsNullOrEmpty(targetPath))
                {
                    targetPath = pathMapping.TargetToSrcPathMapping[targetPath];
                }
            }

            ExtraInfoNode node = ExtraInfoManager.Manager.Find(targetPath);
            List<string> values = new List<string>();
            if (node != null)
            {
                switch (node.Type)
                {
                    case NodeType.Schema:
                    case NodeType.LayerHolder:
                    case NodeType.Survey:
                        if (node.Schemas != null)
                        {
                            foreach (FeatureSchema schema in node.Schemas)
                            {
                                values.Add(schema.Name);
                            }
                        }
                        break;

                    case NodeType.Table:
                    case NodeType.Class:
                    case NodeType.Layer:
                    case NodeType.SurveyPointClass:
                        if (node.Classes != null)
                        {
                            foreach (ClassDefinition cls in node.Classes)
                            {
                                values.Add(cls.Name);
                            }
                        }
                        break;

                    case NodeType.Property:
                    case NodeType.Geometry:
                    case NodeType.LayerProperty:
                    case NodeType.Calculated:
                    case NodeType.LayerGeometryProperty:
                        if (node.Properties != null)
                        {
                            foreach (PropertyDefinition prop in node.Properties)
                            {
                                values.Add(prop.Name);
                            }
                        }
                        break;
                }
            }
            return values;
        }

        private void button4_Click(object sender, EventArgs e)
        {
            // Close goes through BulkCopyForm_FormClosing, which keeps the form open while a copy
            // is running.
            Close();
        }

        /// <summary>
        /// Resolves the selected source name in gws and returns the connection of a newly started
        /// session; empty text returns null. The selected node must not be null.
        /// </summary>
        private IConnection GetSourceConnection()
        {
            if (sourceConnectionName.SelectedNode.Text == "")
            {
                return null;
            }

            IGWSFeatureSourceCollection fsCol = gws.FeatureSourceCollection;
       
            IGWSFeatureSource fs = fsCol.Find(sourceConnectionName.SelectedNode.Text);
            IGWSFeatureSourceSession fsSession = fs.StartSession();
            IConnection connection = fsSession.Connection;
            return connection;
        }

        /// <summary>
        /// Same lookup for the target, by the sorted combo's text at SelectedIndex; no selection
        /// returns null.
        /// </summary>
        private IConnection GetTargetConnection()
        {
            if (targetConnectionName.SelectedIndex == -1)
            {
                return null;
            }

            IGWSFeatureSourceCollection fsCol = gws.FeatureSourceCollection;
            string str = targetConnectionName.Items[targetConnectionName.SelectedIndex].ToString();
       
            IGWSFeatureSource fs = fsCol.Find(str);
            IGWSFeatureSourceSession fsSession = fs.StartSession();
            IConnection connection = fsSession.Connection;
            return connection;
        }

        private void ReopenTargetConnection()
        {
             IGWSFeatureSourceCollection fsCol = gws.FeatureSourceCollection;
           if (targetConnectionName.SelectedIndex != -1)
            {
                IGWSFeatureSource fs = fsCol.Find(targetConnectionName.Items[targetConnectionName.SelectedIndex].ToString());
                if (fs != null)
                {
                    fs.Disconnect();
                    fs.StartSession();
                }
            }
        }

        /// <summary>
        /// Disabling remembers the version combos' enabled states so that enabling restores them
        /// rather than forcing them on; a combo disabled because the provider lacks long
        /// transactions stays disabled after a copy. A call with false must therefore come before
        /// the matching call with true.
        /// </summary>
        private void EnableControls(bool enable)
        {
            if (enable)
            {
                sourceVersion.Enabled = sourceVersionEnableState;
                targetVersion.Enabled = targetVersionEnableState;
            }
            else
            {
                sourceVersionEnableState = sourceVersion.Enabled;
                targetVersionEnableState = targetVersion.Enabled;

                sourceVersion.Enabled = enable;
                targetVersion.Enabled = enable;
            }


            sourceConnectionName.Enabled = enable;
            targetConnectionName.Enabled = enable;
            startCopyButton.Enabled = enable;
        }

        /// <summary>
        /// Shows the current log content modally, then deletes the log file once the window is
        /// closed.
        /// </summary>
        private void DisplayLogFile()
        {
            // Displays the log file.
            LogFileWindow logWindow = new LogFileWindow();
            logWindow.Log = LogFileHelper.Instance.Content;
            logWindow.ShowDialog(this);

            // Remove the log file.
            File.Delete(LogFileHelper.Instance.LogFilename);
        }

        /// <summary>
        /// Validates a Bulk Copy setting before copying.
        /// </summary>
        /// <param name="bulkCopy">The Bulk Copy object.</param>
        /// <returns>
        /// If the setting is valid, return true; otherwise, return false.
        /// </returns>
        public static bool IsValidBulkCopySetting(BulkCopy bulkCopy)
        {
            IConnection sourceConnection = bulkCopy.SourceConnection;
            IConnection targetConnection = bulkCopy.TargetConnection;
            if (sourceConnection == null && sourceType != SelectedSource.Layer && sourceType != SelectedSource.Survey
                || targetConnection == null)
            {
                ExceptionHandler.Handler.LogMessage(LocalizedStrings.GetString("BulkCopyForm.LayerAndConnectionNotSetErrorMsg"));
                return false;
            }

            if (bulkCopy.MappingSchemas.Count == 0)
            {
                ExceptionHandler.Handler.LogMessage(LocalizedStrings.GetString("BulkCopyForm.NoItemSelected"));
                return false;
            }

            if (!targetConnection.SchemaCapabilities.SupportsMultipleSchemas && bulkCopy.MappingSchemas.Count > 1)
            {
                ExceptionHandler.Handler.LogMessage(LocalizedStrings.GetString("BulkCopyForm.NotSupportMultipleSchemasCopy"));
                return false;
            }

            if (sourceConnection != null && sourceConnection.ConnectionString.Equals(targetConnection.ConnectionString) &&
                !ExceptionHandler.Handler.Warn(LocalizedStrings.GetString("BulkCopyForm.SourceTargetDuplicate")))
            {
                return false;
            }

            return true;
        }


        /// <summary>
        /// Sets classLayerLabel with updated information.
        /// </summary>
        /// <param name="value">
        /// A String contains updated information.
        /// </param>
        public void SetClassLayerLabel(string value)
        {
            classLayerLabel.Text = value;
        }

        /// <summary>
        /// Sets sourceCoordSysLabel with updated information.
        /// </summary>
        /// <param name="value">
        /// A String contains updated information.
        /// </param>
        public void SetSourceCoordSys(string value)
        {
            sourceCoordSysLabel.Text = value;
        }

        /// <summary>
        /// Sets filterInfoLabel with updated information.
        /// </summary>
        /// <param name="value">
        /// A String contains updated information.
        /// </param>
        public void SetFilterInfo(string value)
        {
            filterInfoLabel.Text = value;
        }

        /// <summary>
        /// Sets targetCoordSysLabel with updated information.
        /// </summary>
        /// <param name="value">
        /// A String contains updated information
        /// </param>
        public void SetTargetCoordSys(string value)
        {
            targetCoordSysLabel.Text = value;
        }
        #endregion

        #region Properties

        public MgLayerBase CurrentLayer
        {
            get { return currentLayer; }
        }

        /// <summary>
        /// Bulk Copy Configuration
        /// </summary>
        public BulkCopyConfiguration Configuration
        {
            get { return configuration; }
            set { configuration = value; }
        }

        public string SourceConnection
        {
            get { return sourceConnection; }
        }

        public string TargetConnection
        {
            get { return targetConnection; }
        }

        /// <summary>
        /// Filled lazily from the source connection on first access, and the cached collection is
        /// returned afterwards, even if the source selection changes later.
        /// </summary>
        public FeatureSchemaCollection SourceSchemas
        {
            get
            {
                if (sourceSchemas == null)
                {
                    sourceSchemas = CopyManager.GetSchemas(GetSourceConnection());
                }

                return sourceSchemas;
            }
        }

        public FeatureSchemaCollection TargetSchemas
        {
            get { return targetSchemas; }
        }

        public CoordinateSystemOverride SourceCoordSystemOverride
        {
            get { return sourceCoordSystemOverride; }
            set { sourceCoordSystemOverride = value; }
        }

        public CoordinateSystemOverride TargetCoordSystemOverride
        {
            get { return targetCoordSystemOverride; }
            set { targetCoordSystemOverride = value; }
        }

        #endregion

        #region Validate
        /// <summary>
        /// Checks one target name for emptiness, length and reserved characters. maxIndex is the
        /// tree depth given by CheckNames: 0 for schema, 1 for class and 2 for property. maxLen and
        /// reservedChars are returned so the caller can build its error text. A null name counts as
        /// valid and leaves both outputs as they were.
        /// </summary>
        private bool ValidateName(string name, int maxIndex, IConnection connection, ref int maxLen, ref string reservedChars)
        {
            bool valid = true;
            if (name == null) return true;
            maxLen = -1;
            reservedChars = "";
            int length = name.Length;
            string nameStr = name;

            if (length <= 0)
            {
                valid = false;
            }

            // Shape file properties use the 12-character limit instead of MAX_NAME[2]. A
            // 13-character property name such as "ABCDEFGHIJKLM" is rejected, and 12 is reported
            // as the limit.
            if (2 == maxIndex && true == connection.ConnectionInfo.ProviderName.ToUpper().Contains(SHP_PROVIDER_NAME))
            {
                maxLen = MAX_NAME_SHP;
            }
            else
            {
                maxLen = MAX_NAME[maxIndex];
            }

            if (length > maxLen)
            {
                valid = false;
            }

            reservedChars = connection.SchemaCapabilities.ReservedCharactersForName;
            // ShapeFile
            if (connection.ConnectionInfo.ProviderName.ToUpper().Contains(SHP_PROVIDER_NAME) && 1 == maxIndex)
            {
                foreach (char c in Path.GetInvalidFileNameChars())
                {
                    if (c != 0 && c != 13 && c != 10 && !reservedChars.Contains(c.ToString()))
                    {
                        reservedChars += c;
                    }
                }
            }

            // A null reserved set from the provider means no characters are reserved, and it is
            // reported as an empty string.
            if (reservedChars != null)
            {
                for (int i = 0; i < length; ++i)
                {
                    if (reservedChars.Contains(nameStr[i].ToString()))
                    {
                        valid = false;
                        break;
                    }
                }
            }
            else
            {
                reservedChars = "";
            }

            return valid;
        }

        /// <summary>
        /// Validates the target names of checked and partially checked source nodes at schema,
        /// class and property depth, stopping at the first failure. The failing ExtraInfo entry is
        /// looked up by source path, and the target node at the same path is selected and put into
        /// label edit so the user can correct it.
        /// </summary>
        private bool CheckNames(IConnection connection)
        {
            bool valid = true;
            int maxLen = -1;
            string reservedChars = "";
            TreeNode invalidNode = null;

            foreach (CheckBoxTreeNode n1 in sourceTreeView.Nodes)
            {
                if (n1.State != CheckBoxTreeNode.CheckState.Unchecked)
                {
                    if (!valid)
                        break;
                    string path = SyncTree.Utility.GetNodePath(sourceTreeView, n1);
                    ExtraInfoNode item = ExtraInfoManager.Manager.Find(path);
                    if (!ValidateName(item.TargetName, 0, connection, ref maxLen, ref reservedChars))
                    {
                        invalidNode = SyncTree.Utility.FindNode(targetTreeView, path);
                        valid = false;
                        break;
                    }
                    foreach (CheckBoxTreeNode n2 in n1.Nodes)
                    {
                        if (n2.State != CheckBoxTreeNode.CheckState.Unchecked)
                        {
                            if (!valid)
                                break;
                            path = SyncTree.Utility.GetNodePath(sourceTreeView, n2);
                            ExtraInfoNode n = ExtraInfoManager.Manager.Find(path);
                            if (!ValidateName(n.TargetName, 1, connection, ref maxLen, ref reservedChars))
                            {
                                invalidNode = SyncTree.Utility.FindNode(targetTreeView, path);
                                valid = false;
                                break;
                            }
                            foreach (CheckBoxTreeNode n3 in n2.Nodes)
                            {
                                if (n3.State != CheckBoxTreeNode.CheckState.Unchecked)
                                {
                                    path = SyncTree.Utility.GetNodePath(sourceTreeView, n3);
                                    ExtraInfoNode n4 = ExtraInfoManager.Manager.Find(path);
                                    if (!ValidateName(n4.TargetName, 2, connection, ref maxLen, ref reservedChars))
                                    {
                                        invalidNode = SyncTree.Utility.FindNode(targetTreeView, path);
                                        valid = false;
                                        break;
                                    }
                                }
                            }
                        }
                    }
                }
            }

            if (!valid)
            {
                // The localized message receives the reserved characters and the length limit from
                // the failing ValidateName call.
                string tmp = string.Format(InvalidTargetName, reservedChars, maxLen);
                ExceptionHandler.Handler.LogMessage(tmp);

                if (invalidNode != null)
                {
                    targetTreeView.SelectedNode = invalidNode;
                    invalidNode.BeginEdit();
                }

                return false;
            }

            return true;
        }

        #endregion

        #region Event Handlers

        /// <summary>
        /// Builds the copy from the form's state, in order: it validates names, sets up the source
        /// (connection or feature reader) and both spatial context readers, sets the options, asks
        /// CopyManager to build the mappings, validates the result, asks for confirmation, and then
        /// schedules the actual run.
        /// </summary>
        private void startCopyButton_Click(object sender, EventArgs e)
        {
            IConnection connection = GetTargetConnection();
            if (connection == null || sourceType == SelectedSource.Unselected)
            {
                ExceptionHandler.Handler.LogMessage(LocalizedStrings.GetString("BulkCopyForm.ConnectionNotSetErrorMsg"));
                return;
            }

            if (!CheckNames(connection))
            {
                return;
            }

            // Each copy writes to a newly named log file, which SynchronizeBulkCopyEnd and
            // DisplayLogFile rely on.
            bulkCopy.LogFile = LogFileHelper.Instance.NewLogFileName;
            // The reader is cleared first, so a connection source never reuses a feature reader
            // left from an earlier layer copy.
            bulkCopy.SourceFeatureReader = null;
            MgFeatureService featureService = AcMapServiceFactory.GetService(MgServiceType.FeatureService) as MgFeatureService;

            // For data store
            if (sourceType == SelectedSource.Connection)
            {
                // Creates the source spatial contexts.
                MgResourceIdentifier resourceIdentifier = new MgResourceIdentifier("Library://" + selectedText + ".FeatureSource");
                MgSpatialContextReader spatialContextReader = featureService.GetSpatialContexts(resourceIdentifier, false);

                // Wraps the spatial contexts with the source coordinate system override.
                SpatialContextReaderWrapper spatialContextReaderWrapper =
                    new SpatialContextReaderWrapper(spatialContextReader, sourceCoordSystemOverride);
                bulkCopy.SourceSpatialContexts = spatialContextReaderWrapper;

                // Sets source connection.
                bulkCopy.SourceConnection = GetSourceConnection();
            }
            // For layers
            else
            {
                // Creates source feature reader.
                MgFeatureQueryOptions query = new MgFeatureQueryOptions();
                // For layer and survey sources, the query selects only the checked properties,
                // walking schema, class and property levels and skipping unchecked nodes at each
                // level. A join node contributes its checked children rather than its own name.
                foreach (CheckBoxTreeNode schemaNode in sourceTreeView.Nodes)
                {
                    if (schemaNode.State == CheckBoxTreeNode.CheckState.Unchecked)
                    {
                        continue;
                    }

                    foreach (CheckBoxTreeNode classNode in schemaNode.Nodes)
                    {
                        if (classNode.State == CheckBoxTreeNode.CheckState.Unchecked)
                        {
                            continue;
                        }

                        foreach (CheckBoxTreeNode propertyNode in classNode.Nodes)
                        {
                            if (propertyNode.State == CheckBoxTreeNode.CheckState.Unchecked)
                            {
                                continue;
                            }

                            if (propertyNode.Type == NodeType.Join)
                            {
                                foreach (CheckBoxTreeNode ithjoinchild in propertyNode.Nodes)
                                {
                                    if (ithjoinchild.State != CheckBoxTreeNode.CheckState.Unchecked)
                                    {
                                        query.AddFeatureProperty(ithjoinchild.Text);
                                    }
                                }
                            }
                            else
                            {
                                query.AddFeatureProperty(propertyNode.Text);
                            }
                        }
                    }
                }

                // Sets filter from source connection for survey points.
                if (sourceType == SelectedSource.Survey)
                {
                    QualifiedDataName dataName = sourceConnectionName.SelectedDataName;
                    if (dataName != null && dataName is SurveyPointsDataName)
                    {
                        SurveyPointsDataName surveyPointDataName = dataName as SurveyPointsDataName;
                        string filter = BuildFilterFromQualifiedDataName(surveyPointDataName);
                        if (!string.IsNullOrEmpty(filter))
                        {
                            query.SetFilter(filter);
                        }
                    }
                }

                MgFeatureReader featureReader = currentLayer.SelectFeatures(query);
                FeatureReaderWrapper featureReaderWrapper = new FeatureReaderWrapper(featureReader);
                bulkCopy.SourceFeatureReader = featureReaderWrapper;

                // Creates source spatial contexts.
                MgResourceIdentifier id = new MgResourceIdentifier(currentLayer.GetFeatureSourceId());
                MgSpatialContextReader spatialContextReader = featureService.GetSpatialContexts(id, false);
                SpatialContextReaderWrapper spatialContextReaderWrapper =
                    new SpatialContextReaderWrapper(spatialContextReader, sourceCoordSystemOverride, AcMapMap.GetCurrentMap().GetMapSRS());
                bulkCopy.SourceSpatialContexts = spatialContextReaderWrapper;
            }

            // Creates target spatial contexts.
            string str = targetConnectionName.Items[targetConnectionName.SelectedIndex].ToString();
            MgResourceIdentifier id2 = new MgResourceIdentifier("Library://" + str + ".FeatureSource");
            MgSpatialContextReader spatialContextReader2 = featureService.GetSpatialContexts(id2, false);
            SpatialContextReaderWrapper spatialContextReaderWrapper2 =
                new SpatialContextReaderWrapper(spatialContextReader2, targetCoordSystemOverride);

            bulkCopy.TargetSpatialContexts = spatialContextReaderWrapper2;
            bulkCopy.TargetConnection = GetTargetConnection();

            // For sqlite copy handling
            bool connIsSQLiteCopy = false;
            // A copy between identical connection objects on a SQLite provider is flagged so that
            // GetBulkCopyFromTree can handle a copy within one database. For layer sources
            // SourceConnection is not set here, so the flag stays false.
            if(bulkCopy.TargetConnection != null && bulkCopy.SourceConnection != null)
            {
                 if (bulkCopy.TargetConnection.Equals(bulkCopy.SourceConnection))
                 {
                        string pName = bulkCopy.TargetConnection.ConnectionInfo.ProviderName.ToUpper();
                        if (pName.Contains("SQLITE"))
                        {
                            connIsSQLiteCopy = true;
                        }
                 }
            }

            // End sqlite copy handling

            bulkCopy.TargetTessellationTolerance = Autodesk.Gis.Utility.DataConversion.LocaleSpecificStringToDouble(ArcChordDistance.Text);
            double arc_chord_dist = DataConversion.LocaleSpecificStringToDouble(ArcChordDistance.Text);
            // Polyline points are returned only when the arc chord distance is zero and
            // IgnoreUnmatchedData is unchecked: text "0" with the box unchecked gives true, while
            // "0.5", or "0" with the box checked, gives false.
            bool return_polypoints = (arc_chord_dist == 0.0 && !this.IgnoreUnmatchedData.Checked);

            BulkCopyWP bulkCopyWP = new BulkCopyWP();
            bulkCopyWP.SetArcSegmentationState(return_polypoints);

            bulkCopy.Options = (int) CopyManager.SetOptions(IgnoreInsertErrors.Checked, IgnoreUnmatchedData.Checked, IgnoreCoordinateSystem.Checked, return_polypoints);
            bulkCopy.TransactionSize = DEFAULT_TRANSACTION_SIZE;
            bulkCopy.TargetTessellationTolerance = arc_chord_dist;

            // The result replaces the field. A null result is replaced by a fresh BulkCopy with
            // the default transaction size and the entered tolerance, so the form always holds a
            // usable object for the next attempt.
            bulkCopy = CopyManager.GetBulkCopyFromTree(bulkCopy, sourceTreeView, targetTreeView, currentLayer, true, connIsSQLiteCopy);
            
            if (bulkCopy == null)
            {
                bulkCopy = new BulkCopy();
                bulkCopy.TransactionSize = DEFAULT_TRANSACTION_SIZE;
                bulkCopy.TargetTessellationTolerance = arc_chord_dist;
                return;
            }
            else if (!IsValidBulkCopySetting(bulkCopy))
            {
                return;
            }

            // The start warning appears until the user clears its "show again" option. The choice
            // is kept whether the dialog is confirmed or cancelled.
            if (showAgain)
            {
                BulkCopyStartWarningDialog warningDialog = new BulkCopyStartWarningDialog();
                if (warningDialog.ShowDialog(this) != DialogResult.OK)
                {
                    showAgain = warningDialog.ShowAgain;
                    return;
                }
                else
                {
                    showAgain = warningDialog.ShowAgain;
                }
            }

            // The progress dialog is shown without blocking, and its cancel event feeds
            // copyCancelled. _isFirstCallback is reset so the first progress callback of this run
            // switches the dialog into its data phase.
            progressDialog = new BulkCopyProgressDialog();
            progressDialog.CopyCancelled += new EventHandler(progressDialog_CopyCancelled);
            _isFirstCallback = true;
            progressDialog.Show(this);

            // The copy is not started here: the timer's Tick runs it after this handler returns,
            // so the message loop gets to show the progress dialog before the blocking Execute
            // call.
            _scheduleTimer.Enabled = true;
  
        }

        /// <summary>
        /// Converts a survey point selection into an FDO IN filter on the survey object id column.
        /// The engine is found by the data store's feature source name, and a localized exception
        /// is thrown when none matches. The project, survey and point group are resolved only for
        /// names that are not empty.
        /// </summary>
        private string BuildFilterFromQualifiedDataName(SurveyPointsDataName dataName)
        {
            SurveyEngine engine = null;
            List<SurveyEngine> engines = SurveyEngine.SurveyEngines;

            foreach (SurveyEngine ithEngine in engines)
            {
                if (ithEngine.FeatureSourceId.Name == dataName.FeatureSource)
                {
                    engine = ithEngine;
                    break;
                }
            }

            if (engine == null)
            {
                throw new Exception(LocalizedStrings.GetString("BulkCopyForm.InvalidSurveyEngine"));
            }

            SurveyProject project = null;
            if (!string.IsNullOrEmpty(dataName.Project))
            {
                project = engine.Project(dataName.Project);
            }

            Survey survey = null;
            if (!string.IsNullOrEmpty(dataName.Survey))
            {
                // A survey name is looked up within its project's ObjectId, and a point group
                // within the project (and survey, when given), so these names expect a project
                // name as well.
                survey = engine.Survey(dataName.Survey, project.ObjectId);
            }

            SurveyPointGroup pointGroup = null;
            if (!string.IsNullOrEmpty(dataName.PointGroup))
            {
                if (survey != null)
                {
                    pointGroup = engine.PointGroup(dataName.PointGroup, project.ObjectId, survey.ObjectId);
                }
                else
                {
                    pointGroup = engine.PointGroup(dataName.PointGroup, project.ObjectId);
                }
            }

            SurveyPointCollection points = null;
            // With ShowUnclassifiedPoints, the unclassified points of the narrowest scope are
            // used: the engine, the project or the survey. Otherwise a named point group wins,
            // then the narrowest of engine, project and survey.
            if (dataName.ShowUnclassifiedPoints)
            {
                if (project == null)
                {
                    points = engine.UnclassifiedPoints;
                }
                else
                {
                    if (survey == null)
                    {
                        SurveyPointGroup ithGroup = project.UnclassifiedPointGroup;
                        points = ithGroup.Points;
                    }
                    else
                    {
                        SurveyPointGroup ithGroup = survey.UnclassifiedPointGroup;
                        points = ithGroup.Points;
                    }
                }
            }
            else if (pointGroup != null)
            {
                points = pointGroup.Points;
            }
            else if (project == null)
            {
                points = engine.Points;
            }
            else if (survey == null)
            {
                points = project.Points;
            }
            else
            {
                points = survey.Points;
            }

            InCondition filter = new InCondition();

            // OBJECTID !!!!
            Identifier prop = new Identifier(SurveyEngine.OBJECT_ID_COL_NAME);
            filter.PropertyName = prop;

            ValueExpressionCollection values = filter.Values;
            // Each point's ObjectId becomes an Int64 value in the IN list. When no points are
            // found, the single value -1 is listed, so the IN list is never empty.
            if (points != null && points.Count > 0)
            {
                foreach (SurveyPoint ithPoint in points)
                {
                    DataValue value = new Int64Value(ithPoint.ObjectId);
                    values.Add(value);
                }
            }
            else
            {
                DataValue value = new Int64Value(-1);
                values.Add(value);
            }

            if (filter != null)
            {
                return filter.ToString();
            }

            return "";
        }

        private void _scheduleTimer_Tick(object sender, EventArgs e)
        {
            // The timer disables itself first, so the copy starts exactly once per click. Start
            // and end then run one after the other on the UI thread.
            _scheduleTimer.Enabled = false;
            SynchronizeBulkCopyStart();
            SynchronizeBulkCopyEnd();
        }

        /// <summary>
        /// Runs the copy synchronously. It resets the cancel flag, count, status and error, hooks
        /// the progress callback for the duration of Execute, and records any exception instead of
        /// throwing it so that SynchronizeBulkCopyEnd can report it.
        /// </summary>
        private void SynchronizeBulkCopyStart()
        {
            copyCancelled = false;
            this.UseWaitCursor = true;

            // Disable all controls except for the Close button and Help button.
            EnableControls(false);

            // Reset copy configuration state.
            copiedNum = 0;
            copySucceed = true;
            exceptionCausedByCopy = null;

            // Start Copy.
            copying = true;

            try
            {
                bulkCopy.ObjectAdded += new ObjectAddedEventHandler(bulkCopy_ObjectAdded);
                copiedNum = bulkCopy.Execute(10);
                // The handler is removed on both the success and the failure path, so repeated
                // copies do not stack progress callbacks on the reused BulkCopy object.
                bulkCopy.ObjectAdded -= new ObjectAddedEventHandler(bulkCopy_ObjectAdded);

                string providername = bulkCopy.TargetConnection.ConnectionInfo.ProviderName;
                string pName = providername.ToUpper();
                // Providers are matched by substring in the upper-cased provider name. After the
                // reopen, a single-mapping copy renames the top visible target node to the schema
                // name that was actually written.
                if (pName.Contains("SDF") || pName.Contains("SHP") || pName.Contains("SQLITE"))
                {
                    // Close & reopen connecting so it will re-read the schema file list
                    bulkCopy.TargetConnection.Close();
                    bulkCopy.TargetConnection.Open();
                    MappingSchemaCollection mappingSchemaCollection = bulkCopy.MappingSchemas;
                    if (mappingSchemaCollection.Count == 1 && targetTreeView.Nodes.Count != 0)
                    {
                        MappingSchema mappingSchema = mappingSchemaCollection[0];
                        targetTreeView.TopNode.Text = mappingSchema.TargetSchemaName;
                    }
                }
            }
            catch (Exception exp)
            {
                exceptionCausedByCopy = exp;
                copySucceed = false;
                bulkCopy.ObjectAdded -= new ObjectAddedEventHandler(bulkCopy_ObjectAdded);
            }
        }

        /// <summary>
        /// Tears down the progress dialog and its cancel hook, re-enables the controls and clears
        /// the busy state, which unblocks closing. It then reports the outcome: a result dialog
        /// with the count when the copy succeeded or was cancelled, otherwise the stored exception.
        /// </summary>
        private void SynchronizeBulkCopyEnd()
        {
            if (progressDialog != null)
            {
                progressDialog.CopyCancelled -= new EventHandler(progressDialog_CopyCancelled);
                progressDialog.Close();
            }

            // Reenable all the controls.
            EnableControls(true);

            this.UseWaitCursor = false;

            copying = false;

            if (copySucceed || copyCancelled)
            {
                // Displays the copy result.
                BulkCopyResultInfoDialog copyResultInfoDialog = new BulkCopyResultInfoDialog();
                copyResultInfoDialog.CopiedNum = copiedNum;
                copyResultInfoDialog.ShowDialog(this);
            }
            else
            {
                ExceptionHandler.Handler.Push(exceptionCausedByCopy);
            }

            
            // Starts a new survey engine on the target data store.
            if (sourceType == SelectedSource.Connection)
            {
                string str = targetConnectionName.Items[targetConnectionName.SelectedIndex].ToString();
                Document doc = Application.DocumentManager.GetDocument(HostApplicationServices.WorkingDatabase);
                MgResourceIdentifier id2 = new MgResourceIdentifier("Library://" + str + ".FeatureSource");
                SurveyEngine.StartANewEngine(id2, doc);
            }
        }

        /// <summary>
        /// Progress callback raised by Execute on the UI thread. The first call moves the progress
        /// dialog to its data-copy phase.
        /// </summary>
        private void bulkCopy_ObjectAdded(IProgressArgs args)
        {
            if (_isFirstCallback)
            {
                if (progressDialog != null)
                {
                    progressDialog.StartCopyData();
                }
                _isFirstCallback = false;
            }

            Msg mmsg;
            int ret = 0;
            // Because the copy blocks the UI thread, every pending message for the thread is
            // pumped here (no window filter, full message range, remove flag 1), so the progress
            // dialog repaints and its cancel button can set copyCancelled. A -1 return ends the
            // pumping.
            while ((ret = PeekMessage(out mmsg, IntPtr.Zero, 0, 0, 1)) != 0)
            {
                if (-1 == ret)
                {
                    break;
                }

                TranslateMessage(ref mmsg);
                DispatchMessage(ref mmsg);
            }

            if (copyCancelled)
            {
                // A cancel request is passed back through the progress arguments; the copy itself
                // decides when to stop.
                args.Status = ProgressStatus.CancelRequested;
            }
        }

        /// <summary>
        /// A source must offer Select, DescribeSchema and GetSpatialContexts. The scan stops as
        /// soon as all three have been seen, in any order, and the provider name is then checked
        /// against the excluded providers.
        /// </summary>
        public static bool ValidateSourceConnection(IConnection connection)
        {
            /*
            Source data source connection supports
            Select commands
            supports describe schema commands
            supports get spatial contexts commands
            */
            bool hasBaseCapability = false;
            bool baseSelect = false, describeSchema = false, getSpatialContexts = false;

            foreach (int it in connection.CommandCapabilities.Commands)
            {
                CommandType cmd = (CommandType)it;
                if (cmd == CommandType.CommandType_Select)
                {
                    baseSelect = true;
                }

                if (CommandType.CommandType_DescribeSchema == cmd)
                {
                    describeSchema = true;
                }

                if (CommandType.CommandType_GetSpatialContexts == cmd)
                {
                    getSpatialContexts = true;
                }

                if (baseSelect)
                {
                    if (describeSchema)
                    {
                        if (getSpatialContexts)
                        {
                            hasBaseCapability = true;
                            break;
                        }
                    }
                }
            }

            // if has base capability, continue to check it.
            if (!hasBaseCapability)
            {
                return false;
            }

            //  Source Provider is not OSGEO.WMS and is not Autodesk.Raster
            string provider = connection.ConnectionInfo.ProviderName;
            return ValidateSourceProvider(provider);
        }

        public static bool ValidateSourceProvider(string providerName)
        {
            // The test is a case-insensitive substring match, so any provider name containing
            // "osgeo.wms" or "autodesk.raster" in any letter case is rejected as a source.
            string Name = providerName.ToUpper();
            if (Name.Contains("OSGEO.WMS") || Name.Contains("AUTODESK.RASTER"))
                return false;
            return true;
        }

        /// <summary>
        /// A target needs Select, Insert, DescribeSchema and GetSpatialContexts, and the scan stops
        /// once all four have been seen. Unlike sources, no provider is excluded by name.
        /// </summary>
        public static bool ValidateTargetConnection(IConnection connection)
        {
            /*
            Target data source connection supports
            Select and Insert commands
            supports describe schema commands
            supports get spatial contexts commands
            */
            bool hasBaseCapability = false;
            bool baseCommand = false, insertFunction = false,
                describeSchema = false, getSpatialContexts = false;
            foreach (int it in connection.CommandCapabilities.Commands)
            {
                CommandType cmd = (CommandType)it;
                if (cmd == CommandType.CommandType_Select)
                {
                    baseCommand = true;
                }

                if (CommandType.CommandType_Insert == cmd)
                {
                    insertFunction = true;
                }

                if (CommandType.CommandType_DescribeSchema == cmd)
                {
                    describeSchema = true;
                }

                if (CommandType.CommandType_GetSpatialContexts == cmd)
                {
                    getSpatialContexts = true;
                }

                if (baseCommand)
                {
                    if (insertFunction)
                    {
                        if (describeSchema)
                        {
                            if (getSpatialContexts)
                            {
                                hasBaseCapability = true;
                                break;
                            }
                        }
                    }
                }
            }

            return hasBaseCapability;
        }

        #endregion

        private void button5_Click(object sender, EventArgs e)
        {
            Autodesk.AutoCAD.ApplicationServices.Application.InvokeHelp(null, "bulk_copy_dialog_box");
        }

        /// <summary>
        /// Saves the current mapping to XML. The BulkCopy object is rebuilt from the trees before
        /// the file dialog opens (with false in place of the copy path's true), so the field is
        /// replaced even if the user then cancels. The tolerance is stored only when polyline
        /// points are not being returned.
        /// </summary>
        private void button2_Click(object sender, EventArgs e)
        {
            SaveFileDialog dialog = new SaveFileDialog();
            dialog.Filter = LocalizedStrings.GetString("BulkCopyForm.XMLFileDescription");
            dialog.DefaultExt = "xml";

            double arc_chord_dist = DataConversion.LocaleSpecificStringToDouble(ArcChordDistance.Text);
            bool return_polypoints = (arc_chord_dist == 0.0 && !this.IgnoreUnmatchedData.Checked);
            bulkCopy.Options = (int)CopyManager.SetOptions(IgnoreInsertErrors.Checked, IgnoreUnmatchedData.Checked, IgnoreCoordinateSystem.Checked, return_polypoints);
            bulkCopy = CopyManager.GetBulkCopyFromTree(bulkCopy, sourceTreeView, targetTreeView, currentLayer, false);
            if (!return_polypoints)
            {
                bulkCopy.TargetTessellationTolerance = arc_chord_dist;
            }

            if (dialog.ShowDialog(this) == DialogResult.OK)
            {
                // An existing read-only file is refused with a warning instead of letting WriteXml
                // fail; other write errors are shown with their message.
                if (File.Exists(dialog.FileName) && (File.GetAttributes(dialog.FileName) & (FileAttributes.ReadOnly)) == (FileAttributes.ReadOnly))
                {
                    MessageBox.Show(this, LocalizedStrings.GetString("SaveMapping.FileReadOnly"), LocalizedStrings.GetString("MessageBox.WarningTitle"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }

                try
                {
                    bulkCopy.WriteXml(dialog.FileName);
                }
                catch (Exception xmlException)
                {
                    MessageBox.Show(this, xmlException.Message, LocalizedStrings.GetString("MessageBox.WarningTitle"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
        }

        /// <summary>
        /// Loads a saved mapping into the current BulkCopy object. A read failure or a file with no
        /// mapping schemas is logged and stops the load, and a source and target must already be
        /// chosen, by the same rule as IsValidBulkCopySetting.
        /// </summary>
        private void button1_Click(object sender, EventArgs e)
        {
            OpenFileDialog dialog = new OpenFileDialog();
            dialog.Filter = LocalizedStrings.GetString("BulkCopyForm.XMLFileDescription");
            dialog.DefaultExt = "xml";

            if (dialog.ShowDialog(this) == DialogResult.OK)
            {
                try
                {
                    bulkCopy.ReadXml(dialog.FileName);
                }
                catch (Exception)
                {
                    ExceptionHandler.Handler.LogMessage(LocalizedStrings.GetString("BulkCopyForm.XMLFileErrorMsg"));
                    return;
                }

                if (bulkCopy.MappingSchemas.Count == 0)
                {
                    ExceptionHandler.Handler.LogMessage(LocalizedStrings.GetString("BulkCopyForm.XMLFileErrorMsg"));
                    return;
                }

                IConnection sourceConnection = null;
                if (sourceType == SelectedSource.Connection)
                {
                    sourceConnection = GetSourceConnection();
                }

                IConnection targetConnection = GetTargetConnection();
                if (sourceConnection == null && sourceType != SelectedSource.Layer && sourceType != SelectedSource.Survey
                    || targetConnection == null)
                {
                    ExceptionHandler.Handler.LogMessage(LocalizedStrings.GetString("BulkCopyForm.LayerAndConnectionNotSetErrorMsg"));
                    return;
                }

                // Both trees are frozen and collapsed while the mapping is applied, so the many
                // check and rename changes redraw only once.
                sourceTreeView.BeginUpdate();
                targetTreeView.BeginUpdate();
                sourceTreeView.CollapseAll();
                targetTreeView.CollapseAll();

                bool result = CopyManager.ApplyBulkCopyToTree(bulkCopy, sourceTreeView, targetTreeView);

                Dictionary<string, bool> dict;
                // The three option check boxes are restored from the saved option bits by their
                // dictionary keys; the tolerance box is not touched.
                dict = CopyManager.GetOptions((BulkCopyOptions)bulkCopy.Options);
                IgnoreInsertErrors.Checked = dict["ignore_insert_errors"];
                IgnoreUnmatchedData.Checked = dict["ignore_unmatched_data"];
                IgnoreCoordinateSystem.Checked = dict["ignore_coordinate_system"];


                sourceTreeView.EndUpdate();
                targetTreeView.EndUpdate();

                // A partial failure is reported only after the trees are redrawn, so the user sees
                // what was applied.
                if (!result)
                {
                    ExceptionHandler.Handler.LogMessage(LocalizedStrings.GetString("BulkCopyForm.ApplyXMLFileErrorMsg"));
                }
            }
        }

        /// <summary>
        /// Replaces the combo's items with every long transaction name the connection reports and
        /// disposes the reader once it is exhausted.
        /// </summary>
        private void InitVersion(ComboBox combo, IConnection connection)
        {
            combo.Items.Clear();

            ILongTransactionReader versionReader = CopyManager.GetVersions(connection);
            while (versionReader.ReadNext())
            {
                combo.Items.Add(versionReader.GetName());
            }
            versionReader.Dispose();
        }

        /// <summary>
        /// Activates the chosen long transaction on the source connection. A SelectedIndex of -1,
        /// such as after the items are cleared, is ignored.
        /// </summary>
        private void sourceVersion_SelectedIndexChanged(object sender, EventArgs e)
        {
            ComboBox combo = (ComboBox)sender;

            if (combo.SelectedIndex >= 0)
            {
                var conn = GetSourceConnection();
                if (conn != null)
                {
                    CopyManager.ActiveVersion(conn, combo.Items[combo.SelectedIndex].ToString());
                }
            }
        }

        private void targetVersion_SelectedIndexChanged(object sender, EventArgs e)
        {
            ComboBox combo = (ComboBox)sender;

            if (combo.SelectedIndex >= 0)
            {
                var conn = GetTargetConnection();
                if (conn != null)
                {
                    CopyManager.ActiveVersion(conn, combo.Items[combo.SelectedIndex].ToString());
                }
            }
        }

        /// <summary>
        /// SyncTree is created here, so nothing that touches sync may run before Load. The pickers
        /// are filled before any saved configuration is applied, and the trees are expanded with
        /// sync events off.
        /// </summary>
        private void BulkCopyForm_Load(object sender, EventArgs e)
        {
            sync = new SyncTree(sourceTreeView, targetTreeView, this);

            InitConnection();

            InitConfiguration();

            sync.DisableEvents = true;
            sourceTreeView.ExpandAll();
            targetTreeView.ExpandAll();
            sync.DisableEvents = false;

            if (sourceTreeView.Nodes.Count > 0)
            {
                sourceTreeView.SelectedNode = sourceTreeView.Nodes[0];
            }


        }

        private void BulkCopyForm_Shown(object sender, EventArgs e)
        {
            sourceTreeView.Focus();
        }

        /// <summary>
        /// Applies an optional preset, assigned through Configuration before the form loads, by
        /// checking each listed class under its schema. Schemas and classes are found by node key,
        /// and names missing from the tree are skipped.
        /// </summary>
        private void InitConfiguration()
        {
            if (configuration == null)
            {
                return;
            }

            int index = -1;
            foreach (BulkCopyItem item in configuration.Items)
            {
                index = sourceTreeView.Nodes.IndexOfKey(item.Schema);
                if (index != -1)
                {
                    TreeNode schemaNode = sourceTreeView.Nodes[index];
                    schemaNode.Expand();
                    foreach (string name in item.Classes)
                    {
                        index = schemaNode.Nodes.IndexOfKey(name);
                        if (index != -1)
                        {
                            TreeNode classNode = schemaNode.Nodes[index];
                            sourceTreeView.SetState(classNode as CheckBoxTreeNode, CheckBoxTreeNode.CheckState.Checked);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// The form cannot be closed while copying is true; this covers the Close button, the
        /// Cancel key and the window's close box.
        /// </summary>
        private void BulkCopyForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (copying)
            {
                e.Cancel = true;
            }
            else
            {
                e.Cancel = false;
            }
        }
        #region Help System for Map 3D2010
        /// <summary>
        /// Shows the help topic of the dialog.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="hlpevent"></param>
        private void BulkCopyForm_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            // F1 opens the same help topic as the Help button.
            button5_Click(sender, hlpevent );
        }
        #endregion

        private void btnAddProperty_Click(object sender, EventArgs e)
        {

        }

        private void ShowBulkCopyProgressDialog()
        {
            if (progressDialog == null)
            {
                progressDialog = new BulkCopyProgressDialog();
            }

            if (progressDialog.ShowDialog(this) == DialogResult.Cancel)
            {
                MessageBox.Show(this, "Cancel operation hasn't been implemented due to the absence of BulkCopy API support.");
            }

            // Reenable all the controls.
            EnableControls(true);

            this.UseWaitCursor = false;

            copying = false;

            if (copySucceed)
            {
                // Displays the copy result.
                BulkCopyResultInfoDialog copyResultInfoDialog = new BulkCopyResultInfoDialog();
                copyResultInfoDialog.CopiedNum = copiedNum;

                if (copyResultInfoDialog.ShowDialog(this) == DialogResult.Yes)
                {
                    if (!LogFileHelper.Instance.IsEmpty)
                    {
                        // Displays the log file.
                        DisplayLogFile();
                    }
                    else
                    {
                        ExceptionHandler.Handler.LogMessage(LocalizedStrings.GetString("BulkCopyForm.NoLogMessage"));
                    }
                }
            }
            else
            {
                ExceptionHandler.Handler.Push(exceptionCausedByCopy);
            }
        }

        private void HideBulkCopyProgressDialog()
        {
            progressDialog.DialogResult = DialogResult.OK;
            progressDialog.Close();
        }

        /// <summary>
        /// The arrow hot spot is a square whose side is the node's height, placed directly right of
        /// the label: bounds of (40, 32, 60, 16) give (100, 32, 16, 16).
        /// </summary>
        private Rectangle DownArrowBounds(TreeNode node)
        {
            Rectangle bounds = node.Bounds;
            return new Rectangle(bounds.X + node.Bounds.Width, node.Bounds.Y, node.Bounds.Height, node.Bounds.Height);
        }

        private Rectangle NodeBounds(TreeNode node)
        {
            Rectangle bounds = node.Bounds;
            // The label bounds joined with the arrow square. For the same node this gives (40, 32,
            // 76, 16), the area painted white during editing.
            bounds = Rectangle.Union(bounds, DownArrowBounds(node));
            return bounds;
        }

        /// <summary>
        /// Records a node's new target name in ExtraInfoManager, then pushes the target schemas,
        /// classes and properties that match that name down to the node's children, so their
        /// dropdowns list only names that exist under the new choice. Layer and survey paths are
        /// first mapped back to source paths.
        /// </summary>
        private void UpdateExtraInfoNode(TreeNode node, string text)
        {
            if (node != null)
            {
                string targetPath = SyncTree.Utility.GetNodePath(node.TreeView, node);
                if (sourceType == SelectedSource.Layer || sourceType == SelectedSource.Survey)
                {
                    targetPath = pathMapping.TargetToSrcPathMapping[targetPath];
                }
                ExtraInfoNode extraNode = ExtraInfoManager.Manager.Find(targetPath);
                extraNode.TargetName = text;

                switch (extraNode.Type)
                {
                    case NodeType.Schema:
                    case NodeType.LayerHolder:
                    case NodeType.Survey:
                        FeatureSchema schema;
                        // A plain schema node looks its schema up by the new target name. Layer
                        // holder and survey roots always use the first target schema, or the
                        // localized default name when there is none, and that name overwrites the
                        // one just stored.
                        if (extraNode.Type == NodeType.Schema)
                        {
                            schema = CopyManager.GetSchema(extraNode.Schemas, extraNode.TargetName);
                        }
                        else if (extraNode.Schemas != null && extraNode.Schemas.Count > 0)
                        {
                            schema = extraNode.Schemas[0];
                            if (extraNode.Type == NodeType.LayerHolder || extraNode.Type == NodeType.Survey)
                            {
                                extraNode.TargetName = schema.Name;
                            }
                        }
                        else
                        {
                            schema = null;
                            if (extraNode.Type == NodeType.LayerHolder || extraNode.Type == NodeType.Survey)
                            {
                                extraNode.TargetName = LocalizedStrings.GetString("BulkCopyForm.DefaultSchemaName");
                            }
                        }

                        if (schema != null)
                        {
                            foreach (TreeNode childNode in node.Nodes)
                            {
                                CopyManager.ApplyClassCollection(childNode, schema.Classes);

                                TreeNode ithNode = childNode;
                                // Children may belong to either tree. When they are source nodes,
                                // the class name is read from the matching target node, because
                                // the target text is the name that must exist in the target
                                // schema.
                                if (childNode.TreeView == sourceTreeView)
                                {
                                    ithNode = SyncTree.Utility.FindNode(targetTreeView, SyncTree.Utility.GetNodePath(sourceTreeView, childNode));
                                }

                                foreach (TreeNode grandNode in childNode.Nodes)
                                {
                                    ClassDefinition cls = CopyManager.GetClass(schema.Classes, ithNode.Text);
                                    // A class's target properties are applied to its property
                                    // nodes only when the class is found in the chosen schema and
                                    // the child is tagged Enabled; otherwise the property
                                    // candidate lists are cleared.
                                    if (cls != null && childNode.Tag != null && childNode.Tag.Equals(TREENODE_ENABLED))
                                    {
                                        CopyManager.ApplyPropertyCollection(grandNode, cls.Properties);
                                    }
                                    else
                                    {
                                        CopyManager.ApplyPropertyCollection(grandNode, null);
                                    }
                                }
                            }
                        }
                        else
                        {
                            foreach (TreeNode childNode in node.Nodes)
                            {
                                CopyManager.ApplyClassCollection(childNode, null);

                                foreach (TreeNode grandNode in childNode.Nodes)
                                {
                                    CopyManager.ApplyPropertyCollection(grandNode, null);
                                }
                            }
                        }
                        break;



                    case NodeType.Table:
                    case NodeType.Class:
                    case NodeType.Layer:
                    case NodeType.SurveyPointClass:
                        // For class-level nodes, the properties of the target class with the new
                        // name become the candidates of every child; an unknown name clears them.
                        ClassDefinition cls2 = CopyManager.GetClass(extraNode.Classes, extraNode.TargetName);
                        if (cls2 != null)
                        {
                            foreach (TreeNode childNode in node.Nodes)
                            {
                                CopyManager.ApplyPropertyCollection(childNode, cls2.Properties);
                            }
                        }
                        else
                        {
                            foreach (TreeNode childNode in node.Nodes)
                            {
                                CopyManager.ApplyPropertyCollection(childNode, null);
                            }
                        }
                        break;
                }
            }
        }

        /// <summary>
        /// The arc chord distance box is shown only while IgnoreUnmatchedData is checked and a
        /// target is selected whose geometry needs it. Unchecking the box, or having no target,
        /// hides it.
        /// </summary>
        private void IgnoreUnmatchedData_CheckedChanged(object sender, EventArgs e)
        {
            bool checkedChanged = IgnoreUnmatchedData.Checked;
            bool enabled = false;
            if (checkedChanged == true)
            {
                string providername;
                IConnection targetConnection = GetTargetConnection();
                {
                    if (targetConnection != null)
                    {
                        providername = targetConnection.ConnectionInfo.ProviderName;
                        string pName = providername.ToUpper();
                        // For Oracle targets, the target spatial contexts are scanned until one
                        // has WKT containing GEOGCS and not PROJCS, which enables the box.
                        // Contexts with PROJCS, or with empty WKT, leave it hidden.
                        if (pName.Contains("ORACLE"))
                        {
                            string str = targetConnectionName.Items[targetConnectionName.SelectedIndex].ToString();
                            MgResourceIdentifier resource_id;
                            resource_id = new MgResourceIdentifier("Library://" + str + ".FeatureSource");
                            MgFeatureService featureService = AcMapServiceFactory.GetService(MgServiceType.FeatureService) as MgFeatureService;
                            MgSpatialContextReader spatial_context_reader = featureService.GetSpatialContexts(resource_id, false);
                            CoordinateSystemOverride target_override = new CoordinateSystemOverride();
                            SpatialContextReaderWrapper reader_wrapper = new SpatialContextReaderWrapper(spatial_context_reader, targetCoordSystemOverride, null);
                            while (reader_wrapper.ReadNext() && enabled == false)
                            {
                                String target_coordsys_string = reader_wrapper.GetCoordinateSystemWkt();
                                if (target_coordsys_string.Length > 0)
                                {
                                    if (target_coordsys_string.Contains("PROJCS"))
                                    {
                                        enabled = false;
                                    }
                                    else if (target_coordsys_string.Contains("GEOGCS"))
                                    {
                                        enabled = true;
                                    }
                                }
                            }
                        }
                        else
                        {
                            OSGeo.FDO.Connections.Capabilities.IGeometryCapabilities gc = targetConnection.GeometryCapabilities;
                            OSGeo.FDO.Common.GeometryComponentType[] gct = gc.GeometryComponentTypes;
                            bool found = false;
                            foreach (OSGeo.FDO.Common.GeometryComponentType it in gct)
                            {
                                if (it == OSGeo.FDO.Common.GeometryComponentType.GeometryComponentType_CircularArcSegment)
                                {
                                    found = true;
                                    break;
                                }
                            }

                            // For other targets, the box is shown only when the provider cannot
                            // store circular arc segments, since only then would arcs have to be
                            // broken into segments.
                            enabled = !found;
                        }
                    }
                }
            }

            ArcChordDistance.Visible = enabled;
            ArcChordDistance.Enabled = enabled;
            ArcChordDistance_label.Visible = enabled;
        }


        /// <summary>
        /// Keeps the last valid distance. A NaN or negative value puts back the text of
        /// currentTessellationValue, which raises this handler again with a valid value. For
        /// example, typing "-1" when 2.5 was accepted restores "2.5".
        /// </summary>
        private void ArcChordDistance_TextChanged(object sender, EventArgs e)
        {
            double value = Autodesk.Gis.Utility.DataConversion.LocaleSpecificStringToDouble(ArcChordDistance.Text);
            if (Double.IsNaN(value) || value < 0.0)
            {
                ArcChordDistance.Text = Autodesk.Gis.Utility.DataConversion.DoubleToLocaleIndependentString(currentTessellationValue);
            }
            else
            {
                currentTessellationValue = value;
            }
        }

        #region Dll Imforts

        /// <summary>
        /// Message structure used by PeekMessage.
        /// </summary>
        public struct Msg
        {
            public IntPtr handle;
            public uint msg;
            public IntPtr wParam;
            public IntPtr lParam;
            public uint time;
            public System.Drawing.Point p;
        };

        /// <summary>
        /// Translates virtual-key messages into character messages
        /// </summary>
        /// <param name="mMsg">The structure.</param>
        /// <returns>Non-zero value if success.</returns>
        [DllImport("user32.dll", EntryPoint = "TranslateMessage", CharSet = CharSet.Unicode)]
        public static extern bool TranslateMessage(ref Msg mMsg);

        /// <summary>
        /// Dispatches a message to a window procedure.
        /// </summary>
        /// <param name="mMsg">The structure.</param>
        /// <returns>Non-zero value if success.</returns>
        [DllImport("user32.dll", EntryPoint = "DispatchMessage", CharSet = CharSet.Unicode)]
        public static extern bool DispatchMessage(ref Msg mMsg);

        /// <summary>
        /// Checks a thread message queue for a message and places it in the 
        /// specified structure.
        /// </summary>
        /// <param name="mMsg">The structure.</param>
        /// <returns>Non-zero value if a message is available.</returns>
        [DllImport("user32.dll", EntryPoint = "PeekMessage", CharSet = CharSet.Unicode)]
        public static extern int PeekMessage(out Msg mMsg, IntPtr hWnd, uint wMsgFilterMin, uint wMsgFilterMax, uint wRemoveMsg);
        #endregion

        /// <summary>
        /// Whether the current data is copied from the source connection or the layer.
        /// </summary>
        public enum SelectedSource
        {
            Unselected = 0,
            Connection = 1,
            Layer = 2,
            Survey = 3
        };
        #region Class private members

        /// <summary>
        /// The dropdown popup for target names. It is created once per form, hidden on focus loss
        /// and closed when the form closes.
        /// </summary>
        private PopupWindow options;
        

        /// <summary>
        /// The text of the last source that was applied; it also builds the source resource id for
        /// connection copies.
        /// </summary>
        private string selectedText;

        private BulkCopyConfiguration configuration;

        /// <summary>
        /// Public and static, so every form instance, and any other code that reads it, sees the
        /// mapping of the most recent layer or survey selection. It is not rebuilt for connection
        /// sources.
        /// </summary>
        public static PathMapping pathMapping;

        private BackgroundWorker worker;
        private BulkCopyProgressDialog progressDialog;

        private IGWS gws;

        /// <summary>
        /// The targetName option for new schema
        /// </summary>
        static private string NewSchemaText = LocalizedStrings.GetString("BulckCopyForm.NewSchemaText");

        /// <summary>
        /// The targetName option for new class
        /// </summary>
        static private string NewClassText = LocalizedStrings.GetString("BulckCopyForm.NewClassText");

        /// <summary>
        /// The targetName option for new property
        /// </summary>
        static private string NewPropertyText = LocalizedStrings.GetString("BulckCopyForm.NewPropertyText");

        #endregion

        /// <summary>
        /// The copy definition shared by save, load and start. Several paths replace it with the
        /// object returned by GetBulkCopyFromTree.
        /// </summary>
        private BulkCopy bulkCopy;

        // Copy cancelled or not.
        private bool copyCancelled = false;

        // Copied number
        private int copiedNum = 0;

        // Copying status
        private bool copying = false;

        // Copy Succeed or not.
        private bool copySucceed = true;

        // Shows the start warning dialog or not.
        private bool showAgain = true;

        // Whether the next progress callback is the first one.
        private bool _isFirstCallback = true;

        // Error caused by copy.
        private Exception exceptionCausedByCopy = null;

        // Combox Versions can not be Enable when Copy is true
        private bool sourceVersionEnableState = false;
        private bool targetVersionEnableState = false;

        private SyncTree sync;

        /// <summary>
        /// Tag values on target nodes. Enabled allows label edits and the dropdown arrow, Disabled
        /// blocks both, and null means the node has not yet been updated from its source.
        /// </summary>
        private const string TREENODE_DISABLED = "Disabled";
        private const string TREENODE_ENABLED = "Enabled";
        private Color TREENODE_DISABLED_COLOR = Color.Gray;
        private Color TREENODE_ENABLED_COLOR = Color.Black;

        /// <summary>
        /// Maximum name lengths by tree depth: 30 for schemas and 200 for classes and properties,
        /// indexed by ValidateName's maxIndex.
        /// </summary>
        private int[] MAX_NAME = {30, 200, 200};
        /// <summary>
        /// Applies only to shape file property names, in place of the depth-2 limit.
        /// </summary>
        private int MAX_NAME_SHP = 12;
        private string SHP_PROVIDER_NAME = "OSGEO.SHP";
        private string InvalidTargetName = LocalizedStrings.GetString("BulkCopyForm.InvalidTargetName");

        // Selected type: Connection or layer.
        public static SelectedSource sourceType;

        private string sourceConnection;
        private string targetConnection;
        private FeatureSchemaCollection sourceSchemas;
        private FeatureSchemaCollection targetSchemas;
        private CoordinateSystemOverride sourceCoordSystemOverride;
        private CoordinateSystemOverride targetCoordSystemOverride;
        private Extension extensions;
        /// <summary>
        /// Set only for layer and survey sources; connection sources leave it as it was.
        /// </summary>
        private MgLayerBase currentLayer = null;
        /// <summary>
        /// The last non-negative arc chord distance accepted by ArcChordDistance_TextChanged, used
        /// to restore invalid input.
        /// </summary>
        private double currentTessellationValue = 0.0;
        /// <summary>
        /// The source names that passed validation in IntializeConnection; InitConnection loads
        /// them into the source picker.
        /// </summary>
        List<string> mConnectionNames;

        /// <summary>
        /// Rows per transaction for every BulkCopy object the form creates or resets.
        /// </summary>
        private const int DEFAULT_TRANSACTION_SIZE = 200;

        /// <summary>
        /// Reads the layer's feature source definition and collects its extensions. Each
        /// CalculatedProperty whose first child is Name adds that name, and each AttributeRelate
        /// adds a join with its Name and AttributeNameDelimiter, both empty when missing.
        /// UpdateTargetNode uses these join prefixes to rename joined properties.
        /// </summary>
        private void PopulateExtensions(MgLayerBase layer)
        {
            MgResourceService resourceService = AcMapServiceFactory.GetService(MgServiceType.ResourceService) as MgResourceService;
            MgResourceIdentifier layerFeatureSourceId = new MgResourceIdentifier(layer.GetFeatureSourceId());

            string resourceContent = resourceService.GetResourceContent(layerFeatureSourceId).ToString();
            System.Xml.XmlDocument XmlDoc = new System.Xml.XmlDocument();
            // A null resolver stops the XML parser from fetching any external resources that the
            // resource content refers to.
            XmlDoc.XmlResolver = null;
            XmlDoc.LoadXml(resourceContent);
            System.Xml.XmlNodeList elemList = XmlDoc.GetElementsByTagName("Extension");
            extensions = new Extension();

            foreach (System.Xml.XmlNode node in elemList)
            {
                string joinextnvalue = node.InnerText;
                foreach (System.Xml.XmlNode childnode in node.ChildNodes)
                {
                    if (childnode.Name == "CalculatedProperty")
                    {
                        if (childnode.FirstChild.Name == "Name")
                        {
                            extensions.CalculatedProperties.Add(childnode.FirstChild.InnerText);
                        }
                    }
                    else if(childnode.Name == "AttributeRelate")
                    {
                        string delimiters = "";
                        string relatename = "";
                        foreach(System.Xml.XmlNode attr in childnode.ChildNodes)
                        {
                            if (attr.Name == "Name")
                            {
                                relatename = attr.InnerText;
                            }
                            else if (attr.Name == "AttributeNameDelimiter")
                            {
                                delimiters = attr.InnerText;
                            }
                        }
                        JoinData join = new JoinData();
                        join.Name = relatename;
                        join.Delimiters = delimiters;
                        extensions.Joins.Add(join);
                    }
                }
            }
        }
    }
}
