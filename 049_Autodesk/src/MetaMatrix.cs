/*
 * Defines a 43-byte (Size=0x2b) sequential value type marked NativeCppClass and UnsafeValueType,
 * with one private long.
 */
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;



[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto, Size=0x2b), UnsafeValueType, NativeCppClass, DebugInfoInPDB, MiscellaneousBits(0x41)]
internal struct MetaMatrix
{
    private long data;
}
