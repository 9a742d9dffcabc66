/*
 * Defines a 31-byte (Size=0x1f) sequential value type marked NativeCppClass and UnsafeValueType,
 * with one private long.
 */
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;



[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto, Size=0x1f), NativeCppClass, DebugInfoInPDB, UnsafeValueType, MiscellaneousBits(0x41)]
internal struct MetaPalette
{
    private long data;
}
