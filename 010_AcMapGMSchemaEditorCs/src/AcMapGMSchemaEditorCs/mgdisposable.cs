namespace AcMapGMSchemaEditorCs;

/// <summary>
/// Equivalent of MgDisposable struct. Contains a 64-bit value.
/// </summary>
[System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Size = 16)]
[Microsoft.VisualC.DebugInfoInPDB]
[System.Runtime.CompilerServices.NativeCppClass]
[Microsoft.VisualC.MiscellaneousBits(64)]
internal struct MgDisposable
{
    /// <summary>
    /// Covers only the first 8 of the 16 bytes set by StructLayout.
    /// </summary>
    private long storage;
}
