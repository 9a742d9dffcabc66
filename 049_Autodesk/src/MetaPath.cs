/*
 * Defines a 33-byte (Size=0x21) sequential value type marked NativeCppClass and UnsafeValueType,
 * with one private long.
 */
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;



[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto, Size=0x21), NativeCppClass, UnsafeValueType, DebugInfoInPDB, MiscellaneousBits(0x41)]
internal struct MetaPath
{
    private long data;
}
