/*
 * Defines a 22-byte (Size=0x16) sequential value type marked NativeCppClass, whose only visible
 * field is a private short.
 */
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;



[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto, Size=0x16), NativeCppClass, MiscellaneousBits(0x41), DebugInfoInPDB]
internal struct ALDUSMFHEADER
{
    // Fields
    private short data;

}
