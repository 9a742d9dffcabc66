/*
 * Sizes a native value at 42 bytes, 34 beyond its long, flagged as an unmanaged buffer.
 */
using Microsoft.VisualC;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

[DebugInfoInPDB, MiscellaneousBits(65), StructLayout(LayoutKind.Sequential, Size = 42), UnsafeValueType, NativeCppClass]
internal struct NativeRecord42
{
	private long _data;
}
