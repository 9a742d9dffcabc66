/*
 * Drop-down color chooser whose state is the SelectedColor string, which holds either a hex ARGB
 * value or an expression. Every way of choosing a color just assigns SelectedColor: the palette
 * toggles, the default and no-color buttons, the host color picker and the expression editor. The
 * change callback then decides what to show. A hex value checks the matching palette toggle and
 * fills the swatch preview. Anything else shows the expression preview and raises the bubbling
 * ToolTipChanged event with a parameter tooltip.
 */
using Autodesk.Gis.UI.EnhancedStyleEditor.Converters;
using Autodesk.Gis.UI.StyleEditor;
using Autodesk.Gis.UI.ExpressionEditor;


namespace Autodesk.Gis.UI.EnhancedStyleEditor.View.Controls
{
    using System;
    using System.Text;
    using System.Globalization;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Media;
    using System.Windows.Controls.Primitives;


    public partial class ColorDropDownPopup : Popup
    {
        const string hexPrefix = "0x";
        public ColorDropDownPopup()
        {
            InitializeComponent();
        }

        public static readonly DependencyProperty ParameterNameProperty =
            DependencyProperty.Register("ParameterName", typeof(string), typeof(ColorDropDownPopup), new PropertyMetadata(new PropertyChangedCallback(OnParameterNameChanged)));      

        public static readonly DependencyProperty StyleContextProperty =
            DependencyProperty.Register("StyleContext", typeof(IStyleEditorContext), typeof(ColorDropDownPopup));        

        public static readonly DependencyProperty SelectedColorProperty =
                DependencyProperty.Register("SelectedColor", typeof(string), typeof(ColorDropDownPopup), new PropertyMetadata(new PropertyChangedCallback(OnSelectedColorChanged)));

        public static readonly DependencyProperty ShowExpressionPanelProperty =
                DependencyProperty.Register("ShowExpressionPanel", typeof(bool), typeof(ColorDropDownPopup), new PropertyMetadata(true, new PropertyChangedCallback(OnSelectedColorChanged)));

        public IStyleEditorContext StyleContext
        {
            get
            {
                GetValue(StyleContextProperty);
                return GetValue(StyleContextProperty) as IStyleEditorContext;
            }
            set { SetValue(StyleContextProperty, value); }
        }


        public string SelectedColor
        {
            get { return GetValue(SelectedColorProperty) as string; }
            set { SetValue(SelectedColorProperty, value); }
        }

        public string ParameterName
        {
            get { return GetValue(ParameterNameProperty) as string; }
            set { SetValue(ParameterNameProperty, value); }
        }

