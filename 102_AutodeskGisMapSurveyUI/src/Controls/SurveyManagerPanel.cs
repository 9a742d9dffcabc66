/*
 * A WinForms panel for managing survey data stores, built from a tree view, a toolbar and several
 * context menus. Its constructor attaches to a shared parent window handle, subscribes to the
 * static SurveyEngine events, adds a hidden pane to the application status bar and sets up a
 * delayed tooltip timer. When the auto-update-edits option changes, the panel syncs the Edit
 * button's check state and queues a check-in and layer refresh command for every engine in the
 * shared engine list.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.Gis.Map.Survey.ImportExport;
using Autodesk.Gis.Map.Survey.UI.Dialogs;
using Autodesk.Gis.Map.Utilities;
using Autodesk.Map.Shared;
using AcMapRibbonWrapper;
using Autodesk.Gis.Map.Survey.Resource;
using Autodesk.Gis.Map.Survey;
using Autodesk.Gis.Map.Shared.Dialogs;
using ActiveDocument = Autodesk.AutoCAD.ApplicationServices.Application;

using Autodesk.Internal.Windows;
using Autodesk.Gis.Map.Project;
using Autodesk.Gis.Map.UI.Dialogs;
using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.Survey.UI.Controls
{
    /// <summary>
    /// Summary description for SurveyManagerPanel.
    /// </summary>
    public partial class SurveyManagerPanel : UserControl
    {
        private const int ComponentVerticalGap = 4;

        private CustomTreeView trSurvey;
        private MapToolStrip tsbOptions;
        private ToolStripButton tsData;
        private ToolStripButton tsTable;
        private ToolStripButton tsEdit;
        private ToolStripButton tsTools;
        private ToolStripButton tsDisplay;

        private bool initDone;
        private ParentWindow parentWindow;
        /// <summary>
        /// Static, so every panel instance hands the same window handle to its own ParentWindow in
        /// the constructor.
        /// </summary>
        private static IntPtr parent;
        private Panel pnlHolder;
        private System.ComponentModel.IContainer components;

        private Panel pnlBack;
        private ContextMenuStrip cmsData;
        private ToolStripMenuItem tsmNewSvDs;

        private ToolStripMenuItem tsmConnectToSvDs;

        private ToolStripMenuItem tsmDisconnectSvDs;

        private ToolStripSeparator toolStripMenuSeparator2;

        private ToolStripMenuItem tsmImportLandXMLSvDs;

        private ToolStripMenuItem tsmImportAsciiSvDs;

        private ToolStripSeparator toolStripMenuSeparator3;

        private ToolStripMenuItem tsmCOGOInput;

        private ToolStripMenuItem tsmCOGOInverseReport;

        private ToolStripMenuItem tsmCOGOOptions;

        private Panel pnlComboOption;
        private ComboBox cboDataStore;
        private Label lblCurrentDataStore;
        /// <summary>
        /// Refers to the list returned by SurveyEngine.SurveyEngines, so the auto-update handler
        /// walks whatever engines that list holds when the option changes.
        /// </summary>
        private List<SurveyEngine> surveyIo;
        private SurveyEngine activeEngine;
        private ContextMenuStrip cmsRightClick;
        private ToolStripMenuItem tsmrProperties;

        private ContextMenuStrip cmsTools;
        private ToolStripMenuItem tsmExportToLandXml;

        private ToolStripMenuItem tsmBulkCopy;
        private ToolStripSeparator tsmSeparator1;

        private ToolStripMenuItem tsmNewProject;
        private ToolStripMenuItem tsmrShowPointTable;
        private ToolStripMenuItem tsmrZoomTo;
        private ToolStripMenuItem tsmrNewObject;
        private ToolStripSeparator tsmrSeparatorNewZone;
        private ToolStripSeparator tsmrSeparatorExport;
        private ToolStripMenuItem tsmrCreateCOGOPoint;
        private ToolStripMenuItem tsmrImportLandXML;
        private ToolStripMenuItem tsmrRenameObject;
        private ToolStripMenuItem tsmrRemoveObject;
        private ToolStripMenuItem tsmrCopy;
        private ToolStripMenuItem tsmrPaste;
        private ToolStripMenuItem tsmrHelp;
        private ToolStripSeparator tsmrSeparatorRenDel;
        private ToolStripSeparator tsmrSeparatorCopyPaste;
        private ToolStripSeparator tsmrSeparatorProperties;
        private ToolStripMenuItem tsmrCreateNewPoint;
        private ToolStripSeparator tsmrSeparatorNewPointsZone;
        private ToolStripMenuItem tsmrDeleteAllPoints;

        private ToolStripMenuItem tsmrImportAscii;
        private ToolStripMenuItem tsmrExportPoints;
        private SvImportExportEngine ioEngine;
        private Hashtable cmsRightClickTooltips;
        private Hashtable cmsStatusBarStatusState;
        /// <summary>
        /// Created in the constructor as a borderless, initially hidden pane on the application
        /// status bar.
        /// </summary>
        private Autodesk.AutoCAD.Windows.Pane cmsRightClickToolTipPane;

        private bool enableCheckBoxes = true;
        private RuleEventOption ribbonEvents;

        CheckTreeNode nodeToDragDrop;
        /// <summary>
        /// Ticks 1100 ms after it is started, giving the delay before a node tooltip appears.
        /// </summary>
        Timer delayShowTimer = new Timer();
        TreeNode currentToolTipNode;
        Autodesk.Internal.Windows.ToolTip ucNodeToolTip;
        ControlToolTip ucToolTipCache;
        /// <summary>
        /// Rectangle.Empty means no drag box has been recorded since the last mouse-down.
        /// </summary>
        Rectangle dragBoxFromMouseDown = Rectangle.Empty;

        /// <summary>
        /// The handler only runs after this method has created the RuleEventOption and subscribed
        /// to it. Each call replaces the stored instance.
        /// </summary>
        private void HookUpRuleEvents()
        {
            ribbonEvents = new RuleEventOption();
            ribbonEvents.OnAutoUpdateEditsOptionChanged += new RuleEventOption.AutoUpdateEditsOptionChangedHandler(ribbonEvents_OnAutoUpdateEditsOptionChanged);
        }

        /// <summary>
        /// Keeps the toolbar and the open data stores in step with the auto-update-edits option: it
        /// mirrors the new value on the Edit button, then sends one command string that checks in
        /// and refreshes every engine.
        /// </summary>
        void ribbonEvents_OnAutoUpdateEditsOptionChanged(bool bAutoUpdate)
        {
            StringBuilder sb = new StringBuilder();
            CheckState cs = bAutoUpdate ? CheckState.Checked : CheckState.Unchecked;
            // The check state is written only when it differs from the new value.
            if (cs != tsEdit.CheckState)
            {
                tsEdit.CheckState = cs;
            }
            // Each engine adds its check-in command, then the refresh command, a newline, its
            // quoted feature source URI and a newline. The newlines act as Enter, so the URI is
            // taken as the refresh command's argument. With two engines the string holds two such
            // blocks, one after the other.
            foreach (SurveyEngine engine in surveyIo)
            {
                sb.Append(engine.BuildMapCheckInCmdString());
                sb.Append("_MAPSURVEYREFRESHLAYER");
                sb.Append("\n");
                sb.Append(engine.QuotedFeatureSourceURI);
                sb.Append("\n");
            }
            // With no engines the builder stays empty and nothing is sent.
            if (sb.Length > 0)
            {
                // The arguments ask for the document to be activated, with no wrap-up of an
                // inactive document and no echo of the commands.
                ActiveDocument.DocumentManager.MdiActiveDocument.SendStringToExecute(sb.ToString(), true, false, false);
            }
        }

        public SurveyManagerPanel()
        {
            parentWindow = new ParentWindow(this);
            // Attaches the static parent handle to this panel's wrapper window.
            parentWindow.AssignHandle(parent);

            surveyIo = SurveyEngine.SurveyEngines;
            // These handlers are attached to static events, which hold references to this panel
            // for as long as the handlers stay attached.
            SurveyEngine.NewSurveyEngineAdded += SurveyEngine_NewSurveyEngineAdded;
            SurveyEngine.SurveyEngineToBeRemoved += SurveyEngine_SurveyEngineToBeRemoved;
            SurveyEngine.SurveyEngineContextSwitch += SurveyEngine_SurveyEngineContextSwitch;
            SurveyEngine.SurveyEngineContextEnd += SurveyEngine_SurveyEngineContextEnd;
            SurveyEngine.LayerChangedEvent += SurveyEngine_LayerChangedEvent;

            cmsRightClickToolTipPane = new Autodesk.AutoCAD.Windows.Pane();
            cmsRightClickToolTipPane.Style = Autodesk.AutoCAD.Windows.PaneStyles.NoBorders;
            cmsRightClickToolTipPane.Visible = false;

            // The pane is visible to the status bar's collection from here on, but stays hidden
            // until shown.
            ActiveDocument.StatusBar.Panes.Add(cmsRightClickToolTipPane);

            delayShowTimer.Interval = 1100;
            delayShowTimer.Tick += new EventHandler(delayShowTimer_Tick);
        }
    }
}
