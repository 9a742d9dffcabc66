/*
 * Handles the survey tree's context-menu commands and its drag-and-drop. Each handler reads the
 * selected or hit node's Tag as a SurveyTreeElement, then branches on its Type (Undefined for the
 * datastore root or ungrouped points, Project, Survey, PointGroup) and on its IsPointsElement
 * flag. Import and property editing run modal dialogs and write through ActiveSurveyEngine and
 * IOEngine. Deleting all points is handed to the AutoCAD command line as a scripted command
 * string. Dragging is a chain of handlers: MouseDown records a candidate node and a drag
 * rectangle, MouseMove starts DoDragDrop once the cursor leaves that rectangle, DragOver picks the
 * allowed effect, and DragDrop copies or reparents objects, saves, and reorders the tree.
 */
using System;
using System.Windows.Forms;

using Autodesk.Gis.Map.Survey.ImportExport;
using Autodesk.Gis.Map.Survey.UI.Utils;
using Autodesk.Gis.Map.Survey.UI.Commands;

using Autodesk.Gis.Map.UI;
using Autodesk.Gis.Map.Project;
using Autodesk.Gis.Map.Shared;
using Autodesk.Gis.Map.Constants;
using static Autodesk.Gis.Map.Shared.NativeMethods;

using Autodesk.Gis.Map.Survey;
using Autodesk.Gis.Map.Utilities;
using Autodesk.Gis.Map.Survey.Resources;

using ClipboardItem = Autodesk.Gis.Map.Survey.ClipboardItem;

using System.Drawing;
using Autodesk.Gis.Map.DataConnect.UI;

