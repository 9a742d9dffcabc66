/*
 * Collects what is needed to create a new plot: a trimmed name, a library group, a plot template
 * with its maps, per-map capture settings and display model information, and a preview choice.
 * Choosing a template through a non-blocking browse form fills the maps matrix with one row per
 * map and seeds three dictionaries keyed by map. A capture button on an uncaptured row opens a
 * settings form. Confirming that form stores its results in those dictionaries and marks the row
 * captured. The Create button runs Validate and closes with OK only when it passes, and the public
 * properties expose the collected values.
 */
using System;
using System.Collections.Generic;
using Renritor.Forms;
using System.Text;
using Renritor.Plot.Data;
using Renritor.Plot.Data.Model;
using Renritor.Plot.Web.Components.PlotLibrary.Command;
using Renritor.Plot.Web.Components.PlotLibrary.Filter;
using Renritor.Plot.Web.Map;
using Renritor.Plot.Web.Properties;
using Renritor.Forms.Events;
using Renritor.Forms.UserControls.GridView.Matrix;
using Renritor.Forms.UserControls.ToolStripWeb;
using DialogResult = System.Windows.Forms.DialogResult;

namespace Renritor.Plot.Web.Components
{
    /// <summary>
    /// Create new plot formı için temel noktaların kuruluması
    /// </summary>
    public class PltCreateNewPlotForm : DocumentForm
    {
        #region class constructor

        /// <summary>
        /// Constructor
        /// </summary>
        public PltCreateNewPlotForm(IPlotConnection plotConnection)
            :base(plotConnection.Document)
        {
            this.plotConnection = plotConnection;

            // The three dictionaries share their keys. PopulateGridView adds each listed map to
            // all of them, and the capture handler reopens stored settings only for a map found in
            // all three.
            plotMaps = new Dictionary<IPlotMap, PlotCaptureInfo>();
            plotMapStatuses = new Dictionary<IPlotMap, PlotMapCaptureStatus>();
            plotDisplayModels = new Dictionary<IPlotMap, IPlotDisplayModelInfo>();

            currentPlotMap = null;
            currentMatrixRow = null;

            // Temel noktaları kur
            InitializeComponent();
            // InitializeGridView must run after InitializeComponent, because it adds the matrix to
            // gridViewPanel, which InitializeComponent creates.
            InitializeGridView();
        }

        #endregion

        #region field and constants

        /// <summary>
        /// The display index of index column
        /// </summary>
        private const int IndexDisplayIndex = 0;
        /// <summary>
        /// The display index of state column
        /// </summary>
        private const int StateDisplayIndex = 1;
        /// <summary>
        /// The display index of action column
        /// </summary>
        private const int ActionDisplayIndex = 2;
        /// <summary>
        /// The display index of placeholder column
        /// </summary>
        private const int PlaceholderDisplayIndex = 3;

        private IPlotLibraryGroup libraryLocation;
        private IPlotTemplate selectedTemplate;
        private IPlotConnection plotConnection;
        private PltCaptureMapHandler captureMapHandler;

        private Matrix mapsMatrix;
        /// <summary>
        /// These are the map and matrix row that CaptureMapSettingsFormConfirmed writes into.
        /// CaptureMapButtonClicked sets both, and choosing a new template clears them.
        /// </summary>
        private IPlotMap currentPlotMap;
        private MatrixRow currentMatrixRow;

        /// <summary>
        /// This class only adds or overwrites entries in these dictionaries and never removes them,
        /// so maps from an earlier template stay after another template is chosen.
        /// </summary>
        private Dictionary<IPlotMap, PlotCaptureInfo> plotMaps;
        private readonly Dictionary<IPlotMap, PlotMapCaptureStatus> plotMapStatuses;
        private Dictionary<IPlotMap, IPlotDisplayModelInfo> plotDisplayModels;

