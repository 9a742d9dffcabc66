/*
 * Defines a 20-byte sequential value type marked NativeCppClass, holding a single private int.
 */
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;



[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto, Size=20), NativeCppClass, DebugInfoInPDB, MiscellaneousBits(0x41)]
internal struct MetaCharset
{
    private int data;
}
