/*
 * Defines a 16-byte (Size=0x10) sequential value type marked NativeCppClass, whose only field is a
 * private float.
 */
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;



[NativeCppClass, StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto, Size=0x10), MiscellaneousBits(0x41), DebugInfoInPDB]
internal struct MetaSurface
{
    // Fields
    private float data;

}
