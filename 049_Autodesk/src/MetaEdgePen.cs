/*
 * Defines a 32-byte (Size=0x20) sequential value type marked NativeCppClass, whose only field is a
 * private long.
 */
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;



[NativeCppClass, StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto, Size=0x20), DebugInfoInPDB, MiscellaneousBits(0x40)]
internal struct MetaEdgePen
{
    // Fields
    private long data;
}
