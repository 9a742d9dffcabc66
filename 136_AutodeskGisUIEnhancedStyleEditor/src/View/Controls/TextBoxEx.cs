/*
 * A WPF TextBox that edits one numeric symbol parameter held by its SymbolParameter view model.
 * KeyDown lets through only digits, signs, the decimal point and a few control keys. A valid
 * number goes to the view model on every text change, and again when keyboard focus, logical
 * focus, mouse capture or stylus capture is lost. Escape, or text that cannot be applied, reverts
 * the box by having the view model re-announce its value. When the parameter holds an expression,
 * the box becomes italic and unfocusable and shows the expression as its tooltip, and a left click
 * opens the expression dialog.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using Autodesk.Gis.UI.StyleEditor;

using Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel;
using Autodesk.Gis.ObjectModels.SymbolDefinition;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.View.Controls
{
    public class TextBoxEx : TextBox
    {
        public TextBoxEx()
            : base()
        {
            // Editing, commit and cancel are all wired here, so every instance behaves the same
            // without any XAML event setup.
            MouseLeftButtonUp += TextBoxEx_MouseLeftButtonUp;
            TextChanged += TextBoxEx_TextChanged;
            LostFocus += TextBoxEx_LostFocus;
            LostMouseCapture +=TextBoxEx_LostMouseCapture;
            LostStylusCapture += TextBoxEx_LostStylusCapture;
            LostKeyboardFocus += TextBoxEx_LostKeyboardFocus;
            KeyDown += TextBoxEx_KeyDown;
        }

        void TextBoxEx_KeyDown(object sender, KeyEventArgs e)
        {
            // Cancel and Return are acted on but not marked handled, so the key still travels on
            // to other handlers.
            if (e.Key == Key.Cancel || e.Key == Key.Escape)
            {
                OnCancelInput();
                return;
            }
            else if (e.Key == Key.Return || e.Key == Key.Return)
            {
                // Apply the input data
                OnReturnInput();
                return;
            }
            else if ((e.Key == Key.RightShift) || (e.Key == Key.LeftShift) || (e.Key == Key.Tab))
            {
                return;
            }
            // Because && binds tighter than ||, this passes an unshifted main-keyboard period, and
            // a numpad decimal key whatever the Shift state.
            if (!isKeyShiftPressed() && e.Key == Key.OemPeriod || e.Key == Key.Decimal)
            {
                return;
            }
            // Suppress all the non-number type characters
            e.Handled = false;  // Allow the key input
            // Shift plus a top-row digit types a symbol rather than a digit, so that combination
            // is suppressed while a plain digit passes.
            if ((e.Key >= Key.D0) && (e.Key <= Key.D9))
            {
                if (isKeyShiftPressed())
                {
                    e.Handled = true;   // Suppress the key input
                    return;
                }
            }
            else if ((e.Key >= Key.NumPad0) && ((e.Key <= Key.NumPad9)))
            {
                return;
            }
            else if (e.Key == Key.Add)  // the plus pressed on the num pad
            {
                return;
            }
            else if (e.Key == Key.Subtract) // the minus pressed on the num pad
            {
                return;
            }
            else if (e.Key == Key.NumLock)
            {
                return;
            }
            else if (e.Key == Key.OemPlus) // the plus on the main keypad
            {
                return;
            }
            else if (e.Key == Key.OemMinus) // the minus on the mainl keypad
            {
                return;
            }
            else
            {
                
                // Any key not matched above, letters for example, is suppressed. Shift and Tab
                // were let through earlier so that shifted keys and focus moves keep working.
                e.Handled = true;   // Suppress the key input
            }
        }

        /// <summary>
        /// Reads the live state of both Shift keys rather than the event's modifiers, so either
        /// side counts.
        /// </summary>
        bool isKeyShiftPressed()
        {
            return (Keyboard.GetKeyStates(Key.RightShift) & KeyStates.Down) == KeyStates.Down
                || (Keyboard.GetKeyStates(Key.LeftShift) & KeyStates.Down) == KeyStates.Down;
        }

        #region TextChanged
        /// <summary>
        /// The base call raises TextChanged first, so TextBoxEx_TextChanged restyles before the
        /// value is pushed. Partial input such as "-" is neither applied nor reverted here; it
        /// waits for a focus or capture loss.
        /// </summary>
        protected override void OnTextChanged(TextChangedEventArgs e)
        {
            base.OnTextChanged(e);

            if (DataContext != null)
            {
                // When enter a double value, make the data apply to object
                if (Text.IsDouble() || (AllowEmptyInput && string.IsNullOrEmpty(Text.Trim())))
                {
                    OnReturnInput();
                }
            }
        }
        #endregion

        #region Cancel and apply the user inputs
        public virtual void OnCancelInput()
        {
            // Reset the orignal value to the text box
            SetTextFromSourceData();
        }

        /// <summary>
        /// Shared commit path for the typing, Return, focus-loss and capture-loss routes, so it can
        /// run several times for one edit.
        /// </summary>
        public virtual void OnReturnInput()
        {
            if (SymbolParameter != null)
            {
                if (Text.IsDouble())
                {
                    double doubleValue = Double.Parse(Text);

                    // Update the value of the data source
                    if (!SymbolParameter.ValueForTextBox.EqualsValue(doubleValue))
                    {
                        SymbolParameter.ValueWithScaleAndUnit = Text;
                    }
                }
                else
                {
                    // Whitespace-only input counts as empty. Empty input is written as
                    // string.Empty only when AllowEmptyInput is true; otherwise it, like any other
                    // non-numeric text, is reverted to the source value.
                    if (AllowEmptyInput && string.IsNullOrEmpty(Text.Trim()))
                    {
                        SymbolParameter.ValueWithScaleAndUnit = string.Empty;
                    }
                    else
                    {
                        // Ignore the command to this mode
                        SetTextFromSourceData();
                    }
                }
            }
        }
        /// <summary>
        /// Keyboard focus, logical focus, mouse capture and stylus capture losses all commit, so
        /// leaving the box by any route applies or reverts the text.
        /// </summary>
        private void TextBoxEx_LostKeyboardFocus(object sender, KeyboardFocusChangedEventArgs e)
        {
            OnReturnInput();
        }

        private void TextBoxEx_LostStylusCapture(object sender, StylusEventArgs e)
        {
            OnReturnInput();
        }

        private void TextBoxEx_LostMouseCapture(object sender, MouseEventArgs e)
        {
            OnReturnInput();
        }

        private void TextBoxEx_LostFocus(object sender, RoutedEventArgs e)
        {
            OnReturnInput();
        }
        #endregion
        
        #region Expression process events
        private void TextBoxEx_TextChanged(object sender, TextChangedEventArgs e)
        {
            if(SymbolParameter != null)
            {
                // Restyling only when the text equals the view model's display value means a
                // source refresh updates the look, while half-typed text does not.
                if (Text == SymbolParameter.ValueForTextBox)
                {
                    SetTextBoxStyle();
                }
            }
        }

        private void TextBoxEx_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            if (SymbolParameter != null)
            {
                // 1. Test MouseLeftButtonClick on the expression text
                if (this.IsValueExpression(DataType.Real, SymbolParameter.ValueWithScaleAndUnit))
                {
                    // The dialog is modal or not by the view model's own code; either way the text
                    // and style are resynced afterwards in case the expression changed.
                    SymbolParameter.ShowExpressionDialog();

                    // reset the text box value if changed
                    SetTextFromSourceData();
                }
            }
        }        
        #endregion
        
        #region Set value data
        /// <summary>
        /// The non-focusable state keeps the user from typing over an expression; the only edit
        /// route left is the click that opens the dialog.
        /// </summary>
        void SetTextBoxStyle()
        {
            if (SymbolParameter == null)
            {
                return;
            }
            // It will be the "invalid value" temporarily for calculation value
            if (!string.IsNullOrEmpty(SymbolParameter.ValueForTextBox)
                && this.IsValueExpression(DataType.Real, SymbolParameter.ValueWithScaleAndUnit))
            {
                this.ToolTip = SymbolParameter.ValueWithScaleAndUnit;
                this.FontStyle = FontStyles.Italic;
                this.Focusable = false;
            }
            else
            {
                this.ToolTip = null;
                this.FontStyle = FontStyles.Normal;
                this.Focusable = true;
            }

        }
        /// <summary>
        /// This never assigns Text itself. A refresh is requested only when the text differs, and
        /// the style is then recomputed in both cases.
        /// </summary>
        void SetTextFromSourceData()
        {
            if (SymbolParameter != null)
            {
                if (Text != SymbolParameter.ValueForTextBox)
                {
                    // setting the property may result in the new value being rejected due to constraints.
                    // In this case, we use NotifyPropertyChanged to refresh the value to what it was.
                    SymbolParameter.NotifyValueWithUnitPropertyChanged();
                }

                // Set text box style after update the value
                SetTextBoxStyle();
            }
        }
        #endregion

        #region Dependency Properties
        /// <summary>
        /// Defaults to false, so a blank box reverts unless a binding turns this on.
        /// </summary>
        public bool AllowEmptyInput
        {
            get { return (bool)GetValue(AllowEmptyInputProperty); }
            set { SetValue(AllowEmptyInputProperty, value); }
        }     

        public SymbolParameterViewModel SymbolParameter
        {
            get
            {
                return GetValue(SymbolParameterViewModelProperty) as SymbolParameterViewModel;
            }
            set
            {
                SetValue(SymbolParameterViewModelProperty, value);
            }
        }
        
        /// <summary>
        /// Changing this only re-runs SetTextBoxStyle. The tooltip shown comes from the parameter's
        /// expression, not from this value.
        /// </summary>
        public string ToolTipValue   // Text Box with ToolTip
        {
            get
            {

                return GetValue(ToolTipValueProperty) as string;
            }
            set
            {
                SetValue(ToolTipValueProperty, value);
            }
        }
    
        /// <summary>
        /// Registered under the name "SymbolParameter", which is the name bindings must use. A new
        /// view model at once resyncs text and style through the callback below.
        /// </summary>
        public static readonly DependencyProperty SymbolParameterViewModelProperty =
            DependencyProperty.Register(
                "SymbolParameter",
                typeof(SymbolParameterViewModel),
                typeof(TextBoxEx),
                new PropertyMetadata(SymbolParameterViewModelPropertyChanged)
                );

        public static readonly DependencyProperty ToolTipValueProperty =
            DependencyProperty.Register(
                "ToolTipValue",
                typeof(string),
                typeof(TextBoxEx),
                new PropertyMetadata(ToolTipValuePropertyChanged)
                );

        public static readonly DependencyProperty AllowEmptyInputProperty =
            DependencyProperty.Register(
            "AllowEmptyInput",
            typeof(bool),
            typeof(TextBoxEx),
            new PropertyMetadata(false));

        /// <summary>
        /// The cast guard means the callback does nothing for any object that is not a TextBoxEx.
        /// </summary>
        private static void SymbolParameterViewModelPropertyChanged(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {
            TextBoxEx ctrl = obj as TextBoxEx;
            if (ctrl != null)
            {
                ctrl.SetTextFromSourceData();
            }
        }

        private static void ToolTipValuePropertyChanged(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {

            TextBoxEx ctrl = obj as TextBoxEx;
            if (ctrl != null)
            {
                ctrl.SetTextBoxStyle();
            }

        }
        #endregion

    }
}
