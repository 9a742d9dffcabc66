namespace Autodesk.Gis.Map.PointCloud.UI.UserControls
{
    /// <summary>
    /// The point-cloud manager's grid: its source and output columns.
    /// </summary>
    public class PointCloudDataGrid : BaseDataGrid
    {
        public PointCloudDataGrid()
        {
            AutoGenerateColumns = false;
            Columns.Add(new SourceColumn());
            Columns.Add(new OutputColumn());
        }
    }
}
