/*
 * A text-box editor for numeric property values. Typed input is limited to digits or a lone sign,
 * infinity or per-mille symbol, and Space keys are swallowed. Up and down buttons step the number
 * by one, and text longer than twelve characters is reformatted when the box loads. Every text
 * change stores the raw text as PropertyValue and raises OnPropertyValueChanged with the
 * PropertyInfo. Only the two-argument constructor attaches the input filters, and only the
 * parameterless one sets MaxLength.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Reflection;
using System.Globalization;
using Autodesk.Gis.Map.Workflow.Services;

namespace Autodesk.Gis.Map.Workflow.ComponentModel.UITypeEditors
{
    /// <summary>
    /// Interaction logic for NumericEditor.xaml
    /// </summary>
    public partial class NumericEditor : UserControl, IUITypeEditorControl
    {
        /// <summary>
        /// Caps the box's length in the parameterless constructor and is the threshold above which
        /// FormatText rewrites the text.
        /// </summary>
        const int MaxLen = 12;
        /// <summary>
        /// Exponent notation with three decimals and at least three exponent digits, for example
        /// 12345678901234 becomes "1.235E+013".
        /// </summary>
        const string NumericFormat = "E03";
        const string Dot = ".";
        object propValue;
        PropertyInfo propInfo;
        public event PropertyValueChangeHandler OnPropertyValueChanged;

        /// <summary>
        /// Gets keyboard shortcut target, used for High Contrast Mode.
        /// </summary>
        public UIElement KeyboardShortcutTarget
        {
            get
            {
                return numberTextBox;
            }
        }

        public object PropertyValue
        {
            get
            {
                return propValue;
            }
        }

        public NumericEditor()
            : base()
        {
            this.InitializeComponent();
            this.numberTextBox.MaxLength = MaxLen;
            this.numberTextBox.Loaded += new RoutedEventHandler(NumEditBox_Loaded);
            this.numberTextBox.TextChanged += new TextChangedEventHandler(numberTextBox_TextChanged);
        }

        void numberTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            // The stored value is the text string itself, so listeners receive "3.5", not the
            // number 3.5.
            propValue = numberTextBox.Text;

            if (OnPropertyValueChanged != null)
            {
                OnPropertyValueChanged(this, new PropertyEventArgs(propInfo, propValue));
            }
        }

        public NumericEditor(PropertyInfo propInfo, object propValue)
            : base()
        {
            this.InitializeComponent();
            this.propValue = propValue;
            this.propInfo = propInfo;

            this.numberTextBox.Loaded += new RoutedEventHandler(NumEditBox_Loaded);
            // Text is assigned before TextChanged is attached, so loading the initial value raises
            // no change event.
            if (null != propValue)
            {
                numberTextBox.Text = ReflectionUtils.GetPropertyValue(propValue);
            }
            this.numberTextBox.TextChanged += new TextChangedEventHandler(numberTextBox_TextChanged);
            this.numberTextBox.PreviewTextInput += new TextCompositionEventHandler(numberTextBox_PreviewTextInput);
            this.numberTextBox.PreviewKeyDown += new KeyEventHandler(numberTextBox_PreviewKeyDown);
        }

        private void NumEditBox_Loaded(object sender, RoutedEventArgs e)
        {
            // Runs after TextChanged is attached, so if formatting alters the text the change is
            // reported to listeners.
            this.numberTextBox.Text = FormatText(this.numberTextBox.Text);            
        }

        /// <summary>
        /// When a dot falls within the first 12 characters and the text has no exponent, it is simply cut to 12 characters.
        /// Otherwise it is parsed and written in E03 form. Unparsable text becomes "0.000E+000".
        /// </summary>
        private static string FormatText(string input)
        {
            // Text of twelve characters or fewer is returned unchanged. Example: "12345.678901234"
            // (15 characters, dot at index 5, no exponent) is cut to "12345.678901".
            // "1234567890123" has no dot, so it is parsed and becomes "1.235E+012".
            string output = input;
            if (input.Length > MaxLen)
            {
                int dotPos = input.IndexOf(Dot);

                if ((-1 != dotPos) && (dotPos < MaxLen) && (-1 == input.IndexOfAny(new char[] { 'E', 'e' })))
                {
                    try
                    {
                        output = input.Substring(0, MaxLen);
                    }
                    catch
                    {
                    }
                }
                else
                {
                    double temp = 0;
                    double.TryParse(input, out temp);
                    output = temp.ToString(NumericFormat);
                }                
            }
            return output;
        }

        private void IncreaseButton_Click(object sender, RoutedEventArgs e)
        {
            this.IncreaseNum(true);
        }

        private void DecreaseButton_Click(object sender, RoutedEventArgs e)
        {
            this.IncreaseNum(false);
        }

        /// <summary>
        /// Text that cannot be parsed counts as 0. A decreased result below -1 is discarded, so stepping down
        /// stops at -1.
        /// </summary>
        private void IncreaseNum(bool increase)
        {
            // Example: text "0" decreased gives -1, which is kept. Text "-1" decreased gives -2,
            // which fails the test, so the text stays "-1". Increases are always kept, and the
            // result goes through FormatText.
            double temp = 0;
            double.TryParse(this.numberTextBox.Text, out temp);
            temp += (increase) ? 1 : -1;
            if (temp >= -1 || increase)
            this.numberTextBox.Text = FormatText(temp.ToString());
        }

        private void numberTextBox_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {
            // Marking the event handled keeps the whole composition out of the box if any
            // character fails. A decimal point is not in the accepted set, so typing "." is
            // blocked.
            e.Handled = !AreAllValidNumericChars(e.Text);
            base.OnPreviewTextInput(e);
        }

        private bool AreAllValidNumericChars(string str)
        {
            bool ret = true;
            // Compares against the whole input, so a sign passes only when it arrives on its own.
            // A composition such as "-5" fails on its '-' in the digit loop. An empty string
            // passes because the loop never runs.
            if (str == System.Globalization.NumberFormatInfo.CurrentInfo.NegativeSign ||
                            str == System.Globalization.NumberFormatInfo.CurrentInfo.NegativeInfinitySymbol ||
                            str == System.Globalization.NumberFormatInfo.CurrentInfo.PerMilleSymbol ||
                            str == System.Globalization.NumberFormatInfo.CurrentInfo.PositiveInfinitySymbol ||
                            str == System.Globalization.NumberFormatInfo.CurrentInfo.PositiveSign)
            {
                return ret;
            }

            int count = str.Length;
            for (int i = 0; i < count; i++)
            {
                char c = str[i];                
                ret &= char.IsDigit(c);                
            }
            return ret;
        }

        void numberTextBox_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Space)
            {
                // 'Space' from Numeric Keypad does not activate TextInput event so we need to suppress it from KeyDown
                e.Handled = true;
            }
            base.OnPreviewKeyDown(e);
        }

    }
}
