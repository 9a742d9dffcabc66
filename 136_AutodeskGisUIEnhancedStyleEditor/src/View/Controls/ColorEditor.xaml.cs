/*
 * Shows a parameter override's color value either as raw text or as a color picker, depending on
 * whether the value parses as hex. The editor listens to the bound view model's PropertyChanged
 * and refreshes only when "Value" changes. Each refresh copies the value into ValueTextBox. A
 * value that is not hex shows that text box. A hex value shows ValueCombo with the converted color
 * instead.
 */
using System;
using System.Text;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media;
using System.Windows.Media.Animation;
using Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel;
using Autodesk.Gis.UI.EnhancedStyleEditor.Converters;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.View.Controls
{
    /// <summary>
    /// Interaction logic for ColorEditor.xaml
    /// </summary>
    public partial class ColorEditor : UserControl
    {
        private StringToColorConverter _converter = new StringToColorConverter();

        public ColorEditor()
        {
            this.InitializeComponent();
        }

		public static readonly DependencyProperty ColorParameterOverrideProperty = DependencyProperty.Register(
			"ColorParameterOverride", typeof(ParameterOverrideViewModel), typeof(ColorEditor),
			new PropertyMetadata(ColorPropertyChanged));

        /// <summary>
        /// Moves the PropertyChanged subscription from the old view model to the new one, so edits
        /// to the old one stop updating this editor. A null new value only unsubscribes the old one.
        /// </summary>
        private static void ColorPropertyChanged(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {
            ColorEditor editor = obj as ColorEditor;
            if (editor == null)
            {
                return;
            }

            ParameterOverrideViewModel oldModel = args.OldValue as ParameterOverrideViewModel;
            if (oldModel != null)
            {
                oldModel.PropertyChanged -= editor.ParameterValueChanged;
            }

            // A null new value is reached only after the old handler has been removed.
            if (editor.ColorParameterOverride == null)
            { 
                return;
            }

            editor.ColorParameterOverride.PropertyChanged += editor.ParameterValueChanged;

            // Shows the new model's value right away rather than waiting for its next change.
            editor.OnValueChanged();
        }

		public ParameterOverrideViewModel ColorParameterOverride
		{
			get { return this.GetValue(ColorParameterOverrideProperty) as ParameterOverrideViewModel; }
			set { this.SetValue(ColorParameterOverrideProperty, value); }
		}

        private void ParameterValueChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if (e.PropertyName == "Value")
            {
                this.OnValueChanged();
            }
        }

        private void OnValueChanged()
        { 
            // ValueTextBox doubles as the last value shown. An unchanged value skips the
            // visibility switch and the color conversion.
            if (this.ValueTextBox.Text == this.ColorParameterOverride.Value) { return; }

            this.ValueTextBox.Text = this.ColorParameterOverride.Value;

            if (this.IsExpression())
            {
                this.ValueTextBox.Visibility = Visibility.Visible;
                this.ValueCombo.Visibility = Visibility.Collapsed;
            }
            else
            {
                this.ValueCombo.Visibility = Visibility.Visible;
                this.ValueTextBox.Visibility = Visibility.Collapsed;
                // Reached only when the value parsed as hex, so the converter receives a hex
                // string.
                this.ValueCombo.SelectedColor = (Color)_converter.Convert(this.ColorParameterOverride.Value,
                    typeof(Color), null, System.Globalization.CultureInfo.CurrentCulture);
            }
        }

        /// <summary>
        /// Whether or not the value is an expression instead of an hex value.
        /// </summary>
        protected bool IsExpression()
        {
            try
            {
                // Every "0x" is removed, not only a leading one. For example, "0xFF00FF00" becomes
                // "FF00FF00", which parses, so the method returns false. More than eight hex
                // digits overflow UInt32, and that counts as an expression.
                string textValue = this.ColorParameterOverride.Value.Replace("0x", ""); //Needed to convert
                Convert.ToUInt32(textValue, 16);
                return false;
            }
            catch (Exception)
            {
                return true;
            }
        }

    }
}
