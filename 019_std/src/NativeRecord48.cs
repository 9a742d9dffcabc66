/*
 * Sizes a native value at 48 bytes, 40 beyond its long, flagged as an unmanaged buffer.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;

[StructLayout(LayoutKind.Sequential, Size = 48), UnsafeValueType, DebugInfoInPDB, MiscellaneousBits(65), NativeCppClass]
internal struct NativeRecord48
{
	private long _data;
}
