/*
 * Lets the user edit a copy of the tracker options, so the caller's options object is left as it
 * is. Radio buttons, the precision combo box and the MGRS ID checkbox write into the copy as soon
 * as they change, while the description and DMS checkboxes are copied only when OK is pressed. The
 * Loaded handler fills the controls from the copy, fills the combo box with localized precision
 * names mapped back to enum member names, and builds the MGRS preview strings.
 * UpdateMgrsPreviewData rebuilds those previews, and the combo box handler looks up the cached
 * previews.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows;
using System.Windows.Controls;

namespace Autodesk.Gis.Map.CoordinateSystem.Tracker
{
    /// <summary>
    /// Interaction logic for TrackerOptionsWindow.xaml
    /// </summary>
    public partial class TrackerOptionsWindow : Window
    {
        /// <summary>
        /// Working copy made by the copy constructor; every handler edits this copy, never the
        /// options passed in.
        /// </summary>
        private TrackerOptions m_optionsTemp;
        private TrackerControlsGroup m_group;
        /// <summary>
        /// Maps each localized precision name shown in the combo box back to its resource name,
        /// which is also the enum member name that the selection handler parses. Dictionary.Add
        /// throws if two resource strings localize to the same text.
        /// </summary>
        private Dictionary<string, string> m_dictResourceValueToResourceName = new Dictionary<string, string>();
        private Dictionary<string, byte> m_dictResourceValueToLetteringScheme = new Dictionary<string, byte>();
        /// <summary>
        /// One preview string per precision level. It is rebuilt by UpdateMgrsPreviewData and read
        /// without rebuilding on a combo box selection change.
        /// </summary>
        private Dictionary<enumMrgsPrecisionLevel, string> m_dictPrecisionToPreview = new Dictionary<enumMrgsPrecisionLevel, string>();
        
        public TrackerOptionsWindow(TrackerOptions optionsSource, TrackerControlsGroup group)
        {
            m_optionsTemp = new TrackerOptions(optionsSource);
            m_group = group;

            InitializeComponent();

            // Controls are initialized on Loaded, once the XAML elements exist, rather than in the
            // constructor.
            this.Loaded += new RoutedEventHandler(TrackerOptionsWindow_Loaded);
        }

        /// <summary>
        /// Get the options that were changed
        /// </summary>
        public TrackerOptions Options
        {
            // Returns the copy, including changes made by the live handlers even if the dialog was
            // cancelled, so callers should check the dialog result before using it.
            get { return m_optionsTemp; }
        }

        /// <summary>
        /// Rebuild the MGRS preview strings and show the one for the current precision level
        /// </summary>
        public void UpdateMgrsPreviewData()
        {
            string mgrsGridAndSquareID = "";
            string districtIDSquare = "";
            // Left null on purpose; in C# concatenating a null string adds nothing, so the
            // previews get no suffix unless a scheme label is chosen below.
            string sSquaresExtra = null;

            // When the grid and square ID is excluded, the prefix stays empty. For example, the 1
            // meter preview is then just "4062906250", and the 6x8 degrees preview is an empty
            // string.
            if (m_optionsTemp.IncludeMgrsGridAndSquareID)
            {
                // Trace: lettering scheme 0 and MGRS by CS at 1 meter gives "10S" + "EH" +
                // "4062906250" + " (AA)" = "10SEH4062906250 (AA)".
                mgrsGridAndSquareID = "10S";

                //use the district name corresponding to the default AA/AL scheme
                if (m_group.GetMgrsLetteringScheme() == 0)
                {
                    districtIDSquare = "EH";
                    // The scheme label is appended only when the group is MGRS by CS or is not
                    // MGRS at all.
                    if (m_group.IsMgrsByCS() || !m_group.IsMgrs())
                    {
                        sSquaresExtra = " (AA)";
                    }
                }
                else
                {
                    districtIDSquare = "ET";
                    if (m_group.IsMgrsByCS() || !m_group.IsMgrs())
                    {
                        sSquaresExtra = " (AL)";
                    }
                }
            }

            // Cleared first because Add throws on an existing key, and this method runs on every
            // toggle of the ID checkbox.
            m_dictPrecisionToPreview.Clear();

            // Each coarser level drops one digit from each half of the numeric part: 10 digits,
            // then 8, 6, 4, 2, then none.
            m_dictPrecisionToPreview.Add(enumMrgsPrecisionLevel.Precision1Meter, mgrsGridAndSquareID + districtIDSquare + "4062906250" + sSquaresExtra);
            m_dictPrecisionToPreview.Add(enumMrgsPrecisionLevel.Precision10Meters, mgrsGridAndSquareID + districtIDSquare + "40620625" + sSquaresExtra);
            m_dictPrecisionToPreview.Add(enumMrgsPrecisionLevel.Precision100Meters, mgrsGridAndSquareID + districtIDSquare + "406062" + sSquaresExtra);
            m_dictPrecisionToPreview.Add(enumMrgsPrecisionLevel.Precision1Kilometer, mgrsGridAndSquareID + districtIDSquare + "4006" + sSquaresExtra);
            m_dictPrecisionToPreview.Add(enumMrgsPrecisionLevel.Precision10Kilometers, mgrsGridAndSquareID + districtIDSquare + "40" + sSquaresExtra);
            m_dictPrecisionToPreview.Add(enumMrgsPrecisionLevel.Precision100Kilometers, mgrsGridAndSquareID + districtIDSquare + sSquaresExtra);
            // The coarsest level shows only the grid zone, with no square letters and no scheme
            // label.
            m_dictPrecisionToPreview.Add(enumMrgsPrecisionLevel.Precision6x8Degrees, mgrsGridAndSquareID);

            string value = "";

            // The current precision selects which preview is shown. A level outside these seven
            // keys leaves value null.
            m_dictPrecisionToPreview.TryGetValue(m_optionsTemp.MrgsPrecisionLevel, out value);
            textMgrsPreview.Text = value;
        }

        /// <summary>
        /// Initialize UI state based on what was passed in
        /// </summary>
        public void TrackerOptionsWindow_Loaded(object sender, RoutedEventArgs e)
        {
            // Select the correct digitization position

            string buttonName = "Center";

            // Maps the stored position to the radio button name. Any value that matches no case
            // keeps "Center". The same names serve as resource keys for the label and the
            // tooltips.
            switch (m_optionsTemp.DigitizationPosition)
            {
                case (int)enumCoordinatePosition.eCenterPosition:
                    buttonName = "Center";
                    break;

                case (int)enumCoordinatePosition.eMiddleRight:
                    buttonName = "RightCenter";
                    break;

                case (int)enumCoordinatePosition.eTopCenter:
                    buttonName = "CenterTop";
                    break;

                case (int)enumCoordinatePosition.eTopRight:
                    buttonName = "RightTop";
                    break;

                case (int)enumCoordinatePosition.eTopLeft:
                    buttonName = "LeftTop";
                    break;

                case (int)enumCoordinatePosition.eBottomCenter:
                    buttonName = "CenterBottom";
                    break;

                case (int)enumCoordinatePosition.eBottomRight:
                    buttonName = "RightBottom";
                    break;

                case (int)enumCoordinatePosition.eBottomLeft:
                    buttonName = "LeftBottom";
                    break;

                case (int)enumCoordinatePosition.eMiddleLeft:
                    buttonName = "LeftCenter";
                    break;
            }

            // If no element has that name, no radio button is checked, but the label below is
            // still set.
            RadioButton button = (RadioButton)this.FindName(buttonName);
            if (button != null)
            {
                button.IsChecked = true;
            }
            labelDigitizationLocation.Text = LocalizedStrings.GetString(buttonName);

            checkDisplayDescriptions.IsChecked = m_optionsTemp.DisplayCoordinateSystemDescription;
            checkFormatDMS.IsChecked = m_optionsTemp.FormatLonLatAsDMS;
            checkIncludeMgrsGridAndSquareID.IsChecked = m_optionsTemp.IncludeMgrsGridAndSquareID;

            //add the values from the "enumMrgsPrecisionLevel" into the combo box
            //these listed out here for the purpose of being displayed in their specific order

            string resourceName = "Precision1Meter";
            // Items are added one by one so the combo box lists them from finest to coarsest
            // precision.
            string localizedString = LocalizedStrings.GetString(resourceName);
            m_dictResourceValueToResourceName.Add(localizedString, resourceName);
            comboMgrsPrecisionLevel.Items.Add(localizedString);

            resourceName = "Precision10Meters";
            localizedString = LocalizedStrings.GetString(resourceName);
            m_dictResourceValueToResourceName.Add(localizedString, resourceName);
            comboMgrsPrecisionLevel.Items.Add(localizedString);

            resourceName = "Precision100Meters";
            localizedString = LocalizedStrings.GetString(resourceName);
            m_dictResourceValueToResourceName.Add(localizedString, resourceName);
            comboMgrsPrecisionLevel.Items.Add(localizedString);

            resourceName = "Precision1Kilometer";
            localizedString = LocalizedStrings.GetString(resourceName);
            m_dictResourceValueToResourceName.Add(localizedString, resourceName);
            comboMgrsPrecisionLevel.Items.Add(localizedString);

            resourceName = "Precision10Kilometers";
            localizedString = LocalizedStrings.GetString(resourceName);
            m_dictResourceValueToResourceName.Add(localizedString, resourceName);
            comboMgrsPrecisionLevel.Items.Add(localizedString);

            resourceName = "Precision100Kilometers";
            localizedString = LocalizedStrings.GetString(resourceName);
            m_dictResourceValueToResourceName.Add(localizedString, resourceName);
            comboMgrsPrecisionLevel.Items.Add(localizedString);

            resourceName = "Precision6x8Degrees";
            localizedString = LocalizedStrings.GetString(resourceName);
            m_dictResourceValueToResourceName.Add(localizedString, resourceName);
            comboMgrsPrecisionLevel.Items.Add(localizedString);

            //set the initial selection of the combo box
            comboMgrsPrecisionLevel.SelectedItem = LocalizedStrings.GetString(m_optionsTemp.MrgsPrecisionLevel.ToString());

            // Builds the preview strings only after the combo box and the checkbox states have
            // been filled in.
            UpdateMgrsPreviewData();
        }

        private void radioDigitizationLocation_ToolTipOpening(object sender, ToolTipEventArgs e)
        {
            // The tooltip text is looked up on each opening, using the radio button's name as the
            // resource key.
            RadioButton radio = (RadioButton)sender;
            ((RadioButton)sender).ToolTip = LocalizedStrings.GetString(radio.Name);
        }

        private void radioDigitizationLocation_Checked(object sender, RoutedEventArgs e)
        {
            RadioButton radio = (RadioButton)sender;

            // The reverse of the mapping in the Loaded handler. An unrecognized name falls back to
            // the center position.
            switch (radio.Name)
            {
                case "LeftTop":
                    m_optionsTemp.DigitizationPosition = (int)enumCoordinatePosition.eTopLeft;
                    break;
                case "CenterTop":
                    m_optionsTemp.DigitizationPosition = (int)enumCoordinatePosition.eTopCenter;
                    break;
                case "RightTop":
                    m_optionsTemp.DigitizationPosition = (int)enumCoordinatePosition.eTopRight;
                    break;
                case "LeftCenter":
                    m_optionsTemp.DigitizationPosition = (int)enumCoordinatePosition.eMiddleLeft;
                    break;
                case "Center":
                    m_optionsTemp.DigitizationPosition = (int)enumCoordinatePosition.eCenterPosition;
                    break;
                case "RightCenter":
                    m_optionsTemp.DigitizationPosition = (int)enumCoordinatePosition.eMiddleRight;
                    break;
                case "LeftBottom":
                    m_optionsTemp.DigitizationPosition = (int)enumCoordinatePosition.eBottomLeft;
                    break; ;
                case "CenterBottom":
                    m_optionsTemp.DigitizationPosition = (int)enumCoordinatePosition.eBottomCenter;
                    break;
                case "RightBottom":
                    m_optionsTemp.DigitizationPosition = (int)enumCoordinatePosition.eBottomRight;
                    break;
                default:
                    m_optionsTemp.DigitizationPosition = (int)enumCoordinatePosition.eCenterPosition;
                    break;
            }

            labelDigitizationLocation.Text = LocalizedStrings.GetString(radio.Name);
        }

        private void radioDigitizationLocation_Unchecked(object sender, RoutedEventArgs e)
        {
        }

        private void comboMgrsPrecisionLevel_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // SelectedItem is the localized text, so it is turned back into a resource name
            // through the dictionary filled on Loaded.
            string value = (string)comboMgrsPrecisionLevel.SelectedItem;
            string resourceName = "";

            if (m_dictResourceValueToResourceName.TryGetValue(value, out resourceName))
            {
                // The resource name is the enum member name. For example, "Precision10Meters"
                // parses to enumMrgsPrecisionLevel.Precision10Meters.
                m_optionsTemp.MrgsPrecisionLevel = (enumMrgsPrecisionLevel)Enum.Parse(enumMrgsPrecisionLevel.Precision1Meter.GetType(), resourceName);
            }

            string valueOut = "";
            // Only the level changed, so the cached previews are still valid and need no rebuild.
            m_dictPrecisionToPreview.TryGetValue(m_optionsTemp.MrgsPrecisionLevel, out valueOut);
            textMgrsPreview.Text = valueOut;
        }

        private void checkIncludeMgrsGridAndSquareID_Checked(object sender, RoutedEventArgs e)
        {
            // The prefix and the scheme label both depend on this flag, so all previews are
            // rebuilt.
            m_optionsTemp.IncludeMgrsGridAndSquareID = true;
            UpdateMgrsPreviewData();
        }

        private void checkIncludeMgrsGridAndSquareID_Unchecked(object sender, RoutedEventArgs e)
        {
            m_optionsTemp.IncludeMgrsGridAndSquareID = false;
            UpdateMgrsPreviewData();
        }

        private void btnOk_Click(object sender, RoutedEventArgs e)
        {
            //we only set the checkbox based values because the
            //others are set in real time (on change events)
            m_optionsTemp.DisplayCoordinateSystemDescription = checkDisplayDescriptions.IsChecked.Value;
            m_optionsTemp.FormatLonLatAsDMS = checkFormatDMS.IsChecked.Value;

            // Setting DialogResult closes a window shown with ShowDialog, and that call returns
            // true.
            this.DialogResult = true;
        }

        private void btnCancel_Click(object sender, RoutedEventArgs e)
        {
            // Returning false tells the caller to ignore Options, whose copy may already hold
            // changes made by the live handlers.
            this.DialogResult = false;
        }

        private void btnHelp_Click(object sender, EventArgs e)
        {
            // Opens the help topic named by this identifier.
            Autodesk.AutoCAD.ApplicationServices.Application.InvokeHelp(
                null,
                "coordinate_tracker_options_dialog_box");
        }
    }
}
