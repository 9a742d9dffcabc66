/*
 * Defines a 46-byte (Size=0x2e) sequential value type marked NativeCppClass and UnsafeValueType,
 * with one private long.
 */
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;



[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto, Size=0x2e), UnsafeValueType, DebugInfoInPDB, MiscellaneousBits(0x41), NativeCppClass]
internal struct MetaColor
{
    private long data;
}
