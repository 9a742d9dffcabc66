/*
 * Sizes a native value at 68 bytes, 60 beyond its long, flagged as an unmanaged buffer.
 */
using Microsoft.VisualC;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

[NativeCppClass, UnsafeValueType, MiscellaneousBits(65), StructLayout(LayoutKind.Sequential, Size = 68), DebugInfoInPDB]
internal struct NativeRecord68
{
	private long _data;
}
