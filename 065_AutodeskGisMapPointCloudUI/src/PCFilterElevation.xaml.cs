/*
 * Edits an elevation filter as text: the existing SelectionDef list becomes ranges and then filter
 * text, and the range hint comes from the item or from defaults when no item is given.
 * GetApplyFilter parses the text back into SelectionDefs and returns null when parsing fails.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Media.Animation;
using Autodesk.AutoCAD.Utilities.PointCloud;

namespace Autodesk.Gis.Map.PointCloud.UI
{
  /// <summary>
  /// Interaction logic for PCFilterElevation.xaml
  /// </summary>
  public partial class PCFilterElevation : UserControl
  {
    public PCFilterElevation(DataGridItem dataGridItem, List<SelectionDef> filter)
    {
      InitializeComponent();

      List<Utility.Range> ranges = Utility.BuildAttributeRanges(filter, SelType.SelEle);
      tbFilter.Text = Utility.GetCurrentFilterText(ranges, SelType.SelEle);
      if (dataGridItem != null)
      {
        tbRange.Text = Utility.GetRangeText(dataGridItem, SelType.SelEle);
      }
      else
      {
        tbRange.Text = Utility.GetRangeText(SelType.SelEle);
      }

      this.Loaded += new RoutedEventHandler(OnLoaded);
    }

    private void OnLoaded(object sender, RoutedEventArgs e)
    {
      // Pins the width to the laid-out width, so later text changes do not resize the box.
      tbRange.Width = tbRange.ActualWidth;
    }

    internal List<SelectionDef> GetApplyFilter()
    {
      string filter = tbFilter.Text;
      List<Utility.Range> ranges = null;
      if (Utility.ParseFilterRangeStatement(filter, out ranges))
      {
        return Utility.BuildAttributeFilter(SelType.SelEle, ranges);
      }

      return null;
    }

    internal void ClearFilter()
    {
      tbFilter.Clear();
    }
  }
}
