/*
 * Runs a WPF dialog that edits point cloud colour styles for three categories: a fixed list of
 * classification colours, and elevation and intensity ranges split into evenly spaced colour
 * rules. The constructor loads the current Stylization objects through MapPCUtil and fills each
 * tab from them, disabling any tab whose data is null. Only after that does it attach the change
 * handlers, so the initial fill does not mark anything changed. Changing a range's count, bounds
 * or end colours rebuilds that range's rules and rows, while changing one row's colour only sets
 * flags. OK hands the changed objects back to MapPCUtil and raises its change notification; Cancel
 * and Escape close without saving.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Input;
using Autodesk.Windows;
using Autodesk.AutoCAD;
using Autodesk.AutoCAD.Windows;
using Window = System.Windows.Window;
using Autodesk.Gis.Map.ToolUtils;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.LayerManager;

namespace Autodesk.Gis.Map.PointCloud.UI
{
    /// <summary>
    /// Interaction logic for PointCloudStyle.xaml
    /// </summary>
    public partial class PointCloudStyle : Window
    {
        /// <summary>
        /// Number of decimal digits kept, by truncation, in the min - max label of each elevation
        /// or intensity rule row.
        /// </summary>
        protected const int PRECISION = 6;

        /// <summary>
        /// Working copies of the three stylizations; a null one leaves its tab disabled. The
        /// elevation and intensity fields are replaced whenever their rules are regenerated, and
        /// SaveSettings reads from these fields.
        /// </summary>
        Stylization _classified = null;
        Stylization _elevation = null;
        Stylization _intensity = null;

        /// <summary>
        /// Last accepted rule counts, written back into the count boxes when typed input is
        /// rejected.
        /// </summary>
        int previousNumRulesOfElevation = 5;
        int previousNumRulesOfIntensity = 5;

        /// <summary>
        /// Set by any edit or reset on the matching tab; OK calls SaveSettings only when at least
        /// one of them is true.
        /// </summary>
        bool isClassifiedChanged = false;
        bool isElevationChanged = false;
        bool isIntensityChanged = false;
        // if the detailed rule setting is changed, it has highest priority,
        // the range setting can not over write it.
        bool isElevationDetailedRuleChanged = false;     
        /// <summary>
        /// Set only by the per-row colour boxes, which are created only on the elevation and
        /// intensity tabs.
        /// </summary>
        bool isIntensityDetailedRuleChanged = false;

#region Constructor & InitDialog
        public PointCloudStyle()
        {
            InitializeComponent();

            Icon = Icons.MapWpfIcon;

            // The three objects are filled by reference; any that stays null disables its tab in
            // InitDialog.
            MapPCUtil.GetStylizationData(ref _classified, ref _elevation, ref _intensity);
            InitDialog(_classified, _elevation, _intensity, null);
            // Handlers are attached after the fill so that setting the text boxes and colour boxes
            // during initialisation does not run the update methods or set change flags.
            InitEventHandler();
        }

        /// <summary>
        /// Copies each classification rule's colour into the colour box of the matching row of
        /// StackPanels, pairing rule i with row i and stopping when either runs out. Each row is
        /// expected to hold a label first and the colour box second, which is why the enumerator is
        /// advanced twice.
        /// </summary>
        void InitClassificationPage(Stylization classified)
        {
            UInt32 iRules = 0;
            iRules = classified.RuleCount();

            System.Collections.IEnumerator ieBiu = StackPanels.Children.GetEnumerator();
            for (UInt32 i = 0; i < iRules && ieBiu.MoveNext(); i++)
            {
                StackPanel stackpanelChild = (StackPanel)ieBiu.Current;
                System.Collections.IEnumerator ie = stackpanelChild.Children.GetEnumerator();
                if (ie.MoveNext() && ie.MoveNext())
                {
                    object obj = ie.Current;
                    if (obj is ColorComboBox)
                    {
                        StyleRule rule = classified.get_Rule(i);
                        (obj as ColorComboBox).SelectedColor = AutoCADColorToMediaColor(rule.color);
                    }
                }
            }
        }

        /// <summary>
        /// Fills the elevation tab. The bounds are shown without exponent notation, the first and
        /// last rules' colours seed the From and To boxes, and one row per existing rule is
        /// rebuilt. Recording the count here lets later invalid input fall back to it. With zero
        /// rules the From and To boxes keep their current colours.
        /// </summary>
        void InitElevationPage(Stylization elevation)
        {
            UInt32 iRules = 0;
            iRules = elevation.RuleCount();
            previousNumRulesOfElevation = (int)iRules;

            txtMinValue.Text = NonScientificDouble(elevation.minValue);
            txtMaxValue.Text = NonScientificDouble(elevation.maxValue);
            txtNumOfRules.Text = iRules.ToString();

            if (iRules > 0)
            {
                StyleRule rule = elevation.get_Rule(0);

                if (null != rule && null != rule.color)
                {
                    cbStyleRangeFrom.SelectedColor = AutoCADColorToMediaColor(rule.color);
                }

                rule = elevation.get_Rule(iRules - 1);

                if (null != rule && null != rule.color)
                {
                    cbStyleRangeTo.SelectedColor = AutoCADColorToMediaColor(rule.color);
                }
            }

            GenerateRuleItems(StackPanelForRules, elevation);
        }

        /// <summary>
        /// Same fill as InitElevationPage, applied to the intensity tab with its own controls and
        /// its own saved count.
        /// </summary>
        void InitIntensityPage(Stylization intensity)
        {
            UInt32 iRules = 0;
            iRules = intensity.RuleCount();
            previousNumRulesOfIntensity = (int)iRules;

            txtMinValueOfIntensity.Text = NonScientificDouble(intensity.minValue);
            txtMaxValueOfIntensity.Text = NonScientificDouble(intensity.maxValue);
            txtNumOfRulesOfIntensity.Text = iRules.ToString();

            if (iRules > 0)
            {
                StyleRule rule = intensity.get_Rule(0);

                if (null != rule && null != rule.color)
                {
                    cbStyleRangeFromOfIntensity.SelectedColor = AutoCADColorToMediaColor(intensity.get_Rule(0).color);
                }

                if (null != rule && null != rule.color)
                {
                    cbStyleRangeToOfIntensity.SelectedColor = AutoCADColorToMediaColor(intensity.get_Rule(iRules - 1).color);
                }
            }

            GenerateRuleItems(StackPanelForRulesOfIntensity, intensity);
        }

        /// <summary>
        /// Initialises each tab from its stylization or disables it when null. It then selects
        /// selectedTab or, when that is null, the first tab whose field is non-null, falling back
        /// to the classification tab.
        /// </summary>
        void InitDialog(Stylization classified, Stylization elevation, Stylization intensity, TabItem selectedTab)
        {
            if (null != classified)
            {
                InitClassificationPage(classified);
            }
            else
            {
                ClassificationPage.IsEnabled = false;
            }

            if (null != elevation)
            {
                InitElevationPage(elevation);
            }
            else
            {
                ElevationPage.IsEnabled = false;
            }

            if (null != intensity)
            {
                InitIntensityPage(intensity);
            }
            else
            {
                IntensityPage.IsEnabled = false;
            }

            if (null == selectedTab)
            {
                TabItem defaultSelectTab = ClassificationPage;

                if (null != _classified)
                {
                    defaultSelectTab = ClassificationPage;
                }
                else if (null != _elevation)
                {
                    defaultSelectTab = ElevationPage;
                }
                else if (null != _intensity)
                {
                    defaultSelectTab = IntensityPage;
                }

                TabControl.SelectedItem = defaultSelectTab;
            }
            else
            {
                TabControl.SelectedItem = selectedTab;
            }
        }

        /// <summary>
        /// All fourteen classification colour boxes share one handler that rereads every row. The
        /// count, min and max boxes of a range share one handler, so a change to any of them
        /// regenerates that range's rules; the From and To colour boxes do the same.
        /// </summary>
        void InitEventHandler()
        {
            cbCreated.SelectionChanged += new EventHandler(cbClassification_SelectionChanged);
            cbUnclassified.SelectionChanged += new EventHandler(cbClassification_SelectionChanged);
            cbGround.SelectionChanged += new EventHandler(cbClassification_SelectionChanged);
            cbLowVege.SelectionChanged += new EventHandler(cbClassification_SelectionChanged);
            cbMediumVege.SelectionChanged += new EventHandler(cbClassification_SelectionChanged);
            cbHighVege.SelectionChanged += new EventHandler(cbClassification_SelectionChanged);
            cbBuildings.SelectionChanged += new EventHandler(cbClassification_SelectionChanged);
            cbLowPoints.SelectionChanged += new EventHandler(cbClassification_SelectionChanged);
            cbModelKeyPoints.SelectionChanged += new EventHandler(cbClassification_SelectionChanged);
            cbWater.SelectionChanged += new EventHandler(cbClassification_SelectionChanged);
            cbReserved10.SelectionChanged += new EventHandler(cbClassification_SelectionChanged);
            cbReserved11.SelectionChanged += new EventHandler(cbClassification_SelectionChanged);
            cbOverlapPoints.SelectionChanged += new EventHandler(cbClassification_SelectionChanged);
            cbReserved13.SelectionChanged += new EventHandler(cbClassification_SelectionChanged);

            txtNumOfRules.TextChanged += new TextChangedEventHandler(txtNumOfRules_TextChanged);
            txtMinValue.TextChanged += new TextChangedEventHandler(txtNumOfRules_TextChanged);
            txtMaxValue.TextChanged += new TextChangedEventHandler(txtNumOfRules_TextChanged);
            cbStyleRangeFrom.SelectionChanged += new EventHandler(cbStyleRangeOfElevation_SelectionChanged);
            cbStyleRangeTo.SelectionChanged += new EventHandler(cbStyleRangeOfElevation_SelectionChanged);

            txtNumOfRulesOfIntensity.TextChanged += new TextChangedEventHandler(txtNumOfRulesOfIntensity_TextChanged);
            txtMinValueOfIntensity.TextChanged += new TextChangedEventHandler(txtNumOfRulesOfIntensity_TextChanged);
            txtMaxValueOfIntensity.TextChanged += new TextChangedEventHandler(txtNumOfRulesOfIntensity_TextChanged);
            cbStyleRangeFromOfIntensity.SelectionChanged += new EventHandler(cbStyleRangeOfIntensity_SelectionChanged);
            cbStyleRangeToOfIntensity.SelectionChanged += new EventHandler(cbStyleRangeOfIntensity_SelectionChanged);
        }

#endregion // Constructor & InitDialog

#region Generate and Get UI
        /// <summary>
        /// Clears the panel and adds one row per rule, in rule order, labelled with its truncated
        /// bounds; a rule from 0 to 2.5 reads "0 - 2.5". SaveSettings relies on this row order when
        /// it matches colours back to rules by index.
        /// </summary>
        void GenerateRuleItems(StackPanel parentStackPanel, Stylization style)
        {
            parentStackPanel.Children.Clear();

            UInt32 iRules = style.RuleCount();

            for (UInt32 i = 0; i < iRules; i++)
            {
                StyleRule rule = style.get_Rule(i);
                Color color = AutoCADColorToMediaColor(rule.color);
                string text = CroppedDouble(rule.minValue, PRECISION) + " - " + CroppedDouble(rule.maxValue, PRECISION);

                CreateRuleItem(parentStackPanel, text, color, style.Type);
            }
        }

        /// <summary>
        /// Collects the colour of the second child of each row, in row order, and converts it to an
        /// AutoCAD colour; rows with fewer than two children add nothing.
        /// </summary>
        List<Autodesk.AutoCAD.Colors.Color> GetColorsFromStackPanel(StackPanel parentStackPanel)
        {
            List<Autodesk.AutoCAD.Colors.Color> quadatorColors = new List<Autodesk.AutoCAD.Colors.Color>();

            System.Collections.IEnumerator it = parentStackPanel.Children.GetEnumerator();

            while (it.MoveNext())
            {
                StackPanel stackpanelChild = it.Current as StackPanel;

                System.Collections.IEnumerator childrenIter = stackpanelChild.Children.GetEnumerator();

                if (childrenIter.MoveNext() && childrenIter.MoveNext())
                {
                    ColorComboBox colorCombobox = childrenIter.Current as ColorComboBox;
                    quadatorColors.Add(MediaColorToAutoCADColor(colorCombobox.SelectedColor));
                }
            }

            return quadatorColors;
        }

        /// <summary>
        /// Copies only the red, green and blue channels, so the WPF colour comes out fully opaque.
        /// </summary>
        Color AutoCADColorToMediaColor (Autodesk.AutoCAD.Colors.Color quadatorColor)
        {
            return Color.FromRgb (quadatorColor.Red, quadatorColor.Green, quadatorColor.Blue);
        }

        /// <summary>
        /// Reverse of AutoCADColorToMediaColor; the alpha channel of the WPF colour is dropped.
        /// </summary>
        Autodesk.AutoCAD.Colors.Color MediaColorToAutoCADColor(Color color)
        {
            return Autodesk.AutoCAD.Colors.Color.FromRgb(color.R, color.G, color.B);
        }

        /// <summary>
        /// Builds one row: a fixed-width label followed by a colour box. Keep that order, because
        /// every reader takes the second child as the colour box. Only elevation and intensity rows
        /// get a handler, which records a per-row colour edit; other types get none.
        /// </summary>
        void CreateRuleItem(StackPanel parentStackPanel, string text, Color color, StylizationType st)
        {
            StackPanel stackpanelRuleItem = new StackPanel();
            stackpanelRuleItem.Width = 342;
            stackpanelRuleItem.Height = 25;
            stackpanelRuleItem.Orientation = Orientation.Horizontal;
            stackpanelRuleItem.VerticalAlignment = System.Windows.VerticalAlignment.Stretch;

            TextBlock textHint = new TextBlock();
            textHint.Width = 150;
            textHint.Height = 20;
            textHint.Text = text;

            ColorComboBox colorCombobox = new ColorComboBox(color);
            colorCombobox.Width = 171;
            colorCombobox.Height = 25;

            if (StylizationType.StylizationTypeElevation == st)
            {
                colorCombobox.SelectionChanged += new EventHandler(cbElevationStyledRule_SelectionChanged);
            }
            else if (StylizationType.StylizationTypeIntensity == st)
            {
               colorCombobox.SelectionChanged += new EventHandler(cbIntensityStyledRule_SelectionChanged);
            }

            stackpanelRuleItem.Children.Add(textHint);
            stackpanelRuleItem.Children.Add(colorCombobox);

            parentStackPanel.Children.Add(stackpanelRuleItem);
        }
#endregion // Generate and Get UI

#region Event Response

        #region Button Event
        /// <summary>
        /// Each detailed-rule flag is set together with its matching changed flag, so checking
        /// these three covers per-row edits too.
        /// </summary>
        private void btnOk_Click(object sender, RoutedEventArgs e)
        {
            if (isClassifiedChanged || isElevationChanged || isIntensityChanged)
            {
                SaveSettings();
            }

            Close();
        }

        /// <summary>
        /// Loads default stylizations and applies only the one for the selected tab. The handlers
        /// are already attached, so setting the text boxes inside InitElevationPage or
        /// InitIntensityPage can run the update methods, which replace the working field. Assigning
        /// the default afterwards makes the default the value that gets saved.
        /// </summary>
        private void btnReset_Click(object sender, RoutedEventArgs e)
        {
            Stylization defaultClassified;
            Stylization defaultElevation;
            Stylization defaultIntensity;
            defaultIntensity = null;
            defaultElevation = null;
            defaultClassified = null;
            MapPCUtil.GetDefaultStylizationData(ref defaultClassified, ref defaultElevation, ref defaultIntensity);

            TabItem active = TabControl.SelectedItem as TabItem;

            // just reset the tab item which is selected
            if (ElevationPage == active)
            {
                InitElevationPage(defaultElevation);
                _elevation = defaultElevation;
                isElevationChanged = true;
            }
            else if (ClassificationPage == active)
            {
                InitClassificationPage(defaultClassified);
                isClassifiedChanged = true;
            }
            else if (IntensityPage == active)
            {
                InitIntensityPage(defaultIntensity);
                _intensity = defaultIntensity;
                isIntensityChanged = true;
            }
        }

        private void btnCancel_Click(object sender, RoutedEventArgs e)
        {
            Close();
        }

        private void btnHelp_Click(object sender, RoutedEventArgs e)
        {
            // Opens help by topic key.
            Utility.ShowHelp("point_cloud_style_dialog_box");
        }
        #endregion // Button Event

        /// <summary>
        /// Escape closes the same way Cancel does, without saving.
        /// </summary>
        private void Window_KeyDown(object sender, System.Windows.Input.KeyEventArgs e)
        {
            if (e.Key == System.Windows.Input.Key.Escape)
            {
                Close();
            }
        }

        #region Elevation Page Found
        private void txtNumOfRules_TextChanged(object sender, TextChangedEventArgs e)
        {
            UpdateElevationRules();
        }

        /// <summary>
        /// Rebuilds the elevation rules from the count, min and max boxes and the From and To
        /// colours. Input is rejected when the count is not a whole number from 1 to 4096, when
        /// either bound does not parse, or when min is not below max. On rejection the count box is
        /// reset to the last accepted count, and writing a different text back raises TextChanged
        /// again, which reruns this method with the restored count.
        /// </summary>
        void UpdateElevationRules()
        {
            int iRules = 0;
            double dMin = 0;
            double dMax = 0;

            if (!IsRuleNumberValid(txtNumOfRules.Text, out iRules) ||
                !double.TryParse(txtMinValue.Text, out dMin) ||
                !double.TryParse(txtMaxValue.Text, out dMax) ||
                dMin >= dMax)
            {
                txtNumOfRules.Text = previousNumRulesOfElevation.ToString();

                return;
            }

            // Saved before regenerating, so a later rejection restores this count.
            previousNumRulesOfElevation = iRules;

            Stylization stylizationParent = new Stylization (StylizationType.StylizationTypeElevation,dMin, dMax);
            // update the ui
            System.Windows.Media.Color colorFrom = cbStyleRangeFrom.SelectedColor;
            System.Windows.Media.Color colorTo = cbStyleRangeTo.SelectedColor;

            // For example, min 0, max 10 and 4 rules give the ranges 0-2.5, 2.5-5, 5-7.5 and
            // 7.5-10, with colours stepping from the From colour to the To colour.
            List<StyleRule> listRules = GenerateRulesWithEvenDistributionAlgorithm(
                colorFrom,
                colorTo, 
                dMin, 
                dMax, 
                iRules);

            foreach (StyleRule sr in listRules)
            {
                stylizationParent.AppendRule(sr);
            }

            // After this, the rows shown match the new rules exactly, so earlier per-row colour
            // choices are replaced by the interpolated colours.
            StackPanelForRules.Children.Clear();
            GenerateRuleItems(StackPanelForRules, stylizationParent);

            // The new object replaces the working copy that SaveSettings reads.
            _elevation = stylizationParent;
            isElevationChanged = true;
        }
        #endregion // Elevation Page Found

        #region Intensity Page Found
        private void txtNumOfRulesOfIntensity_TextChanged(object sender, TextChangedEventArgs e)
        {
            UpdateIntensityRules();
        }

        /// <summary>
        /// Same validation, fallback and rebuild as UpdateElevationRules, using the intensity
        /// controls and the intensity saved count.
        /// </summary>
        void UpdateIntensityRules()
        {
            int iRules = 0;
            double dMin = 0;
            double dMax = 0;

            if (!IsRuleNumberValid(txtNumOfRulesOfIntensity.Text, out iRules) ||
                !double.TryParse(txtMinValueOfIntensity.Text, out dMin) ||
                !double.TryParse(txtMaxValueOfIntensity.Text, out dMax) ||
                dMin >= dMax)
            {
                txtNumOfRulesOfIntensity.Text = previousNumRulesOfIntensity.ToString();

                return;
            }

            previousNumRulesOfIntensity = iRules;

            Stylization stylizationParent = new Stylization(StylizationType.StylizationTypeIntensity, dMin, dMax);
            // update the ui
            System.Windows.Media.Color colorFrom = cbStyleRangeFromOfIntensity.SelectedColor;
            System.Windows.Media.Color colorTo = cbStyleRangeToOfIntensity.SelectedColor;

            List<StyleRule> listRules = GenerateRulesWithEvenDistributionAlgorithm(
                colorFrom,
                colorTo,
                dMin,
                dMax,
                iRules);

            foreach (StyleRule sr in listRules)
            {
                stylizationParent.AppendRule(sr);
            }

            StackPanelForRulesOfIntensity.Children.Clear();
            GenerateRuleItems(StackPanelForRulesOfIntensity, stylizationParent);

            _intensity = stylizationParent;
            isIntensityChanged = true;
        }
        #endregion // Intensity Page Found

        #region Elevation/Intensity Page Found

        private void cbStyleRangeOfElevation_SelectionChanged(object sender, EventArgs e)
        {
            UpdateElevationRules();
        }
        private void cbStyleRangeOfIntensity_SelectionChanged(object sender, EventArgs e)
        {
            UpdateIntensityRules();
        }

        /// <summary>
        /// Per-row colour edits are not copied into _elevation here; when this flag is set,
        /// SaveSettings reads them from the rows instead.
        /// </summary>
        private void cbElevationStyledRule_SelectionChanged(object sender, EventArgs e)
        {
            isElevationChanged = true;
            isElevationDetailedRuleChanged = true;
        }

        private void cbIntensityStyledRule_SelectionChanged(object sender, EventArgs e)
        {
            isIntensityChanged = true;
            isIntensityDetailedRuleChanged = true;
        }

        #endregion // Elevation/Intensity Page Found

        #region Classification Page Found

        /// <summary>
        /// Rereads every classification row rather than only the sender and writes row i's colour
        /// into rule i of _classified, up to the smaller of the rule count and the row count.
        /// </summary>
        private void cbClassification_SelectionChanged(object sender, EventArgs e)
        {
            UInt32 iRules = _classified.RuleCount();

            System.Collections.IEnumerator ieBiu = StackPanels.Children.GetEnumerator();
            for (UInt32 i = 0; i < iRules && ieBiu.MoveNext(); i++)
            {
                StackPanel stackpanelChild = (StackPanel)ieBiu.Current;
                System.Collections.IEnumerator ie = stackpanelChild.Children.GetEnumerator();
                if (ie.MoveNext() && ie.MoveNext())
                {
                    object obj = ie.Current;
                    if (obj is ColorComboBox)
                    {
                        _classified.get_Rule(i).color = MediaColorToAutoCADColor((obj as ColorComboBox).SelectedColor);
                    }
                }
            }

            isClassifiedChanged = true;
        }

        #endregion // Classification Page Found

        #region Save Settings
        /// <summary>
        /// Builds what to send: a stylization is passed only when its tab changed, and null
        /// otherwise. For elevation or intensity with per-row edits, a new object is built with the
        /// working bounds, each rule's range taken from the working copy and each colour from the
        /// matching row by index. If any step of that throws, the working copy is sent as it
        /// stands.
        /// </summary>
        void SaveSettings()
        {
            Stylization classified = null;
            Stylization elevation = null;
            Stylization intensity = null;

            // classification
            if (isClassifiedChanged)
            {
                classified = _classified;
            }

            // elevation
            if (isElevationDetailedRuleChanged)
            {
                try
                {
                    elevation = new Stylization(
                    StylizationType.StylizationTypeElevation,
                    _elevation.minValue,
                    _elevation.maxValue);

                    List<StyleRule> rules = new List<StyleRule>();
                    List<Autodesk.AutoCAD.Colors.Color> colors = GetColorsFromStackPanel(StackPanelForRules);

                    for (UInt32 i = 0; i < _elevation.RuleCount(); i++)
                    {
                        StyleRule sr = _elevation.get_Rule(i);
                        // Index i pairs with row i because GenerateRuleItems built one row per
                        // rule in the same order.
                        sr.color = colors[(int)i];
                        rules.Add(sr);
                    }

                    foreach (StyleRule sr in rules)
                    {
                        elevation.AppendRule(sr);
                    }
                }
                catch
                {
                    // Falls back to the working copy, which still holds the generated colours.
                    elevation = _elevation;
                }
            }
            else if (isElevationChanged)
            {
                elevation = _elevation;
            }

            // intensity
            if (isIntensityDetailedRuleChanged)
            {
                try
                {
                    intensity = new Stylization(
                    StylizationType.StylizationTypeIntensity,
                    _intensity.minValue,
                    _intensity.maxValue);

                    List<StyleRule> rules = new List<StyleRule>();
                    List<Autodesk.AutoCAD.Colors.Color> colors = GetColorsFromStackPanel(StackPanelForRulesOfIntensity);

                    for (UInt32 i = 0; i < _intensity.RuleCount(); i++)
                    {
                        StyleRule sr = _intensity.get_Rule(i);
                        sr.color = colors[(int)i];
                        rules.Add(sr);
                    }

                    foreach (StyleRule sr in rules)
                    {
                        intensity.AppendRule(sr);
                    }
                }
                catch
                {
                    intensity = _intensity;
                }
            }
            else if (isIntensityChanged)
            {
                intensity = _intensity;
            }

            // Categories that did not change are passed as null.
            MapPCUtil.SetStylizationData(classified, elevation, intensity);

            MapPCUtil.FireChangedNotification(true);

            isClassifiedChanged = isElevationChanged = isIntensityChanged = false;
        }
        #endregion

#endregion // Event response

#region Common Function
        /// <summary>
        /// Splits [dMin, dMax] into iRulesCount equal ranges and colours them by linear
        /// interpolation from colorFrom to colorTo, with the first rule exactly colorFrom and the
        /// last exactly colorTo. Returns an empty list when dMin is not below dMax or the count is
        /// below 1. For example, 4 rules from red 0 to red 255 give red 0, 85, 170 and 255, because
        /// the channel arithmetic uses integers and divides by count - 1.
        /// </summary>
        List<StyleRule> GenerateRulesWithEvenDistributionAlgorithm(
            System.Windows.Media.Color colorFrom,
            System.Windows.Media.Color colorTo,
            double dMin,
            double dMax,
            int iRulesCount)
        {
            List<StyleRule> rules = new List<StyleRule>();

            if (dMin >= dMax || iRulesCount < 1)
            {
                return rules;
            }

            for (int i = 0; i < iRulesCount; i++)
            {
                StyleRule rule = new StyleRule();
                System.Windows.Media.Color uiColor = colorFrom;

                if (0 != i)
                {
                    if (iRulesCount - 1 == i)
                    {
                        uiColor = colorTo;
                    }
                    else
                    {
                        // Integer division truncates toward zero: from 200 to 50 over 3 rules, the
                        // middle rule gets 200 + (-150 * 1) / 2 = 125.
                        uiColor = System.Windows.Media.Color.FromRgb(
                            (byte)System.Math.Abs(colorFrom.R + (colorTo.R - colorFrom.R) * i / (iRulesCount - 1)),
                            (byte)System.Math.Abs(colorFrom.G + (colorTo.G - colorFrom.G) * i / (iRulesCount - 1)),
                            (byte)System.Math.Abs(colorFrom.B + (colorTo.B - colorFrom.B) * i / (iRulesCount - 1)));
                    }
                }

                rule.color = MediaColorToAutoCADColor(uiColor);

                if (0 == i)
                {
                    rule.minValue = dMin;
                }
                else
                {
                    // Each step is (dMax - dMin) / iRulesCount, and rule i starts i steps above
                    // dMin; 0 to 10 over 4 rules gives starts 0, 2.5, 5 and 7.5, so each rule
                    // begins where the previous one ends.
                    rule.minValue = dMin + (dMax - dMin) / iRulesCount * i;
                }

                // The last maximum is set to dMax exactly, so floating-point rounding in the step
                // cannot leave a gap at the top of the range.
                if (iRulesCount - 1 == i)
                {
                    rule.maxValue = dMax;
                }
                else
                {
                    rule.maxValue = dMin + (dMax - dMin) / iRulesCount * (i + 1);
                }

                rules.Add(rule);
            }

            return rules;
        }

        /// <summary>
        /// Accepts 1 to 4096. When parsing fails iRules is 0, so the range check rejects it as
        /// well.
        /// </summary>
        bool IsRuleNumberValid(string input, out int iRules)
        {
            bool bIsValid = int.TryParse(input, out iRules);

            if (iRules < 1 || iRules > 4096)
            {
                bIsValid = false;
            }

            return bIsValid;
        }

        /// <summary>
        /// Truncates the text after the decimal point to iPrecision digits without rounding.
        /// Example: 1.23456789 with precision 6 gives "1.234567". A value of -1 keeps the text as
        /// is. A value of 0 also removes the trailing dot. Text in exponent form such as "1E-07"
        /// or "1.5E-07" is not changed.
        /// </summary>
        string CroppedDouble(double dInput, int iPrecision)
        {
            char DoubleDot = '.';

            // Works on the default ToString text, which depends on the current culture; where the
            // decimal separator is not a dot, no dot is found and the text is returned unchanged.
            string strResult = dInput.ToString();

            if (-1 != iPrecision)
            {
                int iDotLocation = strResult.IndexOf(DoubleDot);
                if (-1 != iDotLocation && -1 == strResult.IndexOf('E'))
                {
                    // Counts the characters after the dot beyond iPrecision. For "1.23456789"
                    // (length 10, dot at index 1) with precision 6, that is 10 - 1 - 6 - 1 = 2
                    // characters removed.
                    int iRemovedCharCount = strResult.Length - iDotLocation - iPrecision - 1;

                    if (iRemovedCharCount > 0)
                    {
                        strResult = strResult.Substring(0, strResult.Length - iRemovedCharCount);
                    }

                    if (0 == iPrecision)
                    {
                        strResult = strResult.TrimEnd(new char[] { DoubleDot });
                    }
                }
            }

            return strResult;
        }

        /// <summary>
        /// Fixed format with up to 17 optional decimals, so 1E-07 is shown as 0.0000001 and 12 as
        /// 12, never in exponent form.
        /// </summary>
        string NonScientificDouble(double dInput)
        {
            string format = "#0.#################";
            return dInput.ToString(format);
        }

#endregion // Common function
    }
}