        private System.ComponentModel.IContainer components;
        private Renritor.Forms.GroupBox generalGroupBox;
        private Renritor.Forms.Label nameLabel;
        private Renritor.Forms.TextBox nameTextBox;
        private Renritor.Forms.Label libraryLocationLabel;
        private Renritor.Forms.TextBox libraryLocationTextBox;
        private Renritor.Forms.Button browseLibraryButton;
        private Renritor.Forms.GroupBox designGroupBox;
        private Renritor.Forms.Label chooseTemplateLabel;
        private Renritor.Forms.TextBox templateTextBox;
        private Renritor.Forms.Button browseTemplateButton;
        private Renritor.Forms.Label templateMapsLabel;
        private Renritor.Forms.Button helpButton;
        private Renritor.Forms.Button cancelButton;
        private Renritor.Forms.Button createButton;
        private Renritor.Forms.Panel gridViewPanel;
        private Renritor.Forms.GroupBox previewGroupBox;
        private Renritor.Forms.RadioButton withPngRadioButton;
        private Renritor.Forms.RadioButton donotPreviewRadioButton;

        #endregion

        #region editable properties

        /// <summary>
        /// SelctedTemplate selctedTemplate olarak alma ya da set etme
        /// </summary>
        public IPlotTemplate SelectedTemplate
        {
            get
            {
                return this.selectedTemplate;
            }
            set
            {
                // A null value is ignored and the current template stays. Otherwise the current
                // map and row are cleared, because the grid is rebuilt below and the old row
                // objects are dropped.
                if ( value != null )
                {
                    this.selectedTemplate = value;
                    this.currentPlotMap = null;
                    this.currentMatrixRow = null;

                    StringBuilder templateLocation = new StringBuilder();
                    CreateLocationText( this.selectedTemplate, ref templateLocation);

                    this.templateTextBox.Text = templateLocation.ToString();
                    // PopulateGridView clears the rows but keeps dictionary entries, so a map that
                    // was already listed keeps its stored capture settings.
                    this.PopulateGridView(this.selectedTemplate.Maps.GetEnumerator());
                }
            }
        }

        /// <summary>
        /// LibraryLocation libraryLocation olarak alma ya da set etme
        /// </summary>
        public IPlotLibraryGroup LibraryLocation
        {
            get
            {
                return this.libraryLocation;
            }
            set
            {
                // A template group cannot serve as the library location, so such a value is
                // ignored and the field and text box keep their old values.
                if (value is IPlotTemplateGroup)
                    return;

                this.libraryLocation = value;

                StringBuilder libraryLocation = new StringBuilder();
                // The text box shows the path built from the group's parent chain, and Validate
                // checks this text rather than the field.
                this.CreateLocationText(this.libraryLocation, ref libraryLocation);
                this.libraryLocationTextBox.Text = libraryLocation.ToString();
            }
        }

        /// <summary>
        /// PlotName'i alma
        /// </summary>
        public string PlotName
        {
            get
            {
                // The name is trimmed the same way Validate trims it, so the name returned here is
                // the one that was validated.
                return this.nameTextBox.Text.Trim();
            }
        }

        public Dictionary<IPlotMap, PlotCaptureInfo> PlotMaps
        {
            get
            {
                return this.plotMaps;
            }
        }

        public Dictionary<IPlotMap, IPlotDisplayModelInfo> PlotMapDisplayModels
        {
            get
            {
                return this.plotDisplayModels;
            }
        }

        public PreviewType PreviewType
        {
            get
            {
                // InitializeComponent checks the PNG button by default, so PNG is returned unless
                // the user picks the other option.
                if (this.withPngRadioButton.Checked)
                    return PreviewType.PNG;
                return PreviewType.None;
            }
        }

        #endregion

        #region Interface Events

        /// <summary>
        /// Browse Library button tıklandıgında
        /// </summary>
        /// <param name="sender">Button_Clicked yapılan button</param>
        /// <param name="e">event argümanı</param>
        private void BrowseLibraryButtonClicked(object sender, EventArgs e)
        {
            // IPlotLibraryGroup objelerini listele
            IPltFilter groupFilter = new PltDefaultFilter( PltDefaultFilter.LibraryGroups );

            // The browse form lists only library groups. It is shown without waiting, and its
            // result arrives later through Confirmed.
            PltBrowseLocationForm browseLocationForm = new PltBrowseLocationForm( this.plotConnection, groupFilter );
            browseLocationForm.Show();
            browseLocationForm.Confirmed += this.BrowseLocationFormConfirmed;
        }

