/*
 * A grid column whose Width is pinned to its FixedWidth value. The Width metadata is overridden
 * with a coercion callback that returns FixedWidth, so resizing or other assignments to Width are
 * coerced back, and changing FixedWidth re-runs that coercion. The default FixedWidth of NaN
 * leaves Width as NaN, the auto-size setting.
 */
using System.Windows;
using System.Windows.Controls;

namespace Autodesk.Gis.Map.Workflow.Services
{

    public class FixedWidthColumn : GridViewColumn
    {
        // Using a DependencyProperty as the backing store for FixedWidth.  This enables animation, styling, binding, etc...
        public static readonly DependencyProperty FixedWidthProperty;

        static FixedWidthColumn()
        {
            FixedWidthProperty = DependencyProperty.Register("FixedWidth", typeof(double), typeof(FixedWidthColumn), new FrameworkPropertyMetadata(double.NaN, OnFixedWidthChanged));
            WidthProperty.OverrideMetadata(typeof(FixedWidthColumn), new FrameworkPropertyMetadata(null, OnCoerceWidth));
        }


        public double FixedWidth
        {
            get { return (double)GetValue(FixedWidthProperty); }
            set { SetValue(FixedWidthProperty, value); }
        }


        /// <summary>
        /// Re-coercing Width makes a new FixedWidth take effect immediately.
        /// </summary>
        private static void OnFixedWidthChanged(DependencyObject o, DependencyPropertyChangedEventArgs e)
        {
            FixedWidthColumn column = o as FixedWidthColumn;
            if (column != null)
                column.CoerceValue(WidthProperty);
        }


        private static object OnCoerceWidth(DependencyObject o, object baseValue)
        {
            FixedWidthColumn column = o as FixedWidthColumn;
            if (column != null)
                return column.FixedWidth;
            return baseValue;
        }
    }

}
