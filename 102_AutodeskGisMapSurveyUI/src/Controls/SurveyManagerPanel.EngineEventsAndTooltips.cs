/*
 * Gives the survey manager panel its localized captions, its delayed hover tooltips for survey
 * tree nodes, and its tracking of which survey engine is active, and hosts the panel inside a
 * native parent window. Global engine notifications (context switch or end, engine added, engine
 * about to be removed) update the surveyIo list and pick ActiveSurveyEngine. While an engine is
 * active, the panel subscribes to its own events through the paired HookUpTheEngineEvents and
 * UnhookUpTheEngineEvents, and those handlers mostly end in RefreshUI. Setting ActiveSurveyEngine
 * also records the choice in a document property, so a later context switch can restore it.
 * InitializeObject must run once before the panel is used.
 */
namespace Autodesk.Gis.Map.Survey.UI.Controls
{
    using System;
    using System.Collections.Generic;
    using System.Text;
    using System.Linq;
    using System.Windows.Forms;
    using Autodesk.Gis.Map.ImportExport;
    using Autodesk.Gis.Map.Rules;
    using Autodesk.Gis.Map.Shared;
    using Autodesk.Gis.Map.UI;
    using Autodesk.Gis.Map.UI.FullCommand;
    using Autodesk.Gis.Map.Survey.ImportExport;
    using Autodesk.Gis.Map.Survey.UI.Utils;
    using Autodesk.Gis.Map.Survey.UI.Executables;
    using System.Runtime.InteropServices;
    using static Autodesk.Gis.Map.Shared.NativeMethods;
    using Autodesk.Gis.Map.Property;
    using Autodesk.Gis.Map.Survey.Resources;
    using AcMapSurvey.Properties;
    using Autodesk.Gis.Map.Constants;
    using Autodesk.Gis.Map.ObjectData;
    using System.Drawing;

    public partial class SurveyManagerPanel : UserControl
    {
        #region GUI Strings