using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.Survey.UI.Controls
{
    /// <summary>TreeView with utility functions for handling survey data.</summary>
    public partial class SurveyManagerPanel : UserControl
    {
        /// <summary>Provides 'Import ASCII...' functionality on TreeNode context menu</summary>
        private void tsmrImportAscii_Click(System.Object sender, System.EventArgs e)
        {
            // The command needs both a selected node and an active engine; if either is missing it
            // does nothing.
            var activeNode = trSurvey.SelectedNode;

            if (activeNode == null || ActiveSurveyEngine == null)
            {
                return;
            }

            bool valid = false;
            // Every tree node is expected to carry a SurveyTreeElement in its Tag; the switch
            // below reads it without a null check.
            var nodeElement = activeNode.Tag as SurveyTreeElement;
            SurveyPointGroup destPointGroup = null;

            // Decides whether the node may receive an import and which point group gets the
            // points. The datastore root is valid with destPointGroup left null, so its writer is
            // later built without a destination group.
            switch (nodeElement.Type)
            {
                case SurveyObjectType.Undefined:
                    if (nodeElement.BaseObject == null)
                    {
                        // datastore root node
                        valid = true;
                    }
                    break;
                // A project or survey node sends imported points to its own unclassified point
                // group rather than to the datastore root.
                case SurveyObjectType.Project:
                    if (nodeElement.BaseObject is SurveyProject)
                    {
                        valid = true;
                        // out project node. using the unclassified pointsGroup as default 
                        destPointGroup = (nodeElement.BaseObject as SurveyProject).UnclassifiedPointGroup;
                    }
                    break;
                case SurveyObjectType.Survey:
                    if (nodeElement.BaseObject is Survey)
                    {
                        valid = true;
                        // out survey node. using the unclassified pointsGroup as default 
                        destPointGroup = (nodeElement.BaseObject as Survey).UnclassifiedPointGroup;
                    }
                    break;
                // A point group node imports straight into that group. The same type check applies
                // whether the node is the group itself or its points list.
                case SurveyObjectType.PointGroup:
                    var pointGroup = nodeElement.BaseObject as SurveyPointGroup;
                    if (pointGroup != null)
                    {
                        valid = true;
                        // use the selected point group
                        destPointGroup = pointGroup;
                    }
                    break;
                default:
                    break;
            }

            // get the cs of the data store
            MgCoordinateSystem csToImport = null;
            // The datastore coordinate system is passed to the import dialog. Without one, the
            // command ends here quietly, before any format lookup or error message.
            if (DataStoreCoordSys != null)
            {
                csToImport = DataStoreCoordSys;
            }

            // blocked opeartion. no valid cs exist skipping it
            if (csToImport == null)
            {
                return;
            }

            // An invalid node and a missing ASCII format both end in the same invalid-format
            // error. It is pushed twice: once as an exception and once as a plain message.
            var trySvFormats = IOEngine.ImportFormatsByKey("ASCII");
            if (!valid
                || trySvFormats == null
                || trySvFormats.Length == 0)
            {
                DataConnectUtils.PushErrorException(new Exception(LocalizedStrings.GetString("ExcInvalidImportFormat")));
                DataConnectUtils.PushError(LocalizedStrings.GetString("ExcInvalidImportFormat"));

                return;
            }

            // The indicator is created before the dialog so the cancel handler can bind to it. It
            // is started only if the user confirms the dialog.
            ProgressIndicator progress = new ProgressIndicator();
            var cancelHandler = new IOCancelHandler(progress);

            /// From ascii data
            try
            {
                // The dialog gets the ASCII formats and the coordinate system. Its FileName,
                // SelectedFormat and CoordUnitsConverter then drive the import below.
                using (AsciiImportUI asciiInput = new AsciiImportUI(IOEngine, trySvFormats, csToImport))
                {
                    if (asciiInput.ShowDialog(this) == DialogResult.OK)
                    {
                        progress.ShowCancel = true;
                        // The indicator is started with a total of one step, so it reports the
                        // import as a single unit of work.
                        progress.Start(LocalizedStrings.GetString("ImportASCIITitle"), LocalizedStrings.GetString("ImportASCIIMessage"), 1);

                        // Giving the chosen format the cancel handler lets the Cancel button on
                        // the progress window reach the reader while it runs.
                        asciiInput.SelectedFormat.CancelHandler = cancelHandler;

                        IOEngine.AccumulateExceptions = false;
                        // StartBulkUpdates is matched by EndBulkUpdates on the success path and
                        // again in the catch, so a failed import still closes the bulk update.
                        ActiveSurveyEngine.StartBulkUpdates();

                        // The root node uses the writer overload without a point group. Object
                        // nodes pass the destination group chosen in the first switch.
                        switch (nodeElement.Type)
                        {
                            case SurveyObjectType.Undefined:
                                IOEngine.Import(
                                    new SvObjectWriter(ActiveSurveyEngine,
                                                        asciiInput.CoordUnitsConverter),
                                    asciiInput.FileName,
                                    asciiInput.SelectedFormat);
                                break;
                            case SurveyObjectType.Project:
                            case SurveyObjectType.Survey:
                            case SurveyObjectType.PointGroup:
                                IOEngine.Import(
                                    new SvObjectWriter(
                                        ActiveSurveyEngine,
                                        destPointGroup,
                                        asciiInput.CoordUnitsConverter),
                                    asciiInput.FileName,
                                    asciiInput.SelectedFormat);
                                break;
                            default:
                                break;
                        }

                        // The ZoomToLayerEnabled property is set before EndBulkUpdates closes the
                        // batch.
                        ActiveSurveyEngine.SetExtendedProperty("ZoomToLayerEnabled", true);
                        ActiveSurveyEngine.EndBulkUpdates();

                        // On success the indicator is ended and progress is set to null, so the
                        // checks after the try skip it.
                        cancelHandler.ReleaseProgress();
                        progress.End();
                        progress = null;
                    }
                }
            }
            catch (System.Exception importEx)
            {
                // If the failure came before the success path cleared progress, the indicator is
                // ended here instead.
                if (null != progress)
                {
                    progress.End();
                    progress = null;
                }

                ActiveSurveyEngine.EndBulkUpdates();

                DataConnectUtils.PushErrorException(importEx);
                DataConnectUtils.PushError(LocalizedStrings.GetString("ExcTxtErrorImportAscii"));
                // Reloading the tree shows whatever part of the import was written before the
                // failure.
                RefreshUIElement();
            }

            // Reached on every exit from the try: success, a dismissed dialog, or a caught error.
            cancelHandler.ReleaseProgress();
            // progress is still set only when the dialog closed without OK, so the indicator that
            // never started is ended here.
            if (null != progress)
            {
                progress.End();
            }
        }

        /// <summary>Provides 'Properties...' functionality on TreeNode context menu</summary>
        private void tsmrProperties_Click(System.Object sender, System.EventArgs e)
        {
            try
            {
                // The whole body sits in a try, so any failure, including one from the editor
                // dialog, is pushed as an error instead of leaving the event handler.
                var activeNode = trSurvey.SelectedNode;

                if (activeNode == null || ActiveSurveyEngine == null)
                {
                    return;
                }

                // The read-only state is read once. It is passed to the UI object and also decides
                // whether the edits are saved.
                bool readOnly = ActiveSurveyEngine.IsReadOnlySurveyDataStore();

                var nodeElement = activeNode.Tag as SurveyTreeElement;
                switch (nodeElement.Type)
                {
                    // The datastore root and ungrouped-points nodes open no properties dialog.
                    case SurveyObjectType.Undefined:
                        if (nodeElement.BaseObject == null && !nodeElement.IsPointsElement)
                        {
                        }
                        break;
                    case SurveyObjectType.Project:
                    case SurveyObjectType.Survey:
                    case SurveyObjectType.PointGroup:
                        // Points-list nodes under an object are excluded; only the object's own
                        // node opens the editor.
                        if (nodeElement.BaseObject != null && !nodeElement.IsPointsElement)
                        {
                            // GenerateUiObject wraps the survey object for editing. A null result
                            // means no editor exists for it, so the command ends.
                            var ui = SvUiObjectLoader.UiExposeObjectCreator.GenerateUiObject(nodeElement.BaseObject);
                            if (ui == null)
                            {
                                return;
                            }

                            // follow the read-only state of the datastore
                            ui.SetReadOnlyObject(readOnly);

                            // Starts with the generic title, which is replaced by a project,
                            // survey or point group title to match the node type.
                            string title = LocalizedStrings.GetString("SurveyObjProperties");
                            if (nodeElement.Type == SurveyObjectType.Project)
                            {
                                title = LocalizedStrings.GetString("TitleProjectProperties");
                            }
                            else if (nodeElement.Type == SurveyObjectType.Survey)
                            {
                                title = LocalizedStrings.GetString("TitleSurveyProperties");
                            }
                            else if (nodeElement.Type == SurveyObjectType.PointGroup)
                            {
                                title = LocalizedStrings.GetString("TitlePointGroupProperties");
                            }

                            if (ui == null)
                            {
                                return;
                            }

                            using (SurveyObjEditor uiEdit = new SurveyObjEditor(ui, nodeElement.Type, title))
                            {
                                if (uiEdit.ShowDialog(this) == DialogResult.OK)
                                {
                                    // OK on a read-only datastore just closes the dialog; edits
                                    // are saved only when the store is writable.
                                    if (!readOnly)
                                    {
                                        try
                                        {
                                            // If the save fails the error is reported, but the
                                            // tree is still refreshed afterwards.
                                            ui.Save();
                                        }
                                        catch (Exception ex)
                                        {
                                            DataConnectUtils.PushErrorException(ex);
                                            DataConnectUtils.PushError(LocalizedStrings.GetString("ExcTxtFailedToUpdateObj"));
                                        }
                                        RefreshUIElement();
                                    }
                                }
                            }
                        }
                        break;
                    default:
                        break;
                }
            }
            catch (System.Exception ex)
            {
                DataConnectUtils.PushErrorException(ex);
            }
        }

        /// <summary>Provides 'Help...' functionality on TreeNode context menu</summary>
        private void tsmrHelp_Click(System.Object sender, System.EventArgs e)
        {
            var currentTreeNode = trSurvey.SelectedNode;
            if (currentTreeNode == null || ActiveSurveyEngine == null)
            {
                return;
            }

            var currentElement = currentTreeNode.Tag as SurveyTreeElement;
            // An empty helpId means no topic. Any node that matches no rule below, such as the
            // points list under a project, opens no help.
            string helpId = "";
            switch (currentElement.Type)
            {
                case SurveyObjectType.Undefined:
                    // Both the datastore root and the ungrouped-points node have no BaseObject;
                    // IsPointsElement tells them apart.
                    if (currentElement.BaseObject == null)
                    {
                        if (currentElement.IsPointsElement)
                        {
                            helpId = "working_with_ungrouped_points";
                        }
                        else
                        {
                            helpId = "working_with_survey_datastores";
                        }
                    }
                    break;
                case SurveyObjectType.Project:
                    {
                        var thisProject = currentElement.BaseObject as SurveyProject;
                        if (thisProject != null)
                        {
                            // Only the project node itself has a topic; its points sub-node is
                            // left without one.
                            if (!currentElement.IsPointsElement)
                            {
                                helpId = "working_with_projects";
                            }
                        }
                    }
                    break;
                case SurveyObjectType.Survey:
                    {
                        var thisSurvey = currentElement.BaseObject as Survey;
                        if (thisSurvey != null)
                        {
                            if (!currentElement.IsPointsElement)
                            {
                                helpId = "working_with_surveys";
                            }
                        }
                    }
                    break;
                case SurveyObjectType.PointGroup:
                    {
                        var pointGroup = currentElement.BaseObject as SurveyPointGroup;
                        if (pointGroup != null)
                        {
                            // For a points list under a point group, a named group gets the
                            // group-points topic. A group with a null name column is treated as
                            // its parent's unclassified group, and the topic follows the parent's
                            // type.
                            if (currentElement.IsPointsElement)
                            {
                                if (!pointGroup.IsNull(SurveyEngine.OBJECT_NAME_COL_NAME))
                                {
                                    helpId = "working_with_point_group_points";
                                }
                                else
                                {
                                    var parentElement = currentTreeNode.Parent.Tag as SurveyTreeElement;
                                    if (parentElement != null)
                                    {
                                        if (parentElement.Type == SurveyObjectType.Project)
                                        {
                                            // out project node
                                            SurveyProject thisProject = parentElement.BaseObject as SurveyProject;
                                            // The topic is set only if the parent really holds a
                                            // SurveyProject; otherwise helpId is reset to empty
                                            // and no help opens.
                                            helpId = thisProject != null ? "working_with_unclassified_project_points" : "";
                                        }
                                        else if (parentElement.Type == SurveyObjectType.Survey)
                                        {
                                            // out survey node
                                            Survey thisSurvey = parentElement.BaseObject as Survey;
                                            helpId = thisSurvey != null ? "working_with_unclassified_survey_points" : "";
                                        }
                                    }
                                }
                            }
                            else
                            {
                                helpId = "working_with_point_groups";
                            }
                        }
                    }
                    break;
            }

            if (!string.IsNullOrEmpty(helpId))
            {
                // Opens the topic through AutoCAD's help system, passing null as the first
                // argument and the chosen topic id.
                Autodesk.AutoCAD.ApplicationServices.Application.InvokeHelp(null, helpId);
            }
        }

        /// <summary>Provides 'Delete All Points...' functionality on TreeNode context menu</summary>
        private void tsmrDeleteAllPoints_Click(System.Object sender, System.EventArgs e)
        {
            try
            {
                var currentTreeNode = trSurvey.SelectedNode;
                if (currentTreeNode == null || ActiveSurveyEngine == null)
                {
                    return;
                }

                // When direct updates are not allowed, the command returns before any confirmation
                // prompt.
                if (!IsDirectUpdateAllowed)
                {
                    return;
                }

                // Builds a newline-separated script: the command name, the quoted feature source
                // URI and, except for the root, the target's ObjectId. Each newline acts as Enter
                // at the command prompt. For example, a point group with ObjectId 7 yields the
                // command name, a newline, the URI, a newline, then "7" and a newline.
                System.Text.StringBuilder commandLineParameters = new System.Text.StringBuilder();

                var currentElement = currentTreeNode.Tag as SurveyTreeElement;
                switch (currentElement.Type)
                {
                    // delete all unclassified data
                    case SurveyObjectType.Undefined:
                    {
                        // Only the root-level ungrouped-points node qualifies here; the datastore
                        // root itself does nothing.
                        if ((currentElement.BaseObject == null) && (currentElement.IsPointsElement))
                        {
                            // Every branch asks for confirmation first. Declining leaves the
                            // builder empty, so nothing is sent.
                            bool proceedCommand = ConfirmSurveyUIAction("Survey.DeleteAllPoints", null);
                            if (proceedCommand)
                            {
                                commandLineParameters.Append(@"_MAPSURVEYDELETEUNCLASSIFIEDPOINTS");
                                commandLineParameters.Append("\n");

                                // serialize the datastore
                                commandLineParameters.Append(ActiveSurveyEngine.QuotedFeatureSourceURI);
                                commandLineParameters.Append("\n");     
                            }
                        }
                    }
                    break;
                    // delete all unclassified project data
                    case SurveyObjectType.Project:
                    {
                        var thisProject = currentElement.BaseObject as SurveyProject;
                        if (thisProject != null)
                        {
                            // global points in datastore
                            if (currentElement.IsPointsElement)
                            {
                                bool proceedCommand = ConfirmSurveyUIAction("Survey.DeleteAllPoints", null);
                                if (proceedCommand)
                                {
                                    commandLineParameters.Append(@"_MAPSURVEYDELETEUNCLASSIFIEDPROJECTPOINTS");
                                    commandLineParameters.Append("\n");

                                    // serialize the datastore
                                    commandLineParameters.Append(ActiveSurveyEngine.QuotedFeatureSourceURI);
                                    commandLineParameters.Append("\n");

                                    commandLineParameters.Append(thisProject.ObjectId);
                                    commandLineParameters.Append("\n");
                                }
                            }
                        }
                    }
                    break;
                    case SurveyObjectType.Survey:
                    {
                        var thisSurvey = currentElement.BaseObject as Survey;
                        if (thisSurvey != null)
                        {
                            // global points in datastore
                            if (currentElement.IsPointsElement)
                            {
                                bool proceedCommand = ConfirmSurveyUIAction("Survey.DeleteAllPoints", null);
                                if (proceedCommand)
                                {
                                    commandLineParameters.Append(@"_MAPSURVEYDELETEUNCLASSIFIEDSURVEYPOINTS");
                                    commandLineParameters.Append("\n");

                                    // serialize the datastore
                                    commandLineParameters.Append(ActiveSurveyEngine.QuotedFeatureSourceURI);
                                    commandLineParameters.Append("\n");

                                    commandLineParameters.Append(thisSurvey.ObjectId);
                                    commandLineParameters.Append("\n");
                                }
                            }
                        }
                    }
                    break;
                    case SurveyObjectType.PointGroup:
                    {
                        var pointGroup = currentElement.BaseObject as SurveyPointGroup;
                        if (pointGroup != null)
                        {
                            // global points in datastore
                            if (currentElement.IsPointsElement)
                            {
                                bool proceedCommand = ConfirmSurveyUIAction("Survey.DeleteAllPoints", null);
                                if (proceedCommand)
                                {
                                    commandLineParameters.Append(@"_MAPSURVEYDELETEPOINTGROUPPOINTS");
                                    commandLineParameters.Append("\n");

                                    // serialize the datastore
                                    commandLineParameters.Append(ActiveSurveyEngine.QuotedFeatureSourceURI);
                                    commandLineParameters.Append("\n");

                                    commandLineParameters.Append(pointGroup.ObjectId);
                                    commandLineParameters.Append("\n");
                                }
                            }
                        }
                    }
                    break;
                    default:
                        break;
                }

                // An empty builder means an unsupported node or a declined prompt, and no command
                // is queued.
                if (commandLineParameters.Length != 0)
                {
                    var application = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
                    // SendStringToExecute queues the script on the active document with activate
                    // true, wrapUpInactiveDoc false and echoCommand false. The delete therefore
                    // runs after this handler returns, not inside it.
                    application.SendStringToExecute(commandLineParameters.ToString(),true, false, false); 
                }

                // These steps run even when no command was queued. AutoCAD switches to the
                // graphics screen, and the drawing window gets focus and repaints so the queued
                // command runs there.
                UnsafeNativeMethods.acedGraphScr();
                Autodesk.AutoCAD.Windows.Window mdiActiveWindow = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Window;
                UnsafeNativeMethods.SetFocus(mdiActiveWindow.Handle);

                UnsafeNativeMethods.UpdateWindow(mdiActiveWindow.Handle);
            }
            catch (System.Exception ex)
            {
                DataConnectUtils.PushErrorException(ex);
            }
        }

        private void trSurvey_ItemStateChanged(object sender, TreeViewEventArgs e)
        {
            CheckTreeNode node = e.Node as CheckTreeNode;
        }

        private void trSurvey_AfterCheck(object sender, TreeViewEventArgs e)
        {
            CheckTreeNode node = e.Node as CheckTreeNode;
            // When enableCheckBoxes is off, checking a node changes only the tree, not the
            // engine's visibility.
            if (node == null || ActiveSurveyEngine == null || !enableCheckBoxes)
            {
                return;
            }

            var treeElment = node.Tag as SurveyTreeElement;

            switch (treeElment.Type)
            {
                case SurveyObjectType.Undefined:
                {
                    // unclassified datapoints
                    if ((treeElment.BaseObject == null) && (treeElment.IsPointsElement))
                    {
                        ActiveSurveyEngine.SetVisibility(0, treeElment.Type.ToString(), node.Checked);
                    }
                    else
                    {
                        ActiveSurveyEngine.SetVisibility(node.Checked);
                    }
                }
                break;
                case SurveyObjectType.Project:
                {
                    var thisProject = treeElment.BaseObject as SurveyProject;
                    if (thisProject != null)
                    {
                        // Object nodes pass their ObjectId together with the enum name as a
                        // string, for example "Project", plus the new check state.
                        ActiveSurveyEngine.SetVisibility(
                            thisProject.ObjectId, 
                            treeElment.Type.ToString(),
                            node.Checked);
                    }
                }
                break;
                case SurveyObjectType.Survey:
                {
                    var thisSurvey = treeElment.BaseObject as Survey;
                    if (thisSurvey != null)
                    {
                        ActiveSurveyEngine.SetVisibility(
                            thisSurvey.ObjectId, 
                            treeElment.Type.ToString(),
                            node.Checked);
                    }
                }
                break;
                case SurveyObjectType.PointGroup:
                {
                    var pointGroup = treeElment.BaseObject as SurveyPointGroup;
                    if (pointGroup != null)
                    {
                        ActiveSurveyEngine.SetVisibility(
                            pointGroup.ObjectId,
                            treeElment.Type.ToString(),
                            node.Checked);
                    }
                }
                break;
                default:
                    break;
            }
        }

        private void trSurvey_QueryContinueDrag(object sender, QueryContinueDragEventArgs e)
        {
            var tv = sender as CustomTreeView;
            if (tv != null)
            {
                // Cancels the drag once the cursor leaves this panel's bounds, measured in
                // screen coordinates. This keeps drops inside the tree.
                Point cp1 = PointToScreen(Point.Empty);
                Point cp2 = Point.Empty;
                // cp1 is the panel's top-left corner in screen coordinates. For a panel at screen
                // (100,50) sized 300x400, the drag continues while X is in 100..400 and Y in
                // 50..450, and is cancelled outside that range.
                if (Control.MousePosition.X - cp2.X < cp1.X
                    || Control.MousePosition.X - cp2.X > cp1.X + Width
                    || Control.MousePosition.Y - cp2.Y < cp1.Y
                    || Control.MousePosition.Y - cp2.Y > cp1.Y + Height)
                {
                    e.Action = DragAction.Cancel;
                }
            }
        }

        private void trSurvey_DragDrop(object sender, DragEventArgs e)
        {
            // Only tree-node payloads are handled; any other dropped data is ignored.
            if (!e.Data.GetDataPresent(typeof(CheckTreeNode)))
            {
                return;
            }

            TreeNode targetNode = null;

            /// OPERATION CODE
            /// user moved an item like surveys or projects or some unclassified points etc.
            try
            {
                var itemToDrag = e.Data.GetData(typeof(CheckTreeNode)) as CheckTreeNode;
                // The drop point arrives in screen coordinates and is converted to tree client
                // coordinates before hit-testing. A drop on empty space does nothing, not even a
                // save.
                var hitTarget = trSurvey.GetNodeAt(trSurvey.PointToClient(new Point(e.X, e.Y))) as CheckTreeNode;

                if (hitTarget != null)
                {
                    var draggedElement = itemToDrag.Tag as SurveyTreeElement;
                    var targetElement = hitTarget.Tag as SurveyTreeElement;
                    // A copy serializes the dragged element into clipboard items and pastes them
                    // under the target. The node returned by the paste becomes the selection.
                    if (e.Effect == DragDropEffects.Copy)
                    {
                        ClipboardItem[] sourceItems = CopyNodeContent(draggedElement);
                        if (sourceItems != null && sourceItems.Length != 0)
                        {
                            // First item needs to have the survey type
                            targetNode = PasteContentToNode(sourceItems,
                                sourceItems[0].Type, hitTarget, true);
                        }
                    }
                    else if ((e.Effect == DragDropEffects.Move
                        && draggedElement.Type == SurveyObjectType.PointGroup
                        && targetElement.Type == SurveyObjectType.Survey)
                        || targetElement.Type == SurveyObjectType.Project)
                    {
                        // Target a new survey to move in a project
                        // Target a new point group to move in project or in a survey
                        // the new point group does no matter to be a un-owned point group 
                        // this code will change the ownership

                        string targetName = itemToDrag.Text;

                        if (draggedElement.Type == SurveyObjectType.Survey)
                        {
                            Survey dragSurvey = draggedElement.BaseObject as Survey;

                            // put in a project
                            int i = 1;
                            if (targetElement.Type == SurveyObjectType.Project)
                            {
                                SurveyProject targetProject = targetElement.BaseObject as SurveyProject;

                                // assigning directly and let it validate
                                targetProject.AssignNewSurvey(dragSurvey);

                                string baseName = dragSurvey.Name;
                                // Appends _1, _2 and so on to the original name until the engine
                                // reports it unique. For example, if "Site" is taken, it tries
                                // "Site_1", then "Site_2". Each suffix is built from the base
                                // name, so suffixes never pile up.
                                while (!ActiveSurveyEngine.IsUniqueSurveyName(dragSurvey))
                                {
                                    dragSurvey.Name = baseName + "_" + i;
                                    i++;
                                }

                                targetName = dragSurvey.Name;

                                // Saving after the rename keeps the new owner and the new name
                                // together.
                                dragSurvey.Save();
                            }
                        }
                        else if (draggedElement.Type == SurveyObjectType.PointGroup)
                        {
                            SurveyPointGroup dragPointGroup = draggedElement.BaseObject as SurveyPointGroup;

                            // put in a project
                            int i = 1;
                            if (targetElement.Type == SurveyObjectType.Project)
                            {
                                SurveyProject targetProject = targetElement.BaseObject as SurveyProject;

                                // this must be unassociated with survey
                                dragPointGroup.SetNull(SurveyEngine.SURVEY_ID_COL_NAME);

                                // assigning directly and let it validate
                                targetProject.AssignNewPointGroup(dragPointGroup);

                                // custom naming strategy
                                string baseName =
                                    dragPointGroup.IsNull(SurveyEngine.OBJECT_NAME_COL_NAME)
                                    ? LocalizedStrings.GetString("StrPointGroup")
                                    : dragPointGroup.Name;

                                // The current name is tested first; if it is already unique within
                                // the project, the group keeps it.
                                while (!ActiveSurveyEngine.IsUniquePointGroupNameInProject(dragPointGroup.Name, dragPointGroup))
                                {
                                    dragPointGroup.Name = baseName + "_" + i;
                                    i++;
                                }

                                targetName = dragPointGroup.Name;

                                dragPointGroup.Save();
                            }
                            else
                            {
                                // put in a survey
                                Survey targetSurvey = targetElement.BaseObject as Survey;

                                // assigning directly and let it validate
                                targetSurvey.AssignNewPointGroup(dragPointGroup);

                                // custom naming strategy
                                string baseName =
                                    dragPointGroup.IsNull(SurveyEngine.OBJECT_NAME_COL_NAME)
                                    ? LocalizedStrings.GetString("StrPointGroup")
                                    : dragPointGroup.Name;

                                // Uniqueness is checked within the target survey only, with the
                                // same suffixing scheme as the project case.
                                while (!ActiveSurveyEngine.IsUniquePointGroupNameInSurvey(dragPointGroup.Name, dragPointGroup))
                                {
                                    dragPointGroup.Name = baseName + "_" + i;
                                    i++;
                                }

                                targetName = dragPointGroup.Name;

                                dragPointGroup.Save();
                            }
                        }

                        // update tree
                        itemToDrag.Text = targetName;

                        targetNode = itemToDrag;

                        // The node is moved in place rather than rebuilt: it is detached from its
                        // old parent, then inserted at index 1 if the target has more than one
                        // child, or appended otherwise. RefreshOrderInTree then sorts the final
                        // order.
                        itemToDrag.Parent.Nodes.Remove(itemToDrag);
                        if (hitTarget.Nodes.Count > 1)
                        {
                            hitTarget.Nodes.Insert(1, itemToDrag);
                        }
                        else
                        {
                            hitTarget.Nodes.Add(itemToDrag);
                        }
                    }

                    // The engine is saved after both the copy and move paths, and also when
                    // neither branch applied.
                    ActiveSurveyEngine.Save();

                    // update the tree
                    RefreshOrderInTree();

                    if (targetNode != null)
                    {
                        trSurvey.SelectedNode = targetNode;
                    }

                    // Keep the form active do not take focus away
                    ActiveControl = trSurvey;
                    Focus();
                }
            }
            catch (Exception ex)
            {
                // On failure the tree is reloaded to drop any partial node moves. The message then
                // depends on whether the drag was a move or a copy.
                RefreshUIElement();
                DataConnectUtils.PushErrorException(ex);

                if (e.Effect == DragDropEffects.Move)
                {
                    DataConnectUtils.PushError(LocalizedStrings.GetString("ExcTxtErrorMoveObjects"));
                }
                else if (e.Effect == DragDropEffects.Copy)
                {
                    DataConnectUtils.PushError(LocalizedStrings.GetString("ExcTxtErrorCopyObjects"));
                }
            }
        }

        private void trSurvey_DragOver(object sender, DragEventArgs e)
        {
            if (!e.Data.GetDataPresent(typeof(CheckTreeNode)))
            {
                e.Effect = DragDropEffects.None;
                return;
            }

            // Classifies the dragged node. A points-list node leaves all three flags false and
            // falls to the last rule below.
            bool isDraggingPointGroup = false;
            bool isDraggingProject = false;
            bool isDraggingSurvey = false;

            CheckTreeNode node = e.Data.GetData(typeof(CheckTreeNode)) as CheckTreeNode;
            SurveyTreeElement elementDragged = node.Tag as SurveyTreeElement;

            if (elementDragged.Type == SurveyObjectType.PointGroup
                && !elementDragged.IsPointsElement)
            {
                isDraggingPointGroup = true;
            }
            else if (elementDragged.Type == SurveyObjectType.Project
                && !elementDragged.IsPointsElement)
            {
                isDraggingProject = true;
            }
            else if (elementDragged.Type == SurveyObjectType.Survey
                && !elementDragged.IsPointsElement)
            {
                isDraggingSurvey = true;
            }

            bool invalidTarget = true;

            // Hovering over empty space, or over the dragged element itself, keeps invalidTarget
            // true.
            TreeNode targetNodeHover = trSurvey.GetNodeAt(trSurvey.PointToClient(new Point(e.X, e.Y))) as CheckTreeNode;
            SurveyTreeElement elementByHover = targetNodeHover != null ? targetNodeHover.Tag as SurveyTreeElement : null;

            if (elementByHover != null && elementByHover != elementDragged)
            {
                // A point group may land only on a project or survey object node, never on a
                // points list.
                if (isDraggingPointGroup)
                {
                    // it can be drop to a project/survey folder
                    invalidTarget = elementByHover.IsPointsElement
                        || (elementByHover.Type != SurveyObjectType.Project
                        && elementByHover.Type != SurveyObjectType.Survey);
                }
                else if (isDraggingProject)
                {
                    // it can be dropped to a datastore
                    invalidTarget = elementByHover.IsPointsElement
                        || (elementByHover.Type != SurveyObjectType.Undefined);
                }
                else if (isDraggingSurvey)
                {
                    // it can be drop to a project
                    invalidTarget = elementByHover.IsPointsElement
                        || (elementByHover.Type != SurveyObjectType.Project);
                }
                else
                {
                    // it cannot be drop to a point group node or a unclassified points node
                    invalidTarget = (elementByHover.Type != SurveyObjectType.PointGroup)
                        && (elementByHover.IsPointsElement
                        || (elementByHover.Type != SurveyObjectType.Survey
                        && elementByHover.Type != SurveyObjectType.Project));

                    // it cannot be drop to a node that is the source of the drag operation
                    if ((elementByHover.BaseObject != null
                        && elementByHover.BaseObject.Equals(elementDragged.BaseObject))
                        || node.Parent == targetNodeHover)
                    {
                        // cannot be dropped to his own tree node...
                        invalidTarget = true;
                    }
                }
            }

            // not valid dragging, return invalid target cursor
            if (invalidTarget)
            {
                e.Effect = DragDropEffects.None;
                return;
            }

            // Ctrl key forces to do drag and drop as copy whereas by default 'move' will be fired
            if ((e.KeyState & 4) == 4 && ((e.AllowedEffect & DragDropEffects.Move) == DragDropEffects.Move))
            {
                e.Effect = (isDraggingPointGroup || isDraggingSurvey)
                    ? DragDropEffects.Move
                    : DragDropEffects.None;

                return;
            }

            // 8 is the Ctrl bit. With Ctrl and Copy allowed, any valid target gets Copy, including
            // project and points-list drags.
            if ((e.KeyState & 8) == 8 && (e.AllowedEffect & DragDropEffects.Copy) == DragDropEffects.Copy)
            {
                e.Effect = DragDropEffects.Copy;
                
                return;
            }

            // With no modifier, point groups and surveys default to Move. Projects and points
            // lists can only be dropped with Ctrl held.
            if ((e.AllowedEffect & DragDropEffects.Move) == DragDropEffects.Move)
            {
                e.Effect = (isDraggingPointGroup || isDraggingSurvey)
                    ? DragDropEffects.Move
                    : DragDropEffects.None;

                return;
            }

            // unsupported drag/drop operation return invalid target cursor
            e.Effect = DragDropEffects.None;
        }

        private void trSurvey_MouseUp(object sender, MouseEventArgs e)
        {
            // Reset the drag rectangle when the mouse button is raised.
            dragBoxFromMouseDown = Rectangle.Empty; 
            // Clearing both fields ends the pending drag, so a later MouseMove without a fresh
            // MouseDown cannot start one.
            nodeToDragDrop = null;
        }

        void trSurvey_MouseLeave(object sender, System.EventArgs e)
        {
            // close any possible tooltip if exists
            this.CloseToolTip(true);
        }

        private void trSurvey_MouseMove(object sender, MouseEventArgs e)
        {
            /// Provide drag behavior
            if ((e.Button & MouseButtons.Left) == MouseButtons.Left
                && dragBoxFromMouseDown != Rectangle.Empty
                && nodeToDragDrop != null
                && !dragBoxFromMouseDown.Contains(e.X, e.Y))
            {
                // The tooltip timer is stopped so no tooltip appears mid-drag. DoDragDrop offers
                // every effect, and DragOver narrows the choice.
                delayShowTimer.Enabled = false;
                trSurvey.DoDragDrop(nodeToDragDrop, DragDropEffects.All);
                return;
            }

            // Provide tooltip showing
            var nodeHit = trSurvey.HitTest(e.X, e.Y);
            // Tooltips are offered only while the cursor is over a node's label or icon; anywhere
            // else closes them.
            if (ActiveSurveyEngine == null 
                || nodeHit == null 
                || nodeHit.Node == null
                || (nodeHit.Location != TreeViewHitTestLocations.Label
                    && nodeHit.Location != TreeViewHitTestLocations.Image))
            {
                // close any possible tooltip if exists
                CloseToolTip();

                return;
            }

            // Continue to enable the tooltip
            TreeNode node = nodeHit.Node;
            // If the same node already has an open or pending tooltip, nothing changes, so the
            // delay is not restarted on every small move.
            if (currentToolTipNode == node
                && (ucNodeToolTip.IsOpen || delayShowTimer.Enabled))
            {
                return;
            }

            // Turning the timer off and on again restarts its delay for the newly hovered node.
            delayShowTimer.Enabled = false;

            currentToolTipNode = node;
            delayShowTimer.Enabled = true;              
        }

        private void trSurvey_MouseDown(object sender, MouseEventArgs e)
        {
            // Close any possible tooltip if exists
            CloseToolTip(true); 

            // A right click selects the node it is on here, as under Mono the node's menu opens
            // before NodeMouseClick.
            if (e.Button == MouseButtons.Right && trSurvey.GetNodeAt(e.Location) != null)
                trSurvey.SelectedNode = trSurvey.GetNodeAt(e.Location);
            
            /// Check for left button down
            dragBoxFromMouseDown = Rectangle.Empty;
            // The drag state is reset before these checks, so a read-only store or a non-draggable
            // node leaves no drag pending.
            if ((e.Button & MouseButtons.Left) == MouseButtons.Left 
                && ActiveSurveyEngine != null)
            {
                //// Do not allow Drag Drop at a read only mode
                if (ActiveSurveyEngine.IsReadOnlySurveyDataStore())
                {
                    return;
                }

                var node = trSurvey.GetNodeAt(new Point(e.X, e.Y)) as CheckTreeNode;
                if (node != null)
                {
                    var element = node.Tag as SurveyTreeElement;
                    if (element != null)
                    {
                        // Draggable nodes are any points-list node plus point group, project and
                        // survey nodes; the datastore root cannot be dragged.
                        if (element.IsPointsElement
                            || element.Type == SurveyObjectType.PointGroup
                            || element.Type == SurveyObjectType.Project
                            || element.Type == SurveyObjectType.Survey)
                        {
                            nodeToDragDrop = node;
                            // The rectangle is centered on the press point and sized by the system
                            // drag size. For example, a 4x4 size at (100,60) gives a box from
                            // (98,58), and leaving it starts the drag.
                            Size dragSize = SystemInformation.DragSize;
                            dragBoxFromMouseDown = new Rectangle(
                                new Point(e.X - (dragSize.Width / 2), e.Y - (dragSize.Height / 2)), dragSize);
                        }
                    }
                }
            }
        }
    }
}
