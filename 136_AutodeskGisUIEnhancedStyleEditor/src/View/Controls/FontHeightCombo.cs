/*
 * Numeric combo for text heights that places eight presets, from 1 to 14, ahead of any items the
 * base NumericCombo adds, and accepts only positive numbers.
 */
namespace Autodesk.Gis.UI.EnhancedStyleEditor.View.Controls
{
    public class FontHeightCombo:NumericCombo
    {
        public FontHeightCombo()
            : base()
        {
            this.Items.Insert(0, 1.0);
            this.Items.Insert(1, 2.0);
            this.Items.Insert(2, 3.0);
            this.Items.Insert(3, 4.0);
            this.Items.Insert(4, 8.0);
            this.Items.Insert(5, 10.0);
            this.Items.Insert(6, 12.0);
            this.Items.Insert(7, 14.0);
            AllowOnlyPositiveNumbers = true;
        }
    }
}
