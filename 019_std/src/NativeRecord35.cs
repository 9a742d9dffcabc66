/*
 * Sizes a native value at 35 bytes, 27 beyond its long, flagged as an unmanaged buffer.
 */
using System.Runtime.InteropServices;
using Microsoft.VisualC;
using System.Runtime.CompilerServices;

[StructLayout(LayoutKind.Sequential, Size = 35)]
[NativeCppClass]
[DebugInfoInPDB]
[MiscellaneousBits(65)]
[UnsafeValueType]
internal struct NativeRecord35
{
	private long _data;
}