        /// <summary>
        /// Browse library formunda tamama bastıgında
        /// </summary>
        /// <param name="sender">browse library form</param>
        /// <param name="e">event argümanı</param>
        private void BrowseLocationFormConfirmed(object sender, ConfirmedEventArgs e)
        {
            // Only an OK result changes the location. The sender is the browse form this handler
            // was attached to.
            if (e.Result == DialogResult.OK)
            {
                PltBrowseLocationForm browseLocation = sender as PltBrowseLocationForm;

                this.LibraryLocation = browseLocation.LibraryLocation as IPlotLibraryGroup;

                this.Refresh();
            }
        }

        /// <summary>
        /// Browse Template button tıklandıgında
        /// </summary>
        /// <param name="sender">Button_Clicked</param>
        /// <param name="e">event argümanı</param>
        private void BrowseTemplateButtonClicked(object sender, EventArgs e)
        {
            // IPlotTemplate objelerini listele
            IPltFilter templateFilter = new PltDefaultFilter( PltDefaultFilter.PlotTemplates );
            
            // This follows the same non-blocking pattern as the library browse, with the list
            // filtered to plot templates.
            PltBrowseLocationForm selectTemplateForm = new PltBrowseLocationForm( this.plotConnection, templateFilter );
            selectTemplateForm.Show();
            selectTemplateForm.Confirmed += this.SelectTemplateFormConfirmed;
        }

        /// <summary>
        /// Select Template formunda tamama bastıgında
        /// </summary>
        /// <param name="sender">Select Template form</param>
        /// <param name="e">event argümanı</param>
        private void SelectTemplateFormConfirmed(object sender, ConfirmedEventArgs e)
        {
            if (e.Result == DialogResult.OK)
            {
                PltBrowseLocationForm selectTemplateForm = sender as PltBrowseLocationForm;

                // An OK result that names something other than a template leaves the current
                // template and grid unchanged.
                if (selectTemplateForm.LibraryLocation is IPlotTemplate)
                {
                    this.SelectedTemplate = selectTemplateForm.LibraryLocation as IPlotTemplate;

                    this.Refresh();
                }
            }
        }

        /// <summary>
        /// Create buttonına basıldığında
        /// </summary>
        /// <param name="sender">Button_Clicked</param>
        /// <param name="e">event argümanı</param>
        private void CreateButtonClicked(object sender, EventArgs e)
        {
            // Validate shows its own message box when it fails, so the form simply stays open.
            if (this.Validate())
            {
                this.Close(DialogResult.OK);
            }
        }

        /// <summary>
        /// Cancel buttonına basıldığında
        /// </summary>
        /// <param name="sender">Button_Clicked</param>
        /// <param name="e">event argümanı</param>
        private void CancelButtonClicked(object sender, EventArgs e)
        {
            this.Close(DialogResult.Cancel);
        }

        /// <summary>
        /// Bu formla ilgili help açıklaması
        /// </summary>
        /// <param name="sender">Help Button_Clicked</param>
        /// <param name="e">event argümanı</param>
        private void HelpButtonClicked(object sender, EventArgs e)
        {
            this.Application.ShowHelp( Resources.help_CreateNewPlotForm );
        }

        /// <summary>
        /// Map matrix row'u seçildiğinde
        /// </summary>
        /// <param name="sender">Matrix</param>
        /// <param name="e">Event argümanı</param>
        private void MapsMatrixRowSelected(object sender, Matrix.RowSelectedEventArgs e)
        {
            // Column 2 is the action cell, and PopulateGridView gives it a map value only for maps
            // not yet captured. A map is therefore found only on rows that still need capture.
            this.currentPlotMap = e.Row.Cells[2].Value as IPlotMap;
        }

