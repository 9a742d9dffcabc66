/*
 * A WPF combo box of color swatches whose current color can be read and set as a WPF Color or a
 * System.Drawing.Color. Item 0 stands for no color, and the last item opens the AutoCAD color
 * dialog. The items in between are StackPanels holding a Rectangle and a Label with "R,G,B" text.
 * Lookups and SelectedColor parse that label text back into a Color, so alpha is 255 on the way
 * out. A color not yet in the list, whether from a setter or from the dialog, is inserted just
 * before the last item and selected.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Shapes;

using QuadatorDialog = Autodesk.AutoCAD.Windows.ColorDialog;

namespace Autodesk.Gis.Map.Shared.WPFControls
{
    /// <summary>
    /// Interaction logic for ColorComboBox.xaml
    /// </summary>
    public partial class ColorComboBox : UserControl
    {
        /// <summary>
        /// The preset palette, copied into items 1 onward by InitItems. It is public and static, so
        /// changing an element affects controls created afterwards.
        /// </summary>
        static public Color[] colors = new Color[]
            {    //White
                Color.FromArgb(255, 255, 255, 255),
                //Black
                Color.FromArgb(255, 0, 0, 0),
                //Red
                Color.FromArgb(255, 255, 0, 0),
                //Orange
                Color.FromArgb(255, 255, 150, 0),
                //Yellow
                Color.FromArgb(255, 255, 255, 0),
                //Blue
                Color.FromArgb(255, 0, 0, 255),
                //white1
                Color.FromArgb(255, 240, 240, 240),
                //black1
                Color.FromArgb(255, 175, 175, 175),
                //black2
                Color.FromArgb(255, 110, 110, 110),
                //red1
                Color.FromArgb(255, 255, 220, 220),
                //red2
                Color.FromArgb(255, 190, 110, 110),
                //red3
                Color.FromArgb(255, 125, 0, 0),
                //orange1
                Color.FromArgb(255, 255, 255, 200),
                //orange2
                Color.FromArgb(255, 225, 175, 100),
                //orange3
                Color.FromArgb(255, 195, 95, 0),
                //brown1
                Color.FromArgb(255, 240, 225, 200),
                //brown2
                Color.FromArgb(255, 175, 140, 110),
                //brown3
                Color.FromArgb(255, 110, 60, 20),
                //green1
                Color.FromArgb(255, 200, 230, 200),
                //green2
                Color.FromArgb(255, 100, 160, 120),
                //green3
                Color.FromArgb(255, 0, 90, 40),
                //blue1
                Color.FromArgb(255, 220, 240, 250),
                //blue2
                Color.FromArgb(255, 110, 175, 215),
                //blue3
                Color.FromArgb(255, 0, 110, 180),
                //purple1
                Color.FromArgb(255, 230, 210, 250),
                //purple2
                Color.FromArgb(255, 145, 105, 175),
                //purple3
                Color.FromArgb(255, 60, 0, 100),
                //pink1
                Color.FromArgb(255, 250, 200, 230),
                //pink2
                Color.FromArgb(255, 175, 100, 165),
                //pink3
                Color.FromArgb(255, 100, 0, 100)
            };

        public ColorComboBox()
        {
            InitializeComponent();
            InitItems();
        }

        public ColorComboBox(Color color)
        {
            InitializeComponent();
            InitItems();
            SetSelectedItem(color);
        }

        public ColorComboBox(int selectedIndex)
        {
            InitializeComponent();
            InitItems();
            SetSelectedItem(selectedIndex);
        }

        private void InitItems()
        {
            // Leaves out the last item, the dialog entry. With item 0 also skipped, the loop fills
            // items 1 through Count - 2 and stops early if colors runs out. Example: 20 items in
            // the markup take colors[0] to colors[17].
            int customItemCount = ComboBoxMain.Items.Count - 1;
            for (int i = 1; i < colors.Length + 1 && i < customItemCount; i++)
            {
                Color color = colors[i - 1];
                // Each item here must be a StackPanel whose first child is a Rectangle and whose
                // second child is a Label, or the casts throw.
                StackPanel stackPanel = (StackPanel)ComboBoxMain.Items.GetItemAt(i);

                var enumerator = stackPanel.Children.GetEnumerator();

                enumerator.MoveNext();
                Rectangle rect = (Rectangle)enumerator.Current;
                rect.Fill = new SolidColorBrush(color);

                enumerator.MoveNext();
                Label label = (Label)enumerator.Current;
                label.Content = ARGBtoRGBString(color);
            }
        }

        /// <summary>
        /// Out-of-range indices are ignored and leave the selection unchanged.
        /// </summary>
        private void SetSelectedItem(int selectedIndex)
        {
            if (0 <= selectedIndex && selectedIndex < ComboBoxMain.Items.Count)
            {
                ComboBoxMain.SelectedIndex = selectedIndex;
                // The dependency property keeps the index set here, which the dialog path restores
                // when the user cancels.
                this.SelectedIndex = selectedIndex;
            }
        }

        private void SetSelectedItem(string value)
        {
            // Null or empty selects item 0. Any other text is parsed, so malformed text ends up as
            // black.
            if (string.IsNullOrEmpty(value))
            {
                ComboBoxMain.SelectedIndex = 0;
                return;
            }
            Color color = RGBStringtoARGB(value);
            int index = IsColorItemExist(color);
            if (-1 == index)
            {
                StackPanel stackPanel = CreateItem(color);
                // Inserted before the dialog entry, which stays last, so the new item ends up at
                // Count - 2. Example: with 32 items, the insert goes at 31, the count becomes 33,
                // and the index is 31.
                ComboBoxMain.Items.Insert(ComboBoxMain.Items.Count - 1, stackPanel);
                index = ComboBoxMain.Items.Count - 2;
            }
            ComboBoxMain.SelectedIndex = index;
            this.SelectedIndex = index;
        }

        private void SetSelectedItem(Color color)
        {
            int selectedIndex = IsColorItemExist(color);
            if (-1 == selectedIndex)
            {
                StackPanel stackPanel = CreateItem(color);
                ComboBoxMain.Items.Insert(ComboBoxMain.Items.Count - 1, stackPanel);
                selectedIndex = ComboBoxMain.Items.Count - 2;
            }
            ComboBoxMain.SelectedIndex = selectedIndex;
            this.SelectedIndex = selectedIndex;
        }

        //About Color Conversion
        public string ARGBtoRGBString(Color c)
        {
            // Alpha is dropped: Color.FromArgb(128, 255, 150, 0) becomes "255,150,0".
            string strRGB = c.R.ToString("D") + "," + c.G.ToString("D") + "," + c.B.ToString("D");

            return strRGB;
        }

        public Color RGBStringtoARGB(string strRGB)
        {
            // Color.FromRgb sets alpha to 255, so any string that is not exactly three
            // comma-separated parts, including an empty one, yields opaque black.
            Color color = Color.FromRgb(0, 0, 0);
            string[] strArray = strRGB.Split(new char[] { ',' });
            if (strArray.Length != 3)
            {
                return color;
            }

            byte r = 0, g = 0, b = 0;

            // A part that does not parse as 0 to 255 leaves that channel at 0: "12,300,5" gives
            // 12, 0, 5.
            byte.TryParse(strArray[0], out r);
            byte.TryParse(strArray[1], out g);
            byte.TryParse(strArray[2], out b);

            color = Color.FromArgb(255, r, g, b);

            return color;
        }

        /// <summary>
        /// Separate from ComboBoxMain.SelectedIndex. The two are synced only by the SetSelectedItem
        /// overloads and the dialog path.
        /// </summary>
        public int SelectedIndex
        {
            get { return (int)GetValue(SelectedIndexProperty); }
            set { SetValue(SelectedIndexProperty, value); }
        }

        public int ItemsCount
        {
            get { return (int)GetValue(ItemsCountProperty); }
        }

        public static readonly DependencyProperty SelectedIndexProperty =
            DependencyProperty.Register("SelectedIndex", typeof(int), typeof(ColorComboBox), new UIPropertyMetadata(-1));

        public static readonly DependencyProperty ItemsCountProperty =
            DependencyProperty.Register("ItemsCount", typeof(int), typeof(ColorComboBox), new UIPropertyMetadata(0));

        public System.Drawing.Color SelectedDrawingColor
        {
            get
            {
                // Item 0 maps to System.Drawing.Color.Empty. Any other item converts
                // SelectedColor, whose alpha is 255.
                if (ComboBoxMain.SelectedIndex == 0)
                {
                    //0,empty
                    return System.Drawing.Color.Empty;
                }
                else
                {
                    System.Drawing.Color retValue = System.Drawing.Color.FromArgb(SelectedColor.A, SelectedColor.R, SelectedColor.G, SelectedColor.B);

                    return retValue;
                }
            }
            set
            {
                // Empty selects item 0 directly and leaves the SelectedIndex property as it was.
                if (value.IsEmpty)
                {
                    ComboBoxMain.SelectedIndex = 0;//0
                    return;
                }

                SetSelectedItem(Color.FromArgb(value.A, value.R, value.G, value.B));
            }
        }

        public Color SelectedColor
        {
            get
            {
                // SelectedValue is the StackPanel itself. With nothing selected, the empty string
                // makes RGBStringtoARGB return black.
                StackPanel stackPanel = (StackPanel)ComboBoxMain.SelectedValue;
                string strRGB = stackPanel == null ? string.Empty : GetColorStringFromStackPanel(stackPanel);

                return RGBStringtoARGB(strRGB);
            }
            set
            {
                SetSelectedItem(value);

            }
        }

        /// <summary>
        /// Used by CreateItem for the swatch border and the item background.
        /// </summary>
        static Color Black = Color.FromRgb(0, 0, 0);
        static Color White = Color.FromRgb(255, 255, 255);

        //SelectionChanged
        public event EventHandler SelectionChanged;
        protected virtual void OnSelectionChanged(EventArgs e)
        {
            if (this.SelectionChanged != null)
                this.SelectionChanged(this, e);
        }

        /// <summary>
        /// Runs on every selection change, including those made by code in this class.
        /// </summary>
        private void ComboBoxMain_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // -1 means the selection was cleared, and nothing is reported then.
            if (-1 == ComboBoxMain.SelectedIndex)
            {
                return;
            }
            // Choosing the last item opens the AutoCAD color dialog instead of keeping that entry
            // selected.
            if (ComboBoxMain.SelectedIndex == ComboBoxMain.Items.Count - 1)
            {
                QuadatorDialog quadatorDialog = new QuadatorDialog();

                System.Windows.Forms.DialogResult dr = System.Windows.Forms.DialogResult.None;

                dr = quadatorDialog.ShowDialog();

                if (System.Windows.Forms.DialogResult.OK != dr)
                {
                    // Cancelling puts the combo box back to the index held in the SelectedIndex
                    // property, and this call raises no SelectionChanged.
                    ComboBoxMain.SelectedIndex = SelectedIndex;
                    return;
                }

                System.Drawing.Color dwColor = quadatorDialog.Color.ColorValue;

                Color color = Color.FromArgb(dwColor.A, quadatorDialog.Color.ColorValue.R, quadatorDialog.Color.ColorValue.G, quadatorDialog.Color.ColorValue.B);

                // The chosen color is matched against existing items first, so the same color is
                // not listed twice.
                int index = IsColorItemExist(color);
                if (-1 == index)
                {
                    StackPanel stackPanel = CreateItem(color);
                    ComboBoxMain.Items.Insert(ComboBoxMain.Items.Count - 1, stackPanel);
                    index = ComboBoxMain.Items.Count - 2;
                }
                ComboBoxMain.SelectedIndex = index;
                SelectedIndex = index;
            }


            EventArgs arg = new EventArgs();
            OnSelectionChanged(arg);
        }

        /// <summary>
        /// Scans from item 1, skipping the empty first item, and returns the first item whose label
        /// parses to an equal Color, or -1 if none does. Parsed colors always have alpha 255, so a
        /// color with lower alpha never matches.
        /// </summary>
        private int IsColorItemExist(Color color)
        {
            int selectedIndex = -1;
            for (int i = 1; i < ComboBoxMain.Items.Count; i++)
            {
                StackPanel stackPanel = (StackPanel)ComboBoxMain.Items[i];
                string strRGB = GetColorStringFromStackPanel(stackPanel);
                if (string.IsNullOrEmpty(strRGB))
                {
                    continue;
                }

                if (RGBStringtoARGB(strRGB).Equals(color))
                {
                    selectedIndex = i;
                    break;
                }
            }
            return selectedIndex;
        }

        /// <summary>
        /// Reads the second child's content. A panel with fewer than two children gives the empty
        /// string, which IsColorItemExist skips.
        /// </summary>
        private string GetColorStringFromStackPanel(StackPanel panel)
        {
            string strRGB = string.Empty;

            var enumerator = panel.Children.GetEnumerator();
            if (enumerator.MoveNext())//SkipRectangle
                if (enumerator.MoveNext())//GetThe Second One
                {
                    Label label = (Label)enumerator.Current;
                    strRGB = label.Content.ToString();
                }

            return strRGB;
        }

        /// <summary>
        /// Builds the Rectangle-then-Label layout that InitItems expects of the markup items and
        /// that GetColorStringFromStackPanel reads back.
        /// </summary>
        private StackPanel CreateItem(Color color)
        {
            StackPanel stackPanel = new StackPanel();
            stackPanel.Margin = new Thickness(0, 1, 0, 1);
            stackPanel.Orientation = Orientation.Horizontal;
            stackPanel.Background = new SolidColorBrush(White);

            Rectangle rect = new Rectangle();
            rect.Fill = new SolidColorBrush(color);
            rect.StrokeThickness = 1;
            rect.Stroke = new SolidColorBrush(Black);
            rect.Height = 12;
            rect.Width = 50;

            Label label = new Label();
            label.Content = ARGBtoRGBString(color);
            label.Width = 100;
            label.VerticalAlignment = VerticalAlignment.Center;
            label.Padding = new Thickness(5, 0, 0, 0);

            stackPanel.Children.Add(rect);
            stackPanel.Children.Add(label);

            return stackPanel;
        }


    }
}
