/*
 * Sizes a native value at 38 bytes, 30 beyond its long, flagged as an unmanaged buffer.
 */
using System.Runtime.InteropServices;
using Microsoft.VisualC;
using System.Runtime.CompilerServices;

[NativeCppClass, StructLayout(LayoutKind.Sequential, Size = 38), UnsafeValueType, DebugInfoInPDB, MiscellaneousBits(65)]
internal struct NativeRecord38
{
	private long _data;
}
