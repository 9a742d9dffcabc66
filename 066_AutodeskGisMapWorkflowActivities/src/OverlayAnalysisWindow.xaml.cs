/*
 * A two-page wizard that lets the user pick a source and an overlay, as feature classes or as map
 * layers. It also takes an overlay type, an output file and tolerance settings, and writes them
 * all into the Overlay object it was given. OnLoad fills the combo boxes from localized enum
 * dictionaries; when the Overlay already has a source, every control is restored from it,
 * otherwise the boxes show prompts and Next/Finish start disabled. Selection and focus handlers
 * keep shared fields in step: chosen data names and geometry types, overlay type, output path and
 * tolerance numbers. ShowFirstWizard and ShowSecondWizard swap the page grids. FinishButton_Click
 * checks the output path, copies the fields into the Overlay, calls its ValidateActivity and
 * closes with DialogResult true, while Cancel closes with false.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Globalization;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Imaging;
using System.Windows.Input;
using OSGeo.MapGuide;
using Autodesk.Gis.Map.Platform;
using Autodesk.Gis.Map.UI;
using Autodesk.Gis.Map.Platform.Utils;
using Autodesk.Gis.Map.Workflow.Services.Utilities;
using Autodesk.Gis.Map.Workflow.Activities.GeoProcessingActivities;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using System.IO;
using AcMapRibbonWrapper;
using Autodesk.Gis.Map.Workflow.Resource;

using ToolUtils = Autodesk.Gis.Map.ToolUtils;
using Application=Autodesk.AutoCAD.ApplicationServices.Application;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// Interaction logic for OverlayAnalysisWindow.xaml
    /// </summary>
    /// 
    // Window to handle OverlayAnalysisActivity.
    public partial class OverlayAnalysisWindow : Window, IInputEditor
    {
        #region Private members
        /// <summary>
        /// Routed commands bound in OnLoad to Alt+S and Alt+O; each opens the drop-down of its
        /// combo box, subject to the CanExecute handlers below.
        /// </summary>
        private static readonly RoutedCommand OpenSourceComboBoxCommand = new RoutedCommand("OpenSourceComboBoxCommand", typeof(OverlayAnalysisWindow));
        private static readonly RoutedCommand OpenOverlayComboBoxCommand = new RoutedCommand("OpenOverlayComboBoxCommand", typeof(OverlayAnalysisWindow));
        /// <summary>
        /// Letter keys taken from the underscore markers in the sourceLabel and overlayLabel
        /// captions by createComboBoxAcceleratorKeys. A new Key is Key.None, so until a letter is
        /// found AcceleratorKeyDown never matches a real letter press.
        /// </summary>
        private Key sourceKey = new Key();
        private Key overlayKey = new Key();

        /// <summary>
        /// Which wizard page is showing; it picks the help topic, gates the combo accelerators and
        /// commands, and decides how ShowFirstWizard treats the Next button.
        /// </summary>
        private enum WizardPage
        {
            first,
            sencond
        } 

        private WizardPage m_wizardPage;

        MgFeatureService fs;

        /// <summary>
        /// Re-entry guard for OverlaySourceDataComboChanged: while it is true, a SelectionChanged
        /// raised by the handler's own text and tree updates returns at once.
        /// </summary>
        private bool Handled;
        /// <summary>
        /// Raw source combo text saved when a source was last accepted, used to tell a repeat pick
        /// of the same source from a new one. It starts empty, so the first real choice counts as
        /// new.
        /// </summary>
        private string m_sourceComboText;
        /// <summary>
        /// Set by OverlayTypeSelectionChanged from the chosen display string and stored into the
        /// Overlay on Finish.
        /// </summary>
        private OverlayType m_overlayType;
        private string m_outputFile;
        /// <summary>
        /// Chosen source and overlay data names and their geometry type strings; FilterOverlayType
        /// and the save dialog filter compare these strings with "(Points)", "(Lines)" and
        /// "(Multi-Geometry)".
        /// </summary>
        private QualifiedDataName m_sourceQualifiedDataName;
        private string m_sourceGeomType;
        private QualifiedDataName m_overlayQualifiedDataName;
        private string m_overlayGeomType;
        /// <summary>
        /// The activity object being edited; it supplies the start values in OnLoad and receives
        /// every setting in FinishButton_Click. Its runtime type also picks the assembly GetImage
        /// reads images from.
        /// </summary>
        private Overlay m_overlay;
        /// <summary>
        /// Units of the source's feature source, found by SetCurrentUnitAndTolerance;
        /// SuggetButton_Click converts suggested tolerances from these units into the ones selected
        /// in the UI.
        /// </summary>
        private LengthUnitType m_sourceLengthUnit;
        private AreaUnitType m_sourceAreaUnit;
        /// <summary>
        /// Last accepted tolerance numbers, kept in step with FloorTextBox, CeilingTextBox and
        /// LengthTolerence. FinishButton_Click stores them, and a box falls back to them when left
        /// empty or given a value out of range.
        /// </summary>
        private double m_floor;
        private double m_ceiling;
        private double m_length;
        /// <summary>
        /// Set once an existing output file has been accepted for overwrite, by the save dialog or
        /// the lost-focus prompt, so FinishButton_Click does not ask again.
        /// </summary>
        private bool m_fileExistValidated;

        // Localized string for each enum value of OverlayType, key is the enum value, value is the display string
        private Dictionary<Enum, string> m_overlayTypeDict;
        /// <summary>
        /// Localized display strings for the length and area unit enums. OnLoad fills the unit
        /// combo boxes in the dictionaries' enumeration order, and the code then treats a combo
        /// index as the enum value when reading and writing units.
        /// </summary>
        private Dictionary<Enum, string> m_lengthUnitTypeDict;
        private Dictionary<Enum, string> m_areaUnitTypeDict;
        #endregion

        /// <summary>
        /// Constractor
        /// </summary>
        /// <param name="overlay"> needs to be alter </param>
        public OverlayAnalysisWindow(Overlay overlay)
        {
            // InitializeComponent must run first, since every later statement uses controls
            // created from the XAML.
            InitializeComponent();
            // set the icon of the dialog to map default icon
            this.Icon = ToolUtils.Icons.MapWpfIcon;
            m_overlay = overlay;
            fs = AcMapServiceFactory.GetService(MgServiceType.FeatureService) as MgFeatureService;
            Handled = false;
            m_sourceComboText = "";
            // The layer combo boxes take a Windows Forms border style, and the code drives them
            // through Enabled, Text and Expanded rather than WPF properties.
            this.SourceLayerComboBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.OverlayLayerComboBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            m_fileExistValidated = false;
        }

        #region IInputEditor Members

        /// <summary>
        /// For Workflow dialog framework, this method is to return the control in the IEditor, so the
        /// framework can put it in the appropriate location.
        /// </summary>
        /// <returns>The control object in the IEditor.</returns>
        public FrameworkElement GetInputControl()
        {
            // The window itself is the control the framework places.
            return this;
        }

        /// <summary>
        /// For Workflow dialog framework, this method is to get the properties are excluded from showing.
        /// </summary>
        /// <returns>String collection that stands for properties excluded from showing in the framework.</returns>
        public StringCollection ExcludeProperties
        {
            // A fresh empty collection on each read, so the framework hides no properties.
            get { return new StringCollection(); }
        }

        /// <summary>
        /// For Workflow dialog framework, this method is to set the framework.
        /// </summary>
        /// <param name="inputEditor">The framework that holds this IInputEditor.</param>
        public void SetHost(MapInputEditor inputEditor)
        {
        }

        #endregion

        #region public method
         /// <summary>
        /// Load window.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnLoad(object sender, RoutedEventArgs e)
        {
            // initial the overlay type
            this.m_overlayTypeDict = EnumTypeConverter.GetValues(typeof(OverlayType), CultureInfo.CurrentUICulture);
            // One item per dictionary entry, in the dictionary's order.
            // OverlayTypeSelectionChanged maps an item back to its enum by comparing these display
            // strings, while the restore path sets SelectedIndex from the enum's integer value.
            foreach (Enum key in this.m_overlayTypeDict.Keys)
            {
                ComboBoxItem item = new ComboBoxItem();               
                item.Content = this.m_overlayTypeDict[key];
                this.OverlayTypeComboBox.Items.Add(item);
            }

            // initial for setting settings
            // squared area units for tolerance
            this.m_areaUnitTypeDict = EnumTypeConverter.GetValues(typeof(AreaUnitType), CultureInfo.CurrentUICulture);
            // Area units fill the sliver unit box; FinishButton_Click casts its index back to
            // AreaUnitType.
            foreach (Enum key in this.m_areaUnitTypeDict.Keys)
            {
                ComboBoxItem item = new ComboBoxItem();
                item.Content = this.m_areaUnitTypeDict[key];
                this.STUnitsComboBox.Items.Add(item);
            }
            
            // linear units for tolerance
            this.m_lengthUnitTypeDict = EnumTypeConverter.GetValues(typeof(LengthUnitType), CultureInfo.CurrentUICulture);
            // Length units fill the tolerance unit box, read back as LengthUnitType.
            foreach (Enum key in this.m_lengthUnitTypeDict.Keys)
            {
                ComboBoxItem item = new ComboBoxItem();
                item.Content = this.m_lengthUnitTypeDict[key];
                this.OTUnitsComboBox.Items.Add(item);
            }
      
            // A non-null source data name marks an Overlay that was set up before; the window then
            // rebuilds every control from it instead of showing the empty prompts.
            if (null != m_overlay.SourceQualifiedDataName)
            {
                // if set, shows the existing source and overlay layers
                m_sourceQualifiedDataName = m_overlay.SourceQualifiedDataName;
                // The overlay data name is taken to be the same kind as the source and is cast
                // accordingly in each branch below.
                m_overlayQualifiedDataName = m_overlay.OverlayQualifiedDataName;

                // process these two qualified data names
                switch (m_overlay.SourceQualifiedDataName.DataNameType)
                {
                    case QualifiedDataName.Type.FeatureClass:
                        FeatureClassDataName sdn = (FeatureClassDataName)m_overlay.SourceQualifiedDataName;
                        // initial for setting sources
                        // initial source layer combobox text
                        this.SourceLayerComboBox.Text = string.Format(LocalizedStrings.GetString("OverlayFeatureClassPattern"),
                                                        sdn.Schema, 
                                                        m_overlay.SourceFeatureClass, 
                                                        LocalizedStrings.GetString(sdn.GeomType));
                        // The source geometry type builds the filter for the overlay tree, so only
                        // compatible overlays are offered. Feature-class mode passes 1 as the last
                        // tree argument and layer mode passes 2, the same values
                        // OverlaySourceDataComboChanged uses.
                        this.m_sourceGeomType = sdn.GeomType;
                        // get geometry type filter
                        StringCollection geomFilterStringCollection = OverlayUtils.GenerateGeomFilter(this.m_sourceGeomType);
                        // initial overlay layer combobox tree, add a placeholder
                        this.OverlayLayerComboBox.InitializeTreeWithGeomType(geomFilterStringCollection, 1);
                
                        // initial overlay layer combobox text
                        sdn = (FeatureClassDataName)m_overlay.OverlayQualifiedDataName;
                        this.OverlayLayerComboBox.Text = string.Format(LocalizedStrings.GetString("OverlayFeatureClassPattern"),
                                                        sdn.Schema, 
                                                        m_overlay.OverlayFeatureClass,
                                                        LocalizedStrings.GetString(sdn.GeomType));
                        // Both geometry types must be set before FilterOverlayType runs further
                        // down, since it reads them to decide which overlay types stay enabled.
                        this.m_overlayGeomType = sdn.GeomType;
                        // initial setting label
                        this.SourceLayerLabel.Text = LocalizedStrings.GetString("Source")
                                                     + LocalizedStrings.GetString("WorkflowTitleDelimiter")
                                                     + " " + m_overlay.SourceFeatureClass;
                        this.OverlayLayerLabel.Text = LocalizedStrings.GetString("Overlay")
                                                     + LocalizedStrings.GetString("WorkflowTitleDelimiter")
                                                     + " " + m_overlay.OverlayFeatureClass;
                        break;
                    case QualifiedDataName.Type.Layer:
                        // check source layer type and initial it
                        LayerDataName dn = (LayerDataName)m_overlay.SourceQualifiedDataName;
                        // initial source layer combobox text
                        this.SourceLayerComboBox.Text = string.Format(LocalizedStrings.GetString("OverlayLayerPattern"),
                                                        m_overlay.SourceLayer,
                                                        LocalizedStrings.GetString(dn.GeomType));
                        this.m_sourceGeomType = dn.GeomType;
                        // get geometry type filter
                        geomFilterStringCollection = OverlayUtils.GenerateGeomFilter(this.m_sourceGeomType);
                        // initial overlay layer combobox tree, add a placeholder
                        this.OverlayLayerComboBox.InitializeTreeWithGeomType(geomFilterStringCollection, 2);

                        // initial overlayer layer combobox text
                        dn = (LayerDataName)m_overlay.OverlayQualifiedDataName;
                        this.OverlayLayerComboBox.Text = string.Format(LocalizedStrings.GetString("OverlayLayerPattern"),
                                                        m_overlay.OverlayLayer,
                                                        LocalizedStrings.GetString(dn.GeomType));
                        this.m_overlayGeomType = dn.GeomType;
                        // initial setting label
                        this.SourceLayerLabel.Text = LocalizedStrings.GetString("Source")
                                                     + LocalizedStrings.GetString("WorkflowTitleDelimiter")
                                                     + " " + m_overlay.SourceLayer;
                        this.OverlayLayerLabel.Text = LocalizedStrings.GetString("Overlay")
                                                     + LocalizedStrings.GetString("WorkflowTitleDelimiter")
                                                     + " " + m_overlay.OverlayLayer;
                        // Only the layer branch reads units from the feature source here. In
                        // either mode, the stored tolerance and unit values applied below
                        // overwrite whatever this call put in the boxes.
                        SetCurrentUnitAndTolerance(m_sourceQualifiedDataName.FeatureSource);
                        break;
                }

                // initial for setting overlay type
                // notice that initialize types must before initialize source layer , 
                // for initializing layer needs filter type for contents
                this.OverlayTypeComboBox.IsEnabled = true;
                // Assumes the combo item order matches the OverlayType integer values. Setting the
                // index raises OverlayTypeSelectionChanged, which sets m_overlayType, the
                // description images and the output layer name. FilterOverlayType then greys out
                // types that do not suit the stored geometry pair.
                this.OverlayTypeComboBox.SelectedIndex = (int)(m_overlay.OverlayType);
                FilterOverlayType();
                this.OverlayTypeLabel.Text = LocalizedStrings.GetString("OverlayType")
                                             + LocalizedStrings.GetString("WorkflowTitleDelimiter")
                                             + " " + this.OverlayTypeComboBox.Text;

                this.OutputAndSettingsLabel.IsEnabled = true;
                this.NextButton.IsEnabled = true;
                this.FinishButton.IsEnabled = true;

                // initial for setting output and settings
                this.OutputFileTextBox.Text = m_overlay.OutputFile;
                m_outputFile = m_overlay.OutputFile;
                // GetUniqueLayerName keeps the saved name unless the current map already has a
                // layer of that name, in which case a numeric suffix is added or advanced.
                this.OutputLayerTextBox.Text = GetUniqueLayerName(m_overlay.OutputLayerName);
                m_ceiling = m_overlay.CeilingTolerance;
                // The numbers go out through ToString and come back through Double.Parse, both
                // using the current culture, so the text round-trips.
                this.CeilingTextBox.Text = m_ceiling.ToString();
                m_floor = m_overlay.FloorTolerance;
                this.FloorTextBox.Text = m_floor.ToString();
                this.STUnitsComboBox.SelectedIndex = (int)m_overlay.SliverUnit;
                this.m_length = m_overlay.LengthTolerance;
                this.LengthTolerence.Text = m_length.ToString();
                this.OTUnitsComboBox.SelectedIndex = (int)m_overlay.OrdinateUnit;
                // When slivers were not being removed, the sliver inputs start disabled and the
                // check box checked, the same state DisableSliverCheckBoxChecked produces.
                if (!m_overlay.RemoveSliver)
                {
                    CeilingTextBox.IsEnabled = false;
                    FloorTextBox.IsEnabled = false;
                    STUnitsComboBox.IsEnabled = false;
                    DisableSliverCheckBox.IsChecked = true;
                    SuggestButton.IsEnabled = false;
                }
                // This combo also relies on item order matching the OutputPropertiesType values,
                // since FinishButton_Click casts the index back.
                this.OutputPropertiesComboBox.SelectedIndex = (int)m_overlay.OutputProperties;
                
            }
            else
            {
                // initial the state of main controls
                this.SourceLayerComboBox.Text = LocalizedStrings.GetString("SelectSource");
                // With no source yet, the overlay box stays disabled and Next/Finish stay off
                // until OverlaySourceDataComboChanged sees both choices made.
                this.OverlayLayerComboBox.Enabled = false;
                this.OverlayLayerComboBox.Text = LocalizedStrings.GetString("SelectOverlay");
                this.OverlayTypeComboBox.SelectedIndex = 0;
                this.OutputPropertiesComboBox.SelectedIndex = 0;
                this.NextButton.IsEnabled = false;
                this.FinishButton.IsEnabled = false;
                
            }
            // Initialize SourceLayerTree and OverlayTree and register events
            this.SourceLayerComboBox.InitializeTreeWithGeomType(new StringCollection(), 0);

            this.SourceLayerComboBox.AutoExpand = false;
            this.OverlayLayerComboBox.AutoExpand = false;

            this.SourceLayerComboBox.SetImageList();
            this.OverlayLayerComboBox.SetImageList();
            // The handlers are attached only after the initial texts and the empty-filter source
            // tree are set up, so the restore above never runs the selection logic.
            this.SourceLayerComboBox.SelectionChanged += new System.EventHandler(this.OverlaySourceDataComboChanged);
            this.OverlayLayerComboBox.SelectionChanged += new System.EventHandler(this.OverlaySourceDataComboChanged);

            this.m_wizardPage = WizardPage.first;   
            
            // register key down event for combobox accelerator key
            this.KeyDown += new KeyEventHandler(this.AcceleratorKeyDown);
               
            // OpenSourceComboBox and OpenOverlayComboBox Command bindings
            CommandBinding commandBinding = new CommandBinding(OpenSourceComboBoxCommand, ExecuteOpenSourceComboBox, CanExecuteOpenSourceComboBox);
            // The commands carry their own CanExecute checks, so the key bindings below are inert
            // whenever those checks fail.
            this.CommandBindings.Add(commandBinding);
            commandBinding = new CommandBinding(OpenOverlayComboBoxCommand, ExecuteOpenOverlayComboBox, CanExecuteOpenOverlayComboBox);
            this.CommandBindings.Add(commandBinding);
            // Alt+S and Alt+O are fixed gestures, independent of the letters
            // createComboBoxAcceleratorKeys finds in the captions.
            KeyGesture keyGesture = new KeyGesture(Key.S, ModifierKeys.Alt);
            KeyBinding keyBinding = new KeyBinding(OpenSourceComboBoxCommand, keyGesture);
            this.InputBindings.Add(keyBinding);
            keyGesture = new KeyGesture(Key.O, ModifierKeys.Alt);
            keyBinding = new KeyBinding(OpenOverlayComboBoxCommand, keyGesture);
            this.InputBindings.Add(keyBinding);
            // Must run after InitializeComponent because it reads the caption strings of the two
            // labels.
            createComboBoxAcceleratorKeys();
        }

        private void ExecuteOpenSourceComboBox(object sender, ExecutedRoutedEventArgs arg)
        {
            SourceLayerComboBox.Expanded = true;
        }

        private void CanExecuteOpenSourceComboBox(object sender, CanExecuteRoutedEventArgs arg)
        {
            // Both commands work only on the first page and only when the target combo box exists
            // and is enabled, so Alt+O does nothing before a source is chosen.
            arg.CanExecute = m_wizardPage == WizardPage.first
                && this.SourceLayerComboBox != null
                && this.SourceLayerComboBox.Enabled;
        }

        private void ExecuteOpenOverlayComboBox(object sender, ExecutedRoutedEventArgs arg)
        {
            OverlayLayerComboBox.Expanded = true;
        }

        private void CanExecuteOpenOverlayComboBox(object sender, CanExecuteRoutedEventArgs arg)
        {
            arg.CanExecute = m_wizardPage == WizardPage.first
                && this.OverlayLayerComboBox != null
                && this.OverlayLayerComboBox.Enabled;
        }

        private void AcceleratorKeyDown(object sender, KeyEventArgs e)
        {
            // Plain letter presses act only on the first page. The source key is ignored while the
            // overlay type combo has focus, and the overlay key needs the overlay combo enabled;
            // the source test runs first.
            if (m_wizardPage != WizardPage.first)
                return;
            if (sourceKey == e.Key && !OverlayTypeComboBox.IsFocused)
            {
                SourceLayerComboBox.Expanded = true;
            }
            else if (overlayKey == e.Key && OverlayLayerComboBox.Enabled)
            {
                OverlayLayerComboBox.Expanded = true;
            }
        }

        /// <summary>
        /// Reads the character after the first underscore in each caption and, if it is a letter,
        /// stores the matching key. It assumes both label contents are strings.
        /// </summary>
        private void createComboBoxAcceleratorKeys()
        {
            string strSourceLabel = this.sourceLabel.Content as string;
            string strOverlayLabel = this.overlayLabel.Content as string;

            // Process source combo box selection accelerator key.
            int nAmpersandPos = strSourceLabel.IndexOf("_");
            // The underscore must exist and not be the last character, so a following character
            // can be read; a caption "_Source" would give index 0 and read 'S'.
            if (nAmpersandPos >= 0 && nAmpersandPos < strSourceLabel.Length - 1)
            {
                // Look for the character following the underscore.  If it is a letter,
                // use it as the shortcut key for the combo box.
                char tcSourceChar = char.ToUpper(strSourceLabel[nAmpersandPos + 1]);

                // WPF letter keys run from A to Z in consecutive enum values, so adding the offset
                // from 'S' to Key.S yields the key. For 'O' that is Key.S minus 4, which is Key.O.
                if (tcSourceChar >= 'A' && tcSourceChar <= 'Z')
                {
                    // Convert the character to the matching key code.
                    this.sourceKey = (Key)((tcSourceChar - 'S') + (int)(Key.S));
                }
            }

            // Process overlay combo box selection accelerator key.
            nAmpersandPos = strOverlayLabel.IndexOf("_");
            // Same steps for the overlay caption; a caption without an underscore, or with a
            // non-letter after it, leaves overlayKey at Key.None.
            if (nAmpersandPos >= 0 && nAmpersandPos < strOverlayLabel.Length - 1)
            {
                char tcOverlayChar = char.ToUpper(strOverlayLabel[nAmpersandPos + 1]);

                if (tcOverlayChar >= 'A' && tcOverlayChar <= 'Z')
                {
                    // Convert the character to the matching key code.
                    this.overlayKey = (Key)((tcOverlayChar - 'S') + (int)(Key.S));
                }
            }
        }

        /// <summary>
        /// Returns layerName unchanged when the current map has no layer of that name. Otherwise a
        /// trailing "_&lt;integer&gt;" is stripped and "_1", "_2", ... are tried until one is free:
        /// with "Roads_2" taken, the base is "Roads" and "Roads_1" comes back if free. A
        /// non-integer suffix stays, so "My_Roads" becomes "My_Roads_1".
        /// </summary>
        private string GetUniqueLayerName(string layerName)
        {
            string outputName = layerName;
            MgLayerCollection layers = AcMapMap.GetCurrentMap().GetLayers();
            if (layers.Contains(outputName))
            {
                string basePart = layerName;
                int endPart;
                int i = layerName.LastIndexOf("_");
                if (-1 != i)
                {
                    bool isInt = int.TryParse(layerName.Substring(i + 1), out endPart);
                    if (isInt)
                    {
                        basePart = layerName.Substring(0,i);
                    }
                }
                int j = 0;
                while (layers.Contains(outputName))
                {
                    j++;
                    outputName = basePart + "_" + j;
                }
            }
            return outputName;
        }

        /// <summary>
        /// When user clicks Next
        /// Ajust the first wizard and the secnod wizard
        /// Default settings for output and settings grid
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void NextButton_Click(object sender, RoutedEventArgs e)
        {
            // if it's the first time this button clicked
            // initial the output file name text
            if (string.IsNullOrEmpty(OutputFileTextBox.Text))
            {
                // Only an empty box gets the generated default, so a path the user already typed
                // or picked survives moving between pages.
                UpdateOutputFile();
            }
            ShowSecondWizard();
		}

        /// <summary>
        /// Builds the default output path from the last used directory (or the user's Documents
        /// folder), the source table or layer display name, and the overlay type combo text. Source
        /// layer "Roads" with type text "Union" gives "&lt;folder&gt;Roads_Union.sdf". It needs
        /// m_sourceQualifiedDataName set and throws for any other data name kind.
        /// </summary>
        private void UpdateOutputFile()
        {
            string layerName = string.Empty;
            // set output file and file path
            switch (m_sourceQualifiedDataName.DataNameType)
            {
                case QualifiedDataName.Type.FeatureClass:
                    layerName = ((FeatureClassDataName)m_sourceQualifiedDataName).DataTable;
                    break;
                case QualifiedDataName.Type.Layer:
                    layerName = ((LayerDataName)m_sourceQualifiedDataName).DisplayName;
                    break;
                default:
                    throw new Exception(LocalizedStrings.GetString("UnsupportQulifiedDataNameType"));
            }

            // the last used directory

            string filePath = WorkflowCmdStorage.OverlayLastUsedDirectory;
            // The name is joined by plain concatenation, so the stored directory is expected to
            // end with a separator; the fallback adds one itself.
            if (string.IsNullOrEmpty(filePath))
            {
                filePath = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\\";
            }
            this.m_outputFile
                = filePath + layerName
                  + "_"
                  + this.OverlayTypeComboBox.Text
                  + ".sdf";
            OutputFileTextBox.Text = m_outputFile;
        }

        /// <summary>
        /// When user clicks Back
        /// Ajust the first wizard and the secnod wizard
        /// Claim the variables
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void BackButton_Click(object sender, RoutedEventArgs e)
        {
            ShowFirstWizard();
        }

        /// <summary>
        /// When user clicks Cancel.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void CancelButton_Click(object sender, RoutedEventArgs e)
        {
            // DialogResult false tells the caller nothing was accepted; m_overlay is written only
            // in FinishButton_Click.
            this.DialogResult = false;
            this.Close();
        }
        
        /// <summary>
        /// When user clicks Finish
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void FinishButton_Click(object sender, RoutedEventArgs e)
        {
            // Cleared at the very start, before any check, since the window runs its own output
            // file checks below.
            m_overlay.NeedToValidateOutputFile = false;
            // Finish can be pressed from the first page without visiting the second, so a missing
            // path is generated here as Next would.
            if (string.IsNullOrEmpty(m_outputFile))
            {
                UpdateOutputFile();
            }
            // get the file type to check whether it's in the range of "*.SDF; *.SHP"
            string folder = System.IO.Path.GetDirectoryName(m_outputFile);
            string fileName = System.IO.Path.GetFileName(m_outputFile);
            string fileType = Path.GetExtension(m_outputFile).ToLower();
            // The extension is lower-cased, so ".SDF" and ".Shp" pass. The five-character minimum
            // rejects a bare ".sdf" (four characters) while "a.sdf" passes. A failure shows a
            // warning and leaves the window open.
            if (fileName.Length < 5 || !(fileType.Equals(".sdf") || fileType.Equals(".shp")))
            {
                System.Windows.Forms.MessageBox.Show(fileName + "\n" + LocalizedStrings.GetString("InvalidFileNameContent"),
                        LocalizedStrings.GetString("InvalidFileNameTittle"),
                        System.Windows.Forms.MessageBoxButtons.OK,
                        System.Windows.Forms.MessageBoxIcon.Warning);
                return;
            }
            // A missing folder is created; if that throws, the user is warned and nothing is
            // saved.
            if (!Directory.Exists(folder))
            {
                try
                {
                    Directory.CreateDirectory(folder);
                }
                catch (Exception)
                {
                    
                    System.Windows.Forms.MessageBox.Show(folder + "\n" + LocalizedStrings.GetString("PathCreateFailedContent"),
                        LocalizedStrings.GetString("PathCreateFailedTittle"),
                        System.Windows.Forms.MessageBoxButtons.OK,
                        System.Windows.Forms.MessageBoxIcon.Warning);
                    return;
                }
            }
            // The overwrite prompt is skipped when the save dialog or the lost-focus prompt
            // already accepted the file; answering No keeps the window open with nothing written.
            if (!m_fileExistValidated && File.Exists(m_outputFile))
            {
                MessageBoxResult res
                    = MessageBox.Show(string.Format(LocalizedStrings.GetString("FileExistingWarning"), m_outputFile),
                                       LocalizedStrings.GetString("FileExistsCaption"),
                                        MessageBoxButton.YesNo, MessageBoxImage.Warning);
                if (res == MessageBoxResult.No)
                {
                    return;
                }
            }
            // Only a name accepted by OverlayUtils.ValidateOutputFileName leads to saving;
            // otherwise the handler returns with nothing written.
            if (OverlayUtils.ValidateOutputFileName(m_outputFile, true))
            {
                // check Qualified Name type; DataTable or Layer
                switch (m_sourceQualifiedDataName.DataNameType)
                {
                    // The overlay data name is cast to the same kind as the source, as everywhere
                    // else in the window.
                    case QualifiedDataName.Type.Layer:
                        {
                            // Layer mode
                            LayerDataName lyrSourceDN = (LayerDataName)m_sourceQualifiedDataName;
                            LayerDataName lyrOverlayDN = (LayerDataName)m_overlayQualifiedDataName;
                            // pass the Layer type qulifiedDataName
                            this.m_overlay.SourceFeatureSource = lyrSourceDN.FeatureSource;
                            this.m_overlay.SourceFeatureSource = OverlayUtils.GeneratePlatformFSUri(
                                                                            this.m_overlay.SourceFeatureSource);
                            // Both display names are checked before either is stored, so an
                            // exception here leaves the Overlay's layer fields untouched.
                            if (string.IsNullOrEmpty(lyrSourceDN.DisplayName))
                            {
                                // this will never happen
                                throw (new ApplicationException(LocalizedStrings.GetString("SourceLayerEmpty")));
                            }
                            if (string.IsNullOrEmpty(lyrOverlayDN.DisplayName))
                            {
                                // this will never happen
                                throw (new ApplicationException(LocalizedStrings.GetString("OverlayLayerEmpty")));
                            }
                            // In layer mode only the layer display names are kept, and the feature
                            // source and feature class fields are emptied, so the Overlay holds
                            // one kind of reference.
                            this.m_overlay.SourceLayer = lyrSourceDN.DisplayName;
                            this.m_overlay.OverlayLayer = lyrOverlayDN.DisplayName;
                            this.m_overlay.SourceFeatureSource = string.Empty;
                            this.m_overlay.OverlayFeatureSource = string.Empty;
                            this.m_overlay.SourceFeatureClass = string.Empty;
                            this.m_overlay.OverlayFeatureClass = string.Empty;
                        }
                        break;
                    // In feature-class mode both feature sources become platform URIs, and each
                    // class is stored as "Schema:Table", so schema "S" with table "Roads" gives
                    // "S:Roads"; the layer names are emptied.
                    case QualifiedDataName.Type.FeatureClass:
                        {
                            // FeatureClass mode
                            FeatureClassDataName fcSourceDN = (FeatureClassDataName)m_sourceQualifiedDataName;
                            FeatureClassDataName fcOverlayDN = (FeatureClassDataName)m_overlayQualifiedDataName;
                            // same as above
                            this.m_overlay.SourceFeatureSource = fcSourceDN.FeatureSource;
                            this.m_overlay.SourceFeatureSource = OverlayUtils.GeneratePlatformFSUri(
                                                                            this.m_overlay.SourceFeatureSource);
                            // The overlay side gets the same URI conversion as the source side
                            // above.
                            this.m_overlay.OverlayFeatureSource = fcOverlayDN.FeatureSource;
                            this.m_overlay.OverlayFeatureSource = OverlayUtils.GeneratePlatformFSUri(
                                                                            this.m_overlay.OverlayFeatureSource);
                            this.m_overlay.SourceFeatureClass 
                                = fcSourceDN.Schema + ":" + fcSourceDN.DataTable;
                            this.m_overlay.OverlayFeatureClass 
                                = fcOverlayDN.Schema + ":" + fcOverlayDN.DataTable;
                            this.m_overlay.SourceLayer = string.Empty;
                            this.m_overlay.OverlayLayer = string.Empty;
                        }
                        break;
                    default:
                        {
                            throw (new Exception(LocalizedStrings.GetString("UnsupportQulifiedDataNameType")));
                        }
                }

                // active them
                this.m_overlay.SourceQualifiedDataName = m_sourceQualifiedDataName;
                // The remaining settings come from the fields the handlers keep in step and from
                // combo indexes cast to their enums; ValidateActivity runs only after everything
                // is written.
                this.m_overlay.OverlayQualifiedDataName = m_overlayQualifiedDataName;
                this.m_overlay.OverlayType = m_overlayType;
                this.m_overlay.OutputFile = m_outputFile;
                this.m_overlay.OutputLayerName = OutputLayerTextBox.Text;
                this.m_overlay.SliverUnit = (AreaUnitType)(STUnitsComboBox.SelectedIndex);
                this.m_overlay.CeilingTolerance = m_ceiling;
                this.m_overlay.FloorTolerance = m_floor;
                // IsChecked.Value assumes a two-state check box whose value is never null.
                this.m_overlay.RemoveSliver = !DisableSliverCheckBox.IsChecked.Value;
                this.m_overlay.OrdinateUnit = (LengthUnitType)(OTUnitsComboBox.SelectedIndex);
                this.m_overlay.LengthTolerance = m_length;
                this.m_overlay.OutputProperties = (OutputPropertiesType)(this.OutputPropertiesComboBox.SelectedIndex);
                this.m_overlay.ValidateActivity();

                // save the last used directory to user profile
                string dir = System.IO.Path.GetDirectoryName(m_outputFile);
                // A trailing backslash is added unless the folder already ends with one or with
                // "//"; UpdateOutputFile and OutputDlgButton_Click append names straight to the
                // stored directory.
                if (!dir.EndsWith("\\") && !dir.EndsWith("//"))
                {
                    dir = dir + "\\";
                }
                WorkflowCmdStorage.OverlayLastUsedDirectory = dir;
                // DialogResult true tells the caller the Overlay now holds the new settings.
                this.DialogResult = true;
                this.Close();
            }
        }

        /// <summary>
        /// When user clicked Help.
        /// </summary>
        /// <param name="sender">Help button.</param>
        /// <param name="e">Argument.</param>
        private void HelpButton_Click(object sender, RoutedEventArgs e)
        {
            // Each page has its own help topic, chosen by the current WizardPage value.
            switch (m_wizardPage)
            {
                case WizardPage.first:
                    {
                        Application.InvokeHelp(null, "overlay_analysis_1_dialog_box");
                    }
                    break;
                case WizardPage.sencond:
                    {
                        Application.InvokeHelp(null, "overlay_analysis_2_dialog_box");
                    }
                    break;
            }
        }

        /// <summary>
        /// When user clicked Learn more.
        /// </summary>
        /// <param name="sender">Help button.</param>
        /// <param name="e">Argument.</param>
        private void LearnMore_Click(object sender, RoutedEventArgs e)
        {
            string filePath = AcMapUtil.GetContextHelpFile();
            // The file name after the last backslash in the context help path is replaced with a
            // fixed help file in the same folder, which is then opened at the overlay analysis
            // topic.
            int i = filePath.LastIndexOf('\\');
            filePath = filePath.Remove(i);
            filePath += "\\quadator_NFW.chm";
            Application.InvokeHelp(filePath, "quadator_nfw.chm::/go.html#mID=OVERLAYANALYSIS");
        }

        /// <summary>
        /// When user clicked the first wizard string
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void SourcesAndOverlayTypeLabel_MouseDown(object sender, MouseButtonEventArgs e)
        {
            ShowFirstWizard();
        }
        
        /// <summary>
        /// When user clicked the second wizard string
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OutputAndSettingsLabel_MouseDown(object sender, MouseButtonEventArgs e)
        {
            // Unlike NextButton_Click, this route does not fill in a default output path; the code
            // enables OutputAndSettingsLabel only once an overlay is chosen or restored.
            ShowSecondWizard();
        }

        /// <summary>
        /// Shows the source, overlay and type summary labels and marks, swaps the grids, turns Next
        /// off and Back on, and records the page.
        /// </summary>
        private void ShowSecondWizard()
        {
            // set the visibility of the step panels
            this.SourcesAndOverlayTypeLabel.FontWeight = FontWeights.Normal;
            this.SourcesAndOverlayTypeMark.Visibility = Visibility.Collapsed;
            this.OutputAndSettingsLabel.FontWeight = FontWeights.Bold;
            this.OutputAndSettingsMark.Visibility = Visibility.Visible;
            this.SourceLayerLabel.Visibility = Visibility.Visible;
            this.OverlayLayerLabel.Visibility = Visibility.Visible;
            this.OverlayTypeLabel.Visibility = Visibility.Visible;
            this.SourceLayerMark.Visibility = Visibility.Visible;
            this.OverlayLayerMark.Visibility = Visibility.Visible;
            this.OverlayTypeMark.Visibility = Visibility.Visible;
            // set the visibility of the wizard
            this.SetSourcesAndOverlayTypeGrid.Visibility = Visibility.Collapsed;
            this.SetOutputAndSettingsGrid.Visibility = Visibility.Visible;
            this.NextButton.IsEnabled = false;
            this.BackButton.IsEnabled = true;
            m_wizardPage = WizardPage.sencond;
        }

        private void ShowFirstWizard()
        {
            // set the visibility of the step panels
            this.OutputAndSettingsLabel.FontWeight = FontWeights.Normal;
            this.OutputAndSettingsMark.Visibility = Visibility.Collapsed;
            this.SourcesAndOverlayTypeLabel.FontWeight = FontWeights.Bold;
            this.SourcesAndOverlayTypeMark.Visibility = Visibility.Visible;
            this.SourceLayerLabel.Visibility = Visibility.Collapsed;
            this.OverlayLayerLabel.Visibility = Visibility.Collapsed;
            this.OverlayTypeLabel.Visibility = Visibility.Collapsed;
            this.SourceLayerMark.Visibility = Visibility.Collapsed;
            this.OverlayLayerMark.Visibility = Visibility.Collapsed;
            this.OverlayTypeMark.Visibility = Visibility.Collapsed;
            // set the visibility of the wizard
            this.SetOutputAndSettingsGrid.Visibility = Visibility.Collapsed;
            this.SetSourcesAndOverlayTypeGrid.Visibility = Visibility.Visible;
            // Next is re-enabled only when coming back from the second page, where it was turned
            // off; on the first page its state belongs to the selection handlers, which enable it
            // once an overlay is picked.
            if (m_wizardPage != WizardPage.first)
            {
                this.NextButton.IsEnabled = true;
            }
            this.BackButton.IsEnabled = false;
            m_wizardPage = WizardPage.first;
        }

        /// <summary>
        /// Respond to the source and overlay layer combobox change event
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OverlaySourceDataComboChanged(object sender, EventArgs e)
        {
            if (Handled)
            {
                return;
            }
            // Source change path. Handled is raised first so the text and tree updates below
            // cannot re-enter this handler; it is reset before the early return and again at the
            // end.
            if (sender == this.SourceLayerComboBox)
            {
                // if source layer combobox text changed
                Handled = true;
                // Combo text equal to the raw text saved at the last accepted source means the
                // same source was picked again. Only the display text is reformatted; the overlay
                // choice, units and wizard state are left alone.
                if (m_sourceComboText.Equals(this.SourceLayerComboBox.Text))
                {
                    switch (this.SourceLayerComboBox.SelectedDataName.DataNameType)
                    {
                        case QualifiedDataName.Type.FeatureClass:
                            FeatureClassDataName fcDN = (FeatureClassDataName)m_sourceQualifiedDataName;
                            // update the output Layer Name and label // "Source: %s:%s [%s]" >> "Source: %s:%s"
                            this.SourceLayerComboBox.Text = string.Format(LocalizedStrings.GetString("OverlayFeatureClassPattern"),
                                                            fcDN.Schema,
                                                            fcDN.DataTable,
                                                            LocalizedStrings.GetString(fcDN.GeomType));
                            break;
                        case QualifiedDataName.Type.Layer:
                            // update the output Layer Name and label // "Source: %s[%s]" >> "Source: %s"
                            LayerDataName lyrDN = (LayerDataName)m_sourceQualifiedDataName;
                            this.SourceLayerComboBox.Text = string.Format(LocalizedStrings.GetString("OverlayLayerPattern"),
                                                            lyrDN.DisplayName,
                                                            LocalizedStrings.GetString(lyrDN.GeomType));
                            break;
                        default:
                            break;
                    }
                    Handled = false;
                    return;
                }
                // A new source: record it and its raw text, then load its length unit, area unit
                // and default length tolerance before the geometry type is stored for filtering.
                m_sourceQualifiedDataName = this.SourceLayerComboBox.SelectedDataName;
                m_sourceComboText = this.SourceLayerComboBox.Text;
                // get the units from the source
                SetCurrentUnitAndTolerance(m_sourceQualifiedDataName.FeatureSource);

                switch (m_sourceQualifiedDataName.DataNameType)
                {
                    case QualifiedDataName.Type.FeatureClass:
                        // update the right label
                        FeatureClassDataName fcDN = (FeatureClassDataName)m_sourceQualifiedDataName;
                        m_sourceGeomType = fcDN.GeomType;
                        // update the output Layer Name and label // "Source: %s:%s [%s]" >> "Source: %s:%s"
                        this.SourceLayerComboBox.Text = string.Format(LocalizedStrings.GetString("OverlayFeatureClassPattern"),
                                                        fcDN.Schema, fcDN.DataTable,
                                                        LocalizedStrings.GetString(fcDN.GeomType));
                        this.SourceLayerLabel.Text = LocalizedStrings.GetString("Source")
                                                        + ": "
                                                        + fcDN.Schema + ":" + fcDN.DataTable;
                        break;
                    case QualifiedDataName.Type.Layer:
                        // update the right label
                        LayerDataName lyrDN = (LayerDataName)m_sourceQualifiedDataName;
                        m_sourceGeomType = lyrDN.GeomType;
                        // update the output Layer Name and label // "Source: %s[%s]" >> "Source: %s"
                        this.SourceLayerComboBox.Text = string.Format(LocalizedStrings.GetString("OverlayLayerPattern"),
                                                        lyrDN.DisplayName,
                                                        LocalizedStrings.GetString(lyrDN.GeomType));
                        this.SourceLayerLabel.Text = LocalizedStrings.GetString("Source")
                                                        + ": " + lyrDN.DisplayName;
                        break;
                    default:
                        throw (new Exception(LocalizedStrings.GetString("UnsupportedSourceQulifiedDataName")));
                }

                // if selected multigeometry layer
                if (m_sourceGeomType.Equals("(Multi-Geometry)"))
                {
                    // A multi-geometry source only triggers a warning and can still be used;
                    // OutputDlgButton_Click later limits the save filter to SDF for it.
                    this.ShowMultiGeomDlg();
                }

                // enable the overlay layer list
                this.OverlayLayerComboBox.Enabled = true;
                // Resetting the prompt text discards any earlier overlay choice; Next and Finish
                // stay off until a new overlay is picked.
                this.OverlayLayerComboBox.Text = LocalizedStrings.GetString("SelectOverlay");
                this.NextButton.IsEnabled = false;
                this.FinishButton.IsEnabled = false;

                // refresh the overlay combo box
                StringCollection geomFilterStringcolletion
                               = OverlayUtils.GenerateGeomFilter(m_sourceGeomType);
                // distinguish whether we need to show a placeholder for this mode
                if (m_sourceQualifiedDataName.DataNameType == QualifiedDataName.Type.Layer)
                {
                    // Tree mode values match OnLoad: 2 for layers and 1 for feature classes, with
                    // the filter built from the new source geometry.
                    this.OverlayLayerComboBox.InitializeTreeWithGeomType(geomFilterStringcolletion, 2);
                }
                else if (m_sourceQualifiedDataName.DataNameType == QualifiedDataName.Type.FeatureClass)
                {
                    this.OverlayLayerComboBox.InitializeTreeWithGeomType(geomFilterStringcolletion, 1);
                }
                else
                {
                    throw (new Exception(LocalizedStrings.GetString("UnsupportedSourceQulifiedDataName")));
                }
            }
            else if (sender == this.OverlayLayerComboBox)
            {
                // if overlay layer combobox changed update the label
                if (!this.OverlayLayerComboBox.Text.Equals(LocalizedStrings.GetString("SelectOverlay")))
                {
                    // Text other than the prompt means a real overlay was picked; the prompt
                    // itself leads to the else branch, which disables the type box and the second
                    // step.
                    m_overlayQualifiedDataName = this.OverlayLayerComboBox.SelectedDataName;
                    switch (m_overlayQualifiedDataName.DataNameType)
                    {
                        case QualifiedDataName.Type.FeatureClass:
                            // update the right label
                            FeatureClassDataName fcDN = (FeatureClassDataName)m_overlayQualifiedDataName;
                            m_overlayGeomType = fcDN.GeomType;
                            // update the output Layer Name and label // "Source: %s:%s [%s]" >> "Source: %s:%s"
                            this.OverlayLayerComboBox.Text = string.Format(LocalizedStrings.GetString("OverlayFeatureClassPattern"),
                                                            fcDN.Schema, 
                                                            fcDN.DataTable, 
                                                            LocalizedStrings.GetString(fcDN.GeomType));
                            this.OverlayLayerLabel.Text = LocalizedStrings.GetString("Overlay")
                                                            + ": "
                                                            + fcDN.Schema + ":" + fcDN.DataTable;
                            break;
                        case QualifiedDataName.Type.Layer:
                            // update the right label
                            LayerDataName lyrDN = (LayerDataName)m_overlayQualifiedDataName;
                            m_overlayGeomType = lyrDN.GeomType;
                            // update the output Layer Name and label // "Source: %s[%s]" >> "Source: %s"
                            this.OverlayLayerComboBox.Text = string.Format(LocalizedStrings.GetString("OverlayLayerPattern"),
                                                            lyrDN.DisplayName,
                                                            LocalizedStrings.GetString(lyrDN.GeomType));
                            this.OverlayLayerLabel.Text = LocalizedStrings.GetString("Overlay")
                                                            + ": " + lyrDN.DisplayName;
                            break;
                        default:
                            throw (new Exception(LocalizedStrings.GetString("UnsupportedOverlayQulifiedDataName")));
                    }

                    // active OverlayTypeCombobox first time -- default select index 0
                    this.OverlayTypeComboBox.IsEnabled = true;
                    // if selected the same the combo box doesnt raise a events, so we cannot rely on normal
                    // event processing of the combobox to set our member varible m_overlayType.
                    this.OverlayTypeComboBox.SelectedIndex = 1;
                    // now we can set it back to 0, hence changing the combo box selection index, and raising the correct event!
                    this.OverlayTypeComboBox.SelectedIndex = 0;          
                    // Index 0 is taken to be Intersect here, and the field is set to match that
                    // selection.
                    m_overlayType = OverlayType.Intersect;

                    // The type filter needs both geometry types, so it runs only after the
                    // overlay's type is stored above.
                    FilterOverlayType();
                    this.OverlayTypeLabel.Text = LocalizedStrings.GetString("OverlayType1")
                                                    + ": " + this.OverlayTypeComboBox.Text;

                    this.OutputAndSettingsLabel.IsEnabled = true;
                    this.NextButton.IsEnabled = true;
                    this.FinishButton.IsEnabled = true;

                    // Each new overlay choice regenerates the default output path, replacing one
                    // typed earlier.
                    UpdateOutputFile();
                }
                else
                {
                    // Back at the prompt: the type box and second step are disabled, the type
                    // index is reset, and Next/Finish are turned off.
                    this.OutputAndSettingsLabel.IsEnabled = false;
                    this.OverlayTypeComboBox.IsEnabled = false;
                    this.OverlayTypeComboBox.SelectedIndex = 0;
                    this.NextButton.IsEnabled = false;
                    this.FinishButton.IsEnabled = false;
                }
            }
            Handled = false;
        }

        /// <summary>
        /// Overlay type combo box text change event.
        /// Refresh the OuputLayerName Edit
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OverlayTypeSelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Reads the first added item's text; every later step works from that localized
            // string, not from the index.
            ComboBoxItem item = (ComboBoxItem)e.AddedItems[0];
            string strOverlayType = (string)item.Content;

            // update the overlay type in the enum summary label
            OverlayTypeLabel.Text = LocalizedStrings.GetString("OverlayType")
                                    + LocalizedStrings.GetString("WorkflowTitleDelimiter") 
                                    + " " + strOverlayType;
            
            // update the label after the combobox
            OverlayTypeDescLabel.Content = strOverlayType;

            // update the layer name
            GenerateOutputLayerName(strOverlayType);

            // update the combobox description
            Image image = new Image();
            // Earlier images and labels are cleared first, because the types fill between one and
            // four slots and a shorter set would otherwise leave old pictures behind.
            ClearOverlayTypeGraphs();
            // display Intersect description
            if (strOverlayType == m_overlayTypeDict[OverlayType.Intersect])
            {
                // The display string is matched against the dictionary values to recover the enum.
                // If none matches, m_overlayType keeps its old value and the description slots
                // stay empty.
                m_overlayType = OverlayType.Intersect;
                OverlayTypeLabel1.Content = LocalizedStrings.GetString("LineWithLine");
                image = GetImage("Autodesk.Gis.Map.Workflow.Activities.Resources.intersect_line-line_equation.png");
                OverlayTypeCanvas1.Children.Add(image);
                OverlayTypeLabel2.Content = LocalizedStrings.GetString("LineWithPolygon");
                image = GetImage("Autodesk.Gis.Map.Workflow.Activities.Resources.intersect_line-polygon_equation.png");
                OverlayTypeCanvas2.Children.Add(image);
                OverlayTypeLabel3.Content = LocalizedStrings.GetString("PointWithPolygon");
                image = GetImage("Autodesk.Gis.Map.Workflow.Activities.Resources.intersect_point-polygon_equation.png");
                OverlayTypeCanvas3.Children.Add(image);
                OverlayTypeLabel4.Content = LocalizedStrings.GetString("PolygonWithPolygon");
                image = GetImage("Autodesk.Gis.Map.Workflow.Activities.Resources.intersect_polygon-polygon_equation.png");
                OverlayTypeCanvas4.Children.Add(image);
                this.OverlayTypeDescTextBlock.Text = LocalizedStrings.GetString("IntersectDesc");
            }
            // display Union description
            else if (strOverlayType == m_overlayTypeDict[OverlayType.Union])
            {
                m_overlayType = OverlayType.Union;
                OverlayTypeLabel1.Content = LocalizedStrings.GetString("PolygonWithPolygon");
                image = GetImage("Autodesk.Gis.Map.Workflow.Activities.Resources.union_polygon-polygon_equation.png");
                OverlayTypeCanvas1.Children.Add(image);
                this.OverlayTypeDescTextBlock.Text = LocalizedStrings.GetString("UnionDesc");
            }
            // display Erase description
            else if (strOverlayType == m_overlayTypeDict[OverlayType.Erase])
            {
                m_overlayType = OverlayType.Erase;
                OverlayTypeLabel1.Content = LocalizedStrings.GetString("LineWithPolygon");
                image = GetImage("Autodesk.Gis.Map.Workflow.Activities.Resources.erase_line-ploygon_equation.png");
                OverlayTypeCanvas1.Children.Add(image);
                OverlayTypeLabel2.Content = LocalizedStrings.GetString("PointWithPolygon");
                image = GetImage("Autodesk.Gis.Map.Workflow.Activities.Resources.erase_point-polygon_equation.png");
                OverlayTypeCanvas2.Children.Add(image);
                OverlayTypeLabel3.Content = LocalizedStrings.GetString("PolygonWithPolygon");
                image = GetImage("Autodesk.Gis.Map.Workflow.Activities.Resources.erase_polygon-polygon_equation.png");
                OverlayTypeCanvas3.Children.Add(image);
                this.OverlayTypeDescTextBlock.Text = LocalizedStrings.GetString("EraseDesc");
            }
            // display identity description
            else if (strOverlayType == m_overlayTypeDict[OverlayType.Identity])
            {
                m_overlayType = OverlayType.Identity;
                OverlayTypeLabel1.Content = LocalizedStrings.GetString("LineWithPolygon");
                image = GetImage("Autodesk.Gis.Map.Workflow.Activities.Resources.identify_line-polygon_equation_thickLine.png");
                OverlayTypeCanvas1.Children.Add(image);
                OverlayTypeLabel2.Content = LocalizedStrings.GetString("PointWithPolygon");
                image = GetImage("Autodesk.Gis.Map.Workflow.Activities.Resources.identify_point-polygon_equation.png");
                OverlayTypeCanvas2.Children.Add(image);
                OverlayTypeLabel3.Content = LocalizedStrings.GetString("PolygonWithPolygon");
                image = GetImage("Autodesk.Gis.Map.Workflow.Activities.Resources.identify_polygon-polygon_equation.png");
                OverlayTypeCanvas3.Children.Add(image);
                this.OverlayTypeDescTextBlock.Text = LocalizedStrings.GetString("IdentityDesc");
            }
            // display Clip description
            else if (strOverlayType == m_overlayTypeDict[OverlayType.Clip])
            {
                m_overlayType = OverlayType.Clip;
                OverlayTypeLabel1.Content = LocalizedStrings.GetString("LineWithPolygon");
                image = GetImage("Autodesk.Gis.Map.Workflow.Activities.Resources.clip_line-polygon_equation.png");
                OverlayTypeCanvas1.Children.Add(image);
                OverlayTypeLabel2.Content = LocalizedStrings.GetString("PointWithPolygon");
                image = GetImage("Autodesk.Gis.Map.Workflow.Activities.Resources.clip_point-polygon_equation.png");
                OverlayTypeCanvas2.Children.Add(image);
                OverlayTypeLabel3.Content = LocalizedStrings.GetString("PolygonWithPolygon");
                image = GetImage("Autodesk.Gis.Map.Workflow.Activities.Resources.clip_polygon-polygon_equation.png");
                OverlayTypeCanvas3.Children.Add(image);
                this.OverlayTypeDescTextBlock.Text = LocalizedStrings.GetString("ClipDesc");
            }
            // display Paste description
            else if (strOverlayType == m_overlayTypeDict[OverlayType.Paste])
            {
                m_overlayType = OverlayType.Paste;
                OverlayTypeLabel1.Content = LocalizedStrings.GetString("PolygonWithPolygon");
                image = GetImage("Autodesk.Gis.Map.Workflow.Activities.Resources.paste_polygon-polygon_equation.png");
                OverlayTypeCanvas1.Children.Add(image);
                this.OverlayTypeDescTextBlock.Text = LocalizedStrings.GetString("PasteDesc");
            }
            // display SymmetricDifference description
            else if (strOverlayType == m_overlayTypeDict[OverlayType.SymmetricDifference])
            {
                m_overlayType = OverlayType.SymmetricDifference;
                OverlayTypeLabel1.Content = LocalizedStrings.GetString("PolygonWithPolygon");
                image = GetImage("Autodesk.Gis.Map.Workflow.Activities.Resources.symmetricDifference_polygon-polygon_equation.png");
                OverlayTypeCanvas1.Children.Add(image);
                this.OverlayTypeDescTextBlock.Text = LocalizedStrings.GetString("SymmDifDesc");
            }

            // update the output file string
            // first delete the old string and then add new
            string outputFileName = System.IO.Path.GetFileNameWithoutExtension(m_outputFile);
            // Example: "Roads_Intersect.sdf" with the new type "Union" becomes "Roads_Union.sdf"
            // in the same folder; a file name without any type name at its end is left as it is.
            if (!string.IsNullOrEmpty(outputFileName))
            {
                foreach (KeyValuePair<Enum, string> keyVal in this.m_overlayTypeDict)
                {
                    if (outputFileName.EndsWith(keyVal.Value) && strOverlayType != keyVal.Value)
                    {
                        // Only the trailing old type name is swapped. Any other occurrence in the
                        // file name is kept.
                        string theFileName = outputFileName.Substring(0, outputFileName.Length - keyVal.Value.Length) + strOverlayType;
                        string folder = System.IO.Path.GetDirectoryName(m_outputFile);
                        // The folder gets a trailing backslash before the new name is joined to
                        // it.
                        if (!folder.EndsWith("\\") && !folder.EndsWith("//"))
                        {
                            folder = folder + "\\";
                        }
                        m_outputFile = folder + theFileName + Path.GetExtension(m_outputFile);
                        OutputFileTextBox.Text = m_outputFile;
                        // The loop stops at the first type name that matches the ending.
                        break;
                    }
                }            
            }
        }

        /// <summary>
        /// Sets IsEnabled on every overlay type item at once; FilterOverlayType calls it to undo an
        /// earlier filter before disabling particular items.
        /// </summary>
        private void RefreshComboBox(bool enabled)
        {
            foreach (ComboBoxItem combobox in this.OverlayTypeComboBox.Items)
            {
                combobox.IsEnabled = enabled;
            }
        }
        
        /// <summary>
        /// Respond to the Output File Dialog browse button.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OutputDlgButton_Click(object sender, RoutedEventArgs e)
        {
            System.Windows.Forms.SaveFileDialog saveFileDlg = new System.Windows.Forms.SaveFileDialog();
            saveFileDlg.Title = LocalizedStrings.GetString("Save");
            // get the last used directory from the user profile
            string folder = WorkflowCmdStorage.OverlayLastUsedDirectory;
            // Same fallback as UpdateOutputFile: the Documents folder with a trailing backslash.
            if (string.IsNullOrEmpty(folder))
            {
                folder = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\\";
            }
            saveFileDlg.InitialDirectory = folder;
            string layerName = string.Empty;
            // Needs a source chosen; other data name kinds throw here.
            switch (m_sourceQualifiedDataName.DataNameType)
            {
                case QualifiedDataName.Type.FeatureClass:
                    layerName = ((FeatureClassDataName)m_sourceQualifiedDataName).DataTable;
                    break;
                case QualifiedDataName.Type.Layer:
                    layerName = ((LayerDataName)m_sourceQualifiedDataName).DisplayName;
                    break;
                default:
                    throw new Exception(LocalizedStrings.GetString("UnsupportQulifiedDataNameType"));
            }
            // The suggested name has no folder or extension; with DefaultExt "sdf" the dialog adds
            // ".sdf" when the user types no extension.
            saveFileDlg.FileName = layerName + "_" + OverlayTypeComboBox.Text;
            saveFileDlg.DefaultExt = "sdf";
            // filter *.Form according to the src
            if (m_sourceGeomType.Equals("(Multi-Geometry)")
                || m_overlayGeomType.Equals("(Multi-Geometry)"))
            {
                // If either input is multi-geometry, only the SDF filter is offered; otherwise the
                // wider file format filter is used.
                saveFileDlg.Filter = LocalizedStrings.GetString("SDFFileFilter");
            }
            else
            {
                saveFileDlg.Filter = LocalizedStrings.GetString("FileFormatFilter");
            }
            if (System.Windows.Forms.DialogResult.OK == saveFileDlg.ShowDialog())
            {
                // A name rejected here leaves the text box, m_outputFile and the stored directory
                // unchanged.
                if (OverlayUtils.ValidateOutputFileName(saveFileDlg.FileName, true))
                {
                    // Set only for an accepted name, because the save dialog has already asked about
                    // overwriting an existing file. FinishButton_Click then skips its own prompt.
                    m_fileExistValidated = true; // we have validated file exist

                    // save the output file name string to Edit
                    OutputFileTextBox.Text = saveFileDlg.FileName;
                    m_outputFile = OutputFileTextBox.Text;
                    // save the last used directory
                    string dir = System.IO.Path.GetDirectoryName(m_outputFile);
                    if (!dir.EndsWith("\\") && !dir.EndsWith("//"))
                    {
                        dir = dir + "\\";
                    }
                    WorkflowCmdStorage.OverlayLastUsedDirectory = dir;
                }
            }
        }

        /// <summary>
        /// Respond to the unit button event
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void SuggetButton_Click(object sender, RoutedEventArgs e)
        {

            // Gathers platform feature source URIs, schemas and class names for both inputs;
            // feature classes use their data table and layers their feature class.
            string sourceFs = OverlayUtils.GeneratePlatformFSUri(m_sourceQualifiedDataName.FeatureSource);
            string sourceSchema = m_sourceQualifiedDataName.Schema;
            string sourceTable = "";
            string overlayFs = OverlayUtils.GeneratePlatformFSUri(m_overlayQualifiedDataName.FeatureSource);
            string overlaySchema = m_overlayQualifiedDataName.Schema;
            string overlayTable = "";

            switch (m_sourceQualifiedDataName.DataNameType)
            {
                case QualifiedDataName.Type.FeatureClass:
                    FeatureClassDataName sourceFcDataName = (FeatureClassDataName)m_sourceQualifiedDataName;
                    sourceTable = ((DataTableDataName)sourceFcDataName).DataTable;
                    FeatureClassDataName overlayFcDataName = (FeatureClassDataName)m_overlayQualifiedDataName;
                    overlayTable = ((DataTableDataName)overlayFcDataName).DataTable;
                    break;
                case QualifiedDataName.Type.Layer:
                    LayerDataName sourceLayerDataName = (LayerDataName)m_sourceQualifiedDataName;
                    sourceTable = sourceLayerDataName.FeatureClass;
                    LayerDataName overlayLayerDataName = (LayerDataName)m_overlayQualifiedDataName;
                    overlayTable = overlayLayerDataName.FeatureClass;
                    break;
            }

            // The suggested values come back through ref arguments and are used only when the call
            // returns true; otherwise the boxes keep their values.
            double pix = 0.0;
            double floor = 0.0;
            double ceiling = 0.0;

            bool suggestResult = OverlayMgd.FeatureEditor.SuggestOverlayTolerances(sourceFs, sourceSchema, sourceTable,
                                                                            overlayFs, overlaySchema, overlayTable,
                                                                            ref pix, ref floor, ref ceiling);
            if (suggestResult)
            {
                // The suggestions are in the source's own units, found by
                // SetCurrentUnitAndTolerance. So pix is converted to the length unit selected in
                // the UI, and floor and ceiling to the selected area unit.
                LengthUnitType currUnitType = (LengthUnitType)(this.OTUnitsComboBox.SelectedIndex);
                //convert the unit in terms of the current unit in UI;
                // the source data unit
                m_length = OverlayUtils.UnitConversion(pix, m_sourceLengthUnit,
                                                currUnitType, m_sourceQualifiedDataName.FeatureSource);
                this.LengthTolerence.Text = m_length.ToString();

                // get the current unit of the floor and ceiling
                AreaUnitType currFCUnitType = (AreaUnitType)(this.STUnitsComboBox.SelectedIndex);

                m_floor = OverlayUtils.UnitConversion(floor, m_sourceAreaUnit,
                                                currFCUnitType, m_sourceQualifiedDataName.FeatureSource);
                m_ceiling = OverlayUtils.UnitConversion(ceiling, m_sourceAreaUnit,
                    currFCUnitType, m_sourceQualifiedDataName.FeatureSource);
                this.FloorTextBox.Text = m_floor.ToString();
                this.CeilingTextBox.Text = m_ceiling.ToString();
                // Disabled last, because setting the tolerance texts above can raise
                // ToleranceTextBox_TextChanged, which turns this button back on.
                SuggestButton.IsEnabled = false;
            }
        }

        /// <summary>
        /// Notifies the window that there is a key press. This method 
        /// handles the numeric characters for distance input. User can also use '*' and '/' to supply data for these fields.
        /// </summary>
        /// <param name="sender">The edit window that supplies the method.</param>
        /// <param name="e">Keyboard state.</param>
        private void ToleranceTextBox_KeyDown(object sender, System.Windows.Input.KeyEventArgs e)
        {
            // call the util method to validate the pressed key
            OverlayUtils.ToleranceTextBox_KeyDown(sender, e);
        }

        /// <summary>
        /// Notifies the window that there is a change in the text within an edit control. 
        /// This method handles the validations of the string for distance input.
        /// </summary>
        /// <param name="sender">The edit window that supplies the method.</param>
        /// <param name="e">Keyboard state.</param>
        private void ToleranceTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            // call the util method to validate the changing value
            OverlayUtils.ToleranceTextBox_TextChanged(sender, e);

            // enable suggest button
            this.SuggestButton.IsEnabled = true;
        }

        /// <summary>
        /// Respond to the OutputFile text box lost focus event.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OutputFileTextBox_LostFocus(object sender, RoutedEventArgs e)
        {
            // Acts only when the text differs from m_outputFile. An existing file needs a Yes, and
            // is then marked as validated; No restores the previous path. A path to a file that
            // does not exist is taken as is.
            string textEntered = OutputFileTextBox.Text;
            if (textEntered.CompareTo(m_outputFile) != 0)
            {
                if (File.Exists(textEntered))
                {
                        MessageBoxResult res
                            = MessageBox.Show(string.Format(LocalizedStrings.GetString("FileExistingWarning"), textEntered),
                                               LocalizedStrings.GetString("FileExistsCaption"),
                                                MessageBoxButton.YesNo, MessageBoxImage.Warning);
                        if (res == MessageBoxResult.Yes)
                        {
                            m_outputFile = textEntered;
                            m_fileExistValidated = true;
                        }
                        else
                        {
                            this.OutputFileTextBox.Text = m_outputFile;
                            m_fileExistValidated = false;
                        }
                }
                else
                {
                    m_outputFile = textEntered;
                }
            }
            // Marking the event handled stops the LostFocus route from going further up the
            // element tree.
            e.Handled = true;
        }

        private void ToleranceTextBox_LostFocus(object sender, RoutedEventArgs e)
        {
            // An empty box is refilled from its last accepted value before parsing, so
            // Double.Parse gets text. The floor may not exceed the stored ceiling: with ceiling 10
            // and a floor typed as 12, the warning shows and the box goes back to the old floor.
            if (sender == this.FloorTextBox)
            {
                // fill in floor value if user left it empty
                if (this.FloorTextBox.Text.Equals(string.Empty))
                {
                    this.FloorTextBox.Text = m_floor.ToString();
                }
                // With the ceiling box empty there is nothing to compare against, so the floor is
                // taken as typed.
                if (!this.CeilingTextBox.Text.Equals(string.Empty))
                {
                    double tempFloor = Double.Parse(this.FloorTextBox.Text);
                    if (tempFloor > m_ceiling)
                    {
                        OverlayUtils.ShowInvalidValueDlg();
                        this.FloorTextBox.Text = m_floor.ToString();
                    }
                    else
                    {
                        m_floor = Double.Parse(this.FloorTextBox.Text);
                    }
                }
                else
                {
                    m_floor = Double.Parse(this.FloorTextBox.Text);
                }
            }
            else if (sender == this.CeilingTextBox)
            {
                // fill in ceiling value if user left it empty
                if (this.CeilingTextBox.Text.Equals(string.Empty))
                {
                    this.CeilingTextBox.Text = m_ceiling.ToString();
                }
                // Mirror rule for the ceiling: with floor 2 and a ceiling typed as 1, the warning
                // shows and the old ceiling returns.
                if (!this.FloorTextBox.Text.Equals(string.Empty))
                {
                    double tempCeiling = Double.Parse(this.CeilingTextBox.Text);
                    if (tempCeiling < m_floor)
                    {
                        OverlayUtils.ShowInvalidValueDlg();
                        this.CeilingTextBox.Text = m_ceiling.ToString();
                    }
                    else
                    {
                        m_ceiling = Double.Parse(this.CeilingTextBox.Text);
                    }
                }
                else
                {
                    m_ceiling = Double.Parse(this.CeilingTextBox.Text);
                }
            }
            else
            {
                // fill in the length tolerance if user left it empty
                if (this.LengthTolerence.Text.Equals(string.Empty))
                {
                    // Any other sender is treated as the length tolerance box, which has no range
                    // check; an empty box gets m_length back and the field stays as it was.
                    this.LengthTolerence.Text = m_length.ToString();
                }
                else
                {
                    m_length = Double.Parse(this.LengthTolerence.Text);
                }
            }
        }

        /// <summary>
        /// Builds a task dialog with a progress bar and only a Cancel button from localized
        /// strings, then shows it.
        /// </summary>
        private void ShowSuggestDlg()
        {
            Autodesk.Windows.TaskDialog taskDlg = new Autodesk.Windows.TaskDialog();
            taskDlg.WindowTitle = LocalizedStrings.GetString("SuggestDlgWindowTitle");
            taskDlg.MainInstruction = LocalizedStrings.GetString("SuggestDlgMainInstruction");
            taskDlg.ShowProgressBar = true;
            taskDlg.CommonButtons = Autodesk.Windows.TaskDialogCommonButtons.Cancel;
            taskDlg.Show();
        }

        /// <summary>
        /// Warning task dialog with an OK button that may also be dismissed by cancelling;
        /// OverlaySourceDataComboChanged raises it for a multi-geometry source.
        /// </summary>
        private void ShowMultiGeomDlg()
        {
            Autodesk.Windows.TaskDialog taskDlg = new Autodesk.Windows.TaskDialog();
            taskDlg.WindowTitle = LocalizedStrings.GetString("MultiGeomDlgWindowTitle");
            taskDlg.MainInstruction = LocalizedStrings.GetString("MultiGeomDlgMainInstruction");
            taskDlg.ContentText = LocalizedStrings.GetString("MultiGeomDlgContentText");
            taskDlg.MainIcon = Autodesk.Windows.TaskDialogIcon.Warning;
            taskDlg.CommonButtons = Autodesk.Windows.TaskDialogCommonButtons.Ok;
            taskDlg.AllowDialogCancellation = true;
            taskDlg.Show();
        }

        /// <summary>
        /// Enables the overlay types that suit the stored geometry pair, by item position. A point
        /// source, or a line source with a non-line overlay, loses items 1, 5 and 6; a line source
        /// with a line overlay keeps only item 0; any other source enables all. The positions
        /// assume the item order OnLoad creates.
        /// </summary>
        private void FilterOverlayType()
        {
            if (this.m_sourceGeomType.Equals("(Points)"))
            {
                RefreshComboBox(true);
                ComboBoxItem eraseType = (ComboBoxItem)this.OverlayTypeComboBox.Items[1];
                ComboBoxItem pasteType = (ComboBoxItem)this.OverlayTypeComboBox.Items[5];
                ComboBoxItem symdiffType = (ComboBoxItem)this.OverlayTypeComboBox.Items[6];
                eraseType.IsEnabled = false;
                pasteType.IsEnabled = false;
                symdiffType.IsEnabled = false;
            }
            else if (this.m_sourceGeomType.Equals("(Lines)"))
            {
                // LINE & LINE: intersect only
                if (this.m_overlayGeomType.Equals("(Lines)"))
                {
                    // Item 0 is fetched before everything is disabled, then turned back on alone.
                    ComboBoxItem intersctType = (ComboBoxItem)this.OverlayTypeComboBox.Items[0];
                    RefreshComboBox(false);
                    intersctType.IsEnabled = true;
                }
                else
                {
                    RefreshComboBox(true);
                    ComboBoxItem eraseType = (ComboBoxItem)this.OverlayTypeComboBox.Items[1];
                    ComboBoxItem pasteType = (ComboBoxItem)this.OverlayTypeComboBox.Items[5];
                    ComboBoxItem symdiffType = (ComboBoxItem)this.OverlayTypeComboBox.Items[6];
                    eraseType.IsEnabled = false;
                    pasteType.IsEnabled = false;
                    symdiffType.IsEnabled = false;
                }
            }
            else
            {
                RefreshComboBox(true);
            }
        }

        private void SetCurrentUnitAndTolerance(string featureSource)
        {
            string source = "Library://" + featureSource + ".FeatureSource";
            // get the location unit and area unit of the source
            OverlayUtils.GetSourceUnitTypeFromFeatureSource(source,
                                                            out this.m_sourceLengthUnit,
                                                            out this.m_sourceAreaUnit,
                                                            out this.m_length);
            this.LengthTolerence.Text = this.m_length.ToString();
            this.STUnitsComboBox.SelectedIndex = (int)m_sourceAreaUnit;
            this.OTUnitsComboBox.SelectedIndex = (int)m_sourceLengthUnit;
        }

        /// <summary>
        /// Builds "&lt;table or display name&gt;_&lt;type text&gt;" from the source, then appends
        /// "_1", "_2", ... until the current map has no such layer. Unlike GetUniqueLayerName, no
        /// existing suffix is stripped: with "Roads_Union" taken, the result is "Roads_Union_1". It
        /// does nothing when no source is chosen yet.
        /// </summary>
        private void GenerateOutputLayerName(string overlayType)
        {
            if (null == m_sourceQualifiedDataName)
            {
                return;
            }
            string layerName = string.Empty;
            MgLayerCollection layers = AcMapMap.GetCurrentMap().GetLayers();
            switch (m_sourceQualifiedDataName.DataNameType)
            {
                case QualifiedDataName.Type.FeatureClass:
                    FeatureClassDataName fcDN = (FeatureClassDataName)m_sourceQualifiedDataName;
                    layerName = fcDN.DataTable + "_" + overlayType;
                    break;
                case QualifiedDataName.Type.Layer:
                    LayerDataName lyrDN = (LayerDataName)m_sourceQualifiedDataName;
                    layerName = lyrDN.DisplayName + "_" + overlayType;
                    break;
                default:
                    throw (new Exception(LocalizedStrings.GetString("UnsupportQulifiedDataNameType")));
            }
            // generate unique Layer name
            string outputName = layerName;
            int i = 0;
            while (layers.Contains(outputName))
            {
                i++;
                outputName = layerName + "_" + (i).ToString();
            }
            OutputLayerTextBox.Text = outputName;
        }

        /// <summary>
        /// Loads a PNG embedded in the assembly that defines the runtime type of m_overlay, decodes
        /// its first frame, and wraps it in a 200 by 29 Image stretched to fill.
        /// </summary>
        private Image GetImage(string resName)
        {
            Assembly assem = Assembly.GetAssembly(m_overlay.GetType());
            Stream info = assem.GetManifestResourceStream(resName);
            PngBitmapDecoder bitmapDecoder = new PngBitmapDecoder(info, BitmapCreateOptions.PreservePixelFormat, BitmapCacheOption.Default);
            BitmapSource bitmapSource = bitmapDecoder.Frames[0];
            Image image = new Image();
            image.Height = 29;
            image.Width = 200;
            image.Source = bitmapSource;
            image.Stretch = System.Windows.Media.Stretch.Fill;
            return image;
        }

        /// <summary>
        /// Checking the box turns off every sliver input, including the suggest button;
        /// FinishButton_Click stores the inverse of the check state as RemoveSliver.
        /// </summary>
        private void DisableSliverCheckBoxChecked(object sender, RoutedEventArgs e)
        {
            this.FloorTextBox.IsEnabled = false;
            this.CeilingTextBox.IsEnabled = false;
            this.STUnitsComboBox.IsEnabled = false;
            this.SuggestButton.IsEnabled = false;
        }

        private void DisableSliverCheckBoxUnChecked(object sender, RoutedEventArgs e)
        {
            this.FloorTextBox.IsEnabled = true;
            // On unchecking, non-empty floor and ceiling text is read back into the fields, since
            // those fields are what FinishButton_Click stores.
            if (!FloorTextBox.Text.Equals(string.Empty))
            {
                m_floor = Double.Parse(FloorTextBox.Text);
            }
            this.CeilingTextBox.IsEnabled = true;
            if (!CeilingTextBox.Text.Equals(string.Empty))
            {
                m_ceiling = Double.Parse(CeilingTextBox.Text);
            }
            this.STUnitsComboBox.IsEnabled = true;
            this.SuggestButton.IsEnabled = true;
        }

        /// <summary>
        /// Empties all four label and canvas slots that OverlayTypeSelectionChanged fills.
        /// </summary>
        private void ClearOverlayTypeGraphs()
        {
            OverlayTypeLabel1.Content = string.Empty;
            OverlayTypeCanvas1.Children.Clear();
            OverlayTypeLabel2.Content = string.Empty;
            OverlayTypeCanvas2.Children.Clear();
            OverlayTypeLabel3.Content = string.Empty;
            OverlayTypeCanvas3.Children.Clear();
            OverlayTypeLabel4.Content = string.Empty;
            OverlayTypeCanvas4.Children.Clear();
        }



        #endregion
    }
}
