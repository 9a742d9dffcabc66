/*
 * Wraps a combo box that lists line weights for a length unit, each shown as a black sample bar
 * and a number. The first and last entries are fixed, and weight entries are always inserted
 * between them. Index 0 reads as weight -1, and choosing the last entry opens a WeightInput dialog
 * for a custom value. InitItem fills the list for the current unit, and changing Unit clears and
 * refills it. Each weight entry is a StackPanel whose Label carries the numeric weight in its Tag,
 * which LineWeight and the lookup read back. previousIndex records the last ordinary selection so
 * a cancelled dialog can restore it.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Shapes;

using Autodesk.Gis.ObjectModels.LayerDefinition;

namespace Autodesk.Gis.Map.Shared.WPFControls
{
    /// <summary>
    /// Specialized WPF combo box inherits from UserControl for line weight
    /// </summary>
    public partial class LineWeightComboBox : UserControl
    {
        private static Color Black = Color.FromRgb(0, 0, 0);
        private static Color White = Color.FromRgb(255, 255, 255);
        private LengthUnit unit = LengthUnit.Millimeter;
        /// <summary>
        /// Stroage the unit type
        /// </summary>
        public LengthUnit Unit
        {
            get { return unit; }
            set
            {
                unit = value;
                // Removes every entry between the fixed first and last ones, including custom
                // weights added earlier; InitItem then rebuilds the list for the new unit and
                // selects index 0.
                while (ComboBoxMain.Items.Count > 2)
                {
                    ComboBoxMain.Items.RemoveAt(1);
                }
                InitItem();
            }
        }

        /// <summary>
        /// Stroage the line weight
        /// </summary>
        public double LineWeight
        {
            get 
            {
                // Index 0 is the fixed first entry and stands for no weight.
                if (ComboBoxMain.SelectedIndex == 0)
                {
                    return -1;
                }
                StackPanel panel = (StackPanel)this.ComboBoxMain.SelectedValue;
                Label labelText = panel.Children[1] as Label;
                // Tag holds the double given to CreateItem; it is turned into text and parsed
                // back, both in the current culture.
                return double.Parse(labelText.Tag.ToString());
            }
            set
            {
                SetSelectedItem(value);
            }
        }

        /// <summary>
        /// Index of the last selection made without the dialog or through SetSelectedItem; starts
        /// at -1.
        /// </summary>
        int previousIndex=-1;

        /// <summary>
        /// Set the combobox select index with the weight
        /// </summary>
        /// <param name="value">the weight</param>
        private void SetSelectedItem(double value)
        {
            int index=IsLineWeightItemExist(value);
            if (-1 == index)//add item
            {
                // An unknown weight gets a new entry with a 10-high sample bar. CreateItem inserts
                // it just before the last entry, so after insertion it sits at Count - 2. For
                // example, with 13 entries (first, 11 millimeter weights, last) it lands at index
                // 12 and Count becomes 14.
                CreateItem(10,value);
                index = this.ComboBoxMain.Items.Count - 2;
            }
            this.ComboBoxMain.SelectedIndex = index;
            previousIndex = ComboBoxMain.SelectedIndex;
        }

        /// <summary>
        /// Test if the weight exist
        /// </summary>
        /// <param name="weight">the weight</param>
        /// <returns>the index of the item with the weight, or -1 if there is none</returns>
        private int IsLineWeightItemExist(double weight)
        {
            int ret = -1;
            // Scans only the weight entries, skipping index 0 and the last entry. The comparison
            // is exact, so a weight matches only if it equals the stored double bit for bit.
            for (int i = 1; i < this.ComboBoxMain.Items.Count - 1; i++)
            {
                StackPanel panel = (StackPanel)this.ComboBoxMain.Items[i];
                Label labelText = panel.Children[1] as Label;
                if (double.Parse(labelText.Tag.ToString()) == weight)
                {
                    ret = i;
                    break;
                }
            }
            return ret;
        }

        /// <summary>
        /// Create a weight item
        /// </summary>
        /// <param name="rectHeight">the height of the sample rectangle</param>
        /// <param name="weight">the weight</param>
        private void CreateItem(double rectHeight, double weight)
        {
            StackPanel panel = new StackPanel();
            panel.Margin = new Thickness(0, 1, 0, 1);
            panel.Orientation = Orientation.Horizontal;
            Rectangle rect = new Rectangle();
            rect.StrokeThickness = 1;
            // Bar height shows the weight visually; InitItem passes 1, 2, 3 and so on, so bars
            // thicken by one per row.
            rect.Height = rectHeight;
            rect.Width = 80;
            rect.Fill = new SolidColorBrush(Color.FromRgb(0, 0, 0));
            
            Label weightText = new Label();
            weightText.VerticalAlignment = System.Windows.VerticalAlignment.Center;
            weightText.HorizontalAlignment = System.Windows.HorizontalAlignment.Left;
            weightText.VerticalContentAlignment = System.Windows.VerticalAlignment.Center;
            weightText.Padding = new Thickness(5.0, 0, 0, 0);
            // Content is the culture-formatted text shown to the user, while Tag keeps the raw
            // double used by LineWeight and IsLineWeightItemExist.
            weightText.Content = weight.ToString(System.Globalization.NumberFormatInfo.CurrentInfo);
            weightText.Tag = weight;
            
            panel.Children.Add(rect);
            panel.Children.Add(weightText);
            panel.ToolTip = weightText.Content.ToString(); 

            // Inserting at Count - 1 keeps the dialog entry last.
            ComboBoxMain.Items.Insert(ComboBoxMain.Items.Count - 1, panel);
        }

        /// <summary>
        /// Init the combo box items
        /// </summary>
        private void InitItem()
        {
            int heiIdx = 1;
            if (unit == LengthUnit.Millimeter)//Has 11 item
            {
                // Uses the 11 values in points, with bar heights 1 to 11.
                for (int i = 0; i < points.Length; i++)
                {
                    CreateItem(heiIdx, points[i]);
                    heiIdx++;
                }
            }
            else if (unit == LengthUnit.Meter)// Has 10 item
            {
                // The bound is reached by adding a step to a double repeatedly, so the final value
                // and the entry count depend on floating-point rounding.
                for (double i = 0; i <= 0.2; i += 0.02)
                {
                    CreateItem(heiIdx, i);
                    heiIdx++;
                }
            }
            else if (unit == LengthUnit.Inch)// Has 11 item
            {
                // 0.5 is exact in binary, so this adds 0, 0.5, up to 5.0, eleven entries.
                for (double i = 0; i <= 5.0; i += 0.5)
                {
                    CreateItem(heiIdx, i);
                    heiIdx++;
                }
            }
            else if (unit == LengthUnit.Foot)// Has 11 item
            {
                for (double i = 0.0; i <= 0.5; i += 0.05)
                {
                    CreateItem(heiIdx, i);
                    heiIdx++;
                }
            }
            // Any other unit adds no entries; in every case index 0 is selected.
            ComboBoxMain.SelectedIndex = 0;
        }

        /// <summary>
        /// Millimeter weights, assigned as a field initializer before the constructor body calls
        /// InitItem.
        /// </summary>
        int[] points = new int[] { 0, 1, 2, 3, 4, 6, 8, 10, 12, 16, 18 };
        /// <summary>
        /// The default constructor
        /// </summary>
        public LineWeightComboBox()
        {
            InitializeComponent();
            //init the item
            InitItem();
        }

        #region SelectionChanged event and method
        public event System.EventHandler SelectionChanged;

        protected virtual void OnSelectionChanged(SelectionChangedEventArgs e)
        {
            if (SelectionChanged != null)
                SelectionChanged(this, e);
        }

        private void ComboBoxMain_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // A change that leaves nothing selected, e.g. after the selected entry is removed, is
            // ignored.
            if (-1 == ComboBoxMain.SelectedIndex)
                return;

            // The last entry is the custom-weight command, not a weight.
            if (ComboBoxMain.Items.Count - 1 == ComboBoxMain.SelectedIndex)//Is the last item
            {
                WeightInput input=new WeightInput();
                input.WindowStartupLocation = WindowStartupLocation.CenterScreen;
                // ShowDialog returns bool?, so only an explicit true counts as OK.
                if (true == input.ShowDialog() )
                {
                    double weight = input.Weight;
                    // Selects the matching entry or adds a new one, then forwards the event.
                    SetSelectedItem(weight);
                    OnSelectionChanged(e);
                }
                else
                {
                    // A cancelled dialog moves the selection back to the last ordinary entry
                    // without raising SelectionChanged here.
                    ComboBoxMain.SelectedIndex = previousIndex;
                }
            }
            else
            {
                previousIndex = ComboBoxMain.SelectedIndex;
                OnSelectionChanged(e);
            }
        }
        #endregion
    }
}
