/*
 * Sizes a native value at 36 bytes, 28 beyond its long, flagged as an unmanaged buffer.
 */
using Microsoft.VisualC;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

[UnsafeValueType, NativeCppClass, DebugInfoInPDB, MiscellaneousBits(65), StructLayout(LayoutKind.Sequential, Size=36)]
internal struct NativeRecord36
{
	private long _data;
}
