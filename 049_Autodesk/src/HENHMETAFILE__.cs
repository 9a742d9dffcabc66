/*
 * Defines a 4-byte sequential value type marked NativeCppClass whose only field is a private int.
 */
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;



[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto, Size=4), NativeCppClass, DebugInfoInPDB, MiscellaneousBits(0x41)]
internal struct HENHMETAFILE__
{
    private int data;
}
