/*
 * Sizes the native band at 240 bytes; MgdGisBand only handles pointers to it.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Microsoft.VisualC;

[StructLayout(LayoutKind.Sequential, Size = 240), DebugInfoInPDB, MiscellaneousBits(64), NativeCppClass, UnsafeValueType]
public struct GisBand
{
	private long _GisBand;
}
