/*
 * A dialog that gathers what an ASCII point import needs: a file, one of the supplied formats, an
 * elevation unit and a source coordinate system. It then turns the coordinate system choice into a
 * units converter aimed at the database coordinate system. The constructor fills the combos and
 * shows placeholder preview columns. Picking a file or a format re-runs RefreshListViewGrid, which
 * reads up to three rows through ioEngine. Coordinate-system events refresh the description label.
 * Several handlers recompute btnOk.Enabled with the same three-part test, and OK validates before
 * exposing FileName, SelectedFormat and CoordUnitsConverter. Window bounds and the last used
 * coordinate system persist through "Survey" setup keys on load and close.
 */
using System;
using System.Text;

using System.Windows.Forms;
using Autodesk.Gis.Map.Shared.AsciiImport;

namespace Autodesk.Gis.Map.Survey.UI
{
    /// <summary>
    /// UI for import ascii file
    /// </summary>
    public partial class AsciiImportUI : Form
    {
        //internal data
        string fileName;
        /// <summary>
        /// Set only when OK succeeds, and read back trimmed through CoordinateSystemName.
        /// </summary>
        string coordSysName = string.Empty;
        /// <summary>
        /// Cleared and refilled on each OK click by the supported-coordinate-system check; an empty
        /// value makes OK report an invalid coordinate system.
        /// </summary>
        string coordSysWkt = string.Empty;
        /// <summary>
        /// Loaded from the "last_used_coord_sys" setup key in FillCombos and replaced on a
        /// successful OK. FormClosing writes it back whenever it is not empty, so a cancelled
        /// dialog re-saves the loaded value.
        /// </summary>
        string coordSysNameLastUsed = string.Empty;
        /// <summary>
        /// Assigned on every OK click before the checks run, so it can hold a format even when the
        /// dialog did not close with OK.
        /// </summary>
        Autodesk.Gis.Map.Survey.ImportExport.ISvIoFormat selectedFormat;
        /// <summary>
        /// Built only on the success path of btnOk_Click; it stays null if the dialog is cancelled
        /// or the transform fails.
        /// </summary>
        Autodesk.Gis.Map.Survey.UI.Utils.CoordUnitsConverter coordUnitsConverter;
        /// <summary>
        /// Target side of the transform built on OK. Its CsCode is also offered in the coordinate
        /// system combo as the DataStore entry.
        /// </summary>
        OSGeo.MapGuide.MgCoordinateSystem dbMgCoordSys;
        Autodesk.Internal.Windows.ControlToolTip ttCache = new Autodesk.Internal.Windows.ControlToolTip();

        //internal parameters
        private Autodesk.Gis.Map.Survey.ImportExport.ISvIoFormat[] formats;
        /// <summary>
        /// Used here only to produce preview readers in RefreshListViewGrid.
        /// </summary>
        private Autodesk.Gis.Map.Survey.ImportExport.SvImportExportEngine ioEngine;

        /// <summary>
        /// Constructor
        /// </summary>
        public AsciiImportUI(Autodesk.Gis.Map.Survey.ImportExport.SvImportExportEngine ioEngine,
                             Autodesk.Gis.Map.Survey.ImportExport.ISvIoFormat[] formats,
                             OSGeo.MapGuide.MgCoordinateSystem dbMgCoordSys)
        {
            // Must come first, because every following step reads or writes the designer-created
            // controls.
            InitializeComponent();
            this.Icon = ToolUtils.Icons.MapIcon;
            InitializeUiStrings();

            //Store the input variables locally
            this.dbMgCoordSys = dbMgCoordSys;
            // These fields must be stored before FillCombos, which iterates formats and reads
            // dbMgCoordSys.CsCode.
            this.ioEngine = ioEngine;
            this.formats = formats;

            //Populate the combos with the corresponding content
            FillCombos();

            //Clean the listview grid
            FillLvGridDefaultColumns();
        }

