namespace ObreRel.Civil3D.Export
{
    /// <summary>
    /// The kind of a civil surface. ExportSurface stores it by name.
    /// </summary>
    public enum ExportSurfaceType
    {
        Undefined,
        Tin,
        TinVolume,
        Grid,
        GridVolume
    }
}
