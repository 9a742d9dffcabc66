namespace Autodesk.Interop.ConnectionPoint
{
    /// <summary>
    /// Unit system whose nominal sizes ConnectorUtils.LoadNominalSizes reads.
    /// </summary>
    public enum Unit
    {
        English,
        Metric
    }
}
