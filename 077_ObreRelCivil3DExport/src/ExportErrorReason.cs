namespace ObreRel.Civil3D.Export
{
    /// <summary>
    /// Why an export failed: while gathering the drawing's objects, in general, or unknown.
    /// </summary>
    public enum ExportErrorReason
    {
        Unknown,
        General,
        Gathering
    }
}
