/*
 * Defines a 48-byte (Size=0x30) sequential value type marked NativeCppClass and UnsafeValueType,
 * with one private long.
 */
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;



[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto, Size=0x30), NativeCppClass, MiscellaneousBits(0x41), UnsafeValueType, DebugInfoInPDB]
internal struct MetaState
{
    private long data;
}