        /// <summary>
        /// Overwrites the empty designer texts with localized strings and attaches the edit-button
        /// tooltip.
        /// </summary>
        private void InitializeUiStrings()
        {
            btnHelp.Text   = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("btnHelpTxt");
            btnCancel.Text = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("btnCancelTxt");
            btnOk.Text     = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("btnOkTxt");
            this.Text     = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("titleTxtIAF");
            gbFileLocation.Text = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("gbFilePathTxtIAF");
            gbCoordSys.Text     = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("gbCoordSysTxtIAF");
            lblElevation.Text   = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("lblElevationTxtIAF");
            gbFormating.Text    = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("gbFormatingTxtIAF");
            lblCode.Text        = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("lblCodeTxtCS");
            lblDescription.Text = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("lblDescriptionTxtCS");
            ttCache.SetToolTip(btnEditCoordSys, Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("ttASCIIImportChooseCoordSystemButton"));
            lblSelFormatting.Text = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("lblSelFormattingTxt");
            lblPreview.Text     = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("lblPreviewTxt");
            // This second assignment to lblElevation.Text replaces the one made above, so the
            // "lblElevationTxt" string is what shows.
            lblElevation.Text   = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("lblElevationTxt");
        }

        /// <summary>
        /// Full path of the file
        /// </summary>
        public String FileName
        {
            // Null until OK succeeds; then it holds the path shown in the read-only text box.
            get
            {
                return fileName;
            }
        }
            
        /// <summary>
        /// Selected Format
        /// </summary>
        public Autodesk.Gis.Map.Survey.ImportExport.ISvIoFormat SelectedFormat
        {
            get 
            {
                return selectedFormat;
            }
        }

        /// <summary>
        /// Get the units converter
        /// </summary>
        internal Autodesk.Gis.Map.Survey.UI.Utils.CoordUnitsConverter CoordUnitsConverter
        {
            get
            {
                return coordUnitsConverter;
            }
        }

        #region Private methods

        /// <summary>
        /// Trimmed WKT passed with the name to CsCodeToMentorCode when OK builds the converter.
        /// </summary>
        private String CoordinateSystemWkt 
        {
            get 
            {
                return coordSysWkt.Trim();
            }
        }

        private String CoordinateSystemName 
        {
            get 
            {
                return coordSysName.Trim();
            }
        }

        /// <summary>
        /// Fills both coordinate systems and formats combos
        /// </summary>
        private void FillCombos()
        {
            //Add elevation items based on the enum on the extension class
            cboElevation.Items.Clear();
            // Clearing both lists keeps a repeated call from doubling the entries.
            cboFormat.Items.Clear();
            // These four entries are in the same order as the cases in SelectionToLinearType;
            // index 0 is meters, 1 US survey foot, 2 international foot, 3 chain.
            cboElevation.Items.Add(Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("txtElevMeters"));
            cboElevation.Items.Add(Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("txtElevUSFoot"));
            cboElevation.Items.Add(Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("txtElevFoot"));
            cboElevation.Items.Add(Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("txtElevChain"));
            if (cboElevation.Items.Count != 0)
            {
                cboElevation.SelectedIndex = 0;
            }

            //Add format items already instantiated in the list of formats
            foreach (Autodesk.Gis.Map.Survey.ImportExport.ISvIoFormat format in formats)
            {
                // The combo is Sorted, so its index order can differ from the formats array. The
                // SelectedIndex = 0 set just below raises cboFormat_SelectedIndexChanged; with no
                // file chosen yet, that only resets the preview. An empty formats array makes that
                // assignment throw.
                cboFormat.Items.Add(format);
            }

            //Add the AutoCAD Map coordinate systems to the combobox by default
            cboFormat.SelectedIndex = 0;
            // Entries are added as last used, then DataStore, then DWG, and the first one added
            // becomes the selection. The same code can appear twice under different types.
            coordSysNameLastUsed = Autodesk.Gis.Map.Shared.AcMapSharedUtils.GetSetupKey("Survey", "last_used_coord_sys");
            if (!string.IsNullOrEmpty(coordSysNameLastUsed))
            {
                cboCoordSys.Items.Add(new UI.Utils.CoordinateSystemComboboxItem(coordSysNameLastUsed, UI.Utils.CoordinateSystemType.LastUsed));
            }            
            // dbMgCoordSys must be non-null here, or reading CsCode throws.
            if (!string.IsNullOrEmpty(dbMgCoordSys.CsCode))
            {
                cboCoordSys.Items.Add(new UI.Utils.CoordinateSystemComboboxItem(dbMgCoordSys.CsCode, UI.Utils.CoordinateSystemType.DataStore));
            }

            // Only the first element of the returned array is used, as the coordinate system code.
            String[] dbCSystem = Autodesk.Gis.Map.DataConnect.UI.DataConnectUtils.GetMapCurrentCoordinateSystem();
            if (dbCSystem != null && dbCSystem.Length != 0 && !string.IsNullOrEmpty(dbCSystem[0]))
            {
                cboCoordSys.Items.Add(new UI.Utils.CoordinateSystemComboboxItem(dbCSystem[0], UI.Utils.CoordinateSystemType.DWG));
            }


            if (cboCoordSys.Items.Count != 0)
            {
                // Setting the index raises cboCoordSys_SelectedIndexChanged, which already fills
                // the description. The FillDescription call below also covers the case where no
                // entry was added and the text stays empty.
                cboCoordSys.SelectedIndex = 0;
            }

            FillDescription();
        }

