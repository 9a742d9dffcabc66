/*
 * A color picker control that keeps the selected entry and its color in step. It does this across
 * the ComboBoxMain items (stack panels holding a swatch rectangle and an "R,G,B" label), its own
 * SelectedIndex dependency property and an AutoCAD color dialog. The last item is reserved:
 * choosing it opens the dialog, and the chosen color is added just before that last item, or the
 * existing entry for that color is reused. Each entry's color is stored only as its label text, so
 * reading a color back always parses that label. A color's alpha is therefore lost.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Shapes;
using Autodesk.AutoCAD.Windows;
using DialogResult = System.Windows.Forms.DialogResult;

using WpfColor = System.Windows.Media.Color;
using GdiColor = System.Drawing.Color;


namespace Autodesk.Gis.Map.PointCloud.UI
{
    /// <summary>
    /// ColorComboBox.xaml 的交互逻辑
    /// </summary>
    public partial class ColorComboBox : UserControl
    {
        /// <summary>
        /// Shared palette of opaque colors painted, in order, onto the items declared in XAML when
        /// the control is built.
        /// </summary>
        public static WpfColor[] colors = new WpfColor[] {
            WpfColor.FromArgb(255,255,255,255),
            WpfColor.FromArgb(255,0,0,0),
            WpfColor.FromArgb(255,255,0,0),
            WpfColor.FromArgb(255,255,150,0),
            WpfColor.FromArgb(255,255,255,0),
            WpfColor.FromArgb(255,0,0,255),

            WpfColor.FromArgb(255,240,240,240),
            WpfColor.FromArgb(255,175,175,175),
            WpfColor.FromArgb(255,110,110,110),
            
            WpfColor.FromArgb(255,255,220,220),
            WpfColor.FromArgb(255,190,110,110),
            WpfColor.FromArgb(255,125,0,0),

            WpfColor.FromArgb(255,255,255,200),
            WpfColor.FromArgb(255,225,175,100),
            WpfColor.FromArgb(255,195,95,0),

            WpfColor.FromArgb(255,240,225,200),
            WpfColor.FromArgb(255,175,140,110),
            WpfColor.FromArgb(255,110,60,20),

            WpfColor.FromArgb(255,200,230,200),
            WpfColor.FromArgb(255,100,160,120),
            WpfColor.FromArgb(255,0,90,40),

            WpfColor.FromArgb(255,220,240,250),
            WpfColor.FromArgb(255,110,175,215),
            WpfColor.FromArgb(255,0,110,180),

            WpfColor.FromArgb(255,230,210,250),
            WpfColor.FromArgb(255,145,105,175),
            WpfColor.FromArgb(255,60,0,100),

            WpfColor.FromArgb(255,250,200,230),
            WpfColor.FromArgb(255,175,100,165),
            WpfColor.FromArgb(255,100,0,100)
        };

        private static WpfColor Black = WpfColor.FromRgb(0x00, 0x00, 0x00);
        private static WpfColor White = WpfColor.FromRgb(0xFF, 0xFF, 0xFF);

        /// <summary>
        /// Mirrors ComboBoxMain.SelectedIndex. The selection handler reads it to restore the
        /// previous choice when the color dialog is cancelled.
        /// </summary>
        public static readonly DependencyProperty SelectedIndexProperty = DependencyProperty.Register(
            "SelectedIndex", typeof(int), typeof(ColorComboBox), new UIPropertyMetadata(0));
        public static readonly DependencyProperty ItemsCountProperty = DependencyProperty.Register(
            "ItemsCount", typeof(int), typeof(ColorComboBox), new UIPropertyMetadata(0));

        public ColorComboBox()
        {
            InitializeComponent();
            InitItems();
        }

        public ColorComboBox(WpfColor color)
            : this()
        {
            SetSelectedItem(color);
        }

        public ColorComboBox(int selectedIndex)
            : this()
        {
            SetSelectedItem(selectedIndex);
        }

        /// <summary>
        /// Each XAML item is expected to be a StackPanel whose first child is a Rectangle and whose
        /// second is a Label. A different layout makes these casts throw.
        /// </summary>
        private void InitItems()
        {
            // i is the index of the last item, so the loop paints at most Count-1 items and never
            // touches the reserved last entry. It also stops early if the palette runs out.
            for (int i = (ComboBoxMain.Items.Count - 1), j = 0; j < colors.Length && j < i; j++)
            {
                WpfColor c = colors[j];
                StackPanel panel = (StackPanel)ComboBoxMain.Items.GetItemAt(j);
                IEnumerator childEnumor = panel.Children.GetEnumerator();
                childEnumor.MoveNext();
                Rectangle rect = (Rectangle)childEnumor.Current;
                rect.Fill = new SolidColorBrush(c);
                childEnumor.MoveNext();
                Label lb = (Label)childEnumor.Current;
                lb.Content = ARGBtoRGBString(c);
            }
        }
                
        /// <summary>
        /// Out-of-range indexes are ignored. Setting ComboBoxMain.SelectedIndex also fires
        /// ComboBoxMain_SelectionChanged, so passing the last index opens the color dialog.
        /// </summary>
        private void SetSelectedItem(int selectedIndex)
        {
            if (0 <= selectedIndex && selectedIndex < ComboBoxMain.Items.Count)
            {
                ComboBoxMain.SelectedIndex = selectedIndex;
                this.SelectedIndex = selectedIndex;
            }
        }

        /// <summary>
        /// Reuses the first entry whose label parses to this color. Otherwise it builds a new entry
        /// and selects that.
        /// </summary>
        private void SetSelectedItem(WpfColor color)
        {
            int index = IsColorItemExist(color);
            if (-1 == index)
            {
                StackPanel panel = CreateItem(color);
                // The new entry goes before the reserved last item. For example, with 31 items it
                // is inserted at 30, Count becomes 32 and its index is 32-2 = 30.
                ComboBoxMain.Items.Insert(ComboBoxMain.Items.Count - 1, panel);
                index = ComboBoxMain.Items.Count - 2;
            }
            ComboBoxMain.SelectedIndex = index;
            this.SelectedIndex = index;
        }

        /// <summary>
        /// Alpha is dropped. For example, (255,255,150,0) becomes "255,150,0", the label format
        /// that RGBStringtoARGB and IsColorItemExist read back.
        /// </summary>
        public string ARGBtoRGBString(WpfColor c)
        {
            string rgb = c.R.ToString("D") + "," + c.G.ToString("D") + "," + c.B.ToString("D");
            return rgb;
        }
        /// <summary>
        /// Any text that does not split into exactly three parts yields opaque black.
        /// </summary>
        public WpfColor RGBStringtoARGB(string strRGB)
        {
            WpfColor c = WpfColor.FromRgb(0x00, 0x00, 0x00);
            string[] strList = strRGB.Split(',');
            if (3 != strList.Length)
            {
                return c;
            }
            byte r = 0;
            byte g = 0;
            byte b = 0;
            // A part that fails to parse as a byte leaves 0. For example, "10,x,300" gives
            // (255,10,0,0), because 300 overflows a byte.
            byte.TryParse(strList[0], out r);
            byte.TryParse(strList[1], out g);
            byte.TryParse(strList[2], out b);
            c = WpfColor.FromArgb(0xFF, r, g, b);
            
            return c;
        }

       
        public int SelectedIndex
        {
            get
            {
                return (int)GetValue(SelectedIndexProperty);
            }
            set
            {
                SetValue(SelectedIndexProperty, value);
            }
        }

        public int ItemsCount
        {
            get
            {
                return (int)GetValue(ItemsCountProperty);
            }
        }

        /// <summary>
        /// Reads the color back from the selected entry's label text, so the result is always fully
        /// opaque.
        /// </summary>
        public WpfColor SelectedColor
        {
            get
            {
                StackPanel item = (StackPanel)(ComboBoxMain.SelectedValue);
                string strColor = GetColorStringFromStackPanel(item);
                return RGBStringtoARGB(strColor);
                
            }
            set
            {
                SetSelectedItem(value);
            }
        }

        /// <summary>
        /// Handles every change of ComboBoxMain's selection, whether it comes from the user or from
        /// code in this class.
        /// </summary>
        private void ComboBoxMain_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // -1 occurs while the selection is being cleared. There is nothing to record then.
            if (-1 == ComboBoxMain.SelectedIndex)
            {
                return;
            }

            // The last item opens the color dialog instead of being a color itself.
            if (ComboBoxMain.SelectedIndex == (ComboBoxMain.Items.Count - 1))
            {
                ColorDialog dg = new ColorDialog();
                DialogResult drs = DialogResult.None;
                drs = dg.ShowDialog();
                if (DialogResult.OK != drs)
                {
                    // On cancel, the previous index is restored. Assigning it re-enters this
                    // handler, which records it and raises SelectionChanged for that entry.
                    ComboBoxMain.SelectedIndex = SelectedIndex;
                    return;
                }

                GdiColor color = dg.Color.ColorValue;
                // Converts the dialog's System.Drawing color to a WPF color, keeping its alpha.
                // IsColorItemExist compares alpha too, and parsed labels are always 255.
                WpfColor wpfColor = WpfColor.FromArgb(color.A, dg.Color.ColorValue.R, dg.Color.ColorValue.G, dg.Color.ColorValue.B);

                int existIndex = IsColorItemExist(wpfColor);
                if (-1 == existIndex)
                {
                    StackPanel panel = CreateItem(wpfColor);                   
                    ComboBoxMain.Items.Insert(ComboBoxMain.Items.Count - 1, panel);
                    existIndex = ComboBoxMain.Items.Count - 2;
                }
                // For a found or inserted entry other than the last, this assignment re-enters the
                // handler, which then raises SelectionChanged.
                ComboBoxMain.SelectedIndex = existIndex;
                this.SelectedIndex = existIndex;
                return;
            }

            // Reached only for ordinary color entries. This is the sole place the public
            // SelectionChanged event is raised.
            this.SelectedIndex = ComboBoxMain.SelectedIndex;
            EventArgs sce = new EventArgs();
            OnSelectionChanged(sce);
        }

        /// <summary>
        /// Linear scan in item order, so the first match wins. It returns -1 when nothing matches.
        /// </summary>
        private int IsColorItemExist(WpfColor color)
        {
            int index = -1;
            for (int i = 0; i < ComboBoxMain.Items.Count; i++)
            {
                StackPanel panel = (StackPanel)(ComboBoxMain.Items[i]);
                string strColor = GetColorStringFromStackPanel(panel);
                // Items without label text, such as a panel with fewer than two children, are
                // skipped rather than parsed.
                if (string.IsNullOrEmpty(strColor))
                {
                    continue;
                }
                // Equality includes alpha, but a parsed label is always opaque, so only colors
                // with alpha 255 can match.
                if (RGBStringtoARGB(strColor).Equals(color))
                {
                    index = i;
                    break;
                }
            }
            return index;
        }

        /// <summary>
        /// Returns the second child's content as text, or an empty string when the panel has fewer
        /// than two children. The second child must be a Label, or the cast throws.
        /// </summary>
        private string GetColorStringFromStackPanel(StackPanel panel)
        {
            string strColor = string.Empty;
            IEnumerator childrenEnumer = panel.Children.GetEnumerator();
            if (childrenEnumer.MoveNext() && childrenEnumer.MoveNext())
            {
                Label label = (Label)childrenEnumer.Current;
                strColor = label.Content.ToString();
            }
            return strColor;
        }

        /// <summary>
        /// Builds an entry with the same child order as the XAML items, a swatch and then its
        /// label. GetColorStringFromStackPanel and IsColorItemExist rely on this order.
        /// </summary>
        private StackPanel CreateItem(WpfColor color)
        {
            StackPanel panel = new StackPanel();
            panel.Margin = new System.Windows.Thickness(0, 1, 0, 1);
            panel.Height = 14;
            panel.Orientation = System.Windows.Controls.Orientation.Horizontal;
            panel.Background = new SolidColorBrush(White);
            Rectangle rect = new Rectangle();
            rect.Fill = new SolidColorBrush(color);
            rect.StrokeThickness = 1;
            rect.Stroke = new SolidColorBrush(Black);
            rect.Height = 12;
            rect.Width = 50;
            Label lab = new Label();
            lab.Content = ARGBtoRGBString(color);
            lab.Height = 16;
            lab.Width = 100;
            lab.VerticalAlignment = System.Windows.VerticalAlignment.Center;
            lab.Padding = new System.Windows.Thickness(5, 0, 0, 0);
            panel.Children.Add(rect);
            panel.Children.Add(lab);
            return panel;
        }


        public event EventHandler SelectionChanged;

        protected virtual void OnSelectionChanged(EventArgs e)
        {
            if (this.SelectionChanged != null)
            {
                this.SelectionChanged(this, e);
            }
        }
    }
}
