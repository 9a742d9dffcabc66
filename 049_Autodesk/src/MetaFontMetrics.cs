/*
 * Defines a 168-byte sequential value type marked NativeCppClass and UnsafeValueType, exposing
 * only one private int.
 */
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;



[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto, Size=168), UnsafeValueType, MiscellaneousBits(0x41), DebugInfoInPDB, NativeCppClass]
internal struct MetaFontMetrics
{
    // Fields
    private int data;

    
}
