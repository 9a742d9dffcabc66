/*
 * Sizes a native value at 66 bytes, 58 beyond its long, flagged as an unmanaged buffer.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using Microsoft.VisualC;

[NativeCppClass, StructLayout(LayoutKind.Sequential, Size = 66), DebugInfoInPDB, UnsafeValueType, MiscellaneousBits(65)]
internal struct NativeRecord66
{
	private long _data;
}
