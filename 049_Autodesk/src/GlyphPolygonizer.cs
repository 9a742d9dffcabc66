/*
 * Defines an 80-byte sequential value type marked NativeCppClass with one private long, plus two
 * nested opaque types: PointFx, 8 bytes around an int, and QSpline, 24 bytes (Size=0x18) around a
 * float. None of the three exposes its field.
 */
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;



[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto, Size=80), MiscellaneousBits(0x40), NativeCppClass, DebugInfoInPDB]
internal struct GlyphPolygonizer
{
    // Fields
    private long data;

    // Nested Types
    [StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto, Size=8), NativeCppClass, MiscellaneousBits(0x41), DebugInfoInPDB]
    internal struct PointFx
    {
        // Fields
        private int data;
        
    }

    [StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto, Size=0x18), NativeCppClass, MiscellaneousBits(0x41), DebugInfoInPDB]
    internal struct QSpline
    {
        // Fields
        private float data;

    }
}
