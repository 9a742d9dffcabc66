/*
 * Drives the survey tree's right-click menu and its "show point table" command. When a node is
 * clicked, it becomes the selected node and tsTable is enabled. When the menu opens,
 * cmsRightClick_Opening reads that selection and the active engine and sets each item's
 * visibility, text, image and enabled state for the node's kind. Points nodes share one layout
 * from BuildMenuAllPoints. Edit items are then masked for read-only stores, and
 * ConstructRightClickMenuTooltips adds matching tooltips. The menu items keep their state between
 * openings, so every branch must set each property it relies on. The point-table item resolves the
 * node's project, survey and point group in ShowDataGrid and passes them to
 * QuadatorSurveyCommands.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Windows.Forms;
using System.Text;
using Autodesk.Gis.Map.DataConnect.UI;
using Autodesk.Gis.Map.Survey.Resources;
using Autodesk.Gis.Map.Survey.UI.Utils;
using Autodesk.Gis.Map.Survey.ImportExport;
using Autodesk.Gis.Map.Survey.UI.Dialogs;
using Autodesk.Gis.Map.Utilities;
using Autodesk.Gis.Map.Constants;
using Autodesk.Gis.Map.Localization;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.Map.Util;
using Autodesk.Map.Programs;
using Autodesk.Map.Platform.Core;
using AsciiImport = Autodesk.Gis.Map.AsciiImport;

namespace Autodesk.Gis.Map.Survey.UI.Controls
{
    /// <summary>
    /// Survey Manager Dialog Panel
    /// </summary>
    public partial class SurveyManagerPanel : UserControl
    {
        /// <summary>
        /// Fills cmsRightClickTooltips with a localized tooltip per relevant menu item, choosing
        /// the text by node kind so a shared item such as tsmrZoomTo describes what it acts on. It
        /// runs last in cmsRightClick_Opening, once visibility and enabled states are settled.
        /// </summary>
        private void ConstructRightClickMenuTooltips(Object sender)
        {
            TreeNode sn = trSurvey.SelectedNode;
            if (sn == null || ActiveSurveyEngine == null)
                return;

            // Cleared here: under Mono the menu shown before may close after this one opens.
            cmsRightClickTooltips.Clear();
            // The help tooltip is added for every node that gets past the guard, before any
            // kind-specific entries.
            cmsRightClickTooltips.Add(tsmrHelp, LocalizedStrings.GetString("ttSurveyHelp"));

            SurveyTreeElement ste = sn.Tag as SurveyTreeElement;
            // Points elements are tested before the type switch. The points child of a data store
            // and the points child of a point group therefore both get these point-group-points
            // texts, whatever their Type.
            if (ste.IsPointsElement == true)
            {
                cmsRightClickTooltips.Add(tsmrShowPointTable, LocalizedStrings.GetString("ttShowPointTablePointGroupPoints"));
                cmsRightClickTooltips.Add(tsmrZoomTo, LocalizedStrings.GetString("ttZoomToPointGroupPoints"));
                cmsRightClickTooltips.Add(tsmrImportAscii, LocalizedStrings.GetString("ttImportASCIIIntoPointGroupPoints"));
                // The export tooltip uses the same string key as the point-group branch below.
                cmsRightClickTooltips.Add(tsmrExportPoints, LocalizedStrings.GetString("ttExportSurveyPoints"));
                cmsRightClickTooltips.Add(tsmrCreateNewPoint, LocalizedStrings.GetString("ttCreatePointInPointGroupPoints"));
                cmsRightClickTooltips.Add(tsmrCreateCOGOPoint, LocalizedStrings.GetString("ttCreateCOGOPointInPointGroupPoints"));
                cmsRightClickTooltips.Add(tsmrDeleteAllPoints, LocalizedStrings.GetString("ttDeleteAllPointGroupPoints"));
                cmsRightClickTooltips.Add(tsmrRemoveObject, LocalizedStrings.GetString("ttRemovePointsPointGroup"));
                cmsRightClickTooltips.Add(tsmrCopy, LocalizedStrings.GetString("ttCopyPointGroupPoints"));
                cmsRightClickTooltips.Add(tsmrPaste, LocalizedStrings.GetString("ttPastePointsInPointGroupPoints"));
            }
            else
                switch (ste.Type)
                {
                    case SurveyObjectType.DataStore:
                        // Only the placeholder data store node, which has no BaseObject, gets
                        // tooltips. This matches the Opening handler, which configures the
                        // DataStore menu only in that case.
                        if (ste.BaseObject == null)
                        {
                            cmsRightClickTooltips.Add(tsmrShowPointTable, LocalizedStrings.GetString("ttShowPointTableDatastore"));
                            cmsRightClickTooltips.Add(tsmrZoomTo, LocalizedStrings.GetString("ttZoomToDatastore"));
                            cmsRightClickTooltips.Add(tsmrNewObject, LocalizedStrings.GetString("ttNewProjectInDatastore"));
                            // LandXML import appears only in this branch, as tsmrImportLandXML is
                            // made visible only for the placeholder data store node.
                            cmsRightClickTooltips.Add(tsmrImportLandXML, LocalizedStrings.GetString("ttImportLandXMLIntoDataStore"));
                            cmsRightClickTooltips.Add(tsmrImportAscii, LocalizedStrings.GetString("ttImportASCIIIntoDataStore"));
                            cmsRightClickTooltips.Add(tsmrPaste, LocalizedStrings.GetString("ttPasteProjectInDataStore"));
                        }
                        break;

                    case SurveyObjectType.Project:
                        // Project, Survey and PointGroup nodes need a BaseObject. Each list below
                        // covers the same items that cmsRightClick_Opening makes visible for that
                        // kind.
                        if (ste.BaseObject != null)
                        {
                            cmsRightClickTooltips.Add(tsmrShowPointTable, LocalizedStrings.GetString("ttShowPointTableProject"));
                            cmsRightClickTooltips.Add(tsmrZoomTo, LocalizedStrings.GetString("ttZoomToProject"));
                            cmsRightClickTooltips.Add(tsmrNewObject, LocalizedStrings.GetString("ttNewPointGroupInProject"));
                            cmsRightClickTooltips.Add(tsmrImportAscii, LocalizedStrings.GetString("ttImportASCIIIntoProject"));
                            cmsRightClickTooltips.Add(tsmrCreateNewPoint, LocalizedStrings.GetString("ttCreatePointInProject"));
                            cmsRightClickTooltips.Add(tsmrCreateCOGOPoint, LocalizedStrings.GetString("ttCreateCOGOPointInProject"));
                            cmsRightClickTooltips.Add(tsmrRenameObject, LocalizedStrings.GetString("ttRenameProjectInDataStore"));
                            cmsRightClickTooltips.Add(tsmrRemoveObject, LocalizedStrings.GetString("ttRemoveProjectInDataStore"));
                            cmsRightClickTooltips.Add(tsmrCopy, LocalizedStrings.GetString("ttCopyProject"));
                            cmsRightClickTooltips.Add(tsmrPaste, LocalizedStrings.GetString("ttPastePointGroupInProject"));
                            cmsRightClickTooltips.Add(tsmrProperties, LocalizedStrings.GetString("ttPropertiesProject"));
                        }
                        break;

                    case SurveyObjectType.Survey:
                        if (ste.BaseObject != null)
                        {
                            cmsRightClickTooltips.Add(tsmrShowPointTable, LocalizedStrings.GetString("ttShowPointTableSurvey"));
                            cmsRightClickTooltips.Add(tsmrZoomTo, LocalizedStrings.GetString("ttZoomToSurvey"));
                            cmsRightClickTooltips.Add(tsmrNewObject, LocalizedStrings.GetString("ttNewPointGroupInSurvey"));
                            cmsRightClickTooltips.Add(tsmrImportAscii, LocalizedStrings.GetString("ttImportASCIIIntoSurvey"));
                            cmsRightClickTooltips.Add(tsmrCreateNewPoint, LocalizedStrings.GetString("ttCreatePointInSurvey"));
                            cmsRightClickTooltips.Add(tsmrCreateCOGOPoint, LocalizedStrings.GetString("ttCreateCOGOPointInSurvey"));
                            cmsRightClickTooltips.Add(tsmrRenameObject, LocalizedStrings.GetString("ttRenameSurveyInProject"));
                            cmsRightClickTooltips.Add(tsmrRemoveObject, LocalizedStrings.GetString("ttRemoveSurveyInProject"));
                            cmsRightClickTooltips.Add(tsmrCopy, LocalizedStrings.GetString("ttCopySurvey"));
                            cmsRightClickTooltips.Add(tsmrPaste, LocalizedStrings.GetString("ttPastePointGroupInSurvey"));
                            cmsRightClickTooltips.Add(tsmrProperties, LocalizedStrings.GetString("ttPropertiesSurvey"));
                        }
                        break;

                    case SurveyObjectType.PointGroup:
                        if (ste.BaseObject != null)
                        {
                            cmsRightClickTooltips.Add(tsmrShowPointTable, LocalizedStrings.GetString("ttShowPointTablePointGroup"));
                            cmsRightClickTooltips.Add(tsmrZoomTo, LocalizedStrings.GetString("ttZoomToPointGroup"));
                            cmsRightClickTooltips.Add(tsmrImportAscii, LocalizedStrings.GetString("ttImportASCIIIntoPointGroup"));
                            cmsRightClickTooltips.Add(tsmrExportPoints, LocalizedStrings.GetString("ttExportSurveyPoints"));
                            cmsRightClickTooltips.Add(tsmrCreateNewPoint, LocalizedStrings.GetString("ttCreatePointInPointGroup"));
                            cmsRightClickTooltips.Add(tsmrCreateCOGOPoint, LocalizedStrings.GetString("ttCreateCOGOPointInPointGroup"));
                            cmsRightClickTooltips.Add(tsmrRenameObject, LocalizedStrings.GetString("ttRenamePointGroup"));
                            cmsRightClickTooltips.Add(tsmrRemoveObject, LocalizedStrings.GetString("ttRemovePointGroup"));
                            cmsRightClickTooltips.Add(tsmrCopy, LocalizedStrings.GetString("ttCopyPointGroup"));
                            cmsRightClickTooltips.Add(tsmrPaste, LocalizedStrings.GetString("ttPastePointsInPointGroup"));
                            cmsRightClickTooltips.Add(tsmrProperties, LocalizedStrings.GetString("ttPropertiesPointGroup"));
                        }
                        break;
                }
        }

        /// <summary>
        /// After the assignment, tsTable is enabled exactly when the tree has a selected node.
        /// </summary>
        private void trSurvey_NodeMouseClick(object sender, TreeNodeMouseClickEventArgs e)
        {
            // A right click does not select a node by default; trSurvey_MouseDown selects it on the
            // press, before the menu's Opening handler reads SelectedNode.
            trSurvey.SelectedNode = e.Node;
            tsTable.Enabled = (trSurvey.SelectedNode == null) ? false : true;
        }

        /// <summary>
        /// Applies the layout shared by the two points nodes: the unclassified points under a data
        /// store and the points under a point group. It shows the point-level actions (table, zoom,
        /// create, import, export, delete all, copy, help) and hides container actions (new,
        /// rename, LandXML, properties, paste). Callers then narrow enabled states with their own
        /// conditions.
        /// </summary>
        private void BuildMenuAllPoints(bool allowPointRemoval)
        {
            if (ActiveSurveyEngine == null)
                return;

            // DirectUpdate is the ceiling for the create and delete-all items. Callers only AND
            // further conditions onto these values, so a false here cannot be turned back to true.
            bool DirectUpdate = ActiveSurveyEngine.DirectUpdateMode;

            tsmrShowPointTable.Visible = true;
            tsmrZoomTo.Text = LocalizedStrings.GetString("RckZoomToPoints");
            tsmrZoomTo.Image = AcMapSurvey.Properties.Resources.zoom_to_points.ToBitmap();
            tsmrZoomTo.Visible = true;
            tsmrSeparatorNewZone.Visible = false;
            tsmrNewObject.Visible = false;
            tsmrSeparatorNewPointsZone.Visible = true;
            tsmrCreateNewPoint.Visible = true;
            tsmrCreateNewPoint.Enabled = DirectUpdate;
            tsmrCreateCOGOPoint.Visible = true;
            tsmrCreateCOGOPoint.Enabled = DirectUpdate;
            tsmrImportLandXML.Visible = false;
            tsmrImportAscii.Visible = true;
            tsmrExportPoints.Visible = true;
            tsmrSeparatorExport.Visible = true;
            tsmrRenameObject.Visible = false;
            tsmrSeparatorRenDel.Visible = true;
            // Text and Image are reassigned because the same item reads "remove
            // project/survey/point group" in other branches, and the item keeps whatever was last
            // set.
            tsmrRemoveObject.Text = LocalizedStrings.GetString("RckRemoveAllPoints");
            tsmrRemoveObject.Image = AcMapSurvey.Properties.Resources.remove_all_points.ToBitmap();
            // The data store points caller passes false and the point group points caller passes
            // true, so only a point group's points offer removal.
            tsmrRemoveObject.Visible = allowPointRemoval;
            tsmrDeleteAllPoints.Visible = true;
            tsmrDeleteAllPoints.Enabled = DirectUpdate;
            tsmrSeparatorCopyPaste.Visible = true;
            tsmrCopy.Visible = true;
            tsmrCopy.Enabled = true;
            // Paste starts hidden. The named-point-group caller makes it visible again afterwards.
            tsmrPaste.Visible = false;
            tsmrSeparatorProperties.Visible = true;
            tsmrProperties.Visible = false;
            tsmrHelp.Visible = true;
        }
        /// <summary>
        /// Rebuilds the whole menu each time it opens. It chooses a layout by the selected node's
        /// SurveyObjectType and, where relevant, whether it is a points element. It then masks edit
        /// items when the store is read-only and finally registers tooltips.
        /// </summary>
        private void cmsRightClick_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // do nothing if no node selected
            CheckTreeNode selectedNode = trSurvey.SelectedNode as CheckTreeNode;
            if (selectedNode == null || ActiveSurveyEngine == null)
            {
                // Cancelling the event keeps the menu from appearing at all when there is nothing
                // to act on.
                e.Cancel = true;
                return;
            }

            // Both flags are read once here and used by every branch and the read-only masking
            // below.
            bool isReadOnlySurveyDataStore = ActiveSurveyEngine.IsReadOnlySurveyDataStore();
            bool DirectUpdate = ActiveSurveyEngine.DirectUpdateMode;

            CloseToolTip(true);

            // No branch below assigns Enabled for these four items. Without this reset, a false
            // left by the read-only masking at the end would carry over into the next opening,
            // even for a writable store.
            tsmrNewObject.Enabled = true;
            tsmrImportLandXML.Enabled = true;
            tsmrImportAscii.Enabled = true;
            tsmrRenameObject.Enabled = true;

            SurveyTreeElement ste = selectedNode.Tag as SurveyTreeElement;
            switch (ste.Type)
            {
                case SurveyObjectType.DataStore:
                    // Only the placeholder data store node is configured. Its IsPointsElement flag
                    // separates the data store node itself from its unclassified-points child.
                    if (ste.BaseObject == null)
                    {
                        // dummy DataStore node

                        if (ste.IsPointsElement == false)
                        {
                            tsmrShowPointTable.Visible = true;
                            tsmrZoomTo.Text = LocalizedStrings.GetString("RckZoomToDatastore");
                            tsmrZoomTo.Image = AcMapSurvey.Properties.Resources.zoom_to_survey_data_store.ToBitmap();
                            tsmrZoomTo.Visible = true;
                            tsmrSeparatorNewZone.Visible = true;
                            tsmrNewObject.Text = LocalizedStrings.GetString("RckNewProject");
                            tsmrNewObject.Image = AcMapSurvey.Properties.Resources.new_project.ToBitmap();
                            tsmrNewObject.Visible = true;
                            tsmrSeparatorNewPointsZone.Visible = true;
                            tsmrCreateNewPoint.Visible = false;
                            tsmrCreateCOGOPoint.Visible = false;
                            tsmrImportLandXML.Visible = true;
                            tsmrImportAscii.Visible = true;
                            tsmrSeparatorExport.Visible = false;
                            tsmrExportPoints.Visible = false;
                            tsmrSeparatorRenDel.Visible = false;
                            tsmrRenameObject.Visible = false;
                            tsmrRemoveObject.Visible = false;
                            tsmrDeleteAllPoints.Visible = false;
                            tsmrSeparatorCopyPaste.Visible = true;
                            tsmrCopy.Visible = false;
                            tsmrPaste.Visible = true;
                            // Paste is enabled only when the clipboard holds a project. For
                            // example, an empty clipboard or a copied survey leaves it disabled,
                            // since only projects paste into the data store.
                            tsmrPaste.Enabled = (ActiveSurveyEngine.IsClipboardEmpty ||
                                ActiveSurveyEngine.ClipboardType != SurveyEngineObjectType.Project) ? false : true;
                            tsmrSeparatorProperties.Visible = true;
                            tsmrProperties.Visible = false;
                            tsmrHelp.Visible = true;
                        }
                        else
                        {
                            // Data store points pass false, so tsmrRemoveObject stays hidden here,
                            // although its Enabled is still set below.
                            BuildMenuAllPoints(false);

                            // With 0 unclassified points, copy, remove and delete-all are all
                            // disabled. With 5 points and DirectUpdateMode false, copy and remove
                            // are enabled but delete-all stays disabled.
                            bool NoPointsFlag = (ActiveSurveyEngine.UnclassifiedPoints.Count == 0);
                            tsmrCopy.Enabled = (NoPointsFlag == true) ? false : true;
                            tsmrDeleteAllPoints.Enabled = ((NoPointsFlag == false) && ActiveSurveyEngine.DirectUpdateMode) ? true : false;
                            tsmrRemoveObject.Enabled = (NoPointsFlag == true) ? false : true;
                            // The &= keeps the DirectUpdate value from BuildMenuAllPoints and adds
                            // the condition that this node is checked. An unchecked node therefore
                            // disables creation even in direct update mode.
                            tsmrCreateNewPoint.Enabled &= selectedNode.Checked;
                            tsmrCreateCOGOPoint.Enabled &= selectedNode.Checked;
                        }
                    }

                    break;

                case SurveyObjectType.Project:
                    if (ste.BaseObject != null)
                    {
                        SurveyEngineObjectType ClipboardType;

                        tsmrShowPointTable.Visible = true;
                        tsmrZoomTo.Text = LocalizedStrings.GetString("RckZoomToProject");
                        tsmrZoomTo.Image = AcMapSurvey.Properties.Resources.zoom_to_project.ToBitmap();
                        tsmrZoomTo.Visible = true;
                        tsmrSeparatorNewZone.Visible = true;
                        tsmrNewObject.Text = LocalizedStrings.GetString("RckNewPointGroup");
                        tsmrNewObject.Image = AcMapSurvey.Properties.Resources.new_point_group.ToBitmap();
                        tsmrNewObject.Visible = true;
                        tsmrSeparatorNewPointsZone.Visible = true;
                        tsmrCreateNewPoint.Visible = true;
                        // Point creation needs both direct update mode and a checked node. For
                        // example, DirectUpdate true on an unchecked project node gives false.
                        tsmrCreateNewPoint.Enabled = DirectUpdate && selectedNode.Checked;
                        tsmrCreateCOGOPoint.Visible = true;
                        tsmrCreateCOGOPoint.Enabled = DirectUpdate && selectedNode.Checked;
                        tsmrImportLandXML.Visible = false;
                        tsmrImportAscii.Visible = true;
                        tsmrSeparatorExport.Visible = false;
                        tsmrExportPoints.Visible = false;
                        tsmrSeparatorRenDel.Visible = true;
                        tsmrRenameObject.Text = LocalizedStrings.GetString("RckRenameProject");
                        tsmrRenameObject.Image = AcMapSurvey.Properties.Resources.rename_project.ToBitmap();
                        tsmrRenameObject.Visible = true;
                        tsmrRemoveObject.Text = LocalizedStrings.GetString("RckRemoveProject");
                        tsmrRemoveObject.Image = AcMapSurvey.Properties.Resources.delete_project.ToBitmap();
                        tsmrRemoveObject.Visible = true;
                        tsmrRemoveObject.Enabled = true;
                        tsmrDeleteAllPoints.Visible = false;
                        tsmrSeparatorCopyPaste.Visible = true;
                        tsmrCopy.Visible = true;
                        tsmrCopy.Enabled = true;
                        tsmrPaste.Visible = true;
                        ClipboardType = ActiveSurveyEngine.ClipboardType;
                        // The conditional operator binds more loosely than ||, so the whole OR
                        // decides. Paste is enabled when the clipboard is non-empty and holds
                        // neither a data store nor a project. A copied survey or point group
                        // therefore enables it, and a copied project does not.
                        tsmrPaste.Enabled = ActiveSurveyEngine.IsClipboardEmpty ||
                            (ClipboardType == SurveyEngineObjectType.DataStore ||
                            ClipboardType == SurveyEngineObjectType.Project) ? false : true;
                        tsmrSeparatorProperties.Visible = true;
                        tsmrProperties.Visible = true;
                        tsmrHelp.Visible = true;
                    }

                    break;

                case SurveyObjectType.Survey:
                    if (ste.BaseObject != null)
                    {
                        SurveyEngineObjectType ClipboardType;

                        tsmrShowPointTable.Visible = true;
                        tsmrZoomTo.Text = LocalizedStrings.GetString("RckZoomToSurvey");
                        tsmrZoomTo.Image = AcMapSurvey.Properties.Resources.zoom_to_survey_data_store.ToBitmap();
                        tsmrZoomTo.Visible = true;
                        tsmrSeparatorNewZone.Visible = true;
                        tsmrNewObject.Text = LocalizedStrings.GetString("RckNewPointGroup");
                        tsmrNewObject.Image = AcMapSurvey.Properties.Resources.new_point_group.ToBitmap();
                        tsmrNewObject.Visible = true;
                        tsmrSeparatorNewPointsZone.Visible = true;
                        tsmrCreateNewPoint.Visible = true;
                        tsmrCreateNewPoint.Enabled = (DirectUpdate && selectedNode.Checked);
                        tsmrCreateCOGOPoint.Visible = true;
                        tsmrCreateCOGOPoint.Enabled = (DirectUpdate && selectedNode.Checked);
                        tsmrImportLandXML.Visible = false;
                        tsmrImportAscii.Visible = true;
                        tsmrSeparatorExport.Visible = false;
                        tsmrExportPoints.Visible = false;
                        tsmrSeparatorRenDel.Visible = true;
                        tsmrRenameObject.Text = LocalizedStrings.GetString("RckRenameSurvey");
                        tsmrRenameObject.Image = AcMapSurvey.Properties.Resources.rename_survey.ToBitmap();
                        tsmrRenameObject.Visible = true;
                        tsmrRemoveObject.Text = LocalizedStrings.GetString("RckRemoveSurvey");
                        tsmrRemoveObject.Image = AcMapSurvey.Properties.Resources.delete_survey.ToBitmap();
                        tsmrRemoveObject.Visible = true;
                        tsmrRemoveObject.Enabled = true;
                        tsmrDeleteAllPoints.Visible = false;
                        tsmrSeparatorCopyPaste.Visible = true;
                        tsmrCopy.Visible = true;
                        tsmrCopy.Enabled = true;
                        tsmrPaste.Visible = true;
                        ClipboardType = ActiveSurveyEngine.ClipboardType;
                        // Enabled only for a non-empty clipboard holding a survey or a point
                        // group. For example, a copied project gives (false || (true && true)),
                        // which is true, so paste is disabled.
                        tsmrPaste.Enabled = (ActiveSurveyEngine.IsClipboardEmpty ||
                            (ClipboardType != SurveyEngineObjectType.Survey &&
                            ClipboardType != SurveyEngineObjectType.PointGroup)) ? false : true;
                        tsmrSeparatorProperties.Visible = true;
                        tsmrProperties.Visible = true;
                        tsmrHelp.Visible = true;
                    }

                    break;

                case SurveyObjectType.PointGroup:
                    if (ste.BaseObject != null)
                    {
                        // A point group node with a BaseObject is either the group itself or its
                        // points child. The group gets the full object menu; the points child gets
                        // the shared points layout.
                        if (ste.IsPointsElement == false)
                        {
                            SurveyEngineObjectType ClipboardType;

                            tsmrShowPointTable.Visible = true;
                            tsmrZoomTo.Text = LocalizedStrings.GetString("RckZoomToPointGroup");
                            tsmrZoomTo.Image = AcMapSurvey.Properties.Resources.zoom_to_point_group.ToBitmap();
                            tsmrZoomTo.Visible = true;
                            tsmrSeparatorNewZone.Visible = false;
                            tsmrNewObject.Visible = false;
                            tsmrSeparatorNewPointsZone.Visible = true;
                            tsmrCreateNewPoint.Visible = true;
                            tsmrCreateNewPoint.Enabled = (DirectUpdate && selectedNode.Checked);
                            tsmrCreateCOGOPoint.Visible = true;
                            tsmrCreateCOGOPoint.Enabled = (DirectUpdate && selectedNode.Checked);
                            tsmrImportLandXML.Visible = false;
                            tsmrImportAscii.Visible = true;
                            tsmrSeparatorExport.Visible = true;
                            tsmrExportPoints.Visible = true;
                            tsmrSeparatorRenDel.Visible = true;
                            tsmrRenameObject.Text = LocalizedStrings.GetString("RckRenamePointGroup");
                            tsmrRenameObject.Image = AcMapSurvey.Properties.Resources.rename_point_group.ToBitmap();
                            tsmrRenameObject.Visible = true;
                            tsmrRemoveObject.Text = LocalizedStrings.GetString("RckRemovePointGroup");
                            tsmrRemoveObject.Image = AcMapSurvey.Properties.Resources.delete_point_group.ToBitmap();
                            tsmrRemoveObject.Visible = true;
                            tsmrRemoveObject.Enabled = true;
                            tsmrDeleteAllPoints.Visible = false;
                            tsmrSeparatorCopyPaste.Visible = true;
                            tsmrCopy.Visible = true;
                            tsmrCopy.Enabled = true;
                            tsmrPaste.Visible = true;
                            ClipboardType = ActiveSurveyEngine.ClipboardType;
                            // Without inner parentheses this reads as (empty || type !=
                            // PointGroup) ? false : true. Paste is therefore enabled only when a
                            // point group is on the clipboard.
                            tsmrPaste.Enabled = ActiveSurveyEngine.IsClipboardEmpty ||
                                ClipboardType != SurveyEngineObjectType.PointGroup ? false : true;
                            tsmrSeparatorProperties.Visible = true;
                            tsmrProperties.Visible = true;
                            tsmrHelp.Visible = true;
                        }
                        else
                        {
                            // If BaseObject is not a SurveyPointGroup, the menu keeps the defaults
                            // from BuildMenuAllPoints, including hidden paste and
                            // DirectUpdate-only creation.
                            SurveyPointGroup PointGroup = ste.BaseObject as SurveyPointGroup;

                            BuildMenuAllPoints(true);
                            if (PointGroup != null)
                            {
                                // A named group's points node re-shows paste for point groups, and
                                // its create items also require the parent group node to be
                                // checked. An unnamed group, whose object-name column is null,
                                // checks its own node instead.
                                if (PointGroup.IsNull(SurveyEngine.OBJECT_NAME_COL_NAME) == false)
                                {
                                    CheckTreeNode parentNode;

                                    tsmrPaste.Visible = true;
                                    tsmrPaste.Enabled = (ActiveSurveyEngine.IsClipboardEmpty ||
                                        ActiveSurveyEngine.ClipboardType != SurveyEngineObjectType.PointGroup) ? false : true;
                                    parentNode = selectedNode.Parent as CheckTreeNode;
                                    if (parentNode != null)
                                    {
                                        tsmrCreateNewPoint.Enabled &= parentNode.Checked;
                                        tsmrCreateCOGOPoint.Enabled &= parentNode.Checked;
                                    }
                                }
                                else
                                {
                                    tsmrCreateNewPoint.Enabled &= selectedNode.Checked;
                                    tsmrCreateCOGOPoint.Enabled &= selectedNode.Checked;
                                }

                                // Uses the group's own point count rather than the unclassified
                                // points. A group with 0 points disables copy, remove-all and
                                // delete-all; delete-all also needs direct update mode.
                                bool NoPointsFlag = (PointGroup.NumberOfPoints == 0);
                                tsmrCopy.Enabled = (NoPointsFlag == true) ? false : true;
                                tsmrDeleteAllPoints.Enabled = ((NoPointsFlag == false) && ActiveSurveyEngine.DirectUpdateMode) ? true : false;
                                tsmrRemoveObject.Enabled = (NoPointsFlag == true) ? false : true;
                            }
                        }
                    }

                    break;

                default:
                    // Unknown node kinds cancel the menu and return early, skipping both the
                    // read-only masking and the tooltip rebuild.
                    e.Cancel = true;
                    return;
            }

            // A read-only store turns off every item that changes data, whatever the branch
            // decided. For example, a checked project in direct update mode still loses create
            // point. Show table, zoom, export, copy, properties and help are not masked.
            tsmrNewObject.Enabled &= !isReadOnlySurveyDataStore;
            tsmrCreateNewPoint.Enabled &= !isReadOnlySurveyDataStore;
            tsmrCreateCOGOPoint.Enabled &= !isReadOnlySurveyDataStore;
            tsmrImportLandXML.Enabled &= !isReadOnlySurveyDataStore;
            tsmrImportAscii.Enabled &= !isReadOnlySurveyDataStore;
            tsmrRenameObject.Enabled &= !isReadOnlySurveyDataStore;
            tsmrRemoveObject.Enabled &= !isReadOnlySurveyDataStore;
            tsmrDeleteAllPoints.Enabled &= !isReadOnlySurveyDataStore;
            tsmrPaste.Enabled &= !isReadOnlySurveyDataStore;

            // Tooltips are added after the enabled states are final.
            ConstructRightClickMenuTooltips(sender);
        }

        /// <summary>
        /// Shows the point table for the selected tree node, doing nothing when no node is selected
        /// or there is no active engine.
        /// </summary>
        private void tsmrShowPointTable_Click(object sender, EventArgs e)
        {
            TreeNode sn = trSurvey.SelectedNode;

            if (sn == null || ActiveSurveyEngine == null)
                return;

            ShowDataGrid(sn.Tag as SurveyTreeElement);
        }

        /// <summary>
        /// Turns a tree element into the project, survey and point group filters and the all-points
        /// flag used by QuadatorSurveyCommands.ShowDataGrid. Failures are reported through
        /// DataConnectUtils instead of being thrown to the menu click.
        /// </summary>
        private void ShowDataGrid(SurveyTreeElement treeElem)
        {
            try
            {
                if (ActiveSurveyEngine == null)
                    return;

                SurveyProject Project = null;
                Survey Survey = null;
                SurveyPointGroup PointGroup = null;
                bool AllPoints = false;

                // Each case fills only the objects it can derive. Anything left unresolved is
                // passed on as null, and AllPoints stays false unless set below.
                switch (treeElem.Type)
                {
                    case SurveyObjectType.Project:
                        Project = treeElem.BaseObject as SurveyProject;
                        break;

                    case SurveyObjectType.Survey:
                        Survey = treeElem.BaseObject as Survey;
                        // The project is looked up only when the survey's project-id column holds
                        // a value, so a survey without a project passes a null project.
                        if (Survey.IsNull(SurveyEngine.PROJECT_ID_COL_NAME) == false)
                            Project = ActiveSurveyEngine.Project(Survey.ProjectId);
                        break;

                    case SurveyObjectType.PointGroup:
                        PointGroup = treeElem.BaseObject as SurveyPointGroup;
                        // A point group can have a project, a survey, both or neither. Each lookup
                        // is guarded by its own IsNull check on the group's id columns.
                        if (PointGroup.IsNull(SurveyEngine.PROJECT_ID_COL_NAME) == false)
                            Project = ActiveSurveyEngine.Project(PointGroup.ProjectId);
                        if (PointGroup.IsNull(SurveyEngine.SURVEY_ID_COL_NAME) == false)
                            Survey = ActiveSurveyEngine.Survey(PointGroup.SurveyId);
                        // The points child of an unnamed group, whose object-name column is null,
                        // is shown as all points rather than as a group filter.
                        if (PointGroup.IsNull(SurveyEngine.OBJECT_NAME_COL_NAME) == true &&
                            treeElem.IsPointsElement == true)
                            AllPoints = true;
                        break;

                    case SurveyObjectType.DataStore:
                        // A data store node passes no project, survey or group. Its points child
                        // sets AllPoints, and the data store node itself leaves it false.
                        AllPoints = treeElem.IsPointsElement;
                        break;
                }

                // The current Quadator command is cancelled first, and then the grid is requested
                // with whatever was resolved above.
                QuadatorSurveyCommands.CancelCurrentQuadatorCommand();
                QuadatorSurveyCommands.ShowDataGrid(ActiveSurveyEngine, PointGroup, Project, Survey, AllPoints);
            }
            catch (System.Exception ex)
            {
                // The exception is pushed first and then the localized "error running command"
                // message. Neither is rethrown, so the click handler returns normally.
                DataConnectUtils.PushErrorException(ex);
                DataConnectUtils.PushError(LocalizedStrings.GetString("ExcTxtErrorRunningCommand"));
            }
        }

    }
}
