/*
 * Shows the point-cloud classification values in a list box and turns the user's selection into
 * Classification filter ranges. The constructor reads the existing filter into ranges and selects
 * the matching entries. The selection handler is hooked only after that, so the initial selection
 * does not reach it. GetApplyFilter reverses the process, and selecting everything means no filter
 * in both directions.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using Autodesk.AutoCAD.Utilities.PointCloud;


namespace Autodesk.Gis.Map.PointCloud.UI
{
    /// <summary>
    /// Interaction logic for FilterClassification.xaml
    /// </summary>
    public partial class PCFilterClassification : System.Windows.Controls.UserControl
    {
        private ClassificationList _list;
        public PCFilterClassification(List<SelectionDef> filter)
        {
            InitializeComponent();
            _list = new ClassificationList();
            lbClassification.ItemsSource = _list; 
            List<Utility.Range> ranges = Utility.BuildAttributeRanges(filter, SelType.Classification);
            ShowSelectedFilter(ranges);
            // The handler is hooked after the initial selection so building the selection does not
            // trigger it.
            lbClassification.SelectionChanged += new SelectionChangedEventHandler(lbClassification_SelectionChanged);     
        }

        void lbClassification_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // When the user deselects the last selected entry, the removed item is selected again,
            // so at least one classification stays selected.
            if (lbClassification.SelectedItems.Count == 0 && e.RemovedItems.Count == 1)
            {
                ListBoxItem lbi = lbClassification.ItemContainerGenerator.ContainerFromItem(e.RemovedItems[0]) as ListBoxItem;
                lbi.IsSelected = true;
            }
        }

        private void ShowSelectedFilter(List<Utility.Range> ranges)
        {
            //if range is empty, select all
            if(ranges.Count == 0)
            {
                // An empty range list means no classification filter, which is shown as every
                // entry selected.
                lbClassification.SelectAll();
            }
            else
            {
                lbClassification.SelectedItems.Clear();
                foreach (Utility.Range range in ranges)
                {
                    byte max = (byte)range.max;
                    byte min = (byte)range.min;
                    while (min <= max)
                    {
                        // `_list` is indexed by value, since each entry's value equals its
                        // position; a range with min 2 and max 4 selects entries 2, 3 and 4.
                        lbClassification.SelectedItems.Add(_list[min]);
                        min++;
                    }
                }
            }
        }

        public List<SelectionDef> GetApplyFilter()
        {
            List<SelectionDef> filters = new List<SelectionDef>();
            // All entries selected returns an empty list, matching the select-all case used when
            // reading a filter.
            if (lbClassification.SelectedItems.Count == _list.Count)
                return filters;
            List<byte> values = new List<byte>();
            foreach (Classification item in lbClassification.SelectedItems)
            {
                values.Add(item.Value);
            }
            byte min = 0;
            byte max = 0;
            List<Utility.Range> ranges = new List<Utility.Range>();
            // Runs of consecutive values become single ranges, in the order the items appear in
            // SelectedItems. For example, 1, 2, 3, 7 gives [1-3] and [7-7], while an out-of-order
            // selection such as 3 then 2 gives [3-3] and [2-2].
            for (int i = 0; i < values.Count; )
            {
                min = max = values[i];
                while(++i < values.Count && max+1 == values[i] )
                {
                    max = values[i];
                }
                ranges.Add(new Utility.Range(min, max));
            }
            filters = Utility.BuildAttributeFilter(SelType.Classification, ranges);
            return filters;
        }

        public void ClearFilter()
        {
            lbClassification.SelectAll();
        }
    }

    public class Classification
    {
        public string Name { get; set; }
        public byte Value { get; set; }
        public Classification(string name, byte value)
        {
            Name = name;
            Value = value;
        }
    }

    public class ClassificationList : List<Classification>
    {
        public ClassificationList()
        {
            // Each value is the count before the add, so the 14 entries hold values 0 to 13, equal
            // to their list positions.
            Add(new Classification(Properties.Resources.ClassType0, (byte)Count));
            Add(new Classification(Properties.Resources.ClassType1, (byte)Count));
            Add(new Classification(Properties.Resources.ClassType2, (byte)Count));
            Add(new Classification(Properties.Resources.ClassType3, (byte)Count));
            Add(new Classification(Properties.Resources.ClassType4, (byte)Count));
            Add(new Classification(Properties.Resources.ClassType5, (byte)Count));
            Add(new Classification(Properties.Resources.ClassType6, (byte)Count));
            Add(new Classification(Properties.Resources.ClassType7, (byte)Count));
            Add(new Classification(Properties.Resources.ClassType8, (byte)Count));
            Add(new Classification(Properties.Resources.ClassType9, (byte)Count));
            Add(new Classification(Properties.Resources.ClassType10, (byte)Count));
            Add(new Classification(Properties.Resources.ClassType11, (byte)Count));
            Add(new Classification(Properties.Resources.ClassType12, (byte)Count));
            Add(new Classification(Properties.Resources.ClassType13, (byte)Count));
        }
    }
}
