/*
 * Defines a 28-byte (Size=0x1c) sequential value type marked NativeCppClass, holding one private
 * int field.
 */
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;



[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto, Size=0x1c), DebugInfoInPDB, MiscellaneousBits(0x41), NativeCppClass]
internal struct MetaKerning
{
    private int data;
}