        /// <summary>
        /// Sets the text of every menu item, tab and label from the localized string table.
        /// InitializeObject calls it right after InitializeComponent, because the controls it
        /// touches only exist after that.
        /// </summary>
        private void InitializeUiStrings()
        {
            tsmrImportAscii.Text = LocalizedStrings.GetString("tsmrImportAsciiTxt");
            tsmrExportPoints.Text = LocalizedStrings.GetString("tsmrExportPointsTxt");
            tsmImportAsciiSvDs.Text = LocalizedStrings.GetString("tsmImportAsciiSvDsTxt");
            tsmrShowPointTable.Text = LocalizedStrings.GetString("tsmrShowPointTableTxt");
            tsmrCreateNewPoint.Text = LocalizedStrings.GetString("tsmrCreateNewPointTxt");
            tsmrCreateCOGOPoint.Text = LocalizedStrings.GetString("tsmrCreateCOGOPointTxt");
            tsmrImportLandXML.Text = LocalizedStrings.GetString("tsmrImportLandXMLTxt");
            tsmrDeleteAllPoints.Text = LocalizedStrings.GetString("tsmrDeleteAllPointsTxt");
            tsmrCopy.Text = LocalizedStrings.GetString("tsmrCopyTxt");
            tsmrPaste.Text = LocalizedStrings.GetString("tsmrPasteTxt");
            tsmrProperties.Text = LocalizedStrings.GetString("tsmrPropertiesTxt");
            tsmrHelp.Text = LocalizedStrings.GetString("tsmrHelpTxt");

            lblCurrentDataStore.Text = LocalizedStrings.GetString("lblCurrentDataStoreTxt");

            tsmNewSvDs.Text = LocalizedStrings.GetString("tsmNewSvDsTxt");
            tsmConnectToSvDs.Text = LocalizedStrings.GetString("tsmConnectToSvDsTxt");
            tsmDisconnectSvDs.Text = LocalizedStrings.GetString("tsmDisconnectSvDsTxt");
            tsmImportLandXMLSvDs.Text = LocalizedStrings.GetString("tsmImportLandXMLSvDsTxt");
            tsmExportToLandXml.Text = LocalizedStrings.GetString("tsmExportToLandXmlTxt");

            tsmNewProject.Text = LocalizedStrings.GetString("tsmNewProjectTxt");

            tsmBulkCopy.Text = LocalizedStrings.GetString("tsmBulkCopyTxt");

            tsData.Text = LocalizedStrings.GetString("tsDataTxt");
            tsTable.Text = LocalizedStrings.GetString("tsTableTxt");
            tsEdit.Text = LocalizedStrings.GetString("tsEditTxt");
            tsTools.Text = LocalizedStrings.GetString("tsToolsTxt");
            tsmCOGOInput.Text = LocalizedStrings.GetString("tsmCOGOInputTxt");
            tsmCOGOInverseReport.Text = LocalizedStrings.GetString("tsmCOGOInverseReportTxt");
            tsmCOGOOptions.Text = LocalizedStrings.GetString("tsmCOGOOptionsTxt");
            tsDisplay.Text = LocalizedStrings.GetString("tsDisplayTxt");
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Disables the delay timer before disposing it so that no further Tick reaches a panel
        /// being torn down. The empty using block only disposes the timer and does nothing if it is
        /// null.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            delayShowTimer.Enabled = false;
            using (delayShowTimer) { }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Fills the SurveyToolTipDatastore template with label/value pairs: {0}/{1} feature source
        /// name, {2}/{3} layer name, {4}/{5} file path, {6}/{7} coordinate system, {8}/{9} spatial
        /// context name and {10}/{11} point count. Returns an empty string when no engine is active
        /// or when any step throws.
        /// </summary>
        private string GetDataStoreTooltip()
        {
            try
            {
                if (ActiveSurveyEngine == null)
                    return string.Empty;

                string csName = string.Empty,
                    csDesc = string.Empty;

                OSGeo.MapGuide.MgSpatialContextReader reader = null;
                // The spatial context lookup has its own try block, so a failure here only leaves
                // both coordinate system strings empty while the rest of the tooltip is still
                // built.
                try
                {
                    reader = ActiveSurveyEngine.ActiveSpatialContexts;
                    // Only the first spatial context from the reader is used. If there is none,
                    // both values stay empty.
                    if (reader != null && reader.ReadNext())
                    {
                        csName = reader.Name;
                        csDesc = reader.CoordinateSystem;
                    }
                    reader.Close();
                }
                catch(Exception)
                { }

                string template = AcMapSurvey.Properties.Resources.SurveyToolTipDatastore;
                // Each text value passes through GetEncodedXmlText because the template is filled
                // as markup. The point count is numeric and is inserted unescaped.
                return string.Format(template, 
                    LocalizedStrings.GetString("ttDataStore"), GetEncodedXmlText(ActiveSurveyEngine.FeatureSourceId.Name), 
                    LocalizedStrings.GetString("ttLayerName"), GetEncodedXmlText(ActiveSurveyEngine.SurveyLayer != null ? ActiveSurveyEngine.SurveyLayer.Name : ""), 
                    LocalizedStrings.GetString("ttDataStorePath"), GetEncodedXmlText(ActiveSurveyEngine.FileName), 
                    LocalizedStrings.GetString("ttDataStoreCS"), GetEncodedXmlText(csDesc),
                    LocalizedStrings.GetString("ttDataStoreCSName"), GetEncodedXmlText(csName),
                    LocalizedStrings.GetString("ttPointCount"), ActiveSurveyEngine.NumberOfPoints);
            }
            catch (Exception) { }
            
            return string.Empty;
        }

        /// <summary>
        /// Builds the project tooltip from SurveyToolTipProject. Each column is tested with IsNull
        /// before its property is read, so a null column yields an empty value instead of reaching
        /// the getter. Returns empty when no engine is active or formatting throws.
        /// </summary>
        private string GetProjectTooltip(SurveyProject project)
        {
            try
            {
                if (ActiveSurveyEngine == null)
                    return string.Empty;

                string template = AcMapSurvey.Properties.Resources.SurveyToolTipProject;
                return string.Format(template,
                    LocalizedStrings.GetString("ttProject"), project.IsNull(SurveyEngine.OBJECT_NAME_COL_NAME) ? string.Empty : GetEncodedXmlText(project.Name),
                    LocalizedStrings.GetString("ttSourceLandXML"), project.IsNull("FileName") ? string.Empty : GetEncodedXmlText(project.FileName),
                    LocalizedStrings.GetString("ttDescription"), project.IsNull("Description") ? string.Empty : GetEncodedXmlText(project.Description),
                    LocalizedStrings.GetString("ttTimeStamp"), project.IsNull("TimeStamp") ? string.Empty : project.TimeStamp.ToString(),
                    LocalizedStrings.GetString("ttPointCount"), project.NumberOfPoints);
            }
            catch (Exception) { }

            return string.Empty;
        }

        /// <summary>
        /// Builds the survey tooltip from SurveyToolTipSurvey. It uses the same IsNull guard per
        /// column as the project tooltip, but does not check for an active engine. Start and end
        /// times are formatted with ToString, while text fields are escaped.
        /// </summary>
        private string GetSurveyTooltip(Survey survey)
        {
            try
            {
                string template = AcMapSurvey.Properties.Resources.SurveyToolTipSurvey;
                return string.Format(template,
                    LocalizedStrings.GetString("ttSurvey"), survey.IsNull(SurveyEngine.OBJECT_NAME_COL_NAME) ? string.Empty : GetEncodedXmlText(survey.Name),
                    LocalizedStrings.GetString("ttDescription"), survey.IsNull("Description") ? string.Empty : GetEncodedXmlText(survey.Description),
                    LocalizedStrings.GetString("ttStartDate"), survey.IsNull("StartTime") ? string.Empty : survey.StartTime.ToString(),
                    LocalizedStrings.GetString("ttEndDate"), survey.IsNull("EndTime") ? string.Empty : survey.EndTime.ToString(),
                    LocalizedStrings.GetString("ttSurveyPurpose"), survey.IsNull("SurveyPurpose") ? string.Empty : GetEncodedXmlText(survey.SurveyPurpose),
                    LocalizedStrings.GetString("ttPointCount"), survey.NumberOfPoints);
            }
            catch (Exception) { }

            return string.Empty;
        }

        /// <summary>
        /// Builds the point group tooltip from name, description and point count, returning empty
        /// if anything throws.
        /// </summary>
        private string GetPointGroupTooltip(SurveyPointGroup pointGroup)
        {
            try
            {
                string template = AcMapSurvey.Properties.Resources.SurveyToolTipPointGroup;
                return string.Format(template,
                    LocalizedStrings.GetString("ttPointGroup"), pointGroup.IsNull(SurveyEngine.OBJECT_NAME_COL_NAME) ? string.Empty : GetEncodedXmlText(pointGroup.Name),
                    LocalizedStrings.GetString("ttDescription"), pointGroup.IsNull("Description") ? string.Empty : GetEncodedXmlText(pointGroup.Description),
                    LocalizedStrings.GetString("ttPointCount"), pointGroup.NumberOfPoints);
            }
            catch (Exception) { }

            return string.Empty;
        }

        /// <summary>
        /// Fills SurveyToolTipPointsNode with only the label {0} and the count {1}. This overload
        /// takes the count from NumberOfPoints of the group.
        /// </summary>
        private string GetPointNodeTooltip(SurveyPointGroup pointGroup)
        {
            try
            {
                string template = AcMapSurvey.Properties.Resources.SurveyToolTipPointsNode;
                string text = string.Format(template,
                        LocalizedStrings.GetString("ttPointCount"), pointGroup.NumberOfPoints);
                return text;
            }
            catch (Exception) { }

            return string.Empty;
        }

        /// <summary>
        /// Same template as the group overload, but the count is the number of items held in the
        /// point collection.
        /// </summary>
        private string GetPointNodeTooltip(SurveyPointCollection pointCollection)
        {
            try
            {
                string template = AcMapSurvey.Properties.Resources.SurveyToolTipPointsNode;
                string text = string.Format(template,
                        LocalizedStrings.GetString("ttPointCount"), pointCollection.Count);
                return text;
            }
            catch (Exception) { }

            return string.Empty;
        }

        /// <summary>
        /// Escapes the three markup characters so values cannot break the tooltip markup. For
        /// example, "A&lt;B &amp; C" becomes "A&amp;lt;B &amp;amp; C". Null and empty input both
        /// return an empty string.
        /// </summary>
        private string GetEncodedXmlText(string value)
        {
            if (string.IsNullOrEmpty(value))
                return "";

            // The ampersand must be replaced first; otherwise the "&" inside the "&lt;" and "&gt;"
            // produced by the later replacements would be escaped again into "&amp;lt;".
            return value.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;");
        }

        /// <summary>
        /// Closes the tooltip but leaves the delay timer running, so a pending show can still fire.
        /// </summary>
        private void CloseToolTip()
        {
            CloseToolTip(false);
        }

        /// <summary>
        /// When stopDelay is true, the timer is also disabled, cancelling a show that has not yet
        /// happened. Clearing currentToolTipNode records that no node currently owns the tooltip.
        /// </summary>
        private void CloseToolTip(bool stopDelay)
        {
            if (stopDelay)
            {
                delayShowTimer.Enabled = false;
            }

            if (ucNodeToolTip != null)
            {
                currentToolTipNode = null;
                ucNodeToolTip.Close();
            }
        }

        /// <summary>
        /// One-shot handler: the timer disables itself first, and the mouse position is read at
        /// tick time, not when the timer started. The tooltip is shown only while the pointer is
        /// over a node's label or image and an engine is active; otherwise any open tooltip is
        /// closed.
        /// </summary>
        private void delayShowTimer_Tick(object sender, EventArgs e)
        {
            delayShowTimer.Enabled = false;

            TreeViewHitTestInfo info = trSurvey.HitTest(trSurvey.PointToClient(Control.MousePosition));

            if (ActiveSurveyEngine == null || info == null || info.Node == null || (info.Location != TreeViewHitTestLocations.Label && info.Location != TreeViewHitTestLocations.Image))
            {
                CloseToolTip();
                return;
            }

            TreeNode node = info.Node;
            // Cleared before the content is built, so when an unhandled element type returns early
            // no node is recorded as showing a tooltip.
            currentToolTipNode = null;
            SurveyTreeElement element = node.Tag as SurveyTreeElement;
            // The element type picks which object the tooltip describes. IsPointsElement marks the
            // "points" child node of that object, which shows only a point count. For the data
            // store, this is the engine's unclassified points.
            switch (element.Type)
            {
                case SurveyObjectType.DataStore:
                    {
                        if (!element.IsPointsElement)
                        {
                            ucNodeToolTip.Content = GetDataStoreTooltip();
                        }
                        else
                        {
                            ucNodeToolTip.Content = GetPointNodeTooltip(ActiveSurveyEngine.UnclassifiedPoints);
                        }
                    }
                    break;
                case SurveyObjectType.Project:
                    {
                        SurveyProject project = element.BaseObject as SurveyProject;

                        if (!element.IsPointsElement)
                        {
                            ucNodeToolTip.Content = GetProjectTooltip(project);
                        }
                        else
                        {
                            ucNodeToolTip.Content = GetPointNodeTooltip(project.UnclassifiedPointGroup);
                        }
                    }
                    break;
                case SurveyObjectType.Survey:
                    {
                        Survey survey = element.BaseObject as Survey;
                        if (!element.IsPointsElement)
                        {
                            ucNodeToolTip.Content = GetSurveyTooltip(survey);
                        }
                        else
                        {
                            ucNodeToolTip.Content = GetPointNodeTooltip(survey.UnclassifiedPointGroup);
                        }
                    }
                    break;

                case SurveyObjectType.PointGroup:
                    {
                        SurveyPointGroup pointGroup = element.BaseObject as SurveyPointGroup;
                        if (!element.IsPointsElement)
                        {
                            ucNodeToolTip.Content = GetPointGroupTooltip(pointGroup);
                        }
                        else
                        {
                            ucNodeToolTip.Content = GetPointNodeTooltip(pointGroup.Points);
                        }
                    }
                    break;
                // Any other element type leaves the tooltip as it was and does not show it.
                default: return;
            }

            currentToolTipNode = node;
            // Node bounds are in tree client coordinates and are converted to screen coordinates.
            // With the tree's client origin at screen (500,300) and node bounds (20,40,100,18),
            // the tooltip appears at (620,358), the node's bottom-right corner.
            Rectangle rect = trSurvey.RectangleToScreen(node.Bounds);
            ucNodeToolTip.Show(rect.Right, rect.Bottom);

        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Runs when the engine context ends. Unhooking must happen while ActiveSurveyEngine still
        /// refers to the old engine, because setting it to null first would leave its handlers
        /// attached. Assigning null also writes 0 to the document property.
        /// </summary>
        private void SurveyEngine_SurveyEngineContextEnd()
        {
            surveyIo = new List<SurveyEngine>();

            UnhookUpTheEngineEvents();

            ActiveSurveyEngine = null;
            RefreshUI();
        }

        /// <summary>
        /// Unhooks from the old engine before anything else, for the same reason as on context end.
        /// The new active engine is the one passed in if it is in the current list; otherwise the
        /// engine stored for the document, then the first listed engine, and null only if the list
        /// is empty.
        /// </summary>
        private void SurveyEngine_SurveyEngineContextSwitch(SurveyEngine eng)
        {
            UnhookUpTheEngineEvents();

            // Get the Survey engine list now because the determination as well as the
            // iteration will be based on this.
            surveyIo = SurveyEngine.SurveyEngines;

            if ((eng != null) && (surveyIo.Contains(eng)))
            {
                ActiveSurveyEngine = eng;
            }
            else if ((surveyIo != null) && (surveyIo.Count > 0))
            {
                ActiveSurveyEngine = DocumentActiveEngine;
                if (ActiveSurveyEngine == null)
                    ActiveSurveyEngine = surveyIo[0];
            }
            else
            {
                ActiveSurveyEngine = null;
            }

            HookUpTheEngineEvents();
            RefreshUI();
        }

        /// <summary>
        /// The new engine is appended. Only when it is the first engine does it become active and
        /// get hooked up; otherwise the active engine stays and only the data store combo is
        /// refreshed.
        /// </summary>
        private void SurveyEngine_NewSurveyEngineAdded(SurveyEngine eng)
        {
            surveyIo.Add(eng);

            if (surveyIo.Count == 1)
            {
                ActiveSurveyEngine = surveyIo[0];
                HookUpTheEngineEvents();
                RefreshUI();
            }
            else
            {
                RefreshDataStoresCombo();
            }
        }

        /// <summary>
        /// Forwards to SurveyEngineToBeRemoved, which handles the switch to the UI thread.
        /// </summary>
        private void SurveyEngine_SurveyEngineToBeRemoved(SurveyEngine eng)
        {
            SurveyEngineToBeRemoved(eng);
        }

        /// <summary>
        /// Updates the combo entry whose Name matches the engine's feature source name and whose
        /// layer name differs from the engine's SurveyLabel. The item is removed and reinserted at
        /// the same index so the combo redraws its new text.
        /// </summary>
        private void SurveyEngine_LayerChangedEvent(object sender, EventArgs arg)
        {
            SurveyEngine eng = sender as SurveyEngine;
            if (eng != null)
            {
                int selIndex = cboDataStore.SelectedIndex;
                SurveyDataStoreComboboxItem item;
                foreach (object tmpItem in cboDataStore.Items)
                {
                    item = tmpItem as SurveyDataStoreComboboxItem;
                    if (item != null && 
                        eng.FeatureSourceId != null &&
                        item.Name == eng.FeatureSourceId.Name &&
                        item.LayerName != eng.SurveyLabel)
                    {
                        // Tag stays true only while the item is swapped, marking the selection
                        // changes made here. The saved index is then restored because removing the
                        // item can change the selection.
                        cboDataStore.Tag = true;
                        int index = cboDataStore.Items.IndexOf(item);
                        cboDataStore.Items.RemoveAt(index);
                        item.LayerName = eng.SurveyLabel;
                        cboDataStore.Items.Insert(index, item);
                        cboDataStore.SelectedIndex = selIndex;
                        cboDataStore.Tag = false;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Can be raised off the UI thread, so it re-enters itself through a synchronous Invoke and
        /// returns. Engines and combo items are matched by feature source name.
        /// </summary>
        private void SurveyEngineToBeRemoved(SurveyEngine eng)
        {
            if (this.InvokeRequired)
            {
                LocalOnMessageSurveyEngineToBeRemovedDelegate mesg = new LocalOnMessageSurveyEngineToBeRemovedDelegate(SurveyEngineToBeRemoved);
                Invoke(mesg, eng);
                return;
            }

            if (surveyIo.Contains(eng))
                surveyIo.Remove(eng);

            string fileName = eng.FeatureSourceId.Name;
            if (cboDataStore.Items.Count > 0)
            {
                // The loop breaks right after Remove, so the collection is never enumerated again
                // after it changes.
                foreach (SurveyDataStoreComboboxItem item in cboDataStore.Items)
                {
                    if (fileName == item.Name)
                    {
                        cboDataStore.Items.Remove(item);
                        break;
                    }
                }
            }

            // Only when the removed engine was the active one does the panel switch to the first
            // remaining engine, or to null when none remain. Unhooking and hooking bracket the
            // change.
            if (ActiveSurveyEngine != null && ActiveSurveyEngine.FeatureSourceId.Name.Equals(fileName))
            {
                UnhookUpTheEngineEvents();

                ActiveSurveyEngine = surveyIo.Count == 0 ? null : surveyIo[0];

                HookUpTheEngineEvents();
                RefreshUI();
            }
        }

        /// <summary>
        /// Subscribes the panel to the active engine's six events. Each call adds another
        /// subscription, so every hook must be matched by an unhook on the same engine. Callers
        /// unhook before changing ActiveSurveyEngine and hook after.
        /// </summary>
        private void HookUpTheEngineEvents()
        {
            if (ActiveSurveyEngine != null)
            {
                ActiveSurveyEngine.TerminatedEvent += new TerminatedEventHandler(activeEngine_TerminatedEvent);
                ActiveSurveyEngine.ObjectRemovedEvent += new ObjectRemovedEventHandler(activeEngine_ObjectRemovedEvent);
                ActiveSurveyEngine.ObjectUpdatedEvent += new ObjectUpdatedEventHandler(activeEngine_ObjectUpdatedEvent);
                ActiveSurveyEngine.ObjectInsertedEvent += new ObjectInsertedEventHandler(activeEngine_ObjectInsertedEvent);
                ActiveSurveyEngine.StartHeavyOperationEvent += new StartHeavyOperationContextHandler(activeEngine_StartHeavyOperationEvent);
                ActiveSurveyEngine.EndHeavyOperationEvent += new EndHeavyOperationContextHandler(activeEngine_EndHeavyOperationEvent);
            }
        }

        /// <summary>
        /// Removing uses new delegate instances, which C# matches by target and method, so each
        /// handler added by HookUpTheEngineEvents is removed once. Does nothing when no engine is
        /// active.
        /// </summary>
        private void UnhookUpTheEngineEvents()
        {
            if (ActiveSurveyEngine != null)
            {
                ActiveSurveyEngine.TerminatedEvent -= new TerminatedEventHandler(activeEngine_TerminatedEvent);
                ActiveSurveyEngine.ObjectRemovedEvent -= new ObjectRemovedEventHandler(activeEngine_ObjectRemovedEvent);
                ActiveSurveyEngine.ObjectUpdatedEvent -= new ObjectUpdatedEventHandler(activeEngine_ObjectUpdatedEvent);
                ActiveSurveyEngine.ObjectInsertedEvent -= new ObjectInsertedEventHandler(activeEngine_ObjectInsertedEvent);
                ActiveSurveyEngine.StartHeavyOperationEvent -= new StartHeavyOperationContextHandler(activeEngine_StartHeavyOperationEvent);
                ActiveSurveyEngine.EndHeavyOperationEvent -= new EndHeavyOperationContextHandler(activeEngine_EndHeavyOperationEvent);
            }
        }

        #endregion

        #region Internal Properties

        /// <summary>
        /// The setter keeps the field and the per-document record in step. Every assignment,
        /// including null, also rewrites the document property.
        /// </summary>
        internal SurveyEngine ActiveSurveyEngine
        {
            get { return activeEngine; }
            set { DocumentActiveEngine = activeEngine = value; }
        }

        /// <summary>
        /// The document property stores the engine's hash code as an int. The getter returns the
        /// first engine in surveyIo with the same hash. It returns null when the property is
        /// missing, is not an int, or matches no listed engine. Setting null stores 0.
        /// </summary>
        private SurveyEngine DocumentActiveEngine
        {
            get
            {
                object stored = SurveyEngine.GetExtendedDocumentProperty("ActiveSurveyEngine");
                if (stored == null || !stored.GetType().Equals(typeof(int)))
                    return null;

                int hash = (int)stored;
                foreach (SurveyEngine engine in surveyIo)
                {
                    if (engine.GetHashCode() == hash)
                        return engine;
                }

                return null;
            }
            set
            {
                SurveyEngine.SetExtendedDocumentProperty("ActiveSurveyEngine", value == null ? 0 : value.GetHashCode());
            }
        }

        #endregion

        #region Engine Events

        /// <summary>
        /// Drops a terminated engine from the list. If it was active, the first remaining engine,
        /// or null, takes its place with events rehooked. The UI is refreshed in every case.
        /// </summary>
        private void RemoveTerminatedEngine(SurveyEngine eng)
        {
            surveyIo.Remove(eng);

            if (eng == ActiveSurveyEngine)
            {
                UnhookUpTheEngineEvents();
                ActiveSurveyEngine = surveyIo.Count == 0 ? null : surveyIo[0];
                HookUpTheEngineEvents();
            }

            RefreshUI();
        }

        /// <summary>
        /// Shows a progress indicator for the listed long operations only. An event whose
        /// StateHolder is already set is skipped, so one operation gets one indicator. Storing the
        /// indicator in StateHolder lets the end handler find it.
        /// </summary>
        private void activeEngine_StartHeavyOperationEvent(object sender, HeavyOperationEventArgs e)
        {
            if (e == null || e.StateHolder != null)
                return;

            string title = string.Empty;
            string message = string.Empty;
            switch (e.Action)
            {
                case HeavyOperationType.Refresh:
                    title = LocalizedStrings.GetString("RefreshTitle");
                    message = LocalizedStrings.GetString("RefreshMessage");
                    break;
                case HeavyOperationType.DeletePoints:
                case HeavyOperationType.DeleteSurvey:
                case HeavyOperationType.DeletePointGroup:
                case HeavyOperationType.DeleteProject:
                    title = LocalizedStrings.GetString("DeleteTitle");
                    message = LocalizedStrings.GetString("DeleteMessage");
                    break;
                case HeavyOperationType.RemovePointsFromSurvey:
                case HeavyOperationType.RemovePointsFromPointGroup:
                case HeavyOperationType.RemovePointsFromProject:
                case HeavyOperationType.RemovePointsFromDataStore:
                    title = LocalizedStrings.GetString("RemovePointsTitle");
                    message = LocalizedStrings.GetString("RemovePointsMessage");
                    break;
                case HeavyOperationType.RemoveSurvey:
                    title = LocalizedStrings.GetString("RemoveSurveyTitle");
                    message = LocalizedStrings.GetString("RemoveSurveyMessage");
                    break;
                case HeavyOperationType.CopyPoints:
                    title = LocalizedStrings.GetString("CopyPointsTitle");
                    message = LocalizedStrings.GetString("CopyPointsMessage");
                    break;
                case HeavyOperationType.RemovePointGroup:
                    title = LocalizedStrings.GetString("RemovePointGroupTitle");
                    message = LocalizedStrings.GetString("RemovePointGroupMessage");
                    break;
                // Deleting all points reuses the same title and message as the other delete
                // operations.
                case HeavyOperationType.DeleteAllPoints:
                    title = LocalizedStrings.GetString("DeleteTitle");
                    message = LocalizedStrings.GetString("DeleteMessage");
                    break;
                case HeavyOperationType.RemoveProject:
                    title = LocalizedStrings.GetString("RemoveProjectTitle");
                    message = LocalizedStrings.GetString("RemoveProjectMessage");
                    break;
                // Unlisted operation types show no progress and leave StateHolder null.
                default:
                    return;
            }

            ProgressIndicator progress = new ProgressIndicator();
            progress.ShowCancel = false;
            e.StateHolder = progress;
            progress.Start(title, message, 1);
        }

        /// <summary>
        /// Ends and disposes the indicator stored by the start handler. When StateHolder holds no
        /// indicator, both End and the using block do nothing. StateHolder is cleared so the same
        /// args are not ended twice.
        /// </summary>
        private void activeEngine_EndHeavyOperationEvent(object sender, HeavyOperationEventArgs e)
        {
            if (e == null)
                return;

            ProgressIndicator progress = e.StateHolder as ProgressIndicator;
            if (progress != null)
                progress.End();

            e.StateHolder = null;
            using (progress) { }
        }

        /// <summary>
        /// Only inserted projects, surveys and point groups rebuild the UI. Insertions of other
        /// object types are ignored.
        /// </summary>
        private void activeEngine_ObjectInsertedEvent(object sender, SurveyEngineObjectType type, long objId)
        {
            switch (type)
            {
                case SurveyEngineObjectType.Project:
                case SurveyEngineObjectType.Survey:
                case SurveyEngineObjectType.PointGroup:
                    RefreshUI();
                    break;
            }
        }

        /// <summary>
        /// Unlike insert and remove, updates to the engine itself also trigger a refresh.
        /// </summary>
        private void activeEngine_ObjectUpdatedEvent(object sender, SurveyEngineObjectType type, long objId)
        {
            switch (type)
            {
                case SurveyEngineObjectType.Engine:
                case SurveyEngineObjectType.Project:
                case SurveyEngineObjectType.Survey:
                case SurveyEngineObjectType.PointGroup:
                    RefreshUI();
                    break;
            }
        }

        /// <summary>
        /// Removed projects, surveys and point groups rebuild the UI, and other types are ignored.
        /// </summary>
        private void activeEngine_ObjectRemovedEvent(object sender, SurveyEngineObjectType type, long objId)
        {
            switch (type)
            {
                case SurveyEngineObjectType.Project:
                case SurveyEngineObjectType.Survey:
                case SurveyEngineObjectType.PointGroup:
                    RefreshUI();
                    break;
            }
        }

        /// <summary>
        /// The sender is taken to be the engine that terminated and is passed on for removal.
        /// </summary>
        private void activeEngine_TerminatedEvent(object sender)
        {
            RemoveTerminatedEngine(sender as SurveyEngine);
        }

        /// <summary>
        /// Always reports success without doing any work, as does OnUnloadDwg.
        /// </summary>
        public bool OnLoadDwg()
        {
            return true;
        }

        public bool OnUnloadDwg()
        {
            return true;
        }

        #endregion

        #region Window hocking

        /// <summary>
        /// Static, so every panel instance shares the one native parent handle. It must be set
        /// before the control's handle is created, because CreateParams reads it.
        /// </summary>
        public static IntPtr NativeParent
        {
            get { return parent; }
            set { parent = value; }
        }

        /// <summary>
        /// Creates the panel's window as a child of the native parent handle instead of a WinForms
        /// parent.
        /// </summary>
        protected override CreateParams CreateParams
        {
            get
            {
                CreateParams cp = base.CreateParams;

                cp.Parent = parent;

                return cp;
            }
        }

        /// <summary>
        /// On WM_DESTROY, it releases the wrapper's handle and clears the shared parent. On
        /// WM_SIZE, it refits the panel. Every message, including these two, is then passed to the
        /// default window procedure.
        /// </summary>
        protected virtual void WndProcHolder(ref Message m)
        {
            switch (m.Msg)
            {
                case NativeMethods.WM_DESTROY:
                    parentWindow.ReleaseHandle();
                    parent = IntPtr.Zero;
                    break;
                case NativeMethods.WM_SIZE:
                    ResizeWindow();
                    break;
            }

            parentWindow.DefWndProc(ref m);
        }

        /// <summary>
        /// Fits the panel inside the parent window with a 4-pixel margin on each side. A 300x500
        /// parent gives a 292x492 panel at (4,4). Only the size of the parent's screen rectangle is
        /// used.
        /// </summary>
        private void ResizeWindow()
        {
            Rectangle rect = Rectangle.Empty;

            UnsafeNativeMethods.GetWindowRect(new HandleRef(this, parentWindow.Handle), ref rect);
            Size = new Size(rect.Size.Width - 8, rect.Size.Height - 8);
            Location = new Point(4, 4);
            // The tool strip was laid out at its designed width, where the last buttons may not fit
            // (Mono's wider font); Mono does not lay it out again when docking widens it.
            tsbOptions.PerformLayout();
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// The initDone guard makes repeat calls do nothing. Controls must be created before
        /// strings are applied and before sizing. The first listed engine becomes active if any
        /// exist.
        /// </summary>
        public void InitializeObject()
        {
            if (initDone)
                return;

            initDone = true;

            InitializeComponent();
            InitializeUiStrings();
            HookUpRuleEvents();
            
            ResizeWindow();

            if (surveyIo.Count > 0)
            {
                ActiveSurveyEngine = surveyIo[0];
            }

            RefreshUI();
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Restores the stored expand or collapse state of a node and then of all its descendants,
        /// depth-first. Nodes expand by default, and only a stored NodeState of false collapses
        /// them. For the data store, the state is read from the active engine only when the element
        /// has no base object.
        /// </summary>
        private void ResetChildrenState(TreeNode node)
        {
            if (node == null)
                return;

            bool expand = true;
            SurveyTreeElement element = node.Tag as SurveyTreeElement;
            switch (element.Type)
            {
                case SurveyObjectType.DataStore:
                    if (element.BaseObject == null)
                    {
                        object state = ActiveSurveyEngine.GetExtendedProperty("NodeState");
                        if ((state != null) && (!(bool)state))
                            expand = false;
                    }
                    break;
                case SurveyObjectType.Project:
                    {
                        SurveyProject project = element.BaseObject as SurveyProject;
                        if (project != null)
                        {
                            object state = project.GetExtendedProperty("NodeState");
                            if ((state != null) && (!(bool)state))
                                expand = false;
                        }
                    }
                    break;
                case SurveyObjectType.Survey:
                    {
                        Survey survey = element.BaseObject as Survey;
                        if (survey != null)
                        {
                            object state = survey.GetExtendedProperty("NodeState");
                            if ((state != null) && (!(bool)state))
                                expand = false;
                        }
                    }
                    break;
                case SurveyObjectType.PointGroup:
                    {
                        SurveyPointGroup pointgroup = element.BaseObject as SurveyPointGroup;
                        if (pointgroup != null)
                        {
                            object state = pointgroup.GetExtendedProperty("NodeState");
                            if ((state != null) && (!(bool)state))
                                expand = false;
                        }
                    }
                    break;
            }

            if (expand)
            {
                node.Expand();
            }
            else
            {
                node.Collapse();
            }

            foreach (TreeNode child in node.Nodes)
            {
                ResetChildrenState(child);
            }
        }

        #endregion
    }
}