        /// <summary>
        /// Reruns the color refresh so the expression tooltip picks up the new parameter name. The
        /// refresh reads SelectedColor from the popup rather than the name from args, and it stops
        /// only when the new name is null.
        /// </summary>
        protected static void OnParameterNameChanged(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {
            OnSelectedColorChanged(obj, args);
        }

        protected static void OnSelectedColorChanged(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {
            // A null new value stops here, so clearing SelectedColor to null leaves the previews
            // and palette as they were. An empty string instead falls through and is replaced by
            // the no-color string.
            if (args.NewValue == null)
            {
                return;
            }

            ColorDropDownPopup popup = obj as ColorDropDownPopup;

            if (popup == null)
            {
                return;
            }

            string colorStr = popup.SelectedColor;
            if (string.IsNullOrEmpty(colorStr))
            {
                colorStr = popup.GetNoColorString();
            }
            // Trimmed only for parsing; the tooltip below still shows the untrimmed SelectedColor.
            colorStr = colorStr.Trim();

            uint pickedColor = 0;
            // Any value that does not parse as hex, such as an expression, switches to the
            // expression preview instead of a swatch.
            if (!TryParseHexColorString(colorStr, out  pickedColor))
            {
                popup.SelectedColorPreview.Visibility = Visibility.Collapsed;
                popup.SelectedExpressionPreview.Visibility = Visibility.Visible;
           
                popup.RaiseToolTipChangedEvent(new ParameterTooltip(popup.ParameterName, popup.SelectedColor));
                return;
            }
            
            popup.RaiseToolTipChangedEvent(null);

            popup.SetColor(pickedColor);
        }

        void OnDefaultColor(object sender, RoutedEventArgs args)
        {
            // Opaque black: alpha FF and red, green and blue all 00, in the byte order SetColor
            // uses to split it.
            SelectedColor = "0xFF000000";
        }
       
        void OnMoreColors(object sender, RoutedEventArgs args)
        {
            // The popup closes before the modal picker opens; a cancelled pick leaves
            // SelectedColor unchanged.
            IsOpen = false;
            System.Drawing.Color? pickedColor = OnPickColor();
            if (pickedColor.HasValue)
            {
                SelectedColor = ColorExtension.ToHexString(pickedColor.Value);
            }
        }

        /// <summary>
        /// Any converter failure, for example an expression string that is not a color, falls back
        /// to opaque black, so the picker always gets a starting color.
        /// </summary>
        private System.Windows.Media.Color StringToColor(string color)
        {
            StringToColorConverter convert = new StringToColorConverter();
            try
            {
                return (System.Windows.Media.Color)convert.Convert(color, typeof(System.Windows.Media.Color), null, System.Globalization.CultureInfo.CurrentCulture);
            }
            catch
            {
                return System.Windows.Media.Colors.Black;
            }
        }

        /// <summary>
        /// Passes the current color to the color picker from StyleContext, copying the WPF Color
        /// into a System.Drawing.Color channel by channel. An empty returned color counts as cancel
        /// and yields null.
        /// </summary>
        protected virtual System.Drawing.Color? OnPickColor()
        {
            Color color= StringToColor(SelectedColor);
            System.Drawing.Color originalColor = System.Drawing.Color.FromArgb(color.A, color.R, color.G, color.B);
            System.Drawing.Color newColor = StyleContext.InvokeColorPicker(originalColor);
            if (newColor.IsEmpty)
            {
                return null;
            }

            return newColor;
        }

        void OnExpression(object sender, RoutedEventArgs args)
        {
            IsOpen = false;

            string expStr = SelectedColor;
            uint pickedColor = 0;
            bool prefixMissed = false;

            // A bare hex value such as FF0000FF is shown to the editor as 0xFF0000FF so it reads
            // as a hex literal.
            if (TryParseHexColorString(expStr, out pickedColor))
            {
                if (!expStr.StartsWith(hexPrefix, StringComparison.InvariantCultureIgnoreCase))
                {
                    expStr = hexPrefix + expStr;
                    prefixMissed = true;
                }
            }

            ExpressionEditorUI expression = new ExpressionEditorUI(StyleContext.ExpressionEditorContext, expStr);
            expression.EvaluatorContext.ExpectedResultType= ExpectedResultType.Integer101Dec;
            if (expression.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                string colorStr = expression.ExpressionValue.Trim();
                // If the user confirms the value unchanged, the added prefix is stripped again,
                // turning 0xFF0000FF back into FF0000FF, so SelectedColor keeps its original form.
                // The length check keeps Substring in range.
                if (prefixMissed && colorStr == hexPrefix + SelectedColor)
                {
                    if (colorStr.Length > 2)
                    {
                        colorStr = colorStr.Substring(2, colorStr.Length - 2);
                    }
                }
                SelectedColor = colorStr;
            }
            expression.Dispose();
        }

        /// <summary>
        /// Bubbles ToolTipChanged up from this popup so an ancestor can show or clear the tooltip;
        /// a null element means clear.
        /// </summary>
        void RaiseToolTipChangedEvent(FrameworkElement toolTip)
        {
            ToolTipChangedEventArgs args = new ToolTipChangedEventArgs(ToolTipChangedEvent, this);
            args.ToolTip = toolTip;
            RaiseEvent(args);
        }

        /// <summary>
        /// Keeps at most one palette toggle checked through _toggle: checks the new toggle,
        /// unchecks the previous one if it differs, and closes the popup. A null toggle changes
        /// nothing.
        /// </summary>
        private void SetColorToggle(ColorToggle toggle)
        {
            if (toggle != null)
            {
                toggle.IsChecked = true;
                if (_toggle != null && _toggle != toggle)
                {
                    _toggle.IsChecked = false;
                }
                _toggle = toggle;
                IsOpen = false;
            }
        }

        public static readonly RoutedEvent ToolTipChangedEvent =
            EventManager.RegisterRoutedEvent("ToolTipChanged", RoutingStrategy.Bubble, typeof(ToolTipEventHandler), typeof(ColorDropDownPopup));

        public event ToolTipEventHandler ToolTipChanged
        {
            add { AddHandler(ToolTipChangedEvent, value); }
            remove { RemoveHandler(ToolTipChangedEvent, value); }
        }

        public bool ShowExpressionPanel
        {
            get { return (bool)GetValue(ShowExpressionPanelProperty); }
            set { SetValue(ShowExpressionPanelProperty, value); }
        }

        void OnNoColor(object sender, System.Windows.RoutedEventArgs e)
        {
            SelectedColor = this.GetNoColorString();
            IsOpen = false;
        }

        /// <summary>
        /// Last toggle checked through SetColorToggle; null until a palette color has been
        /// selected.
        /// </summary>
        ColorToggle _toggle = null;

        void OnColorClick(object sender, System.Windows.RoutedEventArgs args)
        {
            ColorToggle toggle = sender as ColorToggle;
            SetColorToggle(toggle);
            // Assigning SelectedColor runs the change callback, which finds this same toggle again
            // in SetColor. The sender must be a ColorToggle with a SolidColorBrush fill.
            SelectedColor = ColorExtension.ToHexString((toggle.Fill as SolidColorBrush).Color);
        }

        /// <summary>
        /// Splits a packed ARGB value into bytes; for example, 0xFF336699 gives A 255, R 51, G 102
        /// and B 153.
        /// </summary>
        void SetColor(uint color)
        {
            byte alpha = (byte)((color & 0xff000000) >> 24);
            byte red = (byte)((color & 0xff0000) >> 16);
            byte green = (byte)((color & 0xff00) >> 8);
            byte blue = (byte)(color & 0xff);
            System.Windows.Media.Color match = System.Windows.Media.Color.FromArgb(alpha, red, green, blue);

            // The foreach casts require every ColorPanel child to be a StackPanel of ColorToggle
            // items with solid fills. The matching toggle is checked and every other checked
            // toggle is unchecked; continue skips the uncheck for the match.
            foreach (StackPanel panel in ColorPanel.Children)
            {
                foreach (ColorToggle toggle in panel.Children)
                {
                    if ((toggle.Fill as SolidColorBrush).Color == match)
                    {
                        SetColorToggle(toggle);
                        SelectedColorPreview.Fill = new SolidColorBrush(match);
                        SelectedColorPreview.Visibility = Visibility.Visible;
                        SelectedExpressionPreview.Visibility = Visibility.Collapsed;
                        continue;
                    }

                    if (toggle.IsChecked != null && toggle.IsChecked.Value)
                    {
                        toggle.IsChecked = false;
                    }
                }
            }

            // Runs even when no palette entry matched, so a custom color still shows in the
            // preview with no toggle checked.
            SelectedColorPreview.Fill = new SolidColorBrush(match);
            SelectedColorPreview.Visibility = Visibility.Visible;
            SelectedExpressionPreview.Visibility = Visibility.Collapsed;
        }

        protected override void OnOpened(EventArgs e)
        {
            base.OnOpened(e);
            DefaultColorButton.Focus();
        }

        /// <summary>
        /// Accepts an optional 0x prefix in any case, but 0x alone fails. The rest is read as
        /// hexadecimal with invariant culture, so 255 parses as 0x255 (597), and FF0000 parses as
        /// 0x00FF0000, whose alpha is 0.
        /// </summary>
        private static bool TryParseHexColorString(string hexColorStr, out uint color)
        {
            color = 0;
            if(string.IsNullOrEmpty(hexColorStr))
            {
                return false;
            }

            string hexColor = hexColorStr;
            if (hexColorStr.StartsWith(hexPrefix, StringComparison.InvariantCultureIgnoreCase))
            {
                if (hexColorStr.Length <= 2)
                {
                    return false;
                }
                hexColor = hexColorStr.Substring(2, hexColorStr.Length - 2);
            }

            return uint.TryParse(hexColor, System.Globalization.NumberStyles.HexNumber, NumberFormatInfo.InvariantInfo, out color); 
        }
    }
}
