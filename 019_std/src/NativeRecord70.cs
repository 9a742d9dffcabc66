/*
 * Sizes a native value at 70 bytes, 62 beyond its long, flagged as an unmanaged buffer.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Microsoft.VisualC;

[NativeCppClass, DebugInfoInPDB, StructLayout(LayoutKind.Sequential, Size = 70), UnsafeValueType, MiscellaneousBits(65)]
internal struct NativeRecord70
{
	private long _data;
}
