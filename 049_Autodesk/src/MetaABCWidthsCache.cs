/*
 * Defines a 264-byte (Size=0x108) sequential value type marked NativeCppClass, exposing only one
 * private long field.
 */
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;



[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto, Size=0x108), MiscellaneousBits(0x40), DebugInfoInPDB, NativeCppClass]
internal struct MetaABCWidthsCache
{
    // Fields
    private long data;

}
