/*
 * A modal dialog that shows the coordinate system read from a LandXML file in a read-only property
 * grid and asks the user to choose a coordinate system code for it. The combo box is seeded from
 * three places: the last used code from setup, the map data store's code and the current drawing's
 * code. The user can also type a code or pick one with the coordinate system picker. On OK the
 * code is checked for WKT support, and a transform from it to the data store's coordinate system
 * is wrapped in a CoordUnitsConverter. Callers read CoordinateSystemName, CoordinateSystemWkt and
 * Converter after the dialog returns DialogResult.OK. Window bounds and the last used code are
 * saved to setup keys when the form closes.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.Gis.Map.ImportExport;
using Autodesk.Gis.Map.Survey.Resources;

using AcSurv = Autodesk.Gis.Map.Survey;
using Autodesk.Gis.Map.Survey.UI.Utils;
using System.ComponentModel;
using Autodesk.Gis.Map.Constants;
using System.Text;

using Autodesk.Windows;

using Autodesk.Gis.Map.Shared;
using Autodesk.Gis.Map.DataConnect.UI;
using OSGeo.MapGuide;
using Autodesk.Gis.Map.UI;

namespace Autodesk.Gis.Map.Survey.UI
{
  /// <summary>
  /// Summary description for CoordSys.
  /// </summary>
  public class LandXmlCoordSys : System.Windows.Forms.Form
  {
    /// <summary>
    /// Wraps the incoming LandXML coordinate system and units for display only; nothing in this
    /// form writes back to them.
    /// </summary>
    private LandXmlCoordSystemExp coordSys;
    /// <summary>
    /// Target of the transform built on OK. FillCombo reads its CsCode, so the constructor needs a
    /// non-null value here.
    /// </summary>
    private OSGeo.MapGuide.MgCoordinateSystem dbMgCoordSys;
    /// <summary>
    /// Stays null until an OK click builds a transform without throwing.
    /// </summary>
    private CoordUnitsConverter converter;
    private Internal.Windows.ControlToolTip ttCache = new Internal.Windows.ControlToolTip();
    
    /// <summary>
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.IContainer components = null;
    private System.Windows.Forms.Button btnHelp;
    private System.Windows.Forms.Button btnCancel;
    private System.Windows.Forms.Button btnOk;
    private System.Windows.Forms.GroupBox gbCoordSys;
    private System.Windows.Forms.Button btnEditCoordSys;
    private System.Windows.Forms.Label lblInfoLandXmlCS;
    private System.Windows.Forms.GroupBox gbLandXmlCs;
    private System.Windows.Forms.PictureBox imgWarning;
    private System.Windows.Forms.PropertyGrid pgLandXmlCoordSys;
    private System.Windows.Forms.Label lblDescription;
    private System.Windows.Forms.Label lblCode;
    private System.Windows.Forms.ComboBox cboCoordSys;
    /// <summary>
    /// Loaded from the setup key in FillCombo and replaced with the chosen code only after OK
    /// succeeds. FormClosing writes it back whenever it is not empty.
    /// </summary>
    private string coordSysNameLastUsed = string.Empty;

    public LandXmlCoordSys(AcSurv.ImportExport.SvCoordinateSystem coordSys, 
                           AcSurv.ImportExport.SvUnits units,
                           OSGeo.MapGuide.MgCoordinateSystem dbMgCoordSys)
    {
      //
      // Required for Windows Form Designer support
      //
      InitializeComponent();
      this.Icon = Autodesk.Gis.Map.ToolUtils.Icons.MapIcon;
      InitializeUiStrings();

      this.pgLandXmlCoordSys.ViewForeColor = System.Drawing.Color.FromArgb(0,0,1);
      this.dbMgCoordSys = dbMgCoordSys;
      this.coordSys = new LandXmlCoordSystemExp(coordSys, units);
      // The property grid reflects the wrapper's get-only properties, so the user can see the
      // file's values but not edit them.
      pgLandXmlCoordSys.SelectedObject = this.coordSys;
      
      this.ActiveControl = cboCoordSys;

      // Must run after dbMgCoordSys is assigned, because FillCombo reads its CsCode.
      FillCombo();
    }
    
    private void InitializeUiStrings()
    {
      this.btnHelp.Text = LocalizedStrings.GetString("btnHelpTxt");
      this.btnCancel.Text = LocalizedStrings.GetString("btnCancelTxt");
      this.btnOk.Text = LocalizedStrings.GetString("btnOkTxt");
      this.Text = LocalizedStrings.GetString("titleTxtECS");
      this.gbLandXmlCs.Text = LocalizedStrings.GetString("gbLandXmlCsTxtECS");
      this.gbCoordSys.Text = LocalizedStrings.GetString("gbCoordSysTxtECS");
      this.lblInfoLandXmlCS.Text = LocalizedStrings.GetString("lblInfoLandXmlCSTxtECS");
      this.lblCode.Text = LocalizedStrings.GetString("lblCodeTxtCS");
      this.lblDescription.Text = LocalizedStrings.GetString("lblDescriptionTxtCS");
      this.ttCache.SetToolTip(this.btnEditCoordSys, LocalizedStrings.GetString("ttLandXMLImportChooseCoordSystemButton"));
    }

    public string CoordinateSystemName
    {
      get { return coordSysName.Trim(); }
    }
    
    public string CoordinateSystemWkt
    {
      get { return coordSysWkt.Trim(); }
    }

    internal CoordUnitsConverter Converter
    {
      get { return this.converter; }
    }

    /// <summary>
    /// Items are added in a fixed order (last used, data store, drawing), and the first one present
    /// is selected. Matching codes are not merged: if the last used code equals the data store
    /// code, both entries appear.
    /// </summary>
    private void FillCombo()
    {
      // GET LAST USED COORDINATE SYSTEM FROM CONFIG FILE
      coordSysNameLastUsed = AcMapSharedUtils.GetSetupKey("Survey", "last_used_coord_sys");
      if (!string.IsNullOrEmpty(coordSysNameLastUsed))
      {
        cboCoordSys.Items.Add(new CoordinateSystemComboboxItem(coordSysNameLastUsed, CoordinateSystemType.LastUsed));
      }
      
      // GET CS FROM MAP DB
      if (!string.IsNullOrEmpty(dbMgCoordSys.CsCode))
      {
        cboCoordSys.Items.Add(new CoordinateSystemComboboxItem(dbMgCoordSys.CsCode, CoordinateSystemType.DataStore));
      }
      
      // GET CS FROM CURRENT MAP		
      string[] csDescription = DataConnectUtils.GetMapCurrentCoordinateSystem();
      if (csDescription != null && csDescription.Length > 0 && !string.IsNullOrEmpty(csDescription[0]))
      {
        cboCoordSys.Items.Add(new CoordinateSystemComboboxItem(csDescription[0], CoordinateSystemType.DWG));
      }

      // Setting SelectedIndex raises SelectedIndexChanged, which fills the description and enables
      // OK. The explicit FillDescription below still sets the label when no item was added.
      if (cboCoordSys.Items.Count > 0)
        cboCoordSys.SelectedIndex = 0;

      FillDescription();
    }

    /// <summary>
    /// Opens the picker seeded with the current code. A returned array holds the code at index 0
    /// and the description at index 1.
    /// </summary>
    private void btnEditCoordSys_Click(object sender, System.EventArgs e)
    {
      string[] csDescription = null;

      CoordinateSystemComboboxItem coordinateSystem = cboCoordSys.SelectedItem as CoordinateSystemComboboxItem;
      if(coordinateSystem != null)
      {
        csDescription =	CoordSysUtils.ShowCsCoordSystemDialog(this.Handle, null, null, coordinateSystem.Name);
      }
      else
      {
        csDescription =	CoordSysUtils.ShowCsCoordSystemDialog(this.Handle, null, null, cboCoordSys.Text);
      }
      if(csDescription != null && csDescription.Length > 0)
      {
        // Clearing the selection makes SelectedItem null, so btnOk_Click and FillDescription fall
        // back to the typed Text, which is set on the next line.
        this.cboCoordSys.SelectedIndex = -1;
        this.cboCoordSys.Text = csDescription[0];
        this.lblDescription.Text = LocalizedStrings.GetString("lblDescriptionTxtCS") + csDescription[1];
        this.btnOk.Enabled = (this.cboCoordSys.Text.Length > 0);
      }
    }
    /// <summary>
    /// Set by btnOk_Click. Valid only after the dialog returns OK.
    /// </summary>
    string coordSysName;
    string coordSysWkt;

    /// <summary>
    /// Uses the selected item's name, or the typed text when nothing is selected. It validates the
    /// code, builds the converter and closes with OK. Every failure keeps the dialog open and
    /// returns focus to the combo.
    /// </summary>
    private void btnOk_Click(object sender, System.EventArgs e)
    {
      string cs = "";

      CoordinateSystemComboboxItem coordinateSystem = cboCoordSys.SelectedItem as CoordinateSystemComboboxItem;
      if (coordinateSystem != null)
      {
        cs = coordinateSystem.Name;
      }
      else
      {
        cs = cboCoordSys.Text;
      }

      ProgressIndicator progressIndicator = new ProgressIndicator();
      progressIndicator.Start(LocalizedStrings.GetString("SetupCoordSysTitle"), LocalizedStrings.GetString("SetupCoordSysMessage"), 0);
      try
      {
        // An exception is handled the same way as an unsupported code: both leave the WKT empty.
        coordSysWkt = CoordSysUtils.CheckForSupportedWktBasedCoordsys(cs);
      }
      catch (Exception)
      {
        coordSysWkt = null;
      }

      if (string.IsNullOrEmpty(coordSysWkt)) // coordsys is not supported
      {
        // close the progress indicator
        progressIndicator.End();

        // nullify to deallocate the resources
        progressIndicator = null;

        // show the dialog
        TaskDialog dialog = TaskDialog.CreateFromFile
          (
            new Uri("/Autodesk.Gis.Map.Survey.Resource;component/TaskDialogs.xaml", UriKind.RelativeOrAbsolute),
            "Survey.InvalidCoordSys",
            null
          );

        // The progress indicator was ended above, before this dialog is shown.
        dialog.Show (this);

        this.ActiveControl = cboCoordSys;
      }
      else // coordsys is supported
      {
        coordSysName = cs;

        try
        {
          // Converts the code and its WKT into an MgCoordinateSystem, then builds the transform
          // into the data store's system. Either call may throw, which is handled below.
          MgCoordinateSystem sourceCs = AcSurv.UI.Utils.SvCoordSysUtils.CsCodeToMentorCode(CoordinateSystemName, CoordinateSystemWkt);
          MgCoordinateSystemTransform transformorm = AcSurv.UI.Utils.SvCoordSysUtils.CoordinateSystemFactory.GetTransform(sourceCs, dbMgCoordSys);
          converter = new CoordUnitsConverter(transformorm);
        }
        catch (System.Exception ex)
        {
          // The rejected code is not kept as the dialog's result.
          coordSysName = null;
          if(progressIndicator != null)
          {
            progressIndicator.End();
          }
          
          Dictionary<string, string> parameters = new Dictionary<string, string>();
          parameters.Add("SurveyErrorMessage", ex.Message);

          TaskDialog dialog = TaskDialog.CreateFromFile
            (
              new Uri("/Autodesk.Gis.Map.Survey.Resource;component/TaskDialogs.xaml", UriKind.RelativeOrAbsolute),
              "Survey.ErrorMessage",
              parameters
            );

          dialog.Show(this);

          this.ActiveControl = cboCoordSys; // focus on the coor sys combo box

          // OK stays disabled until the user edits the text, changes the selection or leaves the
          // combo.
          btnOk.Enabled = false;

          return; // the user needs to get back to the dialog and change the coordsys
        }

        //To save in Dictionary
        coordSysNameLastUsed = cs;

        DialogResult = DialogResult.OK;
        // Close raises FormClosing here, before the progress indicator is ended below.
        Close();
        
        if (progressIndicator != null)
        {
          progressIndicator.End();
        }
        
        return;
      }

      // Reached only from the unsupported-code branch.
      btnOk.Enabled = false;
    }

    /// <summary>
    /// Shows the label prefix plus the description of the current code. If the lookup throws, only
    /// the prefix remains.
    /// </summary>
    private void FillDescription()
    {
      try
      {
        string csDescription;

        string cs = "";
        CoordinateSystemComboboxItem coordinateSystem = cboCoordSys.SelectedItem as CoordinateSystemComboboxItem;
        if (coordinateSystem != null)
        {
          cs = coordinateSystem.Name;
        }
        else
        {
          cs = cboCoordSys.Text;
        }
        csDescription = CoordSysUtils.GetDescriptionForCoordinateSystem(cs);
        this.lblDescription.Text = LocalizedStrings.GetString("lblDescriptionTxtCS") + csDescription;
      }
      catch (System.Exception)
      {
        this.lblDescription.Text = LocalizedStrings.GetString("lblDescriptionTxtCS");
      }
    }

    private void cboCoordSys_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
    {
      // Enter refreshes the description for the typed code. Ordinary typing clears it in
      // cboCoordSys_TextUpdate.
      if (e.KeyChar == (char)Keys.Enter)
      {
        FillDescription();
      }
    }

    private void cboCoordSys_TextUpdate(object sender, System.EventArgs e)
    {
      // Typing leaves the shown description stale, so only the prefix is kept until Enter, leaving
      // the combo or a selection change refreshes it.
      this.lblDescription.Text = LocalizedStrings.GetString("lblDescriptionTxtCS");
      btnOk.Enabled = (cboCoordSys.Text.Length > 0);
    }

    private void LandXmlCoordSys_Load(object sender, System.EventArgs e)
    {
      // Restores the size and position saved by LandXmlCoordSys_FormClosing under the same setup
      // key.
      string dbString = AcMapSharedUtils.GetSetupKey("Survey", "bounds_coordinate_system");
      System.Drawing.Rectangle bounds = AcMapSharedUtils.FormBoundsFromText(dbString);
      AcMapSharedUtils.RestoreBounds(this, bounds);
    }

    private void LandXmlCoordSys_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
    {
      // Bounds are saved on every close, including Cancel.
      string text = AcMapSharedUtils.FormBoundsToText(this.Bounds);
      AcMapSharedUtils.SetSetupKey("Survey", "bounds_coordinate_system", text);
      //To save last used coord sys 
      if (!string.IsNullOrEmpty(coordSysNameLastUsed))
      {

        AcMapSharedUtils.SetSetupKey("Survey", "last_used_coord_sys", coordSysNameLastUsed);
      }
    }

    private void LandXmlCoordSys_HelpRequested(object sender, System.Windows.Forms.HelpEventArgs hlpevent)
    {
      ShowHelp();
    }

    private void btnHelp_Click(object sender, System.EventArgs e)
    {
      ShowHelp();
    }

    private void ShowHelp()
    {
      Autodesk.AutoCAD.ApplicationServices.Application.InvokeHelp(null, "landxml_coordinate_system_dialog_box");
    }

    private void cboCoordSys_SelectedIndexChanged(object sender, System.EventArgs e)
    {
      FillDescription();
      btnOk.Enabled = (cboCoordSys.Text.Length > 0);
    }

    private void cboCoordSys_Leave(object sender, System.EventArgs e)
    {
      FillDescription();
      btnOk.Enabled = (cboCoordSys.Text.Length > 0);
    }
    
    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose( bool disposing )
    {
      if( disposing )
      {
        if(components != null)
        {
          components.Dispose();
        }
      }
      base.Dispose( disposing );
    }


    #region Windows Form Designer generated code

    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LandXmlCoordSys));
      this.btnHelp = new System.Windows.Forms.Button();
      this.btnCancel = new System.Windows.Forms.Button();
      this.btnOk = new System.Windows.Forms.Button();
      this.gbCoordSys = new System.Windows.Forms.GroupBox();
      this.cboCoordSys = new System.Windows.Forms.ComboBox();
      this.lblDescription = new System.Windows.Forms.Label();
      this.lblCode = new System.Windows.Forms.Label();
      this.btnEditCoordSys = new System.Windows.Forms.Button();
      this.lblInfoLandXmlCS = new System.Windows.Forms.Label();
      this.gbLandXmlCs = new System.Windows.Forms.GroupBox();
      this.pgLandXmlCoordSys = new System.Windows.Forms.PropertyGrid();
      this.imgWarning = new System.Windows.Forms.PictureBox();
      this.gbCoordSys.SuspendLayout();
      this.gbLandXmlCs.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.imgWarning)).BeginInit();
      this.SuspendLayout();
      // 
      // btnHelp
      // 
      this.btnHelp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
      this.btnHelp.Location = new System.Drawing.Point(374, 354);
      this.btnHelp.Name = "btnHelp";
      this.btnHelp.Size = new System.Drawing.Size(100, 25);
      this.btnHelp.TabIndex = 14;
      this.btnHelp.UseVisualStyleBackColor = true;
      this.btnHelp.Click += new System.EventHandler(this.btnHelp_Click);
      // 
      // btnCancel
      // 
      this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
      this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      this.btnCancel.Location = new System.Drawing.Point(268, 354);
      this.btnCancel.Name = "btnCancel";
      this.btnCancel.Size = new System.Drawing.Size(100, 25);
      this.btnCancel.TabIndex = 13;
      this.btnCancel.UseVisualStyleBackColor = true;
      // 
      // btnOk
      // 
      this.btnOk.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
      this.btnOk.Enabled = false;
      this.btnOk.Location = new System.Drawing.Point(162, 354);
      this.btnOk.Name = "btnOk";
      this.btnOk.Size = new System.Drawing.Size(100, 25);
      this.btnOk.TabIndex = 12;
      this.btnOk.UseVisualStyleBackColor = true;
      this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
      // 
      // gbCoordSys
      // 
      this.gbCoordSys.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.gbCoordSys.Controls.Add(this.cboCoordSys);
      this.gbCoordSys.Controls.Add(this.lblDescription);
      this.gbCoordSys.Controls.Add(this.lblCode);
      this.gbCoordSys.Controls.Add(this.btnEditCoordSys);
      this.gbCoordSys.Location = new System.Drawing.Point(41, 262);
      this.gbCoordSys.Name = "gbCoordSys";
      this.gbCoordSys.Size = new System.Drawing.Size(433, 85);
      this.gbCoordSys.TabIndex = 11;
      this.gbCoordSys.TabStop = false;
      // 
      // cboCoordSys
      // 
      this.cboCoordSys.FormattingEnabled = true;
      this.cboCoordSys.Location = new System.Drawing.Point(15, 39);
      this.cboCoordSys.Name = "cboCoordSys";
      this.cboCoordSys.Size = new System.Drawing.Size(135, 21);
      this.cboCoordSys.TabIndex = 4;
      this.cboCoordSys.SelectedIndexChanged += new System.EventHandler(this.cboCoordSys_SelectedIndexChanged);
      this.cboCoordSys.Leave += new System.EventHandler(this.cboCoordSys_Leave);
      this.cboCoordSys.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.cboCoordSys_KeyPress);
      this.cboCoordSys.TextUpdate += new System.EventHandler(this.cboCoordSys_TextUpdate);
      // 
      // lblDescription
      // 
      this.lblDescription.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
      this.lblDescription.Location = new System.Drawing.Point(189, 15);
      this.lblDescription.Name = "lblDescription";
      this.lblDescription.Size = new System.Drawing.Size(231, 61);
      this.lblDescription.TabIndex = 3;
      this.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
      // 
      // lblCode
      // 
      this.lblCode.AutoSize = true;
      this.lblCode.Location = new System.Drawing.Point(12, 20);
      this.lblCode.Name = "lblCode";
      this.lblCode.Size = new System.Drawing.Size(0, 13);
      this.lblCode.TabIndex = 2;
      // 
      // btnEditCoordSys
      // 
      this.btnEditCoordSys.Image = global::AcMapSurvey.Properties.Resources.CoordSys;
      this.btnEditCoordSys.Location = new System.Drawing.Point(153, 39);
      this.btnEditCoordSys.Name = "btnEditCoordSys";
      this.btnEditCoordSys.Size = new System.Drawing.Size(30, 23);
      this.btnEditCoordSys.TabIndex = 0;
      this.btnEditCoordSys.UseVisualStyleBackColor = true;
      this.btnEditCoordSys.Click += new System.EventHandler(this.btnEditCoordSys_Click);
      // 
      // lblInfoLandXmlCS
      // 
      this.lblInfoLandXmlCS.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.lblInfoLandXmlCS.Location = new System.Drawing.Point(56, 9);
      this.lblInfoLandXmlCS.Name = "lblInfoLandXmlCS";
      this.lblInfoLandXmlCS.Size = new System.Drawing.Size(418, 64);
      this.lblInfoLandXmlCS.TabIndex = 15;
      this.lblInfoLandXmlCS.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
      // 
      // gbLandXmlCs
      // 
      this.gbLandXmlCs.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
      this.gbLandXmlCs.Controls.Add(this.pgLandXmlCoordSys);
      this.gbLandXmlCs.Location = new System.Drawing.Point(44, 76);
      this.gbLandXmlCs.Name = "gbLandXmlCs";
      this.gbLandXmlCs.Size = new System.Drawing.Size(430, 180);
      this.gbLandXmlCs.TabIndex = 16;
      this.gbLandXmlCs.TabStop = false;
      // 
      // pgLandXmlCoordSys
      // 
      this.pgLandXmlCoordSys.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.pgLandXmlCoordSys.CommandsVisibleIfAvailable = false;
      this.pgLandXmlCoordSys.HelpVisible = false;
      this.pgLandXmlCoordSys.Location = new System.Drawing.Point(12, 19);
      this.pgLandXmlCoordSys.Name = "pgLandXmlCoordSys";
      this.pgLandXmlCoordSys.PropertySort = System.Windows.Forms.PropertySort.NoSort;
      this.pgLandXmlCoordSys.Size = new System.Drawing.Size(405, 149);
      this.pgLandXmlCoordSys.TabIndex = 0;
      this.pgLandXmlCoordSys.ToolbarVisible = false;
      // 
      // imgWarning
      // 
      this.imgWarning.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
      this.imgWarning.Image = ((System.Drawing.Image)(resources.GetObject("imgWarning.Image")));
      this.imgWarning.Location = new System.Drawing.Point(10, 18);
      this.imgWarning.Name = "imgWarning";
      this.imgWarning.Size = new System.Drawing.Size(40, 39);
      this.imgWarning.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage;
      this.imgWarning.TabIndex = 17;
      this.imgWarning.TabStop = false;
      // 
      // LandXmlCoordSys
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.ClientSize = new System.Drawing.Size(486, 386);
      this.Controls.Add(this.imgWarning);
      this.Controls.Add(this.gbLandXmlCs);
      this.Controls.Add(this.lblInfoLandXmlCS);
      this.Controls.Add(this.btnHelp);
      this.Controls.Add(this.btnCancel);
      this.Controls.Add(this.btnOk);
      this.Controls.Add(this.gbCoordSys);
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.MinimumSize = new System.Drawing.Size(494, 420);
      this.Name = "LandXmlCoordSys";
      this.ShowInTaskbar = false;
      this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
      this.Text = "LandXML Coordinate System";
      this.Load += new System.EventHandler(this.LandXmlCoordSys_Load);
      this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.LandXmlCoordSys_FormClosing);
      this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.LandXmlCoordSys_HelpRequested);
      this.gbCoordSys.ResumeLayout(false);
      this.gbCoordSys.PerformLayout();
      this.gbLandXmlCs.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.imgWarning)).EndInit();
      this.ResumeLayout(false);

    }
    #endregion

    /// <summary>
    /// Property-grid view of the LandXML coordinate system. Display names come from the
    /// GlobalizedName keys through the globalized type descriptor provider. All properties are
    /// get-only, so the grid shows them read-only.
    /// </summary>
    [TypeDescriptionProvider(typeof(AcSurv.UI.Utils.GlobalizedTypeDescriptionProvider))]
    internal class LandXmlCoordSystemExp
    {
      private AcSurv.ImportExport.SvCoordinateSystem coordSys;
      private AcSurv.ImportExport.SvUnits units;

      public LandXmlCoordSystemExp(AcSurv.ImportExport.SvCoordinateSystem coordSys, AcSurv.ImportExport.SvUnits units)
      {
        this.coordSys = coordSys;
        this.units = units;
      }

      [GlobalizedName("CSGlobDescription")]
      public string Description
      {
        get { return this.coordSys.Description; }
      }

      [GlobalizedName("CSGlobName")]
      public string Name
      {
        get { return this.coordSys.Name; }
      }

      [GlobalizedName("CSGlobEpsgCode")]
      public string EpsgCode
      {
        get { return this.coordSys.EpsgCode; }
      }

      [GlobalizedName("CSGlobWktCode")]
      public string WktCode
      {
        get { return this.coordSys.WktCode; }
      }

      [GlobalizedName("CSGlobGeographicCsName")]
      public string GeographicCsName
      {
        get { return this.coordSys.GeographicCoordinateSystemName; }
      }

      [GlobalizedName("CSGlobProjectedCsName")]
      public string ProjectedCsName
      {
        get { return this.coordSys.ProjectedCoordinateSystemName; }
      }

      [GlobalizedName("CSGlobLinearUnits")]
      public string LinearUnits
      {
        get 
        {
          // An empty string is shown when the file specifies no linear unit.
          if (this.units.LinearSpecified)
            return this.units.LinearType.ToString();
            
          return ""; 
        }
      }
    }
  }
}
