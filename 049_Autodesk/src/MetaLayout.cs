/*
 * Defines a 20-byte (Size=0x14) sequential value type marked NativeCppClass with one private int.
 */
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;



[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto, Size=0x14), DebugInfoInPDB, MiscellaneousBits(0x41), NativeCppClass]
internal struct MetaLayout
{
    private int data;
}
