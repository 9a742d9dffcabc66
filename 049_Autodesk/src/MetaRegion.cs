/*
 * Defines a 32-byte (Size=0x20) sequential value type marked NativeCppClass and UnsafeValueType,
 * with one private long.
 */
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;



[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto, Size=0x20), NativeCppClass, UnsafeValueType, DebugInfoInPDB, MiscellaneousBits(0x41)]
internal struct MetaRegion
{
    private long data;
}
