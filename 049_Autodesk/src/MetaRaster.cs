/*
 * Defines a 70-byte sequential value type marked NativeCppClass and UnsafeValueType, whose only
 * field is a private long.
 */
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;



[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto, Size=70), UnsafeValueType, NativeCppClass, DebugInfoInPDB, MiscellaneousBits(0x41)]
internal struct MetaRaster
{
    private long data;
}
