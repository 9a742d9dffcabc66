/*
 * Keeps a slider and a color string in step so the slider edits only the alpha channel. A new
 * Color string is parsed into the cached _color and its alpha byte becomes the slider Value.
 * Moving the slider writes the clamped value into _color.A and converts the color back into the
 * Color string. _bInitializing stops the first parsed color from being written back through the
 * Color setter while Value is being set.
 */
using System;
using System.Text;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using Autodesk.Gis.UI.EnhancedStyleEditor.Converters;
using Autodesk.Windows;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.View.Controls
{
    public class AlphaSlider : SliderControl
    {
        public static readonly DependencyProperty ColorProperty = DependencyProperty.Register(
            "Color", typeof(string), typeof(AlphaSlider), new PropertyMetadata(OnColorChanged));

        /// <summary>
        /// Parses the new string, caches the whole color, and moves the slider to its alpha. Parse
        /// failures are swallowed, which leaves _color and Value as they were.
        /// </summary>
        protected static void OnColorChanged(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {
            if (args.NewValue == null)
                return;

            AlphaSlider slider = obj as AlphaSlider;
            if (slider == null)
                return;

            if (slider._bInitializing)
                return;

            //since we are going to handle the value, we won't pass the original event to the base class.
            string newString = args.NewValue.ToString();
            newString = newString.Trim();

            try
            {
                slider._color = (Color)slider._converter.Convert(newString, typeof(string), null, null);
                // A null old value means this is the first color assigned. The flag makes the
                // Color setter ignore the write-back that setting Value triggers.
                if (args.OldValue == null)
                {
                    //The purpose to set this is to avoid the alphaslider backward upadate the color editor.
                    //when the value is null.
                    slider._bInitializing = true;
                }

                slider.Value = slider._color.A;
                slider._bInitializing = false;
            }
            catch
            { 
            }
        }

        protected override void OnValueChanged(double oldValue, double newValue)
        {
            base.OnValueChanged(oldValue, newValue);

            // The value is truncated and then clamped to a byte: 127.9 gives 127, 300 gives 255,
            // and -3 gives 0.
            int nValueInt = (int)newValue;
            if (nValueInt < 0)
            {
                nValueInt = 0;
            }
            else if (nValueInt > 255)
            {
                nValueInt = 255;
            }

            _color.A = (byte)nValueInt;
            try
            {
                // Rebuilds the full color string with the new alpha while keeping the cached RGB.
                // A failed conversion leaves Color unchanged.
                string value = _converter.ConvertBack(_color, typeof(Color), null, null).ToString();
                this.Color = value;
            }
            catch
            { 
            }
        }

        private Autodesk.Gis.UI.EnhancedStyleEditor.Converters.StringToColorConverter _converter = new StringToColorConverter();

        public string Color
        {
            get
            {
                return (string)this.GetValue(AlphaSlider.ColorProperty);
            }
            set
            {
                // The guard covers only code that goes through this wrapper. WPF bindings set
                // ColorProperty directly.
                if (!_bInitializing)
                {
                    this.SetValue(AlphaSlider.ColorProperty, value);
                }
            }
        }

        /// <summary>
        /// The last parsed color. Its RGB is reused each time the alpha changes.
        /// </summary>
        private Color _color;
        private bool _bInitializing;

        public AlphaSlider()
        { 
        }
    }
}