        /// <summary>
        /// Any index outside 0 to 3, including -1 for no selection, falls back to Meter.
        /// </summary>
        private LinearType SelectionToLinearType(int idx)
        {
            int selected = idx;
            switch (selected)
            {
                case 0:
                    return LinearType.Meter;
                case 1:
                    return LinearType.USSurveyFoot;
                case 2:
                    return LinearType.International_Foot_ft;
                case 3:
                    return LinearType.Chain;
                default:
                    return LinearType.Meter;
            }
        }
        
        /// <summary>
        /// Checks run in order: coordinate system WKT, then selected format, then preview rows.
        /// Each failure ends the progress indicator, shows an error, focuses the control at fault
        /// and falls through to disable OK.
        /// </summary>
        private void btnOk_Click(object sender, EventArgs e)
        {
            string csSysName = "";
            // A typed name that matches no combo item arrives as plain text, so the text is used
            // instead.
            UI.Utils.CoordinateSystemComboboxItem item = cboCoordSys.SelectedItem as UI.Utils.CoordinateSystemComboboxItem;
            if (item != null)
            {
                csSysName = item.Name;
            }
            else
            {
                csSysName = cboCoordSys.Text;
            }

            Autodesk.Gis.Map.UI.ProgressIndicator progressDialog = new Autodesk.Gis.Map.UI.ProgressIndicator();
            // The indicator is ended on every path below before a message box is shown or the form
            // closes.
            progressDialog.Start(Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("SetupCoordSysTitle"),
                                 Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("SetupCoordSysMessage"), 0);

            // Check for unsupported coordinate systems...
            coordSysWkt = string.Empty;
            try
            {
                // If the check throws, coordSysWkt stays empty, and the test below judges that
                // value.
                coordSysWkt = Autodesk.Gis.Map.DataConnect.UI.CoordSysUtils.CheckForSupportedWktBasedCoordsys(csSysName);
            }
            catch (Exception)
            {
                //ignore supported coordinate systems check
            }
                        
            selectedFormat = cboFormat.SelectedItem as Autodesk.Gis.Map.Survey.ImportExport.ISvIoFormat;
            // The check result can be null or empty, and both count as unsupported.
            if (coordSysWkt == null || coordSysWkt.Length == 0)
            {
                progressDialog.End();
                progressDialog = null;

                MessageBox.Show(this, Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("ExcInvalidCoordSys"), 
                    Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("ErrorTitle"), MessageBoxButtons.OK,
                    MessageBoxIcon.Error);

                this.ActiveControl = cboCoordSys;
            }
            else if (selectedFormat == null)
            {
                progressDialog.End();
                progressDialog = null;

                MessageBox.Show(this, Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("ExcInvalidSelFormat"),
                    Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("ErrorTitle"), MessageBoxButtons.OK,
                    MessageBoxIcon.Error);

                this.ActiveControl = cboFormat;
            }
            else if (lstvPreview.Items.Count == 0)
            {
                progressDialog.End();
                progressDialog = null;

                MessageBox.Show(this, Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("ExcInvalidSelOptions"),
                    Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("ErrorTitle"), MessageBoxButtons.OK,
                    MessageBoxIcon.Error);

                this.ActiveControl = cboFormat;
            }
            else
            {
                // Results are stored only here, after all three checks pass.
                fileName = txtFileLocation.Text;
                coordSysName = csSysName;
                coordSysNameLastUsed = csSysName;
                
                try
                {
                    OSGeo.MapGuide.MgCoordinateSystem fileMgCoordSys = Autodesk.Gis.Map.Survey.UI.Utils.SvCoordSysUtils.CsCodeToMentorCode(this.CoordinateSystemName, this.CoordinateSystemWkt);
                    // The transform converts from the file's coordinate system to the database's.
                    OSGeo.MapGuide.MgCoordinateSystemTransform csTransform = Autodesk.Gis.Map.Survey.UI.Utils.SvCoordSysUtils.CoordinateSystemFactory.GetTransform(fileMgCoordSys, dbMgCoordSys);
                    coordUnitsConverter = new Autodesk.Gis.Map.Survey.UI.Utils.CoordUnitsConverter(csTransform);
                    Autodesk.Gis.Map.Survey.ImportExport.SvUnits unitsLookup = new Autodesk.Gis.Map.Survey.ImportExport.SvUnits();
                    // Elevation units come from the elevation combo index through the fixed
                    // mapping.
                    unitsLookup.LinearType = SelectionToLinearType(cboElevation.SelectedIndex);
                    coordUnitsConverter.ImportUnits = unitsLookup;
                }
                catch (Exception ex)
                {
                    progressDialog.End();
                    progressDialog = null;

                    // Returning here skips the common disable at the end, so this path turns OK
                    // off itself.
                    btnOk.Enabled = false;
                    this.ActiveControl = cboCoordSys;

                    MessageBox.Show(this, ex.Message, Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("ErrorTitle"),
                        MessageBoxButtons.OK, MessageBoxIcon.Error);

                    return;
                }

                progressDialog.End();
                progressDialog = null;

                // Closing raises FormClosing, which saves the bounds and the new last used name.
                this.DialogResult = DialogResult.OK;
                this.Close();
                return;
            }

            // Reached after any validation failure. OK comes back only when a coordinate-system
            // change, a typed edit, a browse or a format change re-runs the enable test.
            btnOk.Enabled = false;
        }