        /// <summary>
        /// Capture mapı butonu tıklandığında
        /// </summary>
        /// <param name="sender">Capture mapı Button</param>
        /// <param name="e">Event argümanı</param>
        private void CaptureMapButtonClicked(object sender, EventArgs e)
        {
            // Only buttons on uncaptured rows are wired to this handler, and each button carries
            // its action cell in Tag, whose value is the row's map.
            ToolStripButton captureMapButton = sender as ToolStripButton;

            //Map matrixını row'unda butonu içeren cell bilgisi
            MatrixToolStripCell cell = captureMapButton.Tag as MatrixToolStripCell;
            
            //cell'in row'unda hücre olarak saklanan plotmap bilgisinden current plot map'in bulunması ve atanması
            this.currentPlotMap = cell.Value as IPlotMap;
            // The map and row are remembered here. The settings form's result is later written to
            // the map and row that opened that form.
            this.currentMatrixRow = cell.OwningRow;

            // A new capture handler is created on every click and passed to the settings form.
            this.captureMapHandler = new PltCaptureMapHandler( WebPlotMapInterface.Instance( this.Application ) );

            PltCaptureMapSettingsForm captureMapSettingsForm = null;

            // A map found in all three dictionaries opens the form with its stored settings, so a
            // second capture starts from the first one's results. Otherwise the form is built from
            // the map alone.
            if (PlotMaps.ContainsKey(currentPlotMap) && PlotMapDisplayModels.ContainsKey(currentPlotMap) && plotMapStatuses.ContainsKey(currentPlotMap))
            {
                captureMapSettingsForm = new PltCaptureMapSettingsForm(currentPlotMap.Connection, PlotMaps[currentPlotMap], PlotMapDisplayModels[currentPlotMap], plotMapStatuses[currentPlotMap], captureMapHandler);
            }
            else
            {
                captureMapSettingsForm = new PltCaptureMapSettingsForm( currentPlotMap, this.captureMapHandler );
            }

            // The fields change on every click, and the form is non-blocking, so the user can open
            // another row's form before confirming this one. The locals keep this click's map and
            // row for the closure to restore.
            IPlotMap formPlotMap = this.currentPlotMap;
            MatrixRow formMatrixRow = this.currentMatrixRow;
            captureMapSettingsForm.Confirmed += (s, args) =>
            {
                this.currentPlotMap = formPlotMap;
                this.currentMatrixRow = formMatrixRow;
                this.CaptureMapSettingsFormConfirmed(s, args);
            };
            captureMapSettingsForm.Show();
        }

        /// <summary>
        /// Capture mapı iletişim formunun okayina basıldığında
        /// </summary>
        /// <param name="sender">Capture mapı iletişim formu</param>
        /// <param name="e">Event argümanı</param>
        private void CaptureMapSettingsFormConfirmed(object sender, ConfirmedEventArgs e)
        {
            // Every result except Cancel is treated as accepted.
            if (e.Result == DialogResult.Cancel)
                return;

            PltCaptureMapSettingsForm captureMapSettingsForm = sender as PltCaptureMapSettingsForm;

            PlotCaptureInfo captureInfo = captureMapSettingsForm.CaptureInfo;
            IPlotDisplayModelInfo displayModelInfo = captureMapSettingsForm.DisplayModelInfo;

            // The indexers overwrite the entries that PopulateGridView seeded. The status
            // dictionary is not written here, because its object was handed to the settings form.
            this.PlotMaps[this.currentPlotMap] = captureInfo;
            this.PlotMapDisplayModels[this.currentPlotMap] = displayModelInfo;

            // Validate compares column 1 against this same resource text, so this assignment is
            // what lets the map pass validation.
            this.currentMatrixRow.Cells[1].Value = Resources.CapturedStateText;

            this.Refresh();
        }

        #endregion

        #region private methods

