namespace Autodesk.Map.Metadata {
    /// <summary>
    /// Handler for metadata editing event.
    /// </summary>
    public delegate void MetadataEditEventHandler(object sender, MetadataEditEventArgs e);
}
