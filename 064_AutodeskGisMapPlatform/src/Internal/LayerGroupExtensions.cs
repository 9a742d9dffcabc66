namespace Autodesk.Gis.Map.Platform.Internal
{
    /// <summary>
    /// Extension wrapper that forwards the group order query to the Internal call.
    /// </summary>
    public static class LayerGroupExtensions
    {
        /// <summary>
        /// Get order of the group.
        /// </summary>
        /// <returns>Order of the group</returns>
        public static int GetOrder(this AcMapLayerGroup group)
        {
            return group.GetOrderInternal();
        }
    }
}
