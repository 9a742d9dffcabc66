namespace Autodesk.Map.Metadata
{
    /// <summary>
    /// Handler to handle event of metadata element get selected.
    /// </summary>
    public delegate void MetadataElementSelectedHanlder(object sender, MetadataElementSelectedEventArgs e);
}
