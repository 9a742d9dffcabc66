/*
 * Sizes a native value at 41 bytes, 33 beyond its long, flagged as an unmanaged buffer.
 */
using Microsoft.VisualC;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

[NativeCppClass, MiscellaneousBits(65), StructLayout(LayoutKind.Sequential, Size = 41), UnsafeValueType, DebugInfoInPDB]
internal struct NativeRecord41
{
	private long _data;
}
