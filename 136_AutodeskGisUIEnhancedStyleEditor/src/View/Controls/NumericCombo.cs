using System.Globalization;
using System.Windows.Controls;
using System.Windows.Input;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.View.Controls
{
    /// <summary>
    /// An editable combo of numbers: typed text that is no number (or, where only positive numbers
    /// are allowed, not above zero) is put back to the selected value when the combo loses focus.
    /// </summary>
    public class NumericCombo : ComboBox
    {
        public NumericCombo()
        {
            IsEditable = true;
        }

        public bool AllowOnlyPositiveNumbers { get; set; }

        public bool IsValidNumber(string text)
        {
            double value;
            if (!double.TryParse(text, NumberStyles.Float, CultureInfo.CurrentCulture, out value))
                return false;
            return !AllowOnlyPositiveNumbers || value > 0;
        }

        protected override void OnLostKeyboardFocus(KeyboardFocusChangedEventArgs e)
        {
            if (!IsValidNumber(Text))
                Text = SelectedItem != null ? SelectedItem.ToString() : string.Empty;
            base.OnLostKeyboardFocus(e);
        }
    }
}
