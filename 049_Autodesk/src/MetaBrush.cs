/*
 * Defines a 32-byte (Size=0x20) sequential value type marked NativeCppClass, holding one private
 * long.
 */
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;



[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto, Size=0x20), NativeCppClass, MiscellaneousBits(0x40), DebugInfoInPDB]
internal struct MetaBrush
{
    // Fields
    private long data;

}