        /// <summary>
        /// Opens the coordinate system picker seeded with the current name and copies the chosen
        /// code and description back into the combo and label.
        /// </summary>
        private void btnEditCoordSys_Click(object sender, EventArgs e)
        {
            string[] csDescription = null;
            //Open the coordinate system window with the default selected system
            UI.Utils.CoordinateSystemComboboxItem item = cboCoordSys.SelectedItem as UI.Utils.CoordinateSystemComboboxItem;
            if (item != null)
            {
                csDescription = Autodesk.Gis.Map.DataConnect.UI.CoordSysUtils.ShowCsCoordSystemDialog(this.Handle, null, null, item.Name);
            }
            else
            {
                csDescription = Autodesk.Gis.Map.DataConnect.UI.CoordSysUtils.ShowCsCoordSystemDialog(this.Handle, null, null, cboCoordSys.Text);      
            }

            // The result is read as code at [0] and description at [1], so a non-empty result must
            // have at least two elements.
            if (csDescription != null && csDescription.Length != 0)
            {
                //Update the combo data. If the item already exist in the combo it will be selected
                cboCoordSys.SelectedIndex = -1;
                cboCoordSys.Text = csDescription[0];
                lblDescription.Text = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("lblDescriptionTxtCS") + csDescription[1];
                // OK needs all three: a coordinate system text, a file path and at least one
                // preview row.
                btnOk.Enabled = cboCoordSys.Text.Length != 0 && txtFileLocation.Text.Length != 0 && lstvPreview.Items.Count != 0;
            }
        }

