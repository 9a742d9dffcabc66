/*
 * Runs a modal dialog that collects a target file path and a coordinate system name, then resolves
 * that name to WKT before closing with OK. The combo box is seeded with the drawing's current
 * system and the last-used one from setup storage. The text, selection, focus and key handlers
 * keep the description label, the OK button's enabled state and the pathChecked flag in step. On
 * OK the path is normalized to an .sdf name, an overwrite is confirmed when needed, and the name,
 * WKT and description are copied into the fields that the public properties expose. Window bounds
 * and the last-used name are written back to setup storage on closing.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.Gis.Map.ToolUtils;
using Autodesk.Windows;
using System.Diagnostics;
using Autodesk.Gis.Map.Survey.Resources;
using Autodesk.Gis.Map.Shared.Controls;
using Autodesk.Gis.Map.DataConnect.UI;
using Autodesk.Gis.Map.Survey;
using System.IO;
using AcMapSurvey;

namespace Autodesk.Gis.Map.Survey.UI
{
    /// <summary>
    /// Dialog for creating a new survey datastore.
    /// </summary>
    public partial class NewDataStoreUI : Form
    {
        /// <summary>
        /// coordSysName and coordSysDesc are filled only when OK succeeds; coordSysWkt is rewritten
        /// on every OK attempt and is empty when the lookup fails.
        /// </summary>
        string coordSysName = string.Empty;
        string coordSysWkt = string.Empty;
        string coordSysDesc = string.Empty;
        /// <summary>
        /// Read from setup storage when the combo is filled and replaced only on a successful OK;
        /// FormClosing writes it back whenever it is not empty, so a cancelled dialog re-saves the
        /// value it loaded.
        /// </summary>
        string coordSysNameLastUsed = string.Empty;

        /// <summary>
        /// Browse appends this when the chosen name lacks it; OK separately forces the .sdf
        /// extension on whatever is typed.
        /// </summary>
        string defaultFileExt = ".sdf";

        /// <summary>
        /// InitializeComponent must run first because both following calls touch the
        /// designer-created controls; FillCombo also performs the first description lookup.
        /// </summary>
        public NewDataStoreUI()
        {
            InitializeComponent();
            this.Icon = Icons.MapIcon;

            InitializeUiStrings();
            FillCombo();
        }

        /// <summary>
        /// lblDescription starts as the bare localized prefix; FillDescription and the picker
        /// dialog later append the description to this same prefix, and OK strips it again.
        /// </summary>
        private void InitializeUiStrings()
        {
            this.btnHelp.Text = LocalizedStrings.GetString("btnHelpTxt");
            this.btnCancel.Text = LocalizedStrings.GetString("btnCancelTxt");
            this.btnOk.Text = LocalizedStrings.GetString("btnOkTxt");

            this.Text = LocalizedStrings.GetString("titleTxtNDS");
            this.gbFilePath.Text = LocalizedStrings.GetString("gbFilePathTxtNDS");
            this.gbCoordSys.Text = LocalizedStrings.GetString("gbCoordSysTxtNDS");
            this.lblCode.Text = LocalizedStrings.GetString("lblCodeTxtCS");
            this.lblDescription.Text = LocalizedStrings.GetString("lblDescriptionTxtCS");
        }

        /// <summary>
        /// Set by Browse to the raw box text and by OK to the normalized path; nothing here clears
        /// it on Cancel.
        /// </summary>
        string fileName;
        public string FileName
        {
            get
            {
                return fileName;
            }
        }

        public string DefaultFileExtension
        {
            get
            {
                return defaultFileExt;
            }
        }

        /// <summary>
        /// Trimmed on read; empty unless an OK attempt found a supported WKT.
        /// </summary>
        public string CoordinateSystemWkt
        {
            get
            {
                return this.coordSysWkt.Trim();
            }
        }

        public string CoordinateSystemName
        {
            get
            {
                return this.coordSysName.Trim();
            }
        }

        public string CoordinateSystemDescription
        {
            get
            {
                return this.coordSysDesc.Trim();
            }
        }

        /// <summary>
        /// Adds up to two entries, the drawing's current system first and then the last-used one,
        /// and selects index 0 if any exist. An empty first element of the current-system array
        /// counts as no current system. With no entries the combo stays empty and FillDescription
        /// still runs on the empty text.
        /// </summary>
        private void FillCombo()
        {
            string[] coordSystem = DataConnectUtils.GetMapCurrentCoordinateSystem();
            if (coordSystem != null && coordSystem.Length > 0 && !string.IsNullOrEmpty(coordSystem[0]))
            {
                this.cboCoordSys.Items.Add(new Utils.CoordinateSystemComboboxItem(coordSystem[0], Utils.CoordinateSystemType.DWG));
            }

            coordSysNameLastUsed = Shared.AcMapSharedUtils.GetSetupKey("Survey", "last_used_coord_sys");
            if (!string.IsNullOrEmpty(coordSysNameLastUsed))
            {
                this.cboCoordSys.Items.Add(new Utils.CoordinateSystemComboboxItem(coordSysNameLastUsed, Utils.CoordinateSystemType.LastUsed));
            }


            if (this.cboCoordSys.Items.Count > 0) this.cboCoordSys.SelectedIndex = 0;
            FillDescription();
        }

        /// <summary>
        /// Opens the coordinate system picker seeded with the selected item's name, or with the
        /// typed text when nothing is selected. A non-empty result is read as a name at index 0 and
        /// a description at index 1.
        /// </summary>
        private void btnEditCoordSys_Click(object sender, EventArgs e)
        {
            string[] iCsName = null;
            Utils.CoordinateSystemComboboxItem item = this.cboCoordSys.SelectedItem as Utils.CoordinateSystemComboboxItem;
            if (item != null)
            {
                iCsName = DataConnect.UI.CoordSysUtils.ShowCsCoordSystemDialog(this.Handle, null, null, item.Name);
            }
            else
            {
                iCsName = DataConnect.UI.CoordSysUtils.ShowCsCoordSystemDialog(this.Handle, null, null, this.cboCoordSys.Text);
            }

            if (iCsName != null && iCsName.Length > 0)
            {
                // Clearing the selection makes OK and FillDescription use the typed text rather
                // than a stale item. This raises SelectedIndexChanged, so the label is set
                // afterward to keep the picker's description.
                this.cboCoordSys.SelectedIndex = -1;
                this.cboCoordSys.Text = iCsName[0];
                this.lblDescription.Text = LocalizedStrings.GetString("lblDescriptionTxtCS") + iCsName[1];
                this.btnOk.Enabled = this.cboCoordSys.Text.Length > 0 &&
                           this.txtFileLocation.Text.Length > 0;
            }
        }

        /// <summary>
        /// Seeds the save dialog with the current text and, when it is accepted, stores the chosen
        /// path with .sdf appended if missing, e.g. "site" becomes "site.sdf".
        /// </summary>
        private void btnBrowse_Click(object sender, EventArgs e)
        {
            using (SaveFileDetailDialog saveFile = new SaveFileDetailDialog())
            {
                saveFile.Filter = LocalizedStrings.GetString("OpenSdfFilter");
                saveFile.FilterIndex = 1;
                saveFile.Title = LocalizedStrings.GetString("CreateSurveySdf");
                saveFile.Icon = Icons.MapIcon;
                saveFile.RestoreDirectory = true;
                saveFile.DefaultExt = DefaultFileExtension;
                saveFile.CheckPathExists = true;
                saveFile.FileName = this.txtFileLocation.Text;

                if (DialogResult.OK == saveFile.ShowDialog(this))
                {
                    this.txtFileLocation.Text = saveFile.FileName;
                    if (txtFileLocation.Text != string.Empty && !txtFileLocation.Text.EndsWith(DefaultFileExtension))
                        txtFileLocation.Text += DefaultFileExtension;
                    // Must follow the text assignments: each one raises TextChanged, which clears
                    // this flag, so setting it earlier would be undone.
                    pathChecked = true;
                }
            }

            this.btnOk.Enabled = this.cboCoordSys.Text.Length > 0 &&
                           this.txtFileLocation.Text.Length > 0;
            // Runs whether or not the save dialog was accepted, so it mirrors the box text even
            // after Cancel.
            fileName = this.txtFileLocation.Text;
        }

        /// <summary>
        /// Resolves the name (selected item first, else typed text) to WKT, validates and
        /// normalizes the path, and only then rejects an empty WKT. Each early return leaves the
        /// dialog open without setting DialogResult.
        /// </summary>
        private void btnOk_Click(object sender, EventArgs e)
        {
            string CoordinateSysName;
            // A failed WKT lookup is logged and leaves the WKT empty; the empty-WKT test after the path checks decides
            // whether OK is accepted.
            this.Cursor = Cursors.WaitCursor;

            CoordinateSysName = "";
            Utils.CoordinateSystemComboboxItem item = this.cboCoordSys.SelectedItem as Utils.CoordinateSystemComboboxItem;
            if (item != null)
            {
                CoordinateSysName = item.Name;
            }
            else
            {
                CoordinateSysName = this.cboCoordSys.Text;
            }
            try
            {
                this.coordSysWkt = CoordSysUtils.CheckForSupportedWktBasedCoordsys(CoordinateSysName);
            }
            catch (Exception except)
            {
                this.coordSysWkt = string.Empty;
                Debug.Print(except.Message);
            }
            this.Cursor = Cursors.Default;

            try
            {
                // CheckValidPath's result replaces the box text; a result ending in a backslash
                // names a folder rather than a file and is rejected through the catch below.
                fileName = CommonFileDetailDialog.CheckValidPath(this.txtFileLocation.Text);
                if (fileName.EndsWith("\\")) 
                    throw new System.Exception(LocalizedStrings.GetString("ExcInvalidFileName"));
                // The test ignores case, so "site.SDF" is kept, while "site.txt" becomes
                // "site.sdf" and is validated again.
                if (!fileName.EndsWith(".sdf", StringComparison.InvariantCultureIgnoreCase))
                {
                    fileName = Path.ChangeExtension(fileName, ".sdf");
                    fileName = CommonFileDetailDialog.CheckValidPath(fileName);
                }
                // The overwrite prompt is skipped only when the path came from Browse and the text
                // has not changed since. Declining shows the normalized name and returns focus to
                // the path box.
                if (!pathChecked && File.Exists(fileName))
                {
                    String format = LocalizedStrings.GetString("AskOverwriteFileTxt");
                    if (System.Windows.Forms.MessageBox.Show(this, String.Format(format, fileName),
                        LocalizedStrings.GetString("CreateSurveySdf"),
                        MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) != DialogResult.Yes)
                    {
                        this.txtFileLocation.Text = fileName;
                        this.ActiveControl = this.txtFileLocation;
                        return;
                    }
                        
                }
                this.txtFileLocation.Text = fileName;
            }
            catch (System.Exception exc)
            {
                // Any exception from the path checks, including the invalid-name one above, is
                // shown through the Survey.ErrorMessage task dialog with its message passed as
                // SurveyErrorMessage.
                Dictionary<string, string> messageHandlerData = new Dictionary<string, string>();
                messageHandlerData.Add("SurveyErrorMessage", exc.Message);
                TaskDialog dialog = TaskDialog.CreateFromFile(
                    new Uri("/Autodesk.Gis.Map.Survey.Resource;component/TaskDialogs.xaml", UriKind.RelativeOrAbsolute),
                    "Survey.ErrorMessage", messageHandlerData);
                dialog.Show(this);
                this.ActiveControl = this.txtFileLocation;
                return;
            }

            if (this.coordSysWkt == null || this.coordSysWkt.Length == 0)
            {
                TaskDialog messageDialog = TaskDialog.CreateFromFile(
                    new Uri("/Autodesk.Gis.Map.Survey.Resource;component/TaskDialogs.xaml", UriKind.RelativeOrAbsolute),
                    "Survey.InvalidCoordSys", null);
                messageDialog.Show(this);
                this.ActiveControl = this.cboCoordSys;
                // OK stays disabled until a combo or path handler re-enables it.
                this.btnOk.Enabled = false;
                return;
            }
            else
            {
                this.coordSysName = CoordinateSysName;
                this.coordSysNameLastUsed = CoordinateSysName;
                string descPrefix = LocalizedStrings.GetString("lblDescriptionTxtCS");
                // The stored description is the label minus its localized prefix, so prefix plus X
                // stores X; a label that lacks the prefix is stored whole.
                this.coordSysDesc = this.lblDescription.Text;
                if (!string.IsNullOrEmpty(descPrefix) && this.coordSysDesc.StartsWith(descPrefix))
                    this.coordSysDesc = this.coordSysDesc.Substring(descPrefix.Length);
                this.DialogResult = System.Windows.Forms.DialogResult.OK;
                this.Close();
            }
        }

        /// <summary>
        /// Typing makes the shown description stale, so it is reset to the bare prefix until Enter,
        /// focus loss or a selection change looks it up again.
        /// </summary>
        private void cboCoordSys_TextUpdate(object sender, EventArgs e)
        {
            this.btnOk.Enabled = this.cboCoordSys.Text.Length > 0 &&
                                 this.txtFileLocation.Text.Length > 0;

            this.lblDescription.Text = LocalizedStrings.GetString("lblDescriptionTxtCS");
        }

        private void cboCoordSys_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (e.KeyChar == '\r')
                FillDescription();
        }

        /// <summary>
        /// Looks up the description for the selected item's name, else for the typed text. Any
        /// failure is logged and leaves just the prefix, so the label never keeps a description
        /// that belongs to a different name.
        /// </summary>
        private void FillDescription()
        {
            try
            {
                string CoordinateSysName;
                CoordinateSysName = "";
                Utils.CoordinateSystemComboboxItem item = this.cboCoordSys.SelectedItem as Utils.CoordinateSystemComboboxItem;
                if (item != null)
                {
                    CoordinateSysName = item.Name;
                }
                else
                {
                    CoordinateSysName = this.cboCoordSys.Text;
                }
                string desc = DataConnect.UI.CoordSysUtils.GetDescriptionForCoordinateSystem(
                        CoordinateSysName);
                this.lblDescription.Text = LocalizedStrings.GetString("lblDescriptionTxtCS") + desc;
            }
            catch (System.Exception iEx)
            {
                System.Diagnostics.Debug.WriteLine("(NewDataStoreUI::FillDescription()) " + iEx.Message);
                this.lblDescription.Text = LocalizedStrings.GetString("lblDescriptionTxtCS");
            }
        }

        /// <summary>
        /// Restores the window from the bounds that FormClosing saved under bounds_new_datastore.
        /// </summary>
        private void NewDataStoreUI_Load(object sender, System.EventArgs e)
        {
            string text = Shared.AcMapSharedUtils.GetSetupKey("Survey", "bounds_new_datastore");
            System.Drawing.Rectangle bounds = Shared.AcMapSharedUtils.FormBoundsFromText(text);
            Shared.AcMapSharedUtils.RestoreBounds(this, bounds);
        }

        /// <summary>
        /// Runs on every close, OK or Cancel, saving the window bounds; the last-used name is
        /// written only when non-empty.
        /// </summary>
        private void NewDataStoreUI_FormClosing(object sender, FormClosingEventArgs e)
        {
            string bounds = Shared.AcMapSharedUtils.FormBoundsToText(this.Bounds);
            Shared.AcMapSharedUtils.SetSetupKey("Survey", "bounds_new_datastore", bounds);
            if (!String.IsNullOrEmpty(coordSysNameLastUsed))
            {
                Shared.AcMapSharedUtils.SetSetupKey("Survey", "last_used_coord_sys", coordSysNameLastUsed);
            }
        }

        private void NewDataStoreUI_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            ShowHelp();
        }

        private void btnHelp_Click(object sender, EventArgs e)
        {
            ShowHelp();
        }

        /// <summary>
        /// Both F1 and the Help button open this same help topic.
        /// </summary>
        private void ShowHelp()
        {
            Autodesk.AutoCAD.ApplicationServices.Application.InvokeHelp(null, "new_survey_datastore_dialog_box");                       
        }

        private void cboCoordSys_SelectedIndexChanged(object sender, EventArgs e)
        {
            FillDescription();
            btnOk.Enabled = this.cboCoordSys.Text.Length > 0 &&
                           this.txtFileLocation.Text.Length > 0;
        }

        /// <summary>
        /// Focus loss refreshes the description, so text typed without pressing Enter still gets
        /// one.
        /// </summary>
        private void cboCoordSys_Leave(object sender, EventArgs e)
        {
            FillDescription();
            btnOk.Enabled = this.cboCoordSys.Text.Length > 0 &&
                           this.txtFileLocation.Text.Length > 0;
        }

        /// <summary>
        /// True only while the path box holds a name chosen through Browse; every text change
        /// resets it, which brings back the overwrite prompt in OK.
        /// </summary>
        bool pathChecked = false;
        /// <summary>
        /// OK needs both a non-empty combo text and a non-empty path; each handler that can change
        /// either value repeats this same test.
        /// </summary>
        private void txtFileLocation_TextChanged(object sender, EventArgs e)
        {
            pathChecked = false;
            btnOk.Enabled = this.cboCoordSys.Text.Length > 0 &&
                           this.txtFileLocation.Text.Length > 0;
        }
    }
}
