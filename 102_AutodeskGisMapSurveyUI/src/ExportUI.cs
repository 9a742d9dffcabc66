/*
 * Runs the dialog where the user picks what to export from a survey datastore to LandXML, edits
 * the export settings and chooses a target coordinate system. The constructor that takes the
 * engines fills the property grid, the project tree and the coordinate system combo box. Checking
 * a project in the tree copies that project's values into the settings. Every change to a control
 * calls UpdateOkButtonState. On OK the dialog validates the coordinate system and builds an
 * ExportDescriptor with a unit and coordinate converter and a temporary SurveyProject holding the
 * edited settings, which the caller reads through the two public properties. Window bounds and the
 * last used coordinate system are stored as Survey setup keys between sessions.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.Gis.Map.DataConnect.UI;
using Autodesk.Gis.Map.Shared;
using Autodesk.Gis.Map.Shared.AsciiImport;
using Autodesk.Gis.Map.Survey.ImportExport;
using Autodesk.Gis.Map.Survey.ImportExport.Utils;
using Autodesk.Gis.Map.Survey.Resources;
using Autodesk.Gis.Map.Survey.UI.Controls;
using Autodesk.Gis.Map.Survey.UI.Utils;
using Autodesk.Gis.Map.ToolUtils;
using Autodesk.Gis.Map.UI;
using Autodesk.Internal.Windows;
using Autodesk.Windows;
using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.Survey.UI
{
    /// <summary>
    /// Class representing survey landxml Export options form
    /// </summary>
    public partial class ExportUI : Form
    {
        /// <summary>
        /// Holds all expose settings values that are visible throug property grid 
        /// </summary>
        ExportLandXmlSettings exposeSettings = new ExportLandXmlSettings();

        /// <summary>
        /// Holds name of coordinate system used last. This is used to store value in registry for a later use 
        /// </summary>
        string coordSysNameLastUsed = string.Empty;

        /// <summary>
        /// Default constructor
        /// </summary>
        public ExportUI()
        {
            // The tooltip cache must exist before InitializeUiStrings runs, and that method also
            // needs the controls that InitializeComponent creates, so these three calls must stay
            // in this order.
            ttCache = new ControlToolTip();
            InitializeComponent();
            Icon = Icons.MapIcon;
            InitializeUiStrings();
        }

        /// <summary>
        /// Constructor for giving initiazation values
        /// </summary>
        /// <param name="engine"></param>
        /// <param name="ioEngine"></param>
        /// <param name="dbMgCoordSys"></param>
        public ExportUI(SurveyEngine engine, SvImportExportEngine ioEngine, MgCoordinateSystem dbMgCoordSys): this()
        {
            // The engine supplies the projects for the tree and creates the temporary project in
            // UpdateProjectValues. It is cleared when the form closes.
            this.engine = engine;

            this.ioEngine = ioEngine;

            //Setup import expose settings to space
            SaveFileDialogEditor.IEEngine = this.ioEngine;                        
            // These assignments give SaveFileDialogEditor the engine and this form as owner.
            // ExportOptions_FormClosed sets both back to null, so they do not outlive the dialog.
            SaveFileDialogEditor.Owner = this;
            // This is the datastore's own coordinate system. It is the source side of the
            // transform built in btnOk_Click and one of the combo entries.
            this.dbMgCoordSys = dbMgCoordSys;

            //Initialize values for the dialog controls
            pgLandXmlDetails.SelectedObject = exposeSettings;

            // The tree is still empty and the combo still has no text at this point, so this call
            // leaves OK disabled.
            UpdateOkButtonState();

            RefreshTreeItems();

            // The header panel shows the survey label and the datastore system as "code :
            // description".
            pnlDatastoreCs.SetComment(engine.SurveyLabel,
                                      dbMgCoordSys.CsCode + " : " + dbMgCoordSys.Description);

            // FillCombo runs last because it needs dbMgCoordSys set above, and it ends by filling
            // the description label.
            FillCombo();
        }

        /// <summary>
        /// UI string initializer
        /// </summary>
        private void InitializeUiStrings()
        {
            btnHelp.Text = LocalizedStrings.GetString("btnHelpTxt");
            btnCancel.Text = LocalizedStrings.GetString("btnCancelTxt");
            btnOk.Text = LocalizedStrings.GetString("btnOkTxt");
            //Set form title
            Text = LocalizedStrings.GetString("titleTxtEU");
            gbCoordSys.Text = LocalizedStrings.GetString("gbCoordSysTxtEU");
            lblCode.Text = LocalizedStrings.GetString("lblCodeTxtCS");
            lblDescription.Text = LocalizedStrings.GetString("lblDescriptionTxtCS");
            // The edit button shows only an image, so the tooltip is its only text.
            ttCache.SetToolTip(btnEditCoordSys, LocalizedStrings.GetString("ttLandXMLExportChooseCoordSystemButton"));
        }

        /// <summary>
        /// Callback for returning ExportDescriptor value
        /// </summary>
        public ExportDescriptor ExportDescriptor
        {
            get 
            {
                // The descriptor stays null until OK is pressed with a project checked. Each later
                // OK press replaces it.
                return exportDescriptor;
            }
        }

        /// <summary>
        /// Gets exported project information, in the form of temp non stored Project object
        /// </summary>
        public SurveyProject ExportedProjectInfo
        {
            get
            {
                // The project is created lazily by UpdateProjectValues. It holds only the values
                // edited in the grid.
                return exportedProject;
            }
        }

        /// <summary>
        /// Method to enable or disable OK button depending on existence of fully fullfilled set of required values 
        /// </summary>
        private void UpdateOkButtonState()
        {
            // OK is enabled only when all five conditions hold: a file name, a version, valid
            // units, non-empty combo text and at least one checked top-level node. Clearing any
            // one of them, for example by typing the combo empty, disables it again.
            btnOk.Enabled = !exposeSettings.FileName.IsNull && !exposeSettings.Version.IsNull && 
                exposeSettings.IsUnitsValid && cboCoordSys.Text.Length != 0 && IsAnyTreeItemChecked;
        }

        /// <summary>
        /// Helper method to add given point group collection to the tree view
        /// </summary>
        /// <param name="parentNode"></param>
        /// <param name="pointGroupColl"></param>
        private void AddPointGroupToTree(TreeNode parentNode, SurveyPointGroupCollection pointGroupColl)
        {
            CheckTreeNode pointsNode;

            // Only direct members of the collection are added. Groups without a name are skipped,
            // because the name is the node text.
            foreach (SurveyPointGroup pg in pointGroupColl)
            {
                if (!pg.IsNull("Name"))
                {                    
                    // Image index 6 is the point group icon. Projects use 4 and surveys use 5.
                    pointsNode = new CheckTreeNode(pg.Name, 6, 6);
                    pointsNode.CheckboxVisible = true;
                    pointsNode.IsContainer = true;
                    // The tag keeps the survey object and its kind. btnOk_Click and
                    // AddPointGroupToSelection read it back to build the export selection.
                    pointsNode.Tag = new SurveyTreeElement(pg, SurveyObjectType.PointGroup);
                    parentNode.Nodes.Add(pointsNode);
                    pointsNode.Checked = false;
                }
            }
        }

        #region Coordinate System helper methods

        /// <summary>
        /// Coordinate system combobox initializer
        /// </summary>
        private void FillCombo()
        {
            // The combo is filled in a fixed order: last used, then datastore, then drawing. For
            // example, when no last used value is stored, the datastore code becomes the first
            // item and is preselected.
            coordSysNameLastUsed = AcMapSharedUtils.GetSetupKey("Survey", "last_used_coord_sys");
            if (!string.IsNullOrEmpty(coordSysNameLastUsed))
            {
                cboCoordSys.Items.Add(new CoordinateSystemComboboxItem(coordSysNameLastUsed, CoordinateSystemType.LastUsed));
            }
            if (!string.IsNullOrEmpty(dbMgCoordSys.CsCode))
            {
                cboCoordSys.Items.Add(new CoordinateSystemComboboxItem(dbMgCoordSys.CsCode, CoordinateSystemType.DataStore));
            }
            // Only the first element of the returned array, the code, is used here. A null or
            // empty result adds no drawing entry.
            string[] strValues = DataConnectUtils.GetMapCurrentCoordinateSystem();
            if (strValues != null && strValues.Length > 0)
            {
                if (!string.IsNullOrEmpty(strValues[0]))
                {
                    cboCoordSys.Items.Add(new CoordinateSystemComboboxItem(strValues[0], CoordinateSystemType.DWG));
                }
            }

            // With no items the combo stays blank, and OK stays disabled until the user types or
            // picks a system.
            if (cboCoordSys.Items.Count > 0)
            {
                cboCoordSys.SelectedIndex = 0;
            }

            // This call runs even when nothing was selected. FillDescription then looks up an
            // empty code, and the label falls back to its bare prefix.
            FillDescription();
        }

        #endregion

        /// <summary>
        /// Helper method to fill tree view
        /// </summary>
        private void RefreshTreeItems()
        {
            // The tree is cleared first so that a repeated call cannot duplicate nodes. Without an
            // engine the tree stays empty.
            tvLandXmlContent.Nodes.Clear();
            if (engine == null)
            {
                return;            
            }
            SurveyProjectCollection projColl = engine.ProjectList;

            // The tree builds each project node, then one child per survey with that survey's
            // point groups under it, and then the point groups attached directly to the project.
            foreach (SurveyProject proj in projColl)
            {
                CheckTreeNode projectNode = new CheckTreeNode(proj.Name, 4, 4);
                projectNode.CheckboxVisible = true;
                projectNode.IsContainer = true;
                projectNode.Tag = new SurveyTreeElement(proj, SurveyObjectType.Project);

                SurveyCollection surveyColl = proj.Surveys;
                foreach (Survey surv in surveyColl)
                {
                    CheckTreeNode surveyNode = new CheckTreeNode(surv.Name, 5, 5);
                    surveyNode.Tag = new SurveyTreeElement(surv, SurveyObjectType.Survey);
                    surveyNode.CheckboxVisible = true;
                    surveyNode.IsContainer = true;

                    SurveyPointGroupCollection pointGroupColl = surv.PointGroups;
                    if (pointGroupColl != null &&
                        pointGroupColl.Count > 0)
                    {
                        AddPointGroupToTree(surveyNode, pointGroupColl);
                    }

                    // Each node is attached to its parent before its Checked state is set, and
                    // this holds for project, survey and point group nodes alike.
                    projectNode.Nodes.Add(surveyNode);
                    surveyNode.Checked = false;
                }

                SurveyPointGroupCollection pointGroupCollForProj = proj.PointGroups;
                if (pointGroupCollForProj != null &&
                    pointGroupCollForProj.Count > 0)
                {
                    AddPointGroupToTree(projectNode, pointGroupCollForProj);
                }
                
                tvLandXmlContent.Nodes.Add(projectNode);
                projectNode.Checked = false;
            }
            // Expanding everything lets the user see every survey and point group without opening
            // the nodes.
            tvLandXmlContent.ExpandAll();
        }

        /// <summary>
        /// Method returning boolean flag indicating if any item in the tree cview is checked
        /// </summary>
        private bool IsAnyTreeItemChecked
        {
            get
            {
                // Only top-level project nodes are examined. Any state other than Unchecked
                // counts, so a project with only some children checked also enables OK.
                foreach (CheckTreeNode node in tvLandXmlContent.Nodes)
                {
                    if (node.CheckState != CheckState.Unchecked)
                    {
                        return true;
                    }
                }
                return false;
            }
        }

        /// <summary>
        /// Private method to update information in the box from given project
        /// </summary>
        /// <param name="project"></param>
        private void UpdateExportedElements(SurveyProject project)
        {
            // This method overwrites the grid settings with the values of the checked project. A
            // null project leaves the settings unchanged.
            if (project == null)
            {
                return;
            }
            if (!project.IsNull("VersionInfo"))
            {
                // Only the versions 1.0, 1.1 and 1.2 are copied. Any other stored version, for
                // example "2.0", leaves the current setting as it was, and a missing version
                // becomes "1.2".
                if (project.VersionInfo == "1.2" || project.VersionInfo == "1.1" || project.VersionInfo == "1.0")
                {
                    exposeSettings.Version.Value = project.VersionInfo;
                }                
            }
            else
            {
                exposeSettings.Version.Value = "1.2";
            }            
            // For the descriptive fields a missing project value clears the setting. This keeps
            // values from a previously checked project from carrying over.
            if (!project.IsNull("Name"))
            {
                exposeSettings.Name.Value = project.Name;
            }
            else
            {
                exposeSettings.Name.Value = null;
            }
            if (!project.IsNull("Description"))
            {
                exposeSettings.Description.Value = project.Description;
            }
            else
            {
                exposeSettings.Description.Value = null;
            }
            if (!project.IsNull("LandXmlId"))
            {
                exposeSettings.LandXmlId.Value = project.LandXmlId;
            }
            else
            {
                exposeSettings.LandXmlId.Value = null;
            }
            if (!project.IsNull("Language"))
            {
                exposeSettings.Language.Value = project.Language;
            }
            else
            {
                exposeSettings.Language.Value = null;
            }
            if (!project.IsNull("ReadOnly"))
            {
                exposeSettings.ReadOnly.Value = project.ReadOnly;
            }
            else
            {
                exposeSettings.ReadOnly.Value = null;
            }
            if (!project.IsNull("State"))
            {
                exposeSettings.State.Value = project.State;
            }
            else
            {
                exposeSettings.State.Value = null;
            }
            if (!project.IsNull("TimeStamp"))
            {
                exposeSettings.TimeStamp.Value = project.TimeStamp;
            }
            else
            {
                exposeSettings.TimeStamp.Value = null;
            }

            // When the project has no units object at all, the three unit settings keep their
            // current values. A missing single unit becomes radians or meter.
            SurveyUnits units = project.Units;
            if (units != null)
            {
                if (!units.IsNull("AngularUnit"))
                {
                    exposeSettings.AngularUnit.Value = units.AngularUnit;
                }
                else
                {
                    exposeSettings.AngularUnit.Value = "radians";
                }
                if (!units.IsNull("ElevationUnit"))
                {
                    exposeSettings.ElevationUnit.Value = units.ElevationUnit;
                }
                else
                {
                    exposeSettings.ElevationUnit.Value = "meter";
                }
                if (!units.IsNull("LinearUnit"))
                {
                    exposeSettings.LinearUnit.Value = units.LinearUnit;
                }
                else
                {
                    exposeSettings.LinearUnit.Value = "meter";
                }
            }

            SurveyCoordinateSystem csInfo = project.CoordinateSystem;
            if (csInfo != null)
            {
                if (!csInfo.IsNull("Name"))
                {
                    // The list selection is cleared before the text is set, so the project's
                    // system name stands as typed text instead of matching a list item.
                    cboCoordSys.SelectedIndex = -1;
                    cboCoordSys.Text = csInfo.Name;
                }
                FillDescription();
            }
            // The grid is redrawn so that it shows the values written into the settings above.
            pgLandXmlDetails.Refresh();
        }

        /// <summary>
        /// Callback for tree view events
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void tvLandXmlContent_ItemStateChanged(object sender, TreeViewEventArgs e)
        {
            CheckTreeNode currNode = e.Node as CheckTreeNode;
            if (currNode == null)
            {
                return;
            }
            SurveyTreeElement currElement = currNode.Tag as SurveyTreeElement;
            // Only changes to project nodes are handled here. Changes to surveys or point groups
            // do nothing in this handler.
            if (currElement != null &&
                currElement.Type == SurveyObjectType.Project)
            {
                // Only one project can be exported at a time, so checking one unchecks every other
                // project that is not unchecked. Unchecking a project leaves the settings as they
                // were and only rechecks OK.
                if (currNode.CheckState != CheckState.Unchecked)
                {
                    //First uncheck all others
                    foreach (CheckTreeNode node in tvLandXmlContent.Nodes)
                    {
                        if (currNode != node &&
                            node.CheckState != CheckState.Unchecked)
                        {
                            node.Checked = false;
                        }
                    }
                    UpdateExportedElements(currElement.BaseObject as SurveyProject);
                }
                UpdateOkButtonState();
            }
        }

        /// <summary>
        /// Helper method to fill in export descriptor object with neccessary values yielded from user input
        /// </summary>
        /// <param name="baseNode"></param>
        private void AddPointGroupToSelection(CheckTreeNode baseNode) 
        {
            // This method walks the children of a checked point group. It adds each checked point
            // group child and descends only through checked point groups. A checked group below an
            // unchecked one is not added.
            SurveyTreeElement data = null;
            foreach (CheckTreeNode node in baseNode.Nodes) 
            {
                data = node.Tag as SurveyTreeElement;
                if (data != null &&
                    node.Checked &&
                    data.Type == SurveyObjectType.PointGroup) 
                {
                    SurveyPointGroup group = data.BaseObject as SurveyPointGroup;
                    // The selection is a map keyed by object id, so a group reached twice is
                    // stored only once.
                    exportDescriptor.SelectedPointGroups[group.ObjectId] =  group.ObjectId;

                    if (node.Nodes.Count > 0) 
                    {
                        AddPointGroupToSelection(node);
                    }
                }
            }
        }

        /// <summary>
        /// Callback for OK button click
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnOk_Click(object sender, EventArgs e)
        {
            //Initialize export descriptor
            string tmpName = "";
            // A chosen list item supplies its stored code. Otherwise the typed text is used as the
            // code.
            CoordinateSystemComboboxItem selectedItem = cboCoordSys.SelectedItem as CoordinateSystemComboboxItem;
            if (selectedItem != null)
            {
                tmpName = selectedItem.Name;
            }
            else
            {
                tmpName = cboCoordSys.Text;
            }

            SurveyTreeElement data = null;
            bool exportProjectSelected = false;
            CheckTreeNode selectedProjectTreeNode = null;
            // The first checked project node decides the export. A fully checked project means a
            // full export, and a partly checked one means only the checked children are exported.
            foreach (CheckTreeNode node in tvLandXmlContent.Nodes)
            {
                data = node.Tag as SurveyTreeElement;
                if (data != null &&
                    data.Type == SurveyObjectType.Project &&
                    node.Checked)
                {
                    selectedProjectTreeNode = node;
                    if (node.CheckState == CheckState.Checked)
                    {
                        exportProjectSelected = true;
                    }
                    break;
                }
            }
            // With no checked project the click does nothing and the dialog stays open.
            if (data == null || selectedProjectTreeNode == null)
            {
                return;
            }

            SurveyProject project = data.BaseObject as SurveyProject;
            exportDescriptor = new ExportDescriptor(project.ObjectId);

            //One of the projects is selected
            if (!exportProjectSelected)
            {
                // Only direct children are inspected here. Checked surveys and point groups are
                // recorded by object id, and their nested point groups are collected through
                // AddPointGroupToSelection.
                foreach (CheckTreeNode node in selectedProjectTreeNode.Nodes)
                {
                    data = node.Tag as SurveyTreeElement;
                    if (data != null &&
                        node.Checked)
                    {
                        if (data.Type == SurveyObjectType.PointGroup)
                        {
                            SurveyPointGroup objPointGroup = data.BaseObject as SurveyPointGroup;
                            exportDescriptor.SelectedPointGroups[objPointGroup.ObjectId] = objPointGroup.ObjectId;
                            if (node.Nodes.Count > 0)
                            {
                                AddPointGroupToSelection(node);
                            }
                        }
                        else if (data.Type == SurveyObjectType.Survey)
                        {
                            Survey objSurvey = data.BaseObject as Survey;
                            exportDescriptor.SelectedSurveys[objSurvey.ObjectId] = objSurvey.ObjectId;                            
                            if (node.Nodes.Count > 0)
                            {
                                AddPointGroupToSelection(node);
                            }
                        }
                    }
                }
                exportDescriptor.IsFullExport = false;
            }
            else
            {
                exportDescriptor.IsFullExport = true;
            }

            // The progress indicator must be ended on every exit path below. Each return branch
            // calls End before leaving.
            ProgressIndicator pi = new ProgressIndicator();
            pi.Start(LocalizedStrings.GetString("SetupCoordSysTitle"), LocalizedStrings.GetString("SetupCoordSysMessage"), 0);

            MgCoordinateSystem destMgCoorSys = null;

            string strMentorCode = null;

            Cursor = Cursors.WaitCursor;
            try
            {
                // A thrown exception is treated like an empty result. Both lead to the invalid
                // coordinate system dialog.
                strMentorCode = CoordSysUtils.CheckForSupportedWktBasedCoordsys(tmpName);
            }
            catch (Exception)
            {
                // An unsupported code is reported below
            }
            Cursor = Cursors.Default;

            // Without a supported code the dialog stays open with focus on the combo and OK
            // disabled. Editing the combo enables OK again.
            if (string.IsNullOrEmpty(strMentorCode))
            {
                pi.End();
                pi = null;

                TaskDialog tdlg = TaskDialog.CreateFromFile(new Uri("/Autodesk.Gis.Map.Survey.Resource;component/TaskDialogs.xaml", UriKind.RelativeOrAbsolute), "Survey.InvalidCoordSys", null);
                tdlg.Show(this);

                this.ActiveControl = cboCoordSys;
                btnOk.Enabled = false;
                return;
            }

            try
            {
                // The source datastore system and the chosen target system give the transform. The
                // converter also carries the target units taken from the grid settings.
                destMgCoorSys = SvCoordSysUtils.CsCodeToMentorCode(tmpName, strMentorCode);

                MgCoordinateSystemTransform ct = SvCoordSysUtils.CoordinateSystemFactory.GetTransform(this.dbMgCoordSys, destMgCoorSys);

                CoordUnitsConverter cnverter = new CoordUnitsConverter(ct, false);
                SvUnits destUnits = new SvUnits();
                UpdateUnitsValues(destUnits);
                cnverter.ExportUnits = destUnits;

                exportDescriptor.Converter = cnverter;

                // The name is only remembered here. It is written to the setup key in
                // ExportUI_FormClosing.
                coordSysNameLastUsed = tmpName;
            }
            catch (Exception ex)
            {
                // Any failure while building the converter is shown in an error dialog with the
                // exception message, and the dialog stays open for a new choice.
                pi.End();
                pi = null;
                
                btnOk.Enabled = false;

                this.ActiveControl = cboCoordSys;
                // Modern error dialog with Survey error message
                Dictionary<string, string> dict = new Dictionary<string, string>();
                dict.Add("SurveyErrorMessage", ex.Message);
                TaskDialog tdlg = TaskDialog.CreateFromFile(new Uri("/Autodesk.Gis.Map.Survey.Resource;component/TaskDialogs.xaml", UriKind.RelativeOrAbsolute), "Survey.ErrorMessage", dict);
                tdlg.Show(this);
                return;
            }

            //Close dialog as ok
            pi.End();
            pi = null;
            // The project values are copied before DialogResult is set, so the caller can read
            // ExportedProjectInfo as soon as the dialog returns OK.
            UpdateProjectValues();
            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// Helper method to update given svunits object with neccessary values yielded from user input
        /// </summary>
        /// <param name="destUnits"></param>
        private void UpdateUnitsValues(SvUnits destUnits)
        {
            // Each unit name from the grid is converted to its enum value. When the conversion
            // returns null, that unit keeps the SvUnits default.
            object destVal = UnivTypeConverter.ConvertToType(typeof(SvAngularType), exposeSettings.AngularUnit.Value);
            if (destVal != null)
            {
                destUnits.AngularType = (SvAngularType)destVal;
            }
            destVal = UnivTypeConverter.ConvertToType(typeof(SvElevationType), exposeSettings.ElevationUnit.Value);
            if (destVal != null)
            {
                destUnits.ElevationType = (SvElevationType)destVal;
            }
            destVal = UnivTypeConverter.ConvertToType(typeof(LinearType), exposeSettings.LinearUnit.Value);
            if (destVal != null)
            {
                destUnits.LinearType = (LinearType)destVal;
            }
        }

        /// <summary>
        /// Method updates project temp values
        /// </summary>
        private void UpdateProjectValues()
        {
            // The temporary project is created only once, so repeated OK presses reuse it.
            if (exportedProject == null)
            {
                exportedProject = engine.NewProject();
            }
            //If export settings contains FileName, store it.
            if (!exposeSettings.FileName.IsNull)
            {
                exportedProject.FileName = exposeSettings.FileName.ToString();
            }

            if (!exposeSettings.Name.IsNull)
            {
                exportedProject.Name = exposeSettings.Name.ToString();
            }
            if (!exposeSettings.Description.IsNull)
            {
                exportedProject.Description = exposeSettings.Description.ToString();
            }
            if (!exposeSettings.ReadOnly.IsNull)
            {
                // The cast assumes the setting holds a boolean, and the casts for the time stamp
                // and the LandXML id below assume a DateTime and an int.
                exportedProject.ReadOnly = (bool)exposeSettings.ReadOnly.Value;
            }
            if (!exposeSettings.State.IsNull)
            {
                exportedProject.State = exposeSettings.State.ToString();
            }
            if (!exposeSettings.TimeStamp.IsNull)
            {
                exportedProject.TimeStamp = (DateTime)exposeSettings.TimeStamp.Value;
            }
            if (!exposeSettings.Version.IsNull)
            {
                exportedProject.VersionInfo = exposeSettings.Version.ToString();
            }
            if (!exposeSettings.LandXmlId.IsNull)
            {
                exportedProject.LandXmlId = (int)exposeSettings.LandXmlId.Value;
            }
            if (!exposeSettings.Language.IsNull)
            {
                exportedProject.Language = exposeSettings.Language.ToString();
            }
        }
            
        /// <summary>
        /// Callback for form closed event
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ExportOptions_FormClosed(object sender, FormClosedEventArgs e)
        {
            // The SaveFileDialogEditor references to this form and the engine are cleared, and the
            // engines are released, once the dialog is closed.
            SaveFileDialogEditor.Owner = null;
            SaveFileDialogEditor.IEEngine = null;
            ioEngine = null;
            engine = null;
        }

        /// <summary>
        /// Callback for property grid item change
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void pgLandXmlDetails_SelectedGridItemChanged(object sender, SelectedGridItemChangedEventArgs e)
        {
            string name = "";
            string descr = "";
            // Category rows in the grid have no property descriptor. Selecting one clears the help
            // panel to an empty name and description.
            if (e.NewSelection != null &&
                e.NewSelection.PropertyDescriptor != null)
            {
                name = e.NewSelection.Label;
                DescriptionAttribute attr =
                    e.NewSelection.PropertyDescriptor.Attributes[typeof(DescriptionAttribute)] as DescriptionAttribute;
                if (attr != null)
                {
                    descr = attr.Description;
                }
            }
            pnlPropertiesInfo.SetComment(name, descr);
        }

        /// <summary>
        /// Callback for editing coordinate system button click
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnEditCoordSys_Click(object sender, EventArgs e)
        {
            string[] strValues = null;
            CoordinateSystemComboboxItem selectedItem = cboCoordSys.SelectedItem as CoordinateSystemComboboxItem;
            // The current code, whether a list item or typed text, is passed to the picker dialog
            // as its initial selection.
            if (selectedItem != null)
            { 
                strValues = CoordSysUtils.ShowCsCoordSystemDialog(Handle, null, null, selectedItem.Name);
            }
            else
            {
                strValues = CoordSysUtils.ShowCsCoordSystemDialog(Handle, null, null, cboCoordSys.Text);
            }
            // A null or empty result means the picker was cancelled, and the combo stays as it
            // was. Otherwise the first element is the code and the second is the description.
            if (strValues != null && strValues.Length > 0)
            {
                // The list selection is cleared so the picked code stands as typed text. The
                // description comes straight from the picker without a separate lookup.
                cboCoordSys.SelectedIndex = -1;
                cboCoordSys.Text = strValues[0];
                lblDescription.Text = LocalizedStrings.GetString("lblDescriptionTxtCS") + strValues[1];
                UpdateOkButtonState();
            }
        }

        /// <summary>
        /// Helper method to set description value based on surrent coordinate system value
        /// </summary>
        private void FillDescription()
        {
            // The description is looked up from the selected item's code or from the typed text.
            // Any failure in the lookup leaves only the label prefix.
            try
            {
                string csCode = "";
                CoordinateSystemComboboxItem selectedItem = cboCoordSys.SelectedItem as CoordinateSystemComboboxItem;
                if (selectedItem != null)
                {       
                    csCode = selectedItem.Name;
                }
                else
                {
                    csCode = cboCoordSys.Text;
                }
                string description =
                CoordSysUtils.GetDescriptionForCoordinateSystem(csCode);
                lblDescription.Text = LocalizedStrings.GetString("lblDescriptionTxtCS") + description;
            }
            catch (Exception)
            {
                lblDescription.Text = LocalizedStrings.GetString("lblDescriptionTxtCS");
            }
        }

        #region Control Change Events

        /// <summary>
        /// coordinate system combobox key press callback
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void cboCoordSys_KeyPress(object sender, KeyPressEventArgs e)
        {
            // The Enter key looks up the description for the code typed so far, without waiting
            // for the combo to lose focus.
            if (e.KeyChar == '\r')
            {
                FillDescription();
            }
        }

        /// <summary>
        /// coordinate system combobox text update event callback
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void cboCoordSys_TextUpdate(object sender, EventArgs e)
        {
            // While the user types, the old description no longer matches, so only the prefix is
            // shown until Enter, Leave or a list selection triggers a lookup.
            lblDescription.Text = LocalizedStrings.GetString("lblDescriptionTxtCS");
            UpdateOkButtonState();
        }

        /// <summary>
        /// Expose properties grid value changed event
        /// </summary>
        /// <param name="s"></param>
        /// <param name="e"></param>
        private void pgLandXmlDetails_PropertyValueChanged(object s, PropertyValueChangedEventArgs e)
        {
            // Every grid edit can change the file name, the version or the units, so the OK state
            // is rechecked.
            UpdateOkButtonState();
        }

        #endregion

        /// <summary>
        /// The bounds saved by ExportUI_FormClosing are read from a setup key, turned into a
        /// rectangle and applied to the form.
        /// </summary>
        private void ExportUI_Load(object sender, EventArgs e)
        {
            string boundsValues = AcMapSharedUtils.GetSetupKey("Survey", "bounds_landxml_export");
            Rectangle boundsToSave = AcMapSharedUtils.FormBoundsFromText(boundsValues);
            AcMapSharedUtils.RestoreBounds(this, boundsToSave);
        }

        /// <summary>
        /// The bounds are saved on every close, including Cancel. The last used coordinate system
        /// is written only when it is not empty.
        /// </summary>
        private void ExportUI_FormClosing(object sender, FormClosingEventArgs e)
        {
            string boundsValues = AcMapSharedUtils.FormBoundsToText(Bounds);
            AcMapSharedUtils.SetSetupKey("Survey", "bounds_landxml_export", boundsValues);
            if (!string.IsNullOrEmpty(coordSysNameLastUsed))
            {
                AcMapSharedUtils.SetSetupKey("Survey", "last_used_coord_sys", coordSysNameLastUsed);
            }
        }        

        private void ExportUI_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            ShowHelp();
        }

        private void btnHelp_Click(object sender, EventArgs e)
        {
            ShowHelp();
        }

        /// <summary>
        /// Show Help pages
        /// </summary>
        private void ShowHelp()
        {
            // Both F1 and the Help button open the same help topic for the export dialog.
            Autodesk.AutoCAD.ApplicationServices.Application.InvokeHelp(null, "export_landxml_dialog_box");
        }

        /// <summary>
        /// A new list choice refreshes the description and rechecks OK, since the combo text
        /// changed.
        /// </summary>
        private void cboCoordSys_SelectedIndexChanged(object sender, EventArgs e)
        {
            FillDescription();
            UpdateOkButtonState();
        }

        /// <summary>
        /// Leaving the combo finishes a typed code. The description is looked up and OK is
        /// rechecked.
        /// </summary>
        private void cboCoordSys_Leave(object sender, EventArgs e)
        {
            FillDescription();
            UpdateOkButtonState();
        }

        // Data members
        private SvImportExportEngine ioEngine;
        private SurveyEngine engine;
        /// <summary>
        /// The descriptor is set only in btnOk_Click and exposed through the ExportDescriptor
        /// property.
        /// </summary>
        private ExportDescriptor exportDescriptor;
        private SurveyProject exportedProject;
        /// <summary>
        /// This coordinate system is supplied by the constructor and is never changed by this form.
        /// </summary>
        private MgCoordinateSystem dbMgCoordSys;
        /// <summary>
        /// The tooltip cache is shared by the form's controls. Here it provides the text of the
        /// coordinate system button.
        /// </summary>
        private ControlToolTip ttCache;
    }
}
