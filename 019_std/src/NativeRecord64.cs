/*
 * Sizes a native value at 64 bytes, 56 beyond its long, flagged as an unmanaged buffer.
 */
using Microsoft.VisualC;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

[StructLayout(LayoutKind.Sequential, Size = 64), DebugInfoInPDB, UnsafeValueType, MiscellaneousBits(65), NativeCppClass]
internal struct NativeRecord64
{
	private long _data;
}
