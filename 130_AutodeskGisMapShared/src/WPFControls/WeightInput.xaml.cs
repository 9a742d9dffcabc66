using System.Windows;
using System.Windows.Controls;

using Autodesk.Gis.Map.ToolUtils;
using System.Globalization;
using System.Windows.Input;

namespace Autodesk.Gis.Map.Shared.WPFControls
{
    /// <summary>
    /// Interaction logic for WeightInput.xaml
    /// </summary>
    public partial class WeightInput : Window
    {
        private double weight;
        /// <summary>
        /// Get the weight number
        /// </summary>
        public double Weight
        {
            get 
            {
                return weight;
            }
        }

        /// <summary>
        /// The constructor
        /// </summary>
        public WeightInput()
        {
            InitializeComponent();
            Icon = Icons.MapWpfIcon;
            // OK stays disabled until the text box holds at least one character.
            btnOK.IsEnabled = false;
            this.editWeight.TextChanged += new TextChangedEventHandler(editWeight_TextChanged);
        }

        /// <summary>
        /// Handle the wpf text changed event
        /// </summary>
        /// <param name="sender">the event sende</param>
        /// <param name="e">the event data</param>
        void editWeight_TextChanged(object sender, TextChangedEventArgs e)
        {
            if (string.IsNullOrEmpty(editWeight.Text))
            {
                btnOK.IsEnabled = false;
                return;
            }

            btnOK.IsEnabled = true;
        }

        /// <summary>
        /// Handle the wpf OK button click event
        /// </summary>
        /// <param name="sender">the event sende</param>
        /// <param name="e">the event data</param>
        private void btnOK_Click(object sender, RoutedEventArgs e)
        {
            double val;
            // Parsing uses the current culture. NumberStyles.Float allows a sign, a decimal point,
            // an exponent and surrounding spaces, but no group separators. If parsing fails,
            // weight keeps its prior value and the dialog stays open.
            if (double.TryParse(this.editWeight.Text, NumberStyles.Float, NumberFormatInfo.CurrentInfo, out val))
            {
                weight = val;
                // A zero or negative entry becomes 1.0; for example, "-3" yields 1.0.
                if (weight <= 0.0)//in case that user input 0 weight
                {
                    weight = 1.0;
                }
            }
            else
            {
                return;
            }
            DialogResult = true;
        }

        /// <summary>
        /// Handle the wpf cancel button click event
        /// </summary>
        /// <param name="sender">the event sende</param>
        /// <param name="e">the event data</param>
        private void btnCancel_Click(object sender, RoutedEventArgs e)
        {
            DialogResult = false;
        }

        private void editWeight_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {
            // Input is accepted only if every character is a digit, or the whole input is one of
            // the culture's number symbols.
            e.Handled = !AreAllValidNumericChars(e.Text);
            base.OnPreviewTextInput(e);
        }

        private bool AreAllValidNumericChars(string str)
        {
            bool ret = true;

            // Each separator, sign or symbol passes only when it arrives on its own, as it does
            // when typed one key at a time.
            if (str == NumberFormatInfo.CurrentInfo.CurrencyDecimalSeparator  ||
                str == NumberFormatInfo.CurrentInfo.CurrencyGroupSeparator    ||
                str == NumberFormatInfo.CurrentInfo.CurrencySymbol            ||
                str == NumberFormatInfo.CurrentInfo.NegativeSign              ||
                str == NumberFormatInfo.CurrentInfo.NegativeInfinitySymbol    ||
                str == NumberFormatInfo.CurrentInfo.NumberDecimalSeparator    ||
                str == NumberFormatInfo.CurrentInfo.NumberGroupSeparator      ||
                str == NumberFormatInfo.CurrentInfo.PercentDecimalSeparator   ||
                str == NumberFormatInfo.CurrentInfo.PercentGroupSeparator     ||
                str == NumberFormatInfo.CurrentInfo.PercentSymbol             ||
                str == NumberFormatInfo.CurrentInfo.PerMilleSymbol            ||
                str == NumberFormatInfo.CurrentInfo.PositiveInfinitySymbol    ||
                str == NumberFormatInfo.CurrentInfo.PositiveSign)
            {
                return ret;
            }
            int len = str.Length;
            for (int i = 0; i < len; ++i)
            {
                char ch = str[i];
                ret &= char.IsDigit(ch);
            }
            return ret;
        }

        private void editWeight_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            // WPF text boxes do not route Space through PreviewTextInput, so Space is suppressed
            // here.
            if (e.Key == Key.Space)
            {
                e.Handled = true;
            }
            base.OnPreviewKeyDown(e);
        }
    }
}
