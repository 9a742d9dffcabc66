/*
 * Shows a colour as a combo's sole item: setting SelectedColor replaces the items with one swatch
 * of that colour and selects it.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.View.Controls
{
    /// <summary>
    /// The colour a colour parameter holds, shown as a swatch (the colour editor's combo).
    /// </summary>
    public class ColorCombo : ComboBox
    {
        /// <summary>
        /// Default Transparent; the callback runs only when the value changes, so until a colour is
        /// set the combo holds no item.
        /// </summary>
        public static readonly DependencyProperty SelectedColorProperty = DependencyProperty.Register(
            "SelectedColor", typeof(Color), typeof(ColorCombo), new PropertyMetadata(Colors.Transparent, OnSelectedColorChanged));

        public Color SelectedColor
        {
            get { return (Color)GetValue(SelectedColorProperty); }
            set { SetValue(SelectedColorProperty, value); }
        }

        private static void OnSelectedColorChanged(DependencyObject obj, DependencyPropertyChangedEventArgs args)
        {
            ColorCombo combo = (ColorCombo)obj;
            // Clearing first keeps exactly one swatch; selecting it makes the closed combo show
            // it.
            combo.Items.Clear();
            combo.Items.Add(new Border { Width = 40, Height = 12, Background = new SolidColorBrush((Color)args.NewValue) });
            combo.SelectedIndex = 0;
        }
    }
}