        /// <summary>
        /// The dialog starts at the current path, and the using block disposes it on every path.
        /// </summary>
        private void btnBrowse_Click(object sender, EventArgs e)
        {
            using (Autodesk.Gis.Map.Shared.Controls.OpenFileDetailDialog openFileDialog = new Autodesk.Gis.Map.Shared.Controls.OpenFileDetailDialog())
            {
                openFileDialog.Filter = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("AsciiFilter");
                openFileDialog.Title = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("ImportAsciiFile");
                openFileDialog.Icon = Autodesk.Gis.Map.ToolUtils.Icons.MapIcon;
                openFileDialog.ShowReadOnly = false;
                openFileDialog.AddExtension = true;
                openFileDialog.FileName = txtFileLocation.Text;
                openFileDialog.RestoreDirectory = true;
                
                if (DialogResult.OK == openFileDialog.ShowDialog(this))
                {
                    txtFileLocation.Text = openFileDialog.FileName;
                    // Only a confirmed pick refreshes the preview; cancelling keeps the old path
                    // and rows.
                    RefreshListViewGrid();
                }
            }
        }

        private void cboFormat_SelectedIndexChanged(object sender, EventArgs e)
        {
            RefreshListViewGrid();
        }

        /// <summary>
        /// Shows three placeholder columns of equal width; for a 446-pixel list each gets 446 / 3 =
        /// 148.
        /// </summary>
        private void FillLvGridDefaultColumns()
        {
            //Clean the list view
            lstvPreview.Items.Clear();
            lstvPreview.Columns.Clear();
            int colWidth = lstvPreview.Width / 3;
            ColumnHeader header;
            header = lstvPreview.Columns.Add(Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("AscCustomProp0"));
            header.Width = colWidth;
            header = lstvPreview.Columns.Add(Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("AscCustomProp1"));
            header.Width = colWidth;
            header = lstvPreview.Columns.Add(Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("AscCustomProp2"));
            header.Width = colWidth;
        }
        
        /// <summary>
        /// Rebuilds the preview and sets OK. Every early exit disables OK and restores the
        /// placeholder columns, so OK can only be enabled with at least one preview row.
        /// </summary>
        private void RefreshListViewGrid()
        {
            //Clean the list view
            lstvPreview.Items.Clear();
            lstvPreview.Columns.Clear();

            //Are there any file selected yet?. 
            if (txtFileLocation.Text.Length == 0 || !System.IO.File.Exists(txtFileLocation.Text))
            {
                btnOk.Enabled = false;
                FillLvGridDefaultColumns();
                return;
            }

            //Does the current selected format support preview?
            Autodesk.Gis.Map.Survey.ImportExport.ISvIoFormat selctedFormat = cboFormat.SelectedItem as Autodesk.Gis.Map.Survey.ImportExport.ISvIoFormat;
            if (selctedFormat == null || selctedFormat.SupportsPreview == false)
            {
                btnOk.Enabled = false;
                FillLvGridDefaultColumns();
                return;
            }

            try
            {
                //Preview the file and extract a few lines as a table
                IPreviewDataReader reader = ioEngine.ImportPreview(txtFileLocation.Text, selctedFormat);
                // A reader without property names gives no columns to show, which is treated like
                // an unusable format.
                if (reader == null || reader.PropertyNames == null || reader.PropertyNames.Length == 0)
                {
                    btnOk.Enabled = false;
                    FillLvGridDefaultColumns();
                    return;
                }

                //Add column names to the list view with the proper length
                int colWidth = lstvPreview.Width / reader.PropertyNames.Length - 3;
                foreach (ColumnDescriptor colName in reader.PropertyNames)
                {
                    ColumnHeader header;
                    header = lstvPreview.Columns.Add(colName.Name);
                    header.Width = colWidth;
                }

                //Iterate the preview table to build the preview list
                int counter = 0;
                // ReadNext is evaluated before the counter test, so after three rows one further
                // row is read and dropped. At most three rows are shown.
                while (reader.ReadNext() && counter < 3)
                {
                    counter++;
                    object[] values = reader.GetRowValues();
                    // Null or empty rows still count toward the three but add no item.
                    if (values != null && values.Length != 0)
                    {
                        // The first value becomes the item text and the rest become sub-items.
                        // Null values show as empty strings.
                        ListViewItem newRow = lstvPreview.Items.Add(values[0] != null ? values[0].ToString() : "");
                        for (int col = 1; col < values.Length; col++)
                        {
                            newRow.SubItems.Add(values[col] != null ? values[col].ToString() : "");
                        }
                    }
                }

                btnOk.Enabled = cboCoordSys.Text.Length != 0 && txtFileLocation.Text.Length != 0 && lstvPreview.Items.Count != 0;
                
            }
            catch (Exception)
            {
                //Error while rendering can be caused by a wrong format selection
                lstvPreview.Items.Clear();
                // Any exception from the engine or reader leaves the same state as the early
                // exits: placeholder columns, no rows, OK disabled.
                lstvPreview.Columns.Clear();
                btnOk.Enabled = false;
                FillLvGridDefaultColumns();
            }
        }
   
