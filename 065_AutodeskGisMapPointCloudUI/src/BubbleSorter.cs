/*
 * Sorts grid rows in place by their _imp.CreationTime using a bubble sort. CompareLargerThan
 * decides whether two neighbouring items must swap, and Sort runs passes until one makes no swap.
 * With bOrder true, times end up ascending and unset times first; with bOrder false, times end up
 * descending and unset times last.
 */
using System.Collections.Generic;
using Autodesk.Gis.Map.PointCloud.UI.Properties;
using Autodesk.Gis.Map.PointCloud.UI.UserControls;

namespace Autodesk.Gis.Map.PointCloud.UI
{
    public class BubbleSorter
    {
        public static bool CompareLargerThan(DataGridItem item1, DataGridItem item2, bool bOrder)
        {
            if (item1._imp.CreationTime == null ) return (item2._imp.CreationTime == null) ? false : (!bOrder);
            if (item2._imp.CreationTime == null ) return bOrder;
            if (item1._imp.CreationTime == item2._imp.CreationTime) return false;
            // Equal times return false, so tied items never swap and keep their relative order.
            return (item1._imp.CreationTime > item2._imp.CreationTime) == bOrder;
        }

        public static void Sort(List<DataGridItem> list, bool bOrder)
        {
            bool bDone = false;
            // Each pass pushes one item to its final place at the end, so the inner range shrinks
            // by j; a list of zero or one item skips the loop.
            for (int j = 1; j < list.Count && !bDone; j++)
            {
                bDone = true;
                for (int i = 0; i < (list.Count - j); i++)
                {
                    if (CompareLargerThan(list[i], list[i + 1], bOrder))
                    {
                        bDone = false;
                        var temp = list[i];
                        list[i] = list[i + 1];
                        list[i + 1] = temp;

                    }
                }
            }
        }
    }
}
