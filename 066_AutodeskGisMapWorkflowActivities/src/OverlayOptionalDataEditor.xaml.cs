/*
 * Fills a WPF panel with an Overlay activity's optional settings and sends each user edit to the
 * owning MapInputEditor. Each combo box and text box is tied to one activity property: it stores
 * that property's PropertyInfo in its Tag, shows the current value, and is listed in the editor's
 * PropertyControls under that PropertyInfo. Change handlers read the Tag to report the edited
 * property and its new text through RecordPropertyValueChange, so this control writes nothing to
 * the activity itself. A check box turns the floor and ceiling tolerance boxes and the suggest
 * button on or off together.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Reflection;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.Services.Utilities;
using System.ComponentModel;
using System.Globalization;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Resource;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// Overlay Option Data Editor 
    /// </summary>
    public partial class OverlayOptionalDataEditor : UserControl
    {
        /// <summary>
        /// Overlay property names; each serves as the reflection lookup key and also selects which
        /// activity value is shown in the matching control.
        /// </summary>
        private const string lengthTolerance = "LengthTolerance";
        private const string floorTolerance = "FloorTolerance";
        private const string ceilingTolerance = "CeilingTolerance";
        private const string sliverUnit = "SliverUnit";
        private const string ordinateUnit = "OrdinateUnit";
        private const string outputProperties = "OutputProperties";

        private MapInputEditor parentWindow;
        private Overlay activity;


        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="inputEditor">The Win input data editor.</param>
        /// <param name="activity">The activity which launches the Win input data editor for user to specify its optional data.</param>
        public OverlayOptionalDataEditor(MapInputEditor inputEditor, Overlay activity)
        {
            // The parent editor and activity are stored before the Init calls, because those calls
            // read the activity and register controls with the editor.
            InitializeComponent();
            this.parentWindow = inputEditor;
            this.activity = activity;

            InitComboBox(sliverUnit, this.SilverUnitComboBox);
            InitComboBox(ordinateUnit, this.OrdinateUnitComboBox);
            InitComboBox(outputProperties, this.OutputComboBox);

            InitTextBox(lengthTolerance, this.LengthToleranceTextBox);
            InitTextBox(floorTolerance, this.FloorToleranceTextBox);
            InitTextBox(ceilingTolerance, this.CeilingToleranceTextBox);

            this.suggestButton.IsEnabled = false; // "Suggest ... " button is disabled for now.
        }


        /// <summary>
        /// The Tag holds the PropertyInfo so the shared TextChanged handler knows which property a
        /// box edits; a name that matches none of the branches leaves the box empty.
        /// </summary>
        private void InitTextBox(string propName, TextBox tb)
        {
            PropertyInfo pi = ActivityHelper.GetPropertyInfo(activity.GetType().GetProperties(), propName);
            tb.Tag = pi;

            if (propName == lengthTolerance)
            {
                // Values are shown through ToString, so formatting follows the current culture.
                tb.Text = activity.LengthTolerance.ToString();
            }
            else if (propName == floorTolerance)
            {
                tb.Text = activity.FloorTolerance.ToString();
            }
            else if (propName == ceilingTolerance)
            {
                tb.Text = activity.CeilingTolerance.ToString();
            }
           
            // The handler is attached after the text is set, so filling in the initial value is
            // not reported as a user change.
            tb.TextChanged += new TextChangedEventHandler(tb_TextChanged);
            parentWindow.PropertyControls[pi] = tb;

        }

        /// <summary>
        /// Reports the raw text; parsing it into the property's type is left to the parent editor.
        /// </summary>
        private void tb_TextChanged(object sender, TextChangedEventArgs e)
        {
            TextBox tb = e.OriginalSource as TextBox;
            if (tb != null)
            {
                PropertyInfo pi = tb.Tag as PropertyInfo;
                parentWindow.RecordPropertyValueChange(new PropertyEventArgs(pi, tb.Text));
            }

        }

        /// <summary>
        /// Items are the display strings EnumTypeConverter gives for the property's enum type in
        /// the current UI culture, listed in the order of the dictionary's keys.
        /// </summary>
        private void InitComboBox(string propName, ComboBox cb)
        {
            PropertyInfo pi = ActivityHelper.GetPropertyInfo(activity.GetType().GetProperties(), propName);
            cb.Tag = pi;

            Dictionary<Enum, string> enums = EnumTypeConverter.GetValues(pi.PropertyType, CultureInfo.CurrentUICulture);
            ComboBoxItem item;
            foreach (Enum en in enums.Keys)
            {
                item = new ComboBoxItem();
                item.Content = enums[en];
                cb.Items.Add(item);
            }

            object val = null;
            if (propName == sliverUnit)
            {
                val = activity.SliverUnit;
            }
            else if (propName == ordinateUnit)
            {
                val = activity.OrdinateUnit;
            }
            else if (propName == outputProperties)
            {
                val = activity.OutputProperties;
            }

            // The current value is turned into a display string with the type's converter and
            // assigned to Text, so the combo shows the entry whose content matches that string.
            if (val != null)
            {
                TypeConverter converter = TypeDescriptor.GetConverter(pi.PropertyType);
                if (converter != null)
                {
                    cb.Text = converter.ConvertToString(null, CultureInfo.CurrentUICulture, val);
                }
            }

            // Subscribed after the initial value is set, so the first fill does not record a
            // change.
            cb.SelectionChanged += new SelectionChangedEventHandler(cb_SelectionChanged);
            parentWindow.PropertyControls[pi] = cb;
        }

        /// <summary>
        /// Events with no added item, such as a selection being cleared, are ignored; the recorded
        /// value is the chosen item's display string, not the enum value.
        /// </summary>
        private void cb_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            ComboBox combo = e.OriginalSource as ComboBox;
            if (combo != null && e.AddedItems.Count > 0)
            {
                string val = (e.AddedItems[0] as ComboBoxItem).Content.ToString();

                parentWindow.RecordPropertyValueChange(new PropertyEventArgs(combo.Tag as PropertyInfo, val));
            }
        }

        /// <summary>
        /// Checked disables the two sliver tolerance boxes and the suggest button; unchecked
        /// enables all three, including the suggest button the constructor turned off.
        /// </summary>
        private void DisableSliverCheckBox_Clicked(object sender, RoutedEventArgs e)
        {
            CheckBox cb = e.OriginalSource as CheckBox;
            if (cb != null)
            {
                if (cb.IsChecked.Value == true) // check box is checked, and the sliver tolerance text box is disabled.
                {
                    this.suggestButton.IsEnabled = false;
                    this.FloorToleranceTextBox.IsEnabled = false;
                    this.CeilingToleranceTextBox.IsEnabled = false;
                }
                else
                {
                    this.suggestButton.IsEnabled = true;
                    this.FloorToleranceTextBox.IsEnabled = true;
                    this.CeilingToleranceTextBox.IsEnabled = true;
                }
            }
        }



    }
}