        /// <summary>
        /// Gereksinimler karşılandığını garanti ettir
        /// </summary>
        /// <returns>Gereksinimler karşılanmış durumdaysa true, aksine false</returns>
        /// <remarks>
        /// Aşağıdaki gereksinimler/validations karşılanmalıdır :
        /// - SelectedTemplate null olmamalıdır
        /// - LibraryLocation null olmamalıdır
        /// - Name null olmamalı, whitespace olmamalı, boş olmamalı
        /// - Name, PLOT_NAME alanının uzunluğunu aşmamalıdır
        /// - Name aynı zamanda LibraryLocation içinde bir IPlotBase'e de bağlı olmamalıdır
        /// - Tüm mapsMatrix satırları CapturedState durumunda olmalıdır
        /// </remarks>
        private bool Validate()
        {
            StringBuilder errors = new StringBuilder();
            // Errors are collected instead of returning early, so a single message box lists every
            // problem found.
            bool isValid = true;

            // 1. name
            //-------
            string plotName = this.nameTextBox.Text.Trim();
            // The name is trimmed first, so a name of only whitespace counts as empty. The checks
            // that follow use the trimmed name, which PlotName also returns.
            if ( string.IsNullOrEmpty( plotName ) )
            {
                // The three name checks are chained, so at most one name error is reported, and a
                // name that is too long is not checked for duplicates.
                errors.AppendLine( Resources.InvalidPlotNameMessage );
            }
            else if ( plotName.Length > this.plotConnection.Connection.FeatureClasses["PLT_PLOT"].Attributes["PLOT_NAME"].Length )
            {
                // The limit is the length of the PLOT_NAME attribute of the PLT_PLOT feature
                // class. With a length of 30, a trimmed name of 31 characters fails here.
                errors.AppendLine(Resources.Error_PlotNameLengthOverFlow);
            }
            else if ( this.libraryLocation != null && this.libraryLocation.ContainsPlotBase( plotName ) )
            {
                // The duplicate check runs only after a library location has been chosen. Without
                // one, the location check below reports the gap instead.
                errors.AppendLine(Resources.Error_LibraryItemAlreadyExists);
            }

            // 2. libraryLocation
            //--------
            if (string.IsNullOrEmpty(this.libraryLocationTextBox.Text.Trim()))
            {
                // The read-only text boxes are checked instead of the fields. They are set only in
                // the LibraryLocation and SelectedTemplate setters, together with the fields.
                errors.AppendLine( Resources.ChooseValidLibraryLocationMessage );
            }

            // 3. templateLocation
            //--------
            if (string.IsNullOrEmpty(this.templateTextBox.Text.Trim()))
            {
                errors.AppendLine( Resources.ChooseValidPlotTemplateMessage );
            }

            // 4. mapsGrid
            //--------
            foreach ( MatrixRow row in this.mapsMatrix.Rows )
            {
                // başlık satırını atla.
                if (!( row.Cells[0] is MatrixColumnHeaderCell) && row.Cells[1].Value.ToString() != Resources.CapturedStateText )
                {
                    // The cell-0 test skips header rows. The loop stops at the first uncaptured
                    // row, so this message appears once however many maps lack capture, and an
                    // empty grid adds nothing here.
                    errors.AppendLine( Resources.MapNotCapturedMessage );
                    break;
                }
            }

            // Hata varsa validate başarısız, hata mesajı ekranda göster
            if ( errors.Length > 0)
            {
                isValid = false;
                // All collected messages are placed into one caption format string and shown
                // together.
                string message = string.Format(Resources.CorrectEorrorsMessageCaption, errors.ToString());
                this.Application.MessageBox(message);
            }

            return isValid;
        }

