/*
 * Scrolls a tree view item into view together with its child items.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;

namespace Autodesk.Gis.Map.TextEdit.UI
{
    public static class TreeViewExtensions
    {
        /// <summary>
        /// Takes the larger of the item's desired size and each child's bottom-right corner in the
        /// item's coordinates: a child at (19,20) measuring 100x20 gives (119,40). That area, 50
        /// units taller, is brought into view. Items must be FrameworkElements or the cast throws.
        /// </summary>
        public static void MakeTreeViewItemVisible(this TreeViewItem tvi)
        {
            if (null == tvi) return;

            var result = tvi.DesiredSize;
            foreach (FrameworkElement fe in tvi.Items)
            {
                Point p;
                fe.Measure(new Size(double.PositiveInfinity, double.PositiveInfinity));
                var v = fe.DesiredSize;
                p = new Point(v.Width, fe.DesiredSize.Height);
                p = fe.TranslatePoint(p, tvi);
                result = new Size(Math.Max(result.Width, p.X), Math.Max(result.Height, p.Y));
            }
            tvi.BringIntoView(new Rect(0, 0, result.Width, result.Height+50));
        }

    }
}
