/*
 * Sizes a native value at 46 bytes, 38 beyond its long, flagged as an unmanaged buffer.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Microsoft.VisualC;

[NativeCppClass, DebugInfoInPDB, MiscellaneousBits(65), StructLayout(LayoutKind.Sequential, Size = 46), UnsafeValueType]
internal struct NativeRecord46
{
	private long _data;
}
