/*
 * Defines a 24-byte (Size=0x18) sequential value type marked NativeCppClass, whose only field is a
 * private long.
 */
using std;
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;

[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto, Size=0x18), NativeCppClass, MiscellaneousBits(0x40), DebugInfoInPDB]
internal struct MetaCurve
{
    private long data;
}
