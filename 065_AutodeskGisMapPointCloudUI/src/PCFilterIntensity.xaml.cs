/*
 * Edits the intensity part of a point cloud filter. The constructor shows the current intensity
 * ranges from the given selection definitions in tbFilter, and the available range in tbRange,
 * taken from the grid item or a default when the item is null. GetApplyFilter parses the edited
 * text back into intensity selection definitions, and ClearFilter empties it.
 */
using System.Collections.Generic;
using System.Windows.Controls;

using Autodesk.AutoCAD.Utilities.PointCloud;

namespace Autodesk.Gis.Map.PointCloud.UI
{
    public partial class PCFilterIntensity : UserControl
    {
        public PCFilterIntensity(DataGridItem dataGridItem, List<SelectionDef> filter)
        {
            InitializeComponent();

            SelType selType = SelType.Intensity;
            List<Utility.Range> ranges = Utility.BuildAttributeRanges(filter, selType);
            tbFilter.Text = Utility.GetCurrentFilterText(ranges, selType);
            if (dataGridItem == null)
            {
                tbRange.Text = Utility.GetRangeText(selType);
            }
            else
            {
                tbRange.Text = Utility.GetRangeText(dataGridItem, selType);
            }

            Loaded += OnLoaded;
        }

        private void OnLoaded(object sender, System.Windows.RoutedEventArgs e)
        {
            // Pins the range box to its first laid-out width, so later layout changes don't resize
            // it.
            tbRange.Width = tbRange.ActualWidth;
        }

        internal List<SelectionDef> GetApplyFilter()
        {
            List<SelectionDef> filterDef = new List<SelectionDef>();

            string filter = tbFilter.Text;
            List<Utility.Range> rangeList;
            if (Utility.ParseFilterRangeStatement(filter, out rangeList))
            {
                filterDef = Utility.BuildAttributeFilter(SelType.Intensity, rangeList);
            }
            else
            {
                // Unparsable text yields null rather than an empty list, letting callers tell a
                // rejected entry from a parsed one.
                filterDef = null;
            }

            return filterDef;
        }

        internal void ClearFilter()
        {
            tbFilter.Clear();
        }
    }
}
