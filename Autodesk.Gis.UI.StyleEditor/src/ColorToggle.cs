using System.Windows;
using System.Windows.Controls.Primitives;
using System.Windows.Media;

namespace Autodesk.Gis.UI.StyleEditor
{
    /// <summary>A colour swatch of a colour palette: a toggle button showing the colour it stands for (Fill).</summary>
    public class ColorToggle : ToggleButton
    {
        public static readonly DependencyProperty FillProperty =
            DependencyProperty.Register("Fill", typeof(Brush), typeof(ColorToggle), new PropertyMetadata(null, OnFillChanged));

        public Brush Fill
        {
            get { return (Brush)GetValue(FillProperty); }
            set { SetValue(FillProperty, value); }
        }

        private static void OnFillChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            ((ColorToggle)d).Background = (Brush)e.NewValue;
        }
    }
}