        /// <summary>
        /// Kullanılan kaynakları serbest bırak
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Form kontrollerini kur
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PltCreateNewPlotForm));
            this.generalGroupBox = new Renritor.Forms.GroupBox();
            this.nameLabel = new Renritor.Forms.Label();
            this.nameTextBox = new Renritor.Forms.TextBox();
            this.libraryLocationLabel = new Renritor.Forms.Label();
            this.libraryLocationTextBox = new Renritor.Forms.TextBox();
            this.browseLibraryButton = new Renritor.Forms.Button();
            this.designGroupBox = new Renritor.Forms.GroupBox();
            this.chooseTemplateLabel = new Renritor.Forms.Label();
            this.templateTextBox = new Renritor.Forms.TextBox();
            this.browseTemplateButton = new Renritor.Forms.Button();
            this.templateMapsLabel = new Renritor.Forms.Label();
            this.gridViewPanel = new Renritor.Forms.Panel();
            this.helpButton = new Renritor.Forms.Button();
            this.cancelButton = new Renritor.Forms.Button();
            this.createButton = new Renritor.Forms.Button();
            this.previewGroupBox = new Renritor.Forms.GroupBox();
            this.withPngRadioButton = new Renritor.Forms.RadioButton();
            this.donotPreviewRadioButton = new Renritor.Forms.RadioButton();
            // 
            // generalGroupBox
            // 
            this.generalGroupBox.Controls.Add(this.nameLabel);
            this.generalGroupBox.Controls.Add(this.nameTextBox);
            this.generalGroupBox.Controls.Add(this.libraryLocationLabel);
            this.generalGroupBox.Controls.Add(this.libraryLocationTextBox);
            this.generalGroupBox.Controls.Add(this.browseLibraryButton);
            resources.ApplyResources(this.generalGroupBox, "generalGroupBox");
            // 
            // nameLabel
            // 
            resources.ApplyResources(this.nameLabel, "nameLabel");
            // 
            // nameTextBox
            // 
            resources.ApplyResources(this.nameTextBox, "nameTextBox");
            // 
            // libraryLocationLabel
            // 
            resources.ApplyResources(this.libraryLocationLabel, "libraryLocationLabel");
            // 
            // libraryLocationTextBox
            // 
            resources.ApplyResources(this.libraryLocationTextBox, "libraryLocationTextBox");
            this.libraryLocationTextBox.ReadOnly = true;
            // 
            // browseLibraryButton
            // 
            resources.ApplyResources(this.browseLibraryButton, "browseLibraryButton");
            this.browseLibraryButton.Click += new System.EventHandler(this.BrowseLibraryButtonClicked);
            // 
            // designGroupBox
            // 
            this.designGroupBox.Controls.Add(this.chooseTemplateLabel);
            this.designGroupBox.Controls.Add(this.templateTextBox);
            this.designGroupBox.Controls.Add(this.browseTemplateButton);
            this.designGroupBox.Controls.Add(this.templateMapsLabel);
            this.designGroupBox.Controls.Add(this.gridViewPanel);
            resources.ApplyResources(this.designGroupBox, "designGroupBox");
            // 
            // chooseTemplateLabel
            // 
            resources.ApplyResources(this.chooseTemplateLabel, "chooseTemplateLabel");
            // 
            // templateTextBox
            // 
            resources.ApplyResources(this.templateTextBox, "templateTextBox");
            this.templateTextBox.ReadOnly = true;
            // 
            // browseTemplateButton
            // 
            resources.ApplyResources(this.browseTemplateButton, "browseTemplateButton");
            this.browseTemplateButton.Click += new System.EventHandler(this.BrowseTemplateButtonClicked);
            // 
            // templateMapsLabel
            // 
            resources.ApplyResources(this.templateMapsLabel, "templateMapsLabel");
            // 
            // gridViewPanel
            // 
            resources.ApplyResources(this.gridViewPanel, "gridViewPanel");
            // 
            // helpButton
            // 
            resources.ApplyResources(this.helpButton, "helpButton");
            this.helpButton.Click += new System.EventHandler(this.HelpButtonClicked);
            // 
            // cancelButton
            // 
            resources.ApplyResources(this.cancelButton, "cancelButton");
            this.cancelButton.Click += new System.EventHandler(this.CancelButtonClicked);
            // 
            // createButton
            // 
            resources.ApplyResources(this.createButton, "createButton");
            this.createButton.Click += new System.EventHandler(this.CreateButtonClicked);
            // 
            // previewGroupBox
            // 
            this.previewGroupBox.Controls.Add(this.withPngRadioButton);
            this.previewGroupBox.Controls.Add(this.donotPreviewRadioButton);
            resources.ApplyResources(this.previewGroupBox, "previewGroupBox");
            // 
            // withPngRadioButton
            // 
            this.withPngRadioButton.Checked = true;
            resources.ApplyResources(this.withPngRadioButton, "withPngRadioButton");
            this.withPngRadioButton.TabStop = true;
            // 
            // donotPreviewRadioButton
            // 
            resources.ApplyResources(this.donotPreviewRadioButton, "donotPreviewRadioButton");
            // 
            // PltCreateNewPlotForm
            // 
            this.ContainerName = "withDwfRadioButton";
            this.Controls.Add(this.generalGroupBox);
            this.Controls.Add(this.designGroupBox);
            this.Controls.Add(this.helpButton);
            this.Controls.Add(this.cancelButton);
            this.Controls.Add(this.createButton);
            this.Controls.Add(this.previewGroupBox);
            resources.ApplyResources(this, "$this");
        }

        /// <summary>
        /// Maps Matrix'ini kur
        /// </summary>
        private void InitializeGridView()
        {
            this.mapsMatrix = new Matrix();
            this.mapsMatrix.Location = new System.Drawing.Point(0, 0);
            this.mapsMatrix.Size = new System.Drawing.Size( 408, 176 );
            // Selecting a row updates currentPlotMap through MapsMatrixRowSelected.
            this.mapsMatrix.RowSelected += this.MapsMatrixRowSelected;
            this.gridViewPanel.Controls.Add( this.mapsMatrix );

            MatrixTextBoxColumn indexColumn = new MatrixTextBoxColumn( this.mapsMatrix );
            indexColumn.Caption = Resources.MapGridColumnCaption;
            indexColumn.Width = 50;
            indexColumn.DisplayIndex = 0;

            MatrixTextBoxColumn stateColumn = new MatrixTextBoxColumn( this.mapsMatrix );
            stateColumn.Caption = Resources.CaptureStateGridCaolumnCaption;
            stateColumn.Width = 200;
            stateColumn.DisplayIndex = 1;

            MatrixToolStripColumn actionColumn = new MatrixToolStripColumn( this.mapsMatrix );
            actionColumn.Caption = Resources.ActionsGridColumnCaption;
            actionColumn.Width = 100;
            actionColumn.DisplayIndex = 2;

            MatrixPlaceholderColumn placeholderColumn = new MatrixPlaceholderColumn( this.mapsMatrix );
            placeholderColumn.AutoSize = true;
            placeholderColumn.DisplayIndex = 3;

            // The add order and the display indexes both run index, state, action, placeholder,
            // and the rest of the class reads cells 0 to 3 in that order.
            this.mapsMatrix.Columns.Add( indexColumn );
            this.mapsMatrix.Columns.Add( stateColumn );
            this.mapsMatrix.Columns.Add( actionColumn );
            this.mapsMatrix.Columns.Add( placeholderColumn );
        }

        /// <summary>
        /// Verilen iplotmap ile ilişkilendirili iPlotDisplayModelInfo instancesını üret
        /// </summary>
        /// <remarks>Bu instance, bir harita plotlandığı zaman, o haritaya ilişkilendirlen displaymodel hakkında bilgiyi taşımak için kullanılır</remarks>
        private static IPlotDisplayModelInfo GetDisplayModelInfo( IPlotMap map )
        {
            // A new info object is built on each call. When the map has no display model, the
            // object is returned with whatever defaults the connection gives it.
            IPlotDisplayModelInfo diplayModelInfo = map.Connection.CreatePlotDisplayModelInfoInstance();

            if ( map.DisplayModel != null )
            {
                diplayModelInfo.DisplayModel = map.DisplayModel.DisplayModel;
                diplayModelInfo.DisplayModelMap = map.DisplayModel.DisplayModelMap;
            }

            return diplayModelInfo;
        }

        /// <summary>
        /// Maps matrix'i instancesları ile doldur
        /// </summary>
        /// <param name="maps">Haritalar iplotmap enumerator'u</param>
        private void PopulateGridView( IEnumerator< IPlotMap > maps )
        {
            // Only the rows are cleared, and the dictionaries keep all earlier entries.
            this.mapsMatrix.Rows.Clear();

            int index = 0;

            PlotCaptureInfo captureInfo = null;

            while (maps.MoveNext())
            {
                // The index is incremented before use, so the first map is numbered 1, and three
                // maps give rows 1, 2 and 3.
                index++;

                MatrixRow row = new MatrixRow( this.mapsMatrix );
                this.mapsMatrix.Rows.Add( row );
                row.CreateCells();

                //Index Hücresi
                //--------
                row.Cells[0].Value = index;

                // A fresh capture info and display model info are built for each map but stored
                // only when the map has no entry yet, so existing settings win over these
                // defaults.
                captureInfo = new PlotCaptureInfo( maps.Current );
                IPlotDisplayModelInfo diplayModelInfo = GetDisplayModelInfo( maps.Current );
                
                if ( !this.plotMaps.ContainsKey( maps.Current ) )
                {
                    this.plotMaps.Add( maps.Current, captureInfo );
                }

                if (!this.plotMapStatuses.ContainsKey(maps.Current))
                {
                    this.plotMapStatuses.Add(maps.Current, new PlotMapCaptureStatus(maps.Current));
                }

                if (!this.plotDisplayModels.ContainsKey(maps.Current))
                {
                    this.plotDisplayModels.Add( maps.Current, diplayModelInfo );
                }

                // state
                bool isCaptureDone = maps.Current.IsCaptureDefined( CaptureDefinitions.Scale | CaptureDefinitions.CenterX | CaptureDefinitions.CenterY );
                // The state text comes from the map's own Scale, CenterX and CenterY capture
                // definitions, not from the dictionaries, so it reflects what IsCaptureDefined
                // reports when the grid is rebuilt.
                row.Cells[1].Value = isCaptureDone ? Resources.CapturedStateText : Resources.NotCapturedStateText;

                // Action cell
                //------
                MatrixToolStripCell actionCell = row.Cells[2] as MatrixToolStripCell;

                ToolStripButton captureMapButton = new ToolStripButton();

                // A captured row gets a disabled text button with no handler and no Tag, and its
                // action cell holds no map, so Validate passes it and selecting it yields no map.
                if (isCaptureDone)
                {
                    captureMapButton.Text = Resources.ActionStateText;
                    captureMapButton.DisplayStyle = ToolStripItemDisplayStyle.Text;
                    captureMapButton.Enabled = false;
                }
                else
                {
                    // The map is stored in the action cell so that the click handler and row
                    // selection can find it.
                    actionCell.Value = maps.Current;

                    captureMapButton.Text = Resources.CaptureMapButtonText;
                    captureMapButton.Icon = "CaptureMap.gif";
                    captureMapButton.DisplayStyle = ToolStripItemDisplayStyle.Icon;
                    captureMapButton.Clicked += this.CaptureMapButtonClicked;
                    captureMapButton.Tag = actionCell;
                }

                actionCell.ToolStrip.Items.Add( captureMapButton );
            }
        }

        /// <summary>
        /// Verilen library item'a ait bilgiyi location text'e dolduran metod
        /// </summary>
        /// <param name="group">Path bilgisinin oluşturulacağı library item</param>
        /// <param name="locationText">Elde Edilen yol bilgisi temsilinin aktarılacağı mümbolik karakter</param>
        private void CreateLocationText(IPlotLibraryItem group, ref StringBuilder locationText)
        {
            // A root item with no parent contributes the tree-node caption instead of its own
            // name. The recursion builds the path from the root down, so item X in group G under
            // the root gives the caption, then \G, then \X.
            if (group.Parent == null)
            {
                locationText.Append(Resources.PlotLibraryTreeNodeText);
                return;
            }

            this.CreateLocationText(group.Parent as IPlotLibraryGroup, ref locationText);
            locationText.Append("\\");
            locationText.Append(group.Name);
        }

        #endregion
    }
}
