/*
 * Defines a 36-byte (Size=0x24) sequential value type marked NativeCppClass with one private int.
 */
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;



[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto, Size=0x24), MiscellaneousBits(0x41), NativeCppClass, DebugInfoInPDB]
internal struct MetaLine
{
    private int data;
}
