/*
 * Supplies the table view's row list and sorts it behind a progress indicator. GetMutableFeature
 * records each index it hands out before returning that row's native feature pointer. Order sets
 * m_rProgress only for the duration of the sort and clears it afterwards.
 */
namespace Autodesk.Gis.Map.DataGrid.UI
{
    internal partial class DataViewTable
    {
        protected override System.Collections.Generic.List<RowId> Rows { get { return m_rlistRowIds; } }

        private unsafe IGWSMutableFeature* GetMutableFeature(int index)
        {
            m_rlistCachedIndexes.Add(index);
            return (IGWSMutableFeature*)NativeCells.Of(RowAt(index));
        }

        /// <summary>Sorts the rows with the progress window, whose cancel stops the sort.</summary>
        protected override void Order()
        {
            using (m_rProgress = new GridProgressIndicator())
            {
                m_rProgress.ShowCancel = true;
                m_rProgress.Start(GridUtil.GetGridResString("StringMapDataGridPaletteName"), GridUtil.GetGridResString("StringProgressSorting"), 2);
                try
                {
                    Sort();
                }
                catch (System.InvalidOperationException)
                {
                    // List.Sort wraps the comparer's cancel.
                }
                m_rProgress.End();
            }
            // Cleared after the using block disposes the indicator, so the field never points to
            // an ended indicator.
            m_rProgress = null;
        }
    }
}
