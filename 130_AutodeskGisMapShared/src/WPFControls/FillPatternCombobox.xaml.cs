/*
 * Builds a combo box of fill patterns whose entries are localized display strings, and converts
 * between the selected entry and a pattern name. The constructor loads the markup, registers a
 * display string for every FillStyle member with EnumLocalizer, and adds those strings to the
 * inner combo box in enum order. The Pattern property maps the selected display string back to a
 * FillStyle and returns its member name. On set, it maps a name to its display string. Selection
 * changes are forwarded through this control's own SelectionChanged event.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using Microsoft.Win32;

using Autodesk.Gis.Map.ToolUtils;
using Autodesk.Spatial.Studio.UI;
using Autodesk.Spatial.Studio.UI.StyleEditor;
using Autodesk.Gis.ObjectModels.LayerDefinition;


namespace Autodesk.Gis.Map.Shared.WPFControls
{
    /// <summary>
    /// Interaction logic for FillPatternComboBox.xaml
    /// </summary>
    public partial class FillPatternComboBox : UserControl
    {
        /// <summary>
        /// Holds the localized display strings in FillStyle order, matching the order of the combo
        /// box entries; it stays null until InitItems runs.
        /// </summary>
        string[] fillPatternNames = null;

        #region Enums use to cast the code to string for patterns

        /// <summary>
        /// Member names are the pattern names that Pattern reads and writes, and also the suffixes
        /// of the "FillPattern." resource keys, so renaming a member changes both. Member order
        /// sets the order of the combo box entries, and None must stay first because the Pattern
        /// getter treats index 0 as no pattern.
        /// </summary>
        internal enum FillStyle
        {
            None,
            Solid,
            Horizontal,
            Vertical,
            Diagonal45,
            Diagonal135,
            Cross,
            DiagonalCross,
            ANGLE,
            BOX,
            BRASS,
            BRICK,
            BRSTONE,
            CLAY,
            CORK,
            CROSS_2,
            DASH,
            DOLMIT,
            DOTS,
            EARTH,
            ESCHER,
            FLEX,
            GRASS,
            GRATE,
            HEX,
            HONEY,
            HOUND,
            INSUL,
            MUDST,
            NET3,
            PLAST,
            PLASTI,
            SACNCR,
            SQUARE,
            STARS,
            STEEL,
            SWAMP,
            TRANS,
            TRIANG,
            ZIGZAG,
            AR_B816,
            AR_B816C,
            AR_B88,
            AR_BRELM,
            AR_BRSTD,
            AR_CONC,
            AR_HBONE,
            AR_PARQ1,
            AR_RROOF,
            AR_RROOF_90,
            AR_RSHKE,
            AR_RSHKE_90,
            AR_RSHKE_180,
            AR_RSHKE_270,
            AR_SAND,
            ANSI31,
            ANSI32,
            ANSI33,
            ANSI34,
            ANSI35,
            ANSI36,
            ANSI37,
            ANSI38,
            ISO02W100,
            ISO03W100,
            ISO04W100,
            ISO05W100,
            ISO06W100,
            ISO07W100,
            ISO08W100,
            ISO09W100,
            ISO10W100,
            ISO11W100,
            ISO12W100,
            ISO13W100,
            ISO14W100,
            ISO15W100,
            ShapeFill12,
            ShapeFill13,
            ShapeFill14,
            ShapeFill15,
            ShapeFill16,
            ShapeFill17,
            ShapeFill18,
            ShapeFill19,
            ShapeFill20,
            ShapeFill21,
            ShapeFill22,
            ShapeFill23,
            ShapeFill24,
            ShapeFill25,
            ShapeFill26,
            ShapeFill27,
            ShapeFill28,
            ShapeFill29,
            ShapeFill30,
            ShapeFill31,
            ShapeFill32,
            ShapeFill33,
            ShapeFill34,
            ShapeFill35,
            ShapeFill36,
            ShapeFill37,
            ShapeFill38,
            ShapeFill39,
            ShapeFill40,
            ShapeFill41,
            ShapeFill42,
            ShapeFill43,
            ShapeFill44,
            ShapeFill45,
            ShapeFill46,
            ShapeFill47,
            ShapeFill48,
            ShapeFill49,
            ShapeFill50,
            ShapeFill51,
            ShapeFill52,
            ShapeFill53,
            ShapeFill54,
            ShapeFill55,
            ShapeFill56,
            ShapeFill57,
            ShapeFill58,
            ShapeFill59,
            ShapeFill60,
            ShapeFill61,
            ShapeFill62,
            ShapeFill63,
            ShapeFill64,
            ShapeFill65,
            ShapeFill66,
            ShapeFill67,
            ShapeFill68,
            ShapeFill69,
            ShapeFill70,
            ShapeFill71
        };
        #endregion

        /// <summary>
        /// Constructor for the FillPatternCombobox
        /// </summary>
        public FillPatternComboBox()
        {
            InitializeComponent();

            // Must follow InitializeComponent, since InitItems adds entries to ComboBoxMain, which
            // the markup creates.
            InitItems();
        }

        #region Getter and Setter
        public string Pattern
        {
            get
            {
                // Index -1 (nothing selected) and index 0 (the None entry) both yield an empty
                // string.
                if (ComboBoxMain.SelectedIndex <= 0)
                    return string.Empty;

                // The entry is a display string, so EnumLocalizer turns it back into a member; for
                // example the entry at index 1 is Solid's display string and the getter returns
                // "Solid".
                FillStyle fillStyle = (FillStyle)EnumLocalizer.GetEnumValue (typeof(FillStyle), ComboBoxMain.SelectedItem.ToString());
                return Enum.GetName(typeof(FillStyle), fillStyle);
            }
            set
            {
                // Enum.IsDefined with a string matches a member name exactly, case included; an
                // empty or unknown name leaves the current selection unchanged.
                if (value.Length > 0 && Enum.IsDefined(typeof(FillStyle), value))
                {
                    FillStyle fillStyle = (FillStyle)Enum.Parse(typeof(FillStyle), value);
                    // Selects by setting the combo box text to the member's display string, the
                    // same string InitItems added as an entry.
                    ComboBoxMain.Text = EnumLocalizer.GetDisplayValue(fillStyle);
                }
            }

        }
        #endregion

        #region Private helper methods

        private void InitItems()
        {
            // Display strings must be registered before the loop below asks EnumLocalizer for
            // them.
            SetUpEnumTable();

            int index = 0;
            // GetNames only sizes the array here; each slot is overwritten with the display string
            // of the member at the same position.
            fillPatternNames = Enum.GetNames(typeof(FillStyle));
            foreach (FillStyle fillStyle in Enum.GetValues(typeof(FillStyle)))
            {
                fillPatternNames[index++] = EnumLocalizer.GetDisplayValue(fillStyle);
                ComboBoxMain.Items.Add (EnumLocalizer.GetDisplayValue(fillStyle));
            }
        }

        private void SetUpEnumTable()
        {
            foreach (FillStyle fillStyle in Enum.GetValues(typeof(FillStyle)))
            {
                // Looks up the resource key made of "FillPattern." plus the member name, e.g.
                // "FillPattern.Solid".
                EnumLocalizer.SetDisplayValue(fillStyle, LocalizedStrings.GetString("FillPattern." + Enum.GetName(typeof(FillStyle), fillStyle)));
            }

        }
        #endregion

        #region SelectionChanged event and method

        /// <summary>
        /// Raised with the inner combo box's SelectionChangedEventArgs whenever it has a selected
        /// entry.
        /// </summary>
        public event System.EventHandler SelectionChanged;

        protected virtual void OnSelectionChanged(SelectionChangedEventArgs e)
        {
            if (SelectionChanged != null)
                SelectionChanged(this, e);
        }

        private void ComboBoxMain_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // A change that leaves nothing selected is not forwarded.
            if (-1 == ComboBoxMain.SelectedIndex)
                return;

            OnSelectionChanged(e);
        }
        #endregion

    }
}
