/*
 * Defines a 34-byte (Size=0x22) sequential value type marked NativeCppClass and UnsafeValueType,
 * holding one private long.
 */
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;



[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto, Size=0x22), UnsafeValueType, NativeCppClass, DebugInfoInPDB, MiscellaneousBits(0x41)]
internal struct MetaBitmap
{
    private long data;
}
