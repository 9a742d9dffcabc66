/*
 * Defines an opaque 64-byte (Size=0x40) sequential value type marked NativeCppClass with one
 * private long, plus a nested 32-byte (Size=0x20) EHParameters type built the same way.
 */
using System;
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;



[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto, Size=0x40), NativeCppClass, MiscellaneousBits(0x41), DebugInfoInPDB]
internal struct EHExceptionRecord
{
    // Fields
    private long data;

    // Nested Types
    [StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto, Size=0x20), CLSCompliant(false), NativeCppClass, DebugInfoInPDB, MiscellaneousBits(0x41)]
    public struct EHParameters
    {
        private long data;
    }
}