        /// <summary>
        /// On any failure the label keeps only its localized prefix, so an unknown typed name shows
        /// an empty description.
        /// </summary>
        private void FillDescription()
        {
            try
            {
                string csName = "";
                UI.Utils.CoordinateSystemComboboxItem item = cboCoordSys.SelectedItem as UI.Utils.CoordinateSystemComboboxItem;
                if (item != null)
                {
                    csName = item.Name;
                }
                else
                {
                    csName = cboCoordSys.Text;
                }
                String description = Autodesk.Gis.Map.DataConnect.UI.CoordSysUtils.GetDescriptionForCoordinateSystem(csName);
                lblDescription.Text = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("lblDescriptionTxtCS") + description;
            }
            catch (Exception)
            {
                lblDescription.Text = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("lblDescriptionTxtCS");
            }
        }

        private void cboCoordSys_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Only Enter looks up a typed name here; other keys are handled by TextUpdate.
            if (e.KeyChar == '\r')
            {
                FillDescription();
            }
        }

        private void cboCoordSys_TextUpdate(object sender, EventArgs e)
        {
            // The old description no longer matches the edited text, so only the prefix is left
            // until Enter, Leave or a selection triggers a lookup.
            btnOk.Enabled = cboCoordSys.Text.Length != 0 && txtFileLocation.Text.Length != 0 && lstvPreview.Items.Count != 0;
        
            lblDescription.Text = Autodesk.Gis.Map.Survey.Resources.LocalizedStrings.GetString("lblDescriptionTxtCS");
        }
        
        private void AsciiImportUI_Load(object sender, EventArgs e)
        {
            // An unset key is handed straight to FormBoundsFromText and RestoreBounds.
            string bounds = Autodesk.Gis.Map.Shared.AcMapSharedUtils.GetSetupKey("Survey", "bounds_ascii_import");
            System.Drawing.Rectangle boundsRc = Autodesk.Gis.Map.Shared.AcMapSharedUtils.FormBoundsFromText(bounds);
            Autodesk.Gis.Map.Shared.AcMapSharedUtils.RestoreBounds(this, boundsRc);
        }

        private void AsciiImportUI_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Bounds are saved on every close, including Cancel.
            string bounds = Autodesk.Gis.Map.Shared.AcMapSharedUtils.FormBoundsToText(this.Bounds);
            Autodesk.Gis.Map.Shared.AcMapSharedUtils.SetSetupKey("Survey", "bounds_ascii_import", bounds);

            if (!string.IsNullOrEmpty(coordSysNameLastUsed))
            {
                Autodesk.Gis.Map.Shared.AcMapSharedUtils.SetSetupKey("Survey", "last_used_coord_sys", coordSysNameLastUsed);
            }
        }

        private void AsciiImportUI_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            ShowHelp();
        }

        private void btnHelp_Click(object sender, EventArgs e)
        {
            ShowHelp();
        }

        private void ShowHelp()
        {
            // Both F1 and the Help button open this same help topic.
            Autodesk.AutoCAD.ApplicationServices.Application.InvokeHelp(null, "import_ascii_points_dialog_box");
        }

        /// <summary>
        /// Shared by selection changes and focus loss, so a name typed and then tabbed away from
        /// still gets a description and a fresh OK state.
        /// </summary>
        private void RefreshCoordSysChange()
        {
            FillDescription();
            btnOk.Enabled = cboCoordSys.Text.Length != 0 && txtFileLocation.Text.Length != 0 && lstvPreview.Items.Count != 0;
        }

        private void cboCoordSys_SelectedIndexChanged(object sender, EventArgs e)
        {
            RefreshCoordSysChange();
        }

        private void cboCoordSys_Leave(object sender, EventArgs e)
        {
            RefreshCoordSysChange();
        }

        #endregion Private methods

    }
}
