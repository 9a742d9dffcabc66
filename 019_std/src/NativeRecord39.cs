/*
 * Sizes a native value at 39 bytes, 31 beyond its long, flagged as an unmanaged buffer.
 */
using Microsoft.VisualC;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

[DebugInfoInPDB, UnsafeValueType, NativeCppClass, MiscellaneousBits(65), StructLayout(LayoutKind.Sequential, Size = 39)]
internal struct NativeRecord39
{
	private long _data;
}
