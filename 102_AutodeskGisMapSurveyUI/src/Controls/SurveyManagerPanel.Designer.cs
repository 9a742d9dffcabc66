using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Resources;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Windows;
using Autodesk.CAD.Utility;
using Autodesk.Gis.Map.UIApplication;
using Autodesk.Gis.Map.Project;
using Autodesk.Gis.Map.ImportExport;
using Autodesk.Gis.Map.Constants;
using Autodesk.Gis.Map.ADF;
using Autodesk.Gis.Map.Utilities;
using Autodesk.Gis.Map;
using Autodesk.Gis.Map.Survey;
using Autodesk.Gis.Map.Survey.Resources;
using Autodesk.Gis.Map.ObjectData;
using Autodesk.Internal.Windows;
using AcMgUIIntrn = Autodesk.Gis.Map.UIApplication.Internal;
using AcMapSurvey = Autodesk.Gis.Map.Survey;
using Autodesk.Map.Platform.UI.Windows.Controls;
using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.Survey.UI.Controls
{
    partial class SurveyManagerPanel
    {
        #region Component Designer generated code
        /// <summary> 
        /// Initialize the UserControl 
        /// </summary> 
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(SurveyManagerPanel));
            this.tsmrImportAscii = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmrExportPoints = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmrSeparatorExport = new System.Windows.Forms.ToolStripSeparator();
            this.trSurvey = new CustomTreeView();
            this.cmsRightClick = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsmrShowPointTable = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmrZoomTo = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmrSeparatorNewZone = new System.Windows.Forms.ToolStripSeparator();
            this.tsmrNewObject = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmrSeparatorNewPointsZone = new System.Windows.Forms.ToolStripSeparator();
            this.tsmrCreateNewPoint = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmrCreateCOGOPoint = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmrImportLandXML = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmrSeparatorRenDel = new System.Windows.Forms.ToolStripSeparator();
            this.tsmrRenameObject = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmrRemoveObject = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmrDeleteAllPoints = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmrSeparatorCopyPaste = new System.Windows.Forms.ToolStripSeparator();
            this.tsmrCopy = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmrPaste = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmrSeparatorProperties = new System.Windows.Forms.ToolStripSeparator();
            this.tsmrProperties = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmrHelp = new System.Windows.Forms.ToolStripMenuItem();
            this.pnlHolder = new System.Windows.Forms.Panel();
            this.pnlBack = new System.Windows.Forms.Panel();
            this.pnlComboOption = new System.Windows.Forms.Panel();
            this.cboDataStore = new System.Windows.Forms.ComboBox();
            this.lblCurrentDataStore = new System.Windows.Forms.Label();
            this.cmsData = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsmNewSvDs = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmConnectToSvDs = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmDisconnectSvDs = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.tsmCOGOInput = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmCOGOInverseReport = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.tsmCOGOOptions = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmImportLandXMLSvDs = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmImportAsciiSvDs = new System.Windows.Forms.ToolStripMenuItem();
            this.cmsTools = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsmExportToLandXml = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmBulkCopy = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.tsmNewProject = new System.Windows.Forms.ToolStripMenuItem();
            this.tsbOptions = new Autodesk.Gis.Map.Survey.UI.Controls.MapToolStrip();
            this.tsData = new System.Windows.Forms.ToolStripButton();
            this.tsEdit = new System.Windows.Forms.ToolStripButton();
            this.tsTable = new System.Windows.Forms.ToolStripButton();
            this.tsTools = new System.Windows.Forms.ToolStripButton();
            this.tsDisplay = new System.Windows.Forms.ToolStripButton();
            this.ucToolTipCache = new Autodesk.Internal.Windows.ControlToolTip();
            this.ucNodeToolTip = new Autodesk.Internal.Windows.ToolTip();
            this.cmsRightClickTooltips = new System.Collections.Hashtable();
            this.cmsStatusBarStatusState = new System.Collections.Hashtable();
            this.cmsRightClick.SuspendLayout();
            this.pnlHolder.SuspendLayout();
            this.pnlBack.SuspendLayout();
            this.pnlComboOption.SuspendLayout();
            this.cmsData.SuspendLayout();
            this.cmsTools.SuspendLayout();
            this.tsbOptions.SuspendLayout();
            this.SuspendLayout();
            // 
            // tsmrImportAscii
            // 
            this.tsmrImportAscii.Name = "tsmrImportAscii";
            this.tsmrImportAscii.Size = new System.Drawing.Size(169, 22);
            this.tsmrImportAscii.Text = string.Empty;
            this.tsmrImportAscii.Image = Autodesk.Gis.Map.Survey.Properties.Resources.import_ascii_points.ToBitmap();
            this.tsmrImportAscii.Click += new System.EventHandler(this.tsmrImportAscii_Click);
            this.tsmrImportAscii.AutoToolTip = false;
            this.tsmrImportAscii.MouseEnter += new System.EventHandler(this.tsmrRightContextMenu_MouseEnter);
            this.tsmrImportAscii.MouseLeave += new System.EventHandler(this.tsmrRightContextMenu_MouseLeave);
            // 
            // tsmrSeparatorExport
            // 
            this.tsmrSeparatorExport.Name = "tsmrSeparatorExport";
            this.tsmrSeparatorExport.Size = new System.Drawing.Size(166, 6);
            // 
            // tsmrExportPoints
            // 
            this.tsmrExportPoints.Name = "tsmrExportPoints";
            this.tsmrExportPoints.Size = new System.Drawing.Size(169, 22);
            this.tsmrExportPoints.Text = string.Empty;
            this.tsmrExportPoints.Image = Autodesk.Gis.Map.Survey.Properties.Resources.export_points.ToBitmap();
            this.tsmrExportPoints.Click += new System.EventHandler(this.tsmBulkCopy_Click);
            this.tsmrExportPoints.AutoToolTip = false;
            this.tsmrExportPoints.MouseEnter += new System.EventHandler(this.tsmrRightContextMenu_MouseEnter);
            this.tsmrExportPoints.MouseLeave += new System.EventHandler(this.tsmrRightContextMenu_MouseLeave);
            // 
            // trSurvey
            // 
            this.trSurvey.Dock = DockStyle.Fill;
            this.trSurvey.AllowParentSelectWithNoElements = false;
            this.trSurvey.CheckBoxes = true;
            this.trSurvey.ImageIndex = 0;
            this.trSurvey.Location = new System.Drawing.Point(0, 31);
            this.trSurvey.Name = "trSurvey";
            this.trSurvey.SelectedImageIndex = 0;
            this.trSurvey.LabelEdit = true;
            this.trSurvey.Size = new System.Drawing.Size(247, 485);
            this.trSurvey.TabIndex = 0;
            this.trSurvey.AllowDrop = true;
            this.trSurvey.NodeMouseClick += new TreeNodeMouseClickEventHandler(this.trSurvey_NodeMouseClick);
            this.trSurvey.BeforeLabelEdit += new System.Windows.Forms.NodeLabelEditEventHandler(this.trSurvey_BeforeLabelEdit);
            this.trSurvey.AfterLabelEdit += new System.Windows.Forms.NodeLabelEditEventHandler(this.trSurvey_AfterLabelEdit);
            this.trSurvey.MouseDown += new System.Windows.Forms.MouseEventHandler(this.trSurvey_MouseDown);
            this.trSurvey.MouseMove += new System.Windows.Forms.MouseEventHandler(this.trSurvey_MouseMove);
            this.trSurvey.MouseUp += new System.Windows.Forms.MouseEventHandler(this.trSurvey_MouseUp);
            this.trSurvey.DragOver += new DragEventHandler(this.trSurvey_DragOver);
            this.trSurvey.DragDrop += new DragEventHandler(this.trSurvey_DragDrop);
            this.trSurvey.QueryContinueDrag += new QueryContinueDragEventHandler(this.trSurvey_QueryContinueDrag);
            this.trSurvey.LostFocus += new System.EventHandler(this.trSurvey_LostFocus);
            this.trSurvey.MouseLeave += new System.EventHandler(this.trSurvey_MouseLeave);
            // 
            // cmsRightClick
            // 
            this.cmsRightClick.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmrShowPointTable,
            this.tsmrZoomTo,
            this.tsmrSeparatorNewZone,
            this.tsmrNewObject,
            this.tsmrSeparatorNewPointsZone,
            this.tsmrCreateNewPoint,
            this.tsmrCreateCOGOPoint,
            this.tsmrImportLandXML,
            this.tsmrImportAscii,
            this.tsmrSeparatorExport,
            this.tsmrExportPoints,
            this.tsmrSeparatorRenDel,
            this.tsmrRenameObject,
            this.tsmrRemoveObject,
            this.tsmrDeleteAllPoints,
            this.tsmrSeparatorCopyPaste,
            this.tsmrCopy,
            this.tsmrPaste,
            this.tsmrSeparatorProperties,
            this.tsmrProperties,
            this.tsmrHelp});
            this.cmsRightClick.Name = "cmsRightClick";
            this.cmsRightClick.RenderMode = ToolStripRenderMode.System;
            this.cmsRightClick.Size = new System.Drawing.Size(170, 364);
            this.cmsRightClick.Opening += new System.ComponentModel.CancelEventHandler(this.cmsRightClick_Opening);
            this.cmsRightClick.MouseLeave += new System.EventHandler(this.cmsRightClick_MouseLeave);
            // 
            // tsmrShowPointTable
            // 
            this.tsmrShowPointTable.Name = "tsmrShowPointTable";
            this.tsmrShowPointTable.Size = new System.Drawing.Size(169, 22);
            this.tsmrShowPointTable.Text = string.Empty;
            this.tsmrShowPointTable.Image = Autodesk.Gis.Map.Survey.Properties.Resources.show_point_table_16x16.ToBitmap();
            this.tsmrShowPointTable.Click += new System.EventHandler(this.tsmrShowPointTable_Click);
            this.tsmrShowPointTable.AutoToolTip = false;
            this.tsmrShowPointTable.MouseEnter += new System.EventHandler(this.tsmrRightContextMenu_MouseEnter);
            this.tsmrShowPointTable.MouseLeave += new System.EventHandler(this.tsmrRightContextMenu_MouseLeave);
            // 
            // tsmrZoomTo
            // 
            this.tsmrZoomTo.Name = "tsmrZoomTo";
            this.tsmrZoomTo.Size = new System.Drawing.Size(169, 22);
            this.tsmrZoomTo.Text = string.Empty;
            this.tsmrZoomTo.Image = Autodesk.Gis.Map.Survey.Properties.Resources.zoom_to_project.ToBitmap();
            this.tsmrZoomTo.Click += new System.EventHandler(this.tsmrZoomTo_Click);
            this.tsmrZoomTo.AutoToolTip = false;
            this.tsmrZoomTo.MouseEnter += new System.EventHandler(this.tsmrRightContextMenu_MouseEnter);
            this.tsmrZoomTo.MouseLeave += new System.EventHandler(this.tsmrRightContextMenu_MouseLeave);
            // 
            // tsmrSeparatorNewZone
            // 
            this.tsmrSeparatorNewZone.Name = "tsmrSeparatorNewZone";
            this.tsmrSeparatorNewZone.Size = new System.Drawing.Size(166, 6);
            // 
            // tsmrNewObject
            // 
            this.tsmrNewObject.Name = "tsmrNewObject";
            this.tsmrNewObject.Size = new System.Drawing.Size(169, 22);
            this.tsmrNewObject.Text = string.Empty;
            this.tsmrNewObject.Image = Autodesk.Gis.Map.Survey.Properties.Resources.new_project.ToBitmap();
            this.tsmrNewObject.Click += new System.EventHandler(this.tsmrNewObject_Click);
            this.tsmrNewObject.AutoToolTip = false;
            this.tsmrNewObject.MouseEnter += new System.EventHandler(this.tsmrRightContextMenu_MouseEnter);
            this.tsmrNewObject.MouseLeave += new System.EventHandler(this.tsmrRightContextMenu_MouseLeave);
            // 
            // tsmrSeparatorNewPointsZone
            // 
            this.tsmrSeparatorNewPointsZone.Name = "tsmrSeparatorNewPointsZone";
            this.tsmrSeparatorNewPointsZone.Size = new System.Drawing.Size(166, 6);
            // 
            // tsmrCreateNewPoint
            // 
            this.tsmrCreateNewPoint.Name = "tsmrCreateNewPoint";
            this.tsmrCreateNewPoint.Size = new System.Drawing.Size(169, 22);
            this.tsmrCreateNewPoint.Text = string.Empty;
            this.tsmrCreateNewPoint.Image = Autodesk.Gis.Map.Survey.Properties.Resources.create_new_point.ToBitmap();
            this.tsmrCreateNewPoint.Click += new System.EventHandler(this.tsmrCreateNewPoint_Click);
            this.tsmrCreateNewPoint.AutoToolTip = false;
            this.tsmrCreateNewPoint.MouseEnter += new System.EventHandler(this.tsmrRightContextMenu_MouseEnter);
            this.tsmrCreateNewPoint.MouseLeave += new System.EventHandler(this.tsmrRightContextMenu_MouseLeave);
            //
            // tsmrCreateCOGOPoint
            //
            this.tsmrCreateCOGOPoint.Name = "tsmrCreateCOGOPoint";
            this.tsmrCreateCOGOPoint.Size = new System.Drawing.Size(169, 22);
            this.tsmrCreateCOGOPoint.Text = string.Empty;
            this.tsmrCreateCOGOPoint.Image = Autodesk.Gis.Map.Survey.Properties.Resources.create_cogo_point.ToBitmap();
            this.tsmrCreateCOGOPoint.Click += new System.EventHandler(this.tsmrCreateCOGOPoint_Click);
            this.tsmrCreateCOGOPoint.AutoToolTip = false;
            this.tsmrCreateCOGOPoint.MouseEnter += new System.EventHandler(this.tsmrRightContextMenu_MouseEnter);
            this.tsmrCreateCOGOPoint.MouseLeave += new System.EventHandler(this.tsmrRightContextMenu_MouseLeave);
            // 
            // tsmrImportLandXML
            // 
            this.tsmrImportLandXML.Name = "tsmrImportLandXML";
            this.tsmrImportLandXML.Size = new System.Drawing.Size(169, 22);
            this.tsmrImportLandXML.Text = string.Empty;
            this.tsmrImportLandXML.Image = Autodesk.Gis.Map.Survey.Properties.Resources.import_landxml.ToBitmap();
            this.tsmrImportLandXML.Click += new System.EventHandler(this.tsmrImportLandXML_Click);
            this.tsmrImportLandXML.AutoToolTip = false;
            this.tsmrImportLandXML.MouseEnter += new System.EventHandler(this.tsmrRightContextMenu_MouseEnter);
            this.tsmrImportLandXML.MouseLeave += new System.EventHandler(this.tsmrRightContextMenu_MouseLeave);
            // 
            // tsmrSeparatorRenDel
            // 
            this.tsmrSeparatorRenDel.Name = "tsmrSeparatorRenDel";
            this.tsmrSeparatorRenDel.Size = new System.Drawing.Size(166, 6);
            // 
            // tsmrRenameObject
            // 
            this.tsmrRenameObject.Name = "tsmrRenameObject";
            this.tsmrRenameObject.Size = new System.Drawing.Size(169, 22);
            this.tsmrRenameObject.Text = string.Empty;
            this.tsmrRenameObject.Image = Autodesk.Gis.Map.Survey.Properties.Resources.rename_project.ToBitmap();
            this.tsmrRenameObject.Click += new System.EventHandler(this.tsmrRenameObject_Click);
            this.tsmrRenameObject.AutoToolTip = false;
            this.tsmrRenameObject.MouseEnter += new System.EventHandler(this.tsmrRightContextMenu_MouseEnter);
            this.tsmrRenameObject.MouseLeave += new System.EventHandler(this.tsmrRightContextMenu_MouseLeave);
            // 
            // tsmrRemoveObject
            // 
            this.tsmrRemoveObject.Name = "tsmrRemoveObject";
            this.tsmrRemoveObject.Size = new System.Drawing.Size(169, 22);
            this.tsmrRemoveObject.Text = string.Empty;
            this.tsmrRemoveObject.Image = Autodesk.Gis.Map.Survey.Properties.Resources.delete_project.ToBitmap();
            this.tsmrRemoveObject.Click += new System.EventHandler(this.tsmrRemoveObject_Click);
            this.tsmrRemoveObject.AutoToolTip = false;
            this.tsmrRemoveObject.MouseEnter += new System.EventHandler(this.tsmrRightContextMenu_MouseEnter);
            this.tsmrRemoveObject.MouseLeave += new System.EventHandler(this.tsmrRightContextMenu_MouseLeave);
            //
            // tsmrDeleteAllPoints
            //
            this.tsmrDeleteAllPoints.Name = "tsmrDeleteAllPoints";
            this.tsmrDeleteAllPoints.Size = new System.Drawing.Size(169, 22);
            this.tsmrDeleteAllPoints.Text = string.Empty;
            this.tsmrDeleteAllPoints.Image = Autodesk.Gis.Map.Survey.Properties.Resources.delete_all_points.ToBitmap();
            this.tsmrDeleteAllPoints.Click += new System.EventHandler(this.tsmrDeleteAllPoints_Click);
            this.tsmrDeleteAllPoints.AutoToolTip = false;
            this.tsmrDeleteAllPoints.MouseEnter += new System.EventHandler(this.tsmrRightContextMenu_MouseEnter);
            this.tsmrDeleteAllPoints.MouseLeave += new System.EventHandler(this.tsmrRightContextMenu_MouseLeave);
            // 
            // tsmrSeparatorCopyPaste
            // 
            this.tsmrSeparatorCopyPaste.Name = "tsmrSeparatorCopyPaste";
            this.tsmrSeparatorCopyPaste.Size = new System.Drawing.Size(166, 6);
            // 
            // tsmrCopy
            // 
            this.tsmrCopy.Name = "tsmrCopy";
            this.tsmrCopy.Size = new System.Drawing.Size(169, 22);
            this.tsmrCopy.Text = string.Empty;
            this.tsmrCopy.Image = Autodesk.Gis.Map.Survey.Properties.Resources.copy_points.ToBitmap();
            this.tsmrCopy.Click += new System.EventHandler(this.tsmrCopy_Click);
            this.tsmrCopy.AutoToolTip = false;
            this.tsmrCopy.MouseEnter += new System.EventHandler(this.tsmrRightContextMenu_MouseEnter);
            this.tsmrCopy.MouseLeave += new System.EventHandler(this.tsmrRightContextMenu_MouseLeave);
            // 
            // tsmrPaste
            // 
            this.tsmrPaste.Name = "tsmrPaste";
            this.tsmrPaste.Size = new System.Drawing.Size(169, 22);
            this.tsmrPaste.Text = string.Empty;
            this.tsmrPaste.Image = Autodesk.Gis.Map.Survey.Properties.Resources.paste_points.ToBitmap();
            this.tsmrPaste.Click += new System.EventHandler(this.tsmrPaste_Click);
            this.tsmrPaste.AutoToolTip = false;
            this.tsmrPaste.MouseEnter += new System.EventHandler(this.tsmrRightContextMenu_MouseEnter);
            this.tsmrPaste.MouseLeave += new System.EventHandler(this.tsmrRightContextMenu_MouseLeave);
            // 
            // tsmrSeparatorProperties
            // 
            this.tsmrSeparatorProperties.Name = "tsmrSeparatorProperties";
            this.tsmrSeparatorProperties.Size = new System.Drawing.Size(166, 6);
            // 
            // tsmrProperties
            // 
            this.tsmrProperties.Name = "tsmrProperties";
            this.tsmrProperties.Size = new System.Drawing.Size(169, 22);
            this.tsmrProperties.Text = string.Empty;
            this.tsmrProperties.Image = Autodesk.Gis.Map.Survey.Properties.Resources.properties.ToBitmap();
            this.tsmrProperties.Click += new System.EventHandler(this.tsmrProperties_Click);
            this.tsmrProperties.AutoToolTip = false;
            this.tsmrProperties.MouseEnter += new System.EventHandler(this.tsmrRightContextMenu_MouseEnter);
            this.tsmrProperties.MouseLeave += new System.EventHandler(this.tsmrRightContextMenu_MouseLeave);
            // 
            // tsmrHelp
            // 
            this.tsmrHelp.Name = "tsmrHelp";
            this.tsmrHelp.Size = new System.Drawing.Size(169, 22);
            this.tsmrHelp.Text = string.Empty;
            this.tsmrHelp.Image = Autodesk.Gis.Map.Survey.Properties.Resources.help.ToBitmap();
            this.tsmrHelp.Click += new System.EventHandler(this.tsmrHelp_Click);
            this.tsmrHelp.AutoToolTip = false;
            this.tsmrHelp.MouseEnter += new System.EventHandler(this.tsmrRightContextMenu_MouseEnter);
            this.tsmrHelp.MouseLeave += new System.EventHandler(this.tsmrRightContextMenu_MouseLeave);
            // 
            // pnlHolder
            // 
            this.pnlHolder.Controls.Add(this.tsbOptions);
            this.pnlHolder.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlHolder.Location = new System.Drawing.Point(0, 0);
            this.pnlHolder.Name = "pnlHolder";
            this.pnlHolder.Size = new System.Drawing.Size(247, 60);
            this.pnlHolder.TabIndex = 2;
            // 
            // pnlBack
            // 
            this.pnlBack.Controls.Add(this.trSurvey);
            this.pnlBack.Controls.Add(this.pnlComboOption);
            this.pnlBack.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlBack.Location = new System.Drawing.Point(0, 60);
            this.pnlBack.Name = "pnlBack";
            this.pnlBack.Size = new System.Drawing.Size(247, 516);
            this.pnlBack.TabIndex = 2;
            // 
            // pnlComboOption
            // 
            this.pnlComboOption.Controls.Add(this.cboDataStore);
            this.pnlComboOption.Controls.Add(this.lblCurrentDataStore);
            this.pnlComboOption.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlComboOption.Location = new System.Drawing.Point(0, 0);
            this.pnlComboOption.Name = "pnlComboOption";
            this.pnlComboOption.Size = new System.Drawing.Size(247, 31);
            this.pnlComboOption.TabIndex = 1;
            // 
            // cboDataStore
            // 
            this.cboDataStore.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Left)
                        | AnchorStyles.Right)));
            this.cboDataStore.FormattingEnabled = true;
            this.cboDataStore.Location = new System.Drawing.Point(100, 3);
            this.cboDataStore.Name = "cboDataStore";
            this.cboDataStore.Size = new System.Drawing.Size(144, 21);
            this.cboDataStore.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cboDataStore.TabIndex = 1;
            this.cboDataStore.SelectedIndexChanged += new System.EventHandler(this.cboDataStore_SelectedIndexChanged);
            // 
            // lblCurrentDataStore
            // 
            this.lblCurrentDataStore.Location = new System.Drawing.Point(0, 0);
            this.lblCurrentDataStore.Name = "lblCurrentDataStore";
            this.lblCurrentDataStore.Size = new System.Drawing.Size(104, 27);
            this.lblCurrentDataStore.TabIndex = 0;
            this.lblCurrentDataStore.Text = string.Empty;
            this.lblCurrentDataStore.TextAlign = ContentAlignment.MiddleLeft;
            // 
            // cmsData
            // 
            this.cmsData.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmNewSvDs,
            this.tsmConnectToSvDs,
            this.tsmDisconnectSvDs,
            this.toolStripMenuSeparator2,
            this.tsmImportLandXMLSvDs,
            this.tsmImportAsciiSvDs,
            this.toolStripMenuSeparator3,
            this.tsmExportToLandXml, 
            this.tsmBulkCopy });
            this.cmsData.Name = "cmsData";
            this.cmsData.RenderMode = ToolStripRenderMode.System;
            this.cmsData.Size = new System.Drawing.Size(240, 98);
            // 
            // tsmNewSvDs
            // 
            this.tsmNewSvDs.Name = "tsmNewSvDs";
            this.tsmNewSvDs.Size = new System.Drawing.Size(239, 22);
            this.tsmNewSvDs.Text = string.Empty;
            this.tsmNewSvDs.Image = Autodesk.Gis.Map.Survey.Properties.Resources.new_survey_data_store.ToBitmap();
            this.tsmNewSvDs.Click += new System.EventHandler(this.tsmNewSvDs_Click);
            this.tsmNewSvDs.AutoToolTip = false;
            // 
            // tsmConnectToSvDs
            // 
            this.tsmConnectToSvDs.Name = "tsmConnectToSvDs";
            this.tsmConnectToSvDs.Size = new System.Drawing.Size(239, 22);
            this.tsmConnectToSvDs.Text = string.Empty;
            this.tsmConnectToSvDs.Image = Autodesk.Gis.Map.Survey.Properties.Resources.connect_to_survey_data_store.ToBitmap();
            this.tsmConnectToSvDs.Click += new System.EventHandler(this.tsmConnectToSvDs_Click);
            this.tsmConnectToSvDs.AutoToolTip = false;
            // 
            // tsmDisconnectSvDs
            // 
            this.tsmDisconnectSvDs.Name = "tsmDisconnectSvDs";
            this.tsmDisconnectSvDs.Size = new System.Drawing.Size(239, 22);
            this.tsmDisconnectSvDs.Text = string.Empty;
            this.tsmDisconnectSvDs.Image = Autodesk.Gis.Map.Survey.Properties.Resources.disconnect_from_survey_data_store.ToBitmap();
            this.tsmDisconnectSvDs.Click += new System.EventHandler(this.tsmDisconnectSvDs_Click);
            this.tsmDisconnectSvDs.AutoToolTip = false;
            // 
            // toolStripMenuSeparator2
            // 
            this.toolStripMenuSeparator2.Name = "toolStripMenuSeparator2";
            this.toolStripMenuSeparator2.Size = new System.Drawing.Size(236, 6);
            //
            // tsmCOGOInput
            //
            this.tsmCOGOInput.Name = "tsmCOGOInput";
            this.tsmCOGOInput.Size = new System.Drawing.Size(239, 22);
            this.tsmCOGOInput.Text = string.Empty;
            this.tsmCOGOInput.Image = Autodesk.Gis.Map.Survey.Properties.Resources.cogo1.ToBitmap();
            this.tsmCOGOInput.Click += new System.EventHandler(this.tsmCOGOInput_Click);
            this.tsmCOGOInput.AutoToolTip = false;
            //
            // tsmCOGOInverseReport
            //
            this.tsmCOGOInverseReport.Name = "tsmCOGOInverseReport";
            this.tsmCOGOInverseReport.Size = new System.Drawing.Size(239, 22);
            this.tsmCOGOInverseReport.Text = string.Empty;
            this.tsmCOGOInverseReport.Image = Autodesk.Gis.Map.Survey.Properties.Resources.cogo_inverse_report.ToBitmap();
            this.tsmCOGOInverseReport.Click += new System.EventHandler(this.tsmCOGOInverseReport_Click);
            this.tsmCOGOInverseReport.AutoToolTip = false;
            //
            // toolStripMenuSeparator3
            //
            this.toolStripMenuSeparator3.Name = "toolStripMenuSeparator3";
            this.toolStripMenuSeparator3.Size = new System.Drawing.Size(236, 6);
            //
            // tsmCOGOOptions
            //
            this.tsmCOGOOptions.Name = "tsmCOGOOptions";
            this.tsmCOGOOptions.Size = new System.Drawing.Size(239, 22);
            this.tsmCOGOOptions.Text = string.Empty;
            this.tsmCOGOOptions.Image = Autodesk.Gis.Map.Survey.Properties.Resources.cogo_options.ToBitmap();
            this.tsmCOGOOptions.Click += new System.EventHandler(this.tsmCOGOOptions_Click);
            this.tsmCOGOOptions.AutoToolTip = false;
            // 
            // tsmImportLandXMLSvDs
            // 
            this.tsmImportLandXMLSvDs.Name = "tsmImportLandXMLSvDs";
            this.tsmImportLandXMLSvDs.Size = new System.Drawing.Size(239, 22);
            this.tsmImportLandXMLSvDs.Text = string.Empty;
            this.tsmImportLandXMLSvDs.Image = Autodesk.Gis.Map.Survey.Properties.Resources.import_landxml.ToBitmap();
            this.tsmImportLandXMLSvDs.Click += new System.EventHandler(this.tsmImportLandXMLSvDs_Click);
            this.tsmImportLandXMLSvDs.AutoToolTip = false;
            // 
            // tsmImportAsciiSvDs
            // 
            this.tsmImportAsciiSvDs.Name = "tsmImportAsciiSvDs";
            this.tsmImportAsciiSvDs.Size = new System.Drawing.Size(239, 22);
            this.tsmImportAsciiSvDs.Text = string.Empty;
            this.tsmImportAsciiSvDs.Image = Autodesk.Gis.Map.Survey.Properties.Resources.import_ascii_points.ToBitmap();
            this.tsmImportAsciiSvDs.Click += new System.EventHandler(this.tsmImportAsciiSvDs_Click);
            this.tsmImportAsciiSvDs.AutoToolTip = false;
            // 
            // cmsTools
            // 
            this.cmsTools.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmNewProject,
            this.tsmSeparator1,
            this.tsmCOGOInput,
            this.tsmCOGOInverseReport,
            this.tsmCOGOOptions});
            this.cmsTools.Name = "cmsTools";
            this.cmsTools.RenderMode = ToolStripRenderMode.System;
            this.cmsTools.Size = new System.Drawing.Size(165, 76);
            // 
            // tsmExportToLandXml
            // 
            this.tsmExportToLandXml.Name = "tsmExportToLandXml";
            this.tsmExportToLandXml.Size = new System.Drawing.Size(164, 22);
            this.tsmExportToLandXml.Text = string.Empty;
            this.tsmExportToLandXml.Image = Autodesk.Gis.Map.Survey.Properties.Resources.export_landxml.ToBitmap();
            this.tsmExportToLandXml.Click += new System.EventHandler(this.tsmExportToLandXml_Click);
            this.tsmExportToLandXml.AutoToolTip = false;
            // 
            // tsmBulkCopy
            // 
            this.tsmBulkCopy.Name = "tsmBulkCopy";
            this.tsmBulkCopy.Size = new System.Drawing.Size(164, 22);
            this.tsmBulkCopy.Text = string.Empty;
            this.tsmBulkCopy.Image = Autodesk.Gis.Map.Survey.Properties.Resources.export_points.ToBitmap();
            this.tsmBulkCopy.Click += new System.EventHandler(this.tsmBulkCopy_Click);
            this.tsmBulkCopy.AutoToolTip = false;
            // 
            // tsmSeparator1
            // 
            this.tsmSeparator1.Name = "tsmSeparator1";
            this.tsmSeparator1.Size = new System.Drawing.Size(161, 6);
            this.tsmSeparator1.Visible = true;
            // 
            // tsmNewProject
            // 
            this.tsmNewProject.Name = "tsmNewProject";
            this.tsmNewProject.Size = new System.Drawing.Size(164, 22);
            this.tsmNewProject.Text = string.Empty;
            this.tsmNewProject.Image = Autodesk.Gis.Map.Survey.Properties.Resources.new_project.ToBitmap();
            this.tsmNewProject.Click += new System.EventHandler(this.tsmNewProject_Click);
            this.tsmNewProject.Visible = true;
            this.tsmNewProject.AutoToolTip = false;
            // 
            // tsbOptions
            // 
            this.tsbOptions.AutoSize = false;
            this.tsbOptions.GripMargin = new System.Windows.Forms.Padding(0);
            this.tsbOptions.GripStyle = ToolStripGripStyle.Hidden;
            this.tsbOptions.ImageScalingSize = new System.Drawing.Size(24, 24);
            this.tsbOptions.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsData,
            this.tsTable,
            this.tsTools,
            this.tsEdit,
            this.tsDisplay});
            this.tsbOptions.Location = new System.Drawing.Point(0, 0);
            this.tsbOptions.Name = "tsbOptions";
            this.tsbOptions.Padding = new System.Windows.Forms.Padding(1);
            this.tsbOptions.Size = new System.Drawing.Size(247, 55);
            this.tsbOptions.TabIndex = 1;
            this.tsbOptions.Text = string.Empty;
            // 
            // tsData
            // 
            this.tsData.Image = Autodesk.Gis.Map.Survey.Properties.Resources.data_survey.ToBitmap();
            this.tsData.Margin = new System.Windows.Forms.Padding(2, 6, 1, 2);
            this.tsData.Name = "tsData";
            this.tsData.Size = new System.Drawing.Size(34, 45);
            this.tsData.Text = string.Empty;
            this.tsData.TextImageRelation = TextImageRelation.ImageAboveText;
            this.tsData.MouseDown += new MouseEventHandler(this.tsData_MouseDown);
            this.tsData.AutoToolTip = false;
            this.ucToolTipCache.SetToolTip(this.tsData, LocalizedStrings.GetString("ttDataToolStripButton"));
            // 
            // tsTable
            // 
            this.tsTable.Image = Autodesk.Gis.Map.Survey.Properties.Resources.show_point_table.ToBitmap();
            this.tsTable.Margin = new System.Windows.Forms.Padding(1, 6, 1, 2);
            this.tsTable.Name = "tsTable";
            this.tsTable.Size = new System.Drawing.Size(37, 45);
            this.tsTable.Text = string.Empty;
            this.tsTable.TextImageRelation = TextImageRelation.ImageAboveText;
            this.tsTable.MouseDown += new MouseEventHandler(this.tsTable_MouseDown);
            this.tsTable.Enabled = false;
            this.tsTable.AutoToolTip = false;
            this.ucToolTipCache.SetToolTip(this.tsTable, LocalizedStrings.GetString("ttTableToolStripButton"));
            // 
            // tsEdit
            // 
            this.tsEdit.Image = Autodesk.Gis.Map.Survey.Properties.Resources.edit_survey_data_store.ToBitmap();
            this.tsEdit.Margin = new System.Windows.Forms.Padding(1, 6, 1, 2);
            this.tsEdit.Name = "tsEdit";
            this.tsEdit.Size = new System.Drawing.Size(37, 45);
            this.tsEdit.Text = string.Empty;
            this.tsEdit.TextImageRelation = TextImageRelation.ImageAboveText;
            this.tsEdit.Click += new System.EventHandler(this.tsEdit_Click);
            this.tsEdit.Enabled = true;
            this.tsEdit.AutoToolTip = false;
            this.tsEdit.CheckOnClick = true;
            this.tsEdit.CheckState = CheckState.Unchecked;
            this.ucToolTipCache.SetToolTip(this.tsEdit, LocalizedStrings.GetString("ttEditToolStripButton"));
            // 
            // tsTools
            // 
            this.tsTools.Image = Autodesk.Gis.Map.Survey.Properties.Resources.tools.ToBitmap();
            this.tsTools.ImageTransparentColor = Color.Magenta;
            this.tsTools.Margin = new System.Windows.Forms.Padding(1, 6, 1, 2);
            this.tsTools.Name = "tsTools";
            this.tsTools.Padding = new System.Windows.Forms.Padding(1, 0, 0, 0);
            this.tsTools.Size = new System.Drawing.Size(42, 45);
            this.tsTools.Text = string.Empty;
            this.tsTools.AutoToolTip = false;
            this.tsTools.TextImageRelation = TextImageRelation.ImageAboveText;
            this.tsTools.MouseDown += new MouseEventHandler(this.tsTools_MouseDown);
            this.ucToolTipCache.SetToolTip(this.tsTools, LocalizedStrings.GetString("ttToolsToolStripButton"));
            // 
            // tsDisplay
            // 
            this.tsDisplay.Image = Autodesk.Gis.Map.Survey.Properties.Resources.display_toggle.ToBitmap();
            this.tsDisplay.ImageTransparentColor = Color.Magenta;
            this.tsDisplay.Margin = new System.Windows.Forms.Padding(1, 6, 2, 2);
            this.tsDisplay.Name = "tsDisplay";
            this.tsDisplay.Padding = new System.Windows.Forms.Padding(1, 0, 0, 0);
            this.tsDisplay.Size = new System.Drawing.Size(50, 45);
            this.tsDisplay.Text = string.Empty;
            this.tsDisplay.AutoToolTip = false;
            this.tsDisplay.TextImageRelation = TextImageRelation.ImageAboveText;
            this.tsDisplay.CheckOnClick = true;
            this.tsDisplay.CheckState = CheckState.Unchecked;
            this.tsDisplay.Click += new System.EventHandler(this.tsDisplay_Click);
            this.ucToolTipCache.SetToolTip(this.tsDisplay, LocalizedStrings.GetString("ttDisplayToolStripButton"));
            // 
            // SurveyManagerPanel
            // 
            this.Controls.Add(this.pnlBack);
            this.Controls.Add(this.pnlHolder);
            this.Name = "SurveyManagerPanel";
            this.Size = new System.Drawing.Size(247, 576);
            this.cmsRightClick.ResumeLayout(false);
            this.pnlHolder.ResumeLayout(false);
            this.pnlBack.ResumeLayout(false);
            this.pnlComboOption.ResumeLayout(false);
            this.pnlComboOption.PerformLayout();
            this.cmsData.ResumeLayout(false);
            this.cmsTools.ResumeLayout(false);
            this.tsbOptions.ResumeLayout(false);
            this.tsbOptions.PerformLayout();
            this.ResumeLayout(false);
        }
        #endregion
    }
}
