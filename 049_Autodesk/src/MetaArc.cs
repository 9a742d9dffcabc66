/*
 * Defines a 12-byte sequential value type marked NativeCppClass, holding one private int field.
 */
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;



[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto, Size=12), MiscellaneousBits(0x41), NativeCppClass, DebugInfoInPDB]
internal struct MetaArc
{
    private int data;
}
