/*
 * Defines a 4-byte sequential value type marked NativeCppClass, holding one private int field.
 */
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;



[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto, Size=4), NativeCppClass, MiscellaneousBits(0x41), DebugInfoInPDB]
internal struct HFONT__
{    
    private int data;
}
