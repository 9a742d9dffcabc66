/*
 * Defines a 3128-byte (Size=0xc38) sequential value type marked NativeCppClass and
 * UnsafeValueType, with one private long.
 */
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;



[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto, Size=0xc38), DebugInfoInPDB, MiscellaneousBits(0x41), NativeCppClass, UnsafeValueType]
internal struct MetaABCWidthsInfo
{
    // Fields
    private long data;

}
